using System.ComponentModel;

namespace C1.Web.C1WebGrid.Data
{
    /// <summary>
    /// One field of a data item, read through its property descriptor.
    /// </summary>
    internal class DataItemProperty
    {
        private PropertyDescriptor _descriptor;

        internal DataItemProperty(PropertyDescriptor descriptor)
        {
            _descriptor = descriptor;
        }

        public string GetName()
        {
            return _descriptor.Name;
        }

        public string GetDisplayText()
        {
            return _descriptor.DisplayName;
        }

        /// <summary>
        /// Never null: a missing value reads as an empty string.
        /// </summary>
        public object GetValue(object item)
        {
            return _descriptor.GetValue(item) ?? string.Empty;
        }
    }
}
