' Simulates barcode scanners as frmMain windows and passes messages between them and a host. Scans
' and button presses reach ButtonPress or BarcodeScann, which raise DataAvailable. Host data
' enters through ProcessData, which picks a window and calls its RunCommand. Multimode and
' CountScanner must be set before InitScanns, which builds the window collection that ProcessData
' and UnloadSims use. In multimode every message starts with a three-digit scanner id and a
' Chr(254) separator.
Option Strict Off
Option Explicit On
Public Class Session

    Public Event DataAvailable(ByVal strData As String)

    Dim blnMultimode As Boolean
    Dim oColScanners As Collection
    Dim lngCountScanner As Long
    Dim ConfigureForConsoleApplication As Boolean

    Public Sub New(Optional ByVal configureForConsoleApplication As Boolean = False)
        MyBase.New()
        Me.ConfigureForConsoleApplication = configureForConsoleApplication
    End Sub

    Public Property CountScanner() As Long
        Get
            CountScanner = lngCountScanner
        End Get
        Set(ByVal Value As Long)
            lngCountScanner = Value
        End Set
    End Property

    Public Property Multimode() As Boolean
        Get
            Multimode = blnMultimode
        End Get
        Set(ByVal Value As Boolean)
            blnMultimode = Value
        End Set
    End Property

    Sub ButtonPress(ByVal ScanButton As display.ScanButton, ByVal lngScannerId As Long)
        Dim strScannButton As String
        strScannButton = ""

        Select Case ScanButton
            Case display.ScanButton.ScanButtonLeft
                strScannButton = "<"
            Case display.ScanButton.ScanButtonMiddle
                strScannButton = "="
            Case display.ScanButton.ScanButtonRight
                strScannButton = ">"
        End Select

        If blnMultimode Then
            ' Format pads the id to at least three digits, so scanner 7 pressing the left button
            ' sends "007", then Chr(254), then "<".
            RaiseEvent DataAvailable(Format(lngScannerId, "###000") & Chr(254) & strScannButton)
        Else
            RaiseEvent DataAvailable(strScannButton)
        End If

    End Sub

    Sub BarcodeScann(ByVal strBarcode As String, ByVal lngScannerId As Long)
        If blnMultimode Then
            RaiseEvent DataAvailable(Format(lngScannerId, "###000") & Chr(254) & strBarcode)
        Else
            RaiseEvent DataAvailable(strBarcode)
        End If
    End Sub

    Sub ProcessData(ByVal strData As String)
        Dim oScann As frmMain
        Dim intScannerId As Integer
        If blnMultimode Then
            intScannerId = GetScanNumber(strData)
            ' Removes the three id digits and the one separator character, matching the framing
            ' built in ButtonPress and BarcodeScann: "002" & Chr(254) & "X" becomes "X".
            strData = strData.Substring(4)
            ' Collection indices start at 1, as do the ScannerId values set in InitScanns, so id 2
            ' selects the second window created.
            oScann = CType(oColScanners.Item(intScannerId), rentelin.melbedor.Scanner.Simulator.frmMain)
            oScann.RunCommand(strData)
        Else
            CType(oColScanners.Item(1), rentelin.melbedor.Scanner.Simulator.frmMain).RunCommand(strData)
        End If
    End Sub

    Public Function GetScanNumber(ByVal strData As String) As Integer
        Dim intScannerId As Integer

        ' If the first three characters are not numeric, the id stays 0.
        If IsNumeric(strData.Substring(0, 3)) Then
            ' Option Strict Off lets this string convert to Integer implicitly.
            intScannerId = strData.Substring(0, 3)
        End If

        Return intScannerId
    End Function

    Sub UnloadSims()
        Dim oFrmMain As frmMain

        If Not oColScanners Is Nothing Then
            For Each oFrmMain In oColScanners
                oFrmMain.Close()
            Next
        End If
    End Sub

    Sub InitScanns()
        Dim lngLoopCounter As Long
        Dim oFrmMain As frmMain

        ' Closes any windows from an earlier call before the collection is replaced.
        UnloadSims()

        oColScanners = New Collection

        If Not blnMultimode Then

            oFrmMain = New frmMain()
            oFrmMain.oSession = Me
            oColScanners.Add(oFrmMain)
            ' Application.Run blocks until this window closes, so InitScanns returns only after
            ' the single scanner exits.
            System.Windows.Forms.Application.Run(oFrmMain)

        Else

            For lngLoopCounter = 0 To lngCountScanner - 1
                oFrmMain = New frmMain()
                oFrmMain.ScannerId = lngLoopCounter + 1
                oFrmMain.oSession = Me
                oColScanners.Add(oFrmMain)
                oFrmMain.TopMost = True
                ' ShowDialog blocks, so each window must close before the next one is created.
                ' Show returns at once and opens all windows together.
                If ConfigureForConsoleApplication Then
                    oFrmMain.ShowDialog()
                Else
                    oFrmMain.Show()
                End If
            Next

        End If
    End Sub
End Class
