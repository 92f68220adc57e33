using System;

namespace C1.Web.C1WebGrid.Util.Serialization
{
    /// <summary>
    /// Names the part of a saved layout a property belongs to. On a class, None keeps objects of
    /// that class out of a saved layout.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class | AttributeTargets.Property)]
    public sealed class LayoutAttribute : Attribute
    {
        private LayoutTypeFlags _layoutType;

        public LayoutAttribute(LayoutTypeFlags layoutType)
        {
            _layoutType = layoutType;
        }

        public LayoutTypeFlags LayoutType
        {
            get { return _layoutType; }
        }
    }
}
