using System;
using System.Windows.Forms;

namespace C1.Web.C1WebGrid.Design
{
    internal interface IPropertyBuilderEditor
    {
		void Initialize(PropertyBuilderDialog dialog);
        void Reset();
    }

    /// <summary>
    /// The values are single bits so they can be combined.
    /// </summary>
    [FlagsAttribute]
    internal enum DesignFlags
    {
        None = 0x00,
        First = 0x01,
        Second = 0x02,
        Third = 0x04,
        Fourth = 0x08,
        Fifth = 0x10
    };
}
