/*
 * Declares the internal enumeration LicenseLevel with three values, zero to two.
 */
using System.Web.UI;

namespace C1.Util.Licensing
{
    internal enum LicenseLevel
    {
        First = 0,
        Second = 1,
        Third = 2,
    }
}
