''' <summary>
''' Module state shared by Exporter and VarialRecord: config options, batch and line counters.
''' </summary>
Module VarialSettings
    Public oXMLOpt As XMLOptions
    Public intStapelNummer As Integer
    Public intLfdNummer As Integer

    Public Structure XMLOptions
        Public intFirmennummer As Integer
        Public intSteuerschlussel As Integer
    End Structure
End Module
