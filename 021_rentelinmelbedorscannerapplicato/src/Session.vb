''' <summary>
''' The scanner session of the application. With simulation on it starts the scanner simulator's
''' session in multimode, a window per scanner (setting CountScanner), and answers each scan or
''' key press on that scanner's display; Dispose closes the windows.
''' </summary>
Public Class Session
    Implements IDisposable

    Private oClient As Object
    Private WithEvents oSimulator As rentelin.melbedor.Scanner.Simulator.Session

    Public Sub New(ByVal oClient As Object, ByVal blnSimulation As Boolean, ByVal configureForConsoleApplication As Boolean)
        Me.oClient = oClient
        If blnSimulation Then
            oSimulator = New rentelin.melbedor.Scanner.Simulator.Session(configureForConsoleApplication)
            oSimulator.Multimode = True
            oSimulator.CountScanner = Val(Configuration.ConfigurationManager.AppSettings("CountScanner"))
            oSimulator.InitScanns()
        End If
    End Sub

    Private Sub oSimulator_DataAvailable(ByVal strData As String) Handles oSimulator.DataAvailable
        ' Multimode data: the three-digit scanner id, Chr(254), then the barcode or key. The answer
        ' goes back to that scanner: clear the display, show the data on line 1, green LED on.
        oSimulator.ProcessData(strData.Substring(0, 4) & Chr(27) & "[2J" & Chr(27) & "[1;1H" & strData.Substring(4) & Chr(27) & "[6q")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not oSimulator Is Nothing Then
            oSimulator.UnloadSims()
        End If
    End Sub
End Class
