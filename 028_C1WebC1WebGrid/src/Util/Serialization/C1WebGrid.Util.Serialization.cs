/*
 * Bit flags that choose which layout parts to include; All, 0x1F, combines the five.
 */
using System.Drawing.Design;

namespace C1.Web.C1WebGrid.Util.Serialization
{
    [System.Flags]
    public enum LayoutTypeFlags
    {
        None = 0x00,
        Styles = 0x01,
        Columns = 0x02,
        Appearance = 0x04,
        Behavior = 0x08,
        Sizes = 0x10,
        All = 0x1F
    }
}
