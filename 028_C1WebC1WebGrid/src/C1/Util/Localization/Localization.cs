/*
 * Supplies design-time description and category attributes whose text is looked up through
 * LocalizationHelper by an id or category name. When no localized string is found, they fall back
 * to the text given in the constructor.
 */
using System;
using System.ComponentModel;

namespace C1.Util.Localization 
{
    // localized description attribute
    [AttributeUsage(AttributeTargets.All)]
    internal class LocalizedDescriptionAttribute : DescriptionAttribute
    {
        private string _name;
        public LocalizedDescriptionAttribute(string id)
        {
            _name = id;
            DescriptionValue = id;
        }
        public LocalizedDescriptionAttribute(string id, string description)
        {
            _name = id;
            DescriptionValue = description;
        }    

        public override string Description
        {
            get
            {
                // The lookup runs only on the first read, because _name is cleared afterwards.
                // Later reads return the stored DescriptionValue whether or not a translation was
                // found.
                if (_name != null)
                {
                    string desc = LocalizationHelper.GetDescription(_name);
                    if (desc != null)
                    {
                        DescriptionValue = desc;
                    }
                    _name = null;
                }
                return base.Description;
            }
        }
    }

    // localized category attribute
    [AttributeUsage(AttributeTargets.All)]
    internal class LocalizedCategoryAttribute : CategoryAttribute
    {
        public LocalizedCategoryAttribute(string cat)
            : base(cat)
        {
        }
        /// <summary>
        /// CategoryAttribute calls this to localize the category; a null lookup keeps the original
        /// name, so an unknown "Misc" stays "Misc".
        /// </summary>
        protected override string GetLocalizedString(string value)
        {
            string cat = LocalizationHelper.GetCategory(value);
            return cat == null ? value : cat;
        }
    }
}
