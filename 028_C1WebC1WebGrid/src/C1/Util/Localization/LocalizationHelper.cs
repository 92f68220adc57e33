using System.ComponentModel;

namespace C1.Util.Localization
{
    /// <summary>
    /// Looks up display texts by their English key. No string tables ship, so every lookup gives
    /// the key itself; GetLocalizedString is another name for GetString, and Localize and
    /// LocalizeControl other names for Translate.
    /// </summary>
    internal static class LocalizationHelper
    {
        public static string GetString(string key)
        {
            return key;
        }

        public static string GetLocalizedString(string key)
        {
            return GetString(key);
        }

        public static string GetCategory(string key)
        {
            return GetString(key);
        }

        public static string GetDescription(string key)
        {
            return GetString(key);
        }

        /// <summary>
        /// Replaces the text of the form or panel and of every control on it by its lookup.
        /// </summary>
        public static void Translate(System.Windows.Forms.Control control, IContainer components)
        {
            control.Text = GetString(control.Text);
            foreach (System.Windows.Forms.Control child in control.Controls)
            {
                Translate(child, components);
            }
        }

        public static void Localize(System.Windows.Forms.Control control, IContainer components)
        {
            Translate(control, components);
        }

        public static void LocalizeControl(System.Windows.Forms.Control control, IContainer components)
        {
            Translate(control, components);
        }
    }
}
