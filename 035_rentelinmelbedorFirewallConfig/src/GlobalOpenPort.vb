''' <summary>
''' Dialog that reports a missing or disabled global firewall port for an application and lets the
''' user open it. SetInfo must be called first: it stores the port object, profile, number and name,
''' and picks the visible button and message. RunCommand then uses the stored values either to
''' enable the existing port or to add a new one, and raises Done in both cases.
''' </summary>
Public Class GlobalOpenPort

    ''' <summary>
    ''' Ist ausgelöst, wenn das Freigeben des Ports durchgeführt oder abgebrochen wird
    ''' </summary>
    Public Event Done()

    Dim poPort As Object
    Dim pofwProfile As Object
    Dim pstrPort As String
    Dim pstrName As String

    Public Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Globalen Port freigeben.
    ''' </summary>
    Public Sub RunCommand()
        ' A stored port object means the port exists but is disabled, so it is switched on through
        ' a late-bound call. Otherwise a new global port is created from the stored name, number
        ' and profile.
        If poPort IsNot Nothing Then
            poPort.enabled = True
            RaiseEvent Done()
        Else
            mdlMain.AddGlobalPort(pstrName, pstrPort, pofwProfile)
            RaiseEvent Done()
        End If
    End Sub

    Private Sub GlobalOpenPort_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Sub SetInfo(ByVal oPort As Object, ByVal strPort As String, ByVal strName As String, ByVal ofwProfile As Object)
        poPort = oPort
        pofwProfile = ofwProfile
        pstrPort = strPort
        pstrName = strName

        If oPort Is Nothing Then
            Me.cmdPortAdd.Visible = True
            Me.lblInfo.Text = String.Format("Für die Anwendung '{0}' besteht für den Port '{1}' keine Freigabe.{2}Zur Nutzung der Anwendung über das Netzwerk muss der Port freigegeben werden.", strName, strPort, Environment.NewLine)
        Else
            ' An existing, enabled port shows neither button and leaves the message text
            ' unchanged.
            If Not oPort.Enabled Then
                Me.cmdPortEnable.Visible = True
                Me.lblInfo.Text = String.Format("Der globale Port '{1}' ist für '{0}' nicht aktiviert.{2}Zur Nutzung der Anwendung über das Netzwerk muss der Port freigegeben werden.", strName, strPort, Environment.NewLine)
            End If
        End If
    End Sub

    Private Sub cmdPortAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPortAdd.Click
        RunCommand()
    End Sub

    Private Sub cmdPortEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPortEnable.Click
        RunCommand()
    End Sub
End Class
