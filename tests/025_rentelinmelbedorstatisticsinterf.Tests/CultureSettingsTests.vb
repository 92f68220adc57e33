Imports rentelin.melbedor.statistics.[interface]
Imports Xunit

Public Class CultureSettingsTests

    <Fact>
    Public Sub SetMeasurementFillsTheUnitsOfTheSystem()
        ' SetMeasurement is called three times on one instance, so each step starts from the units
        ' the previous call left behind.
        Dim culture As New CultureSettings()
        culture.SetMeasurement("U.S.")
        Assert.Equal("ft", culture.LengthUnitShort)
        Assert.Equal("lb", culture.MassUnitShort)
        ' An empty name falls back to ISO with Kg, and the unrecognised name "imperial" then
        ' leaves the mass unit at Kg.
        culture.SetMeasurement("")
        Assert.Equal("ISO", culture.Measurement)
        Assert.Equal("Kg", culture.MassUnitShort)
        culture.SetMeasurement("imperial")
        Assert.Equal("Kg", culture.MassUnitShort)
    End Sub

    <Fact>
    Public Sub GetInstanceGivesNothingWithoutTheStatisticsClass()
        ' GetInstance searches the interface assembly itself under the namespace prefix, finds no
        ' matching class there, and returns Nothing.
        Dim file As New IO.FileInfo(GetType(CultureSettings).Assembly.Location)
        Assert.Null(New Session().GetInstance(file, "rentelin.melbedor.statistics."))
    End Sub

End Class
