/*
 * Checks the Tapi2Lib wrapper: listing voice lines with their addresses and dialing locations, the
 * errors LineOpen returns for a call privilege of none and for an incompatible line, and that a
 * lower requested API version finds no voice line. NewTapi asks for API version 0x20000 with the
 * hidden-window option. Each test disposes its CTapi through a using block.
 */
using System;
using Tapi2Lib;
using Xunit;

public class TapiTests
{
    static CTapi NewTapi()
    {
        // In the TAPI encoding the high word is the major version and the low word the minor, so
        // 0x20000 asks for version 2.0.
        return new CTapi("Tests", 0x20000, IntPtr.Zero, CTapi.VBLineInitializeExOptions.LINEINITIALIZEEXOPTION_USEHIDDENWINDOW);
    }

    [Fact]
    public void ListsLinesAddressesAndLocations()
    {
        using (CTapi tapi = NewTapi())
        {
            CLine line = tapi.GetVoiceLines().Item(0);
            Assert.Equal("Sim Line", line.ProviderInfo);
            Assert.Contains("Line Name: Sim Line", line.GetLineInfoString());
            Assert.Equal("100", line.Addresses[0].AddressName);
            CLocations locations = new CLocations(tapi);
            Location home = locations.LocationList.ToArray()[0];
            // Comparing the four values as one array makes a failure show all of them at once.
            Assert.Equal(new object[] { "Home", 49, "89", 1 }, new object[] { home.Name, home.CountryCode, home.CityCode, locations.CurrentLocation });
            Assert.Equal(CTapi.LineErrReturn.LINEERR_OK, line.ConfigureLocation(IntPtr.Zero));
        }
    }

    [Fact]
    public void LineOpenRefusesNoPrivilegeAndIncompatibleLines()
    {
        using (CTapi tapi = NewTapi())
        {
            CLine line = tapi.GetVoiceLines().Item(0);
            Assert.Equal(CTapi.LineErrReturn.LINEERR_INVALCALLPRIVILEGE, line.LineOpen(line.DeviceID, CTapi.LineCallPrivilege.LINECALLPRIVILEGE_NONE));
            // The compatibility flag is cleared directly so that LineOpen takes its
            // incompatible-version path even when the owner privilege is valid.
            line.m_IsCompatible = false;
            Assert.Equal(CTapi.LineErrReturn.LINEERR_INCOMPATIBLEAPIVERSION, line.LineOpen(line.DeviceID, CTapi.LineCallPrivilege.LINECALLPRIVILEGE_OWNER));
        }
    }

    [Fact]
    public void AnOlderApiThanTapi14FindsNoVoiceLine()
    {
        // 0x10003 is version 1.3, below 1.4 (0x10004), and with it GetVoiceLines returns an empty
        // collection.
        using (CTapi tapi = new CTapi("Tests", 0x10003, IntPtr.Zero, CTapi.VBLineInitializeExOptions.LINEINITIALIZEEXOPTION_USEHIDDENWINDOW))
            Assert.Equal(0, tapi.GetVoiceLines().Count);
    }
}
