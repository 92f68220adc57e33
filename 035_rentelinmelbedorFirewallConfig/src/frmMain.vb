' Checks the current Windows Firewall profile for the port and program entries the application
' needs, and shows one info control for each entry that is missing or disabled. CheckToDos
' rebuilds the panel from scratch: it disposes the earlier controls, queries the profile through
' the late-bound HNetCfg.FwMgr COM object, and lets SetGlobalPort and SetAppAutoInfo add controls.
' Each added control raises Done, which runs CheckToDos again so the list matches the firewall's
' new state. oColInfos holds the current controls and drives both their stacking and the all-ok
' label.
Imports rentelin.melbedor.Settings
Imports rentelin.Framework.Data
Imports rentelin.melbedor.FirewallConfig.Databaseconfiguration

Partial Public Class frmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without an installed firewall, the notice is shown and configuration cannot be started.
        lblInfoNoFWEnabled.Visible = Not blnFirewallInstalled
        cmdStartConfig.Enabled = blnFirewallInstalled
        Call CheckToDos()
    End Sub
    ''' <summary>
    ''' Info controls currently in pnlInfo, keyed by control name; its count numbers new names and
    ''' its heights place new controls.
    ''' </summary>
    Dim oColInfos As New Collection
    Public Sub CheckToDos()
        Dim oFirewall, oFwProf
        Dim oCtrl As Control

        ' Drop the previous pass's controls so that repeated checks don't stack duplicates.
        For Each oCtrl In oColInfos
            pnlInfo.Controls.Remove(oCtrl)
            oCtrl.Dispose()
        Next
        oColInfos = New Collection

        Dim oSQLConfig As New SqlConfig

        oFirewall = CreateObject("HNetCfg.FwMgr")

        oFwProf = oFirewall.LocalPolicy.CurrentProfile

        ' The SQL port is only checked when the connection targets the local server; the rule
        ' string is "tcp " followed by the port.
        If oSQLConfig.IsLocalSQLServerConnection(DataService.ConnectionSettings.Server) Then
            SetGlobalPort("melbedor SQL Server", "tcp " & oSQLConfig.GetServerTCPPort(DataService.ConnectionSettings.Server), oFwProf)
        End If
        SetAppAutoInfo("melbedor", oBinPath.FullName & "\melbedor.exe", oFwProf.AuthorizedApplications, oFwProf)
        ' Scanner programs are only checked when a scan product id is set.
        If Session.PrgSet.typServerScanSettings.intProductId > 0 Then
            SetAppAutoInfo("melbedor Scannerservice", oBinPath.FullName & "\melbedorscannerservice.exe", oFwProf.AuthorizedApplications, oFwProf)
            SetAppAutoInfo("melbedor Scannerintegratoin", oBinPath.FullName & "\melbedorscanner.exe", oFwProf.AuthorizedApplications, oFwProf)
        End If
        lblAllSettingsOk.Visible = oColInfos.Count = 0
    End Sub
    Public Sub SetGlobalPort(ByVal strName As String, ByVal strPort As String, ByVal ofwProfile As Object)
        Dim ofwPort = GetGlobalPortByPort(strPort, ofwProfile)
        ' A missing port and a disabled one both get an info control, which is passed whatever the
        ' lookup returned.
        If ofwPort Is Nothing Then
            AddGlobalOpenPortInfo(ofwPort, strName, strPort, ofwProfile)
        Else
            If Not ofwPort.Enabled Then
                AddGlobalOpenPortInfo(ofwPort, strName, strPort, ofwProfile)
            End If
        End If
    End Sub
    Public Sub SetAppAutoInfo(ByVal strName As String, ByVal strFilename As String, ByVal oAutApps As Object, ByVal ofwProfile As Object)
        Dim oAutorization = GetAutorizationByFileName(strFilename, oAutApps)
        If oAutorization Is Nothing Then
            AddAutorization(oAutorization, strName, strFilename, ofwProfile)
        Else
            If Not oAutorization.Enabled Then
                AddAutorization(oAutorization, strName, strFilename, ofwProfile)
            End If
        End If
    End Sub
    Public Sub AddGlobalOpenPortInfo(ByVal oPort As Object, ByVal strName As String, ByVal strPort As String, ByVal ofwProfile As Object)
        Dim oCtrl As New GlobalOpenPort
        oCtrl.Name = "GlobalOpenPort" & CStr(oColInfos.Count)
        oColInfos.Add(oCtrl, oCtrl.Name)
        pnlInfo.Controls.Add(oCtrl)
        ' GetNextTop already includes the new control, so subtracting its height places it below
        ' the earlier ones: with two 40-pixel controls before it, the sum is 120 and Top becomes
        ' 80.
        oCtrl.Top = GetNextTop() - oCtrl.Height
        oCtrl.Visible = True
        oCtrl.SetInfo(oPort, strPort, strName, ofwProfile)
        AddHandler oCtrl.Done, AddressOf Done
    End Sub
    Public Sub AddAutorization(ByVal oPort As Object, ByVal strName As String, ByVal strFilename As String, ByVal ofwProfile As Object)
        Dim oCtrl As New Autorization
        oCtrl.Name = "Autorization" & CStr(oColInfos.Count)
        oColInfos.Add(oCtrl, oCtrl.Name)
        pnlInfo.Controls.Add(oCtrl)
        oCtrl.Top = GetNextTop() - oCtrl.Height
        oCtrl.Visible = True
        oCtrl.SetInfo(oPort, strName, strFilename, ofwProfile)
        AddHandler oCtrl.Done, AddressOf Done
    End Sub
    Public Function GetNextTop() As Integer
        Dim oCtrl As UserControl
        Dim n As Integer
        For Each oCtrl In oColInfos
            n = n + oCtrl.Height
        Next
        GetNextTop = n
    End Function
    Public Sub Done()
        CheckToDos()
    End Sub
    Private Sub cmdStartConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStartConfig.Click
        Start()
        ' Re-check after Start so the panel matches the firewall's state.
        CheckToDos()
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
