Option Strict On
Option Explicit On 

Public Class display

    ''' <summary>
    ''' Raised only by the three picture-box click handlers below, carrying which button was
    ''' clicked.
    ''' </summary>
    Public Event ButtonPress(ByVal Button As ScanButton)
    Public Enum ScanButton
        ScanButtonLeft = 1
        ScanButtonMiddle = 2
        ScanButtonRight = 3
    End Enum

    Private oLine(3) As Windows.Forms.Control.ControlCollection
    ''' <summary>
    ''' Target for the clear-active, mode and line-select pieces; it is set only in Load, so Load
    ''' must run before RunCommand routes such pieces.
    ''' </summary>
    Private oActicvedisplayline As displayline

    Private lngScannerId As Long

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub display_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oActicvedisplayline = Displayline1

        ' Copying lblBack's colour makes these controls blend into the display background.
        picAntenna.BackColor = lblBack.BackColor
        picBattery.BackColor = lblBack.BackColor
        lblTime.BackColor = lblBack.BackColor
        lblIdScanner.BackColor = lblBack.BackColor
    End Sub

    Public Property ScannerId() As Long
        Get
            Return lngScannerId
        End Get
        Set(ByVal Value As Long)
            lngScannerId = Value
            ' For example, a value of 5 shows "Id: 5".
            lblIdScanner.Text = "Id: " & Value
        End Set
    End Property

    Public Sub RunCommand(ByVal strCommand As String)
        Dim lpCommand() As Char = {Chr(27)}
        Dim strCommand2 As String
        ' Splitting on ESC gives, for Chr(27) & "[2J" & Chr(27) & "[1;1HText", the pieces "",
        ' "[2J" and "[1;1HText"; the leading empty piece is skipped by the next line.
        Dim cCommand() As String = strCommand.Split(lpCommand)
        For Each strCommand2 In cCommand
            If strCommand2 = "" Then Continue For
            ' Only the first three characters pick the action; a shorter piece matches no action.
            ' The rest of the piece is ignored unless it is passed to a display line.
            Select Case strCommand2.PadRight(3).Substring(0, 3)
                Case ""
                    Continue For
                Case "[0q"    'Lese Trigger
                    PlayScanSound("BeepShortHigh.wav") 'ReadBep
                Case "[1q"    'Buzz off
                    PlayScanSound("BeepShortLow.wav") 'NoReadBep
                Case "[2q"    'Buzz on
                    PlayScanSound("BeepLongLow.wav") 'ErrorLongBep
                Case "[3q"    'Read Successul
                    PlayScanSound("BeepGoodRead.wav") 'ok Readbep
                Case "[6q"    'Led Green On
                    picLedGreen.Visible = True
                Case "[7q"    'Led Green Off
                    picLedGreen.Visible = False 'Off
                Case "[8q"    'Led Red On
                    picLedRed.Visible = True 'on
                Case "[9q"    'Led Red Off
                    picLedRed.Visible = False 'off
                Case "[2J"    'Clear All lines
                    Displayline1.ClearLine()
                    Displayline2.ClearLine()
                    Displayline3.ClearLine()
                    Displayline4.ClearLine()
                Case "[3q"    'Read Successul
                    Continue For
                Case "[2K"    'Clear active ex. 261205[2K
                    ' The line is cleared first, then handed the whole piece so it can act on
                    ' whatever follows the three-character prefix.
                    oActicvedisplayline.ClearLine()
                    oActicvedisplayline.RunCommand(strCommand2)
                Case "[0m"    'moves gesetzt: 310408
                    oActicvedisplayline.RunCommand(strCommand2)
                Case "[7m"    'moves gesetz: 310408
                    oActicvedisplayline.RunCommand(strCommand2)
                Case "[1;"    'Activate Line 1
                    ' The selection outlasts this piece, so later pieces in the same string and in
                    ' later calls go to this line until another line is selected.
                    oActicvedisplayline = Displayline1
                    oActicvedisplayline.RunCommand(strCommand2)
                Case "[2;"    'Activate Line 2
                    oActicvedisplayline = Displayline2
                    oActicvedisplayline.RunCommand(strCommand2)
                Case "[3;"    'Activate Line 3
                    oActicvedisplayline = Displayline3
                    oActicvedisplayline.RunCommand(strCommand2)
                Case "[4;"    'Activate Line 4
                    oActicvedisplayline = Displayline4
                    oActicvedisplayline.RunCommand(strCommand2)
            End Select
        Next

    End Sub

    Public Sub PlayScanSound(ByVal strFilename As String)
        Dim snd As New Sound
        Dim strPath As String
        ' Appending "" turns a missing SoundPath setting into an empty string before Combine; the
        ' result is resolved against the application's base directory.
        strPath = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Configuration.ConfigurationManager.AppSettings("SoundPath") & "")
        ' A backslash joins the folder to the file name, so the setting should not end in one.
        snd.PlaySoundFile(strPath & "\" & strFilename)
    End Sub
    Private Sub tmrTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTime.Tick
        ' Each tick rewrites the clock in the current culture's short time format; the tick rate
        ' comes from the timer's interval.
        lblTime.Text = DateTime.Now.ToShortTimeString
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

    End Sub

    Private Sub lblIdScanner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblIdScanner.Click

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Hhh")
    End Sub

    Private Sub picButtonLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picButtonLeft.Click
        ' Each button picture maps to its own ScanButton value, so handlers can tell the left,
        ' middle and right buttons apart.
        RaiseEvent ButtonPress(ScanButton.ScanButtonLeft)
    End Sub

    Private Sub picButtonMiddle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picButtonMiddle.Click
        RaiseEvent ButtonPress(ScanButton.ScanButtonMiddle)
    End Sub

    Private Sub picButtonRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picButtonRight.Click
        RaiseEvent ButtonPress(ScanButton.ScanButtonRight)
    End Sub
End Class
