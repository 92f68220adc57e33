/*
 * Declares a property-builder editor contract with Initialize, which takes the dialog, and Apply,
 * plus font-style bit flags that combine with OR.
 */
using System;
using System.Windows.Forms;

namespace C1.Web.C1WebGrid.Design
{
    internal interface IPropertyBuilderEditor
    {
		void Initialize(PropertyBuilderDialog dialog);
        void Apply();
    }

    [FlagsAttribute]
    internal enum DesignFlags
    {
        None = 0x00,
        Bold = 0x01,
        Italic = 0x02,
        Overline = 0x04,
        Strikeout = 0x08,
        Underline = 0x10
    };
}
