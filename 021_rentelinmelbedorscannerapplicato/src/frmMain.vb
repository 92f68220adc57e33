' Shows an initialization message, then after a one-shot timer tick creates a Session and hides
' the form. The session gets Nothing, the simulation flag and False, and it is disposed when the
' form closes. Simulation must be set before the form loads, because Load reads it to choose the
' label text.
Imports System
Imports System.Threading
Imports System.Net.Sockets

Partial Public Class frmMain
    Private pblnSimulation As Boolean
    Private WithEvents oTimer As System.Windows.Forms.Timer

	Public Sub New()
		MyBase.New()

		'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
		InitializeComponent()

	End Sub

	Private WithEvents Client As Client
    Private oSession As Session

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        oSession = New Session(Nothing, Me.Simulation, False)
        Me.Visible = False
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The text is chosen only here, so later changes to Simulation do not update it.
        If pblnSimulation Then
            Me.lblInfo.Text = "Scannersimulator wird initialisiert."
        Else
            Me.lblInfo.Text = "Scannerintegration wird initialisiert."
        End If
        ' Session creation is put off by about 300 ms, until after Load has finished.
        Me.oTimer = New System.Windows.Forms.Timer
        Me.oTimer.Interval = 300
        Me.oTimer.Enabled = True
    End Sub

    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' If the timer never fired, no session exists and there is nothing to dispose.
        If (oSession Is Nothing) Then
            Return
        End If
        Me.oSession.Dispose()

    End Sub

    Public Property Simulation() As Boolean
        Get
            Return pblnSimulation
        End Get
        Set(ByVal Value As Boolean)
            pblnSimulation = Value
        End Set
    End Property

    Private Sub oTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oTimer.Tick
        ' Disabling the timer first makes this handler run once, so only one Session is created.
        Me.oTimer.Enabled = False
        Button1_Click(Nothing, Nothing)
    End Sub


End Class
