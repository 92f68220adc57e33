/*
 * Extends WebColorConverter so that conversion failures yield null instead of exceptions. It also
 * adds helpers that turn a Color into CSS text and parse it back. ToHtmlColor writes system and
 * unnamed colors as six-digit hex and named colors by name, spelling LightGray as LightGrey.
 * ParseHtmlColor reverses that spelling before handing the text to WebColorConverter.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Web.UI.WebControls;

namespace C1.Web.Editor
{
    public class C1WebColorConverter : WebColorConverter
    {
        public C1WebColorConverter()
        {
        }

        /// <summary>
        /// Returns null rather than throwing when the base converter rejects the value, so callers
        /// must check the result for null.
        /// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            try
            {
                return base.ConvertFrom(context, culture, value);
            }
            catch (Exception)
            {
                return null;
            }
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            try
            {
                return base.ConvertTo(context, culture, value, destinationType);
            }
            catch (Exception)
            {
                return null;
            }
        }

        internal static string ToHtmlColor(Color color)
        {
            if (color == Color.Empty)
            {
                return "";
            }
            // System colors are written as hex from their current RGB; R=255, G=0, B=0 gives
            // "#FF0000" with upper-case digits, unlike the lower-case hex below.
            if (color.IsSystemColor)
            {
                return "#" + color.R.ToString("X2") + color.G.ToString("X2") + color.B.ToString("X2");
            }
            if (color.IsNamedColor)
            {
                // Named colors keep their name, with only LightGray changed to the LightGrey
                // spelling.
                return color.Name.Replace("LightGray", "LightGrey");
            }
            try
            {
                // The ARGB hex drops the first two digits, the alpha. For example 0xFF336699 gives
                // "ff336699" and then "#336699"; an alpha below 0x10 is padded to eight
                // digits, so the result keeps all six color digits.
                return "#" + color.ToArgb().ToString("x8").Substring(2);
            }
            catch (Exception)
            {
                return "";
            }
        }

        internal static Color ParseHtmlColor(string value)
        {
            if (value != null)
            {
                // Undoes the LightGrey spelling that ToHtmlColor writes, so that the name converts
                // back to the same color.
                value = value.Replace("LightGrey", "LightGray");
            }
            return (Color)new WebColorConverter().ConvertFromString(value);
        }
    }
}
