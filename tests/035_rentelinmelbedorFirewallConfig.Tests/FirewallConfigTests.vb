Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit
Imports rentelin.Framework.Data
Imports rentelin.melbedor.FirewallConfig
Imports rentelin.melbedor.Settings

' Each test starts the program at mdlMain.Main (needs Xvfb and MONO_IOMAP=all) on a database, a
' firewall (the HNetCfg stand-in's file) and registry values of its own; its windows are closed at the end.
Public Class FirewallConfigTests
    Implements IDisposable

    ''' <summary>
    ''' This is the test binaries' folder without a trailing separator; the expected program paths
    ''' are built from it with a backslash.
    ''' </summary>
    Private ReadOnly _bin As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)
    Private _program As Thread

    Public Sub New()
        ' Points the firewall library at a new state file, so no entries remain from another test.
        Environment.SetEnvironmentVariable("HNETCFG_STATE", Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
        ' With this BuildLab the program goes on to its main form; OlderWindows_StopsWithMessage
        ' sets another value, and the program then stops.
        SetBuildLab("2600.xpsp_sp2_rtm.040803-2158")
        ' The port panel names this SQL Server TCP port.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\MSSQLServer\MSSQLServer\SuperSocketNetLib\Tcp").SetValue("TcpPort", "1433")
        ' The database server is this machine, which is the case where the port panel is shown;
        ' the database itself is a new temp file filled from Schema.sql.
        DataService.ConnectionSettings = New ConnectionSettings(Environment.MachineName, Path.GetTempFileName(), "", "", 0)
        DataService.ExecuteNonQuery(File.ReadAllText("Schema.sql"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The forms belong to the program's thread, so each is closed through Invoke, and Join
        ' then waits up to 30 seconds for mdlMain.Main to return.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            f.Invoke(New MethodInvoker(AddressOf f.Close))
        Next
        _program.Join(30000)
    End Sub

    Private Shared Sub SetBuildLab(ByVal strBuildLab As String)
        Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows NT\CurrentVersion").SetValue("BuildLab", strBuildLab)
    End Sub

    Private Shared Function Firewall() As HNetCfg.FwProfile
        Return New HNetCfg.FwMgr().LocalPolicy.CurrentProfile
    End Function

    Private Shared Function WaitForForm() As Form
        ' Polls 300 times every 100 ms, about 30 seconds. Enumerating OpenForms throws
        ' InvalidOperationException while the program opens or closes a form, and that round is
        ' simply repeated.
        For i As Integer = 1 To 300
            Try
                For Each f As Form In Application.OpenForms
                    If f.Visible Then Return f
                Next
            Catch ex As InvalidOperationException
            End Try
            Thread.Sleep(100)
        Next
        Throw New TimeoutException()
    End Function

    Private Function StartProgram() As Form
        _program = New Thread(AddressOf mdlMain.Main)
        ' Windows Forms needs a single-threaded apartment for its message loop and dialogs.
        _program.SetApartmentState(ApartmentState.STA)
        _program.Start()
        ' The first visible form is returned; every test casts it to frmMain except
        ' OlderWindows_StopsWithMessage, which gets a message box.
        Return WaitForForm()
    End Function

    ' Runs f on the program's thread once the form is between two of its actions: Mono runs an Invoke
    ' on the caller's thread before the form's window exists, and also while CheckToDos shows a panel.
    Private Shared Function OnUi(Of T)(ByVal form As Form, ByVal f As Func(Of T)) As T
        Do
            If Not form.InvokeRequired Then Thread.Sleep(50) : Continue Do
            Dim busy As Boolean, result As T
            form.Invoke(New MethodInvoker(Sub()
                                              ' The UI thread's stack trace shows whether
                                              ' CheckToDos is running; if it is, f is skipped and
                                              ' retried 50 ms later, so f does not run while
                                              ' panels are being built.
                                              busy = New StackTrace().ToString().Contains("CheckToDos")
                                              If Not busy Then result = f()
                                          End Sub))
            If Not busy Then Return result
            Thread.Sleep(50)
        Loop
    End Function

    Private Shared Sub Click(ByVal form As Form, ByVal button As Func(Of Button))
        ' PerformClick runs on the program's thread, and the dummy True only satisfies OnUi's
        ' return type.
        OnUi(form, Function()
                       button().PerformClick()
                       Return True
                   End Function)
    End Sub

    ' The panels shown, each as "<its button>: <its text>".
    Private Shared Function Panels(ByVal form As frmMain) As String()
        ' Single expects exactly one visible button and one label per panel and throws otherwise.
        Return OnUi(form, Function() form.pnlInfo.Controls.OfType(Of UserControl).Select(
            Function(p) p.Controls.OfType(Of Button).Single(Function(b) b.Visible).Text & ": " & p.Controls.OfType(Of Label).Single().Text).ToArray())
    End Function

    Private Shared Sub ClickFirstPanel(ByVal form As frmMain)
        Click(form, Function() form.pnlInfo.Controls.OfType(Of UserControl).First().Controls.OfType(Of Button).Single(Function(b) b.Visible))
    End Sub

    Private Shared Sub AssertAllOk(ByVal form As frmMain)
        Assert.Empty(Panels(form))
        ' AssertAllOk needs both conditions: no panel is left and the all-ok label is shown.
        Assert.True(OnUi(form, Function() form.lblAllSettingsOk.Visible))
    End Sub

    <Fact>
    Public Sub NoExceptions_PanelsCreatePortAndProgram()
        Dim form As frmMain = StartProgram()
        Dim shown = Panels(form)

        ' With an empty firewall, the SQL Server port and the melbedor program both lack an entry,
        ' so both panels offer "Erstellen".
        Assert.Equal(2, shown.Length)
        Assert.StartsWith("Erstellen: Für die Anwendung 'melbedor SQL Server' besteht für den Port 'tcp 1433' keine Freigabe.", shown(0))
        Assert.StartsWith("Erstellen: Die Anwendung 'melbedor' ist nicht berechtigt", shown(1))
        ' Each click removes its panel, so the second click reaches the panel that was second.
        ClickFirstPanel(form)
        ClickFirstPanel(form)
        AssertAllOk(form)

        ' The created port is named after the application, is enabled and is the only port; the
        ' program entry points at melbedor.exe beside the test binaries.
        Dim port As HNetCfg.FwOpenPort = Firewall().GloballyOpenPorts.Single()
        Assert.Equal("melbedor SQL Server 1433 6 True", String.Join(" ", port.Name, port.Port, port.Protocol, port.Enabled))
        Dim app As HNetCfg.FwAuthorizedApplication = Firewall().AuthorizedApplications.Single()
        Assert.Equal(_bin & "\melbedor.exe True", app.ProcessImageFileName & " " & app.Enabled)
    End Sub

    <Fact>
    Public Sub DisabledPortAndProgram_AreEnabled()
        Dim fw = Firewall()
        ' Entries added without Enabled are disabled, and the program's path is upper-cased. The
        ' program still recognises both, so the panels offer "Aktivieren" instead of new entries.
        fw.GloballyOpenPorts.Add(New HNetCfg.FwOpenPort With {.Name = "SQL", .Port = 1433, .Protocol = 6})
        fw.AuthorizedApplications.Add(New HNetCfg.FwAuthorizedApplication With {.Name = "melbedor", .ProcessImageFileName = _bin.ToUpper & "\MELBEDOR.EXE"})
        Dim form As frmMain = StartProgram()

        Assert.Equal({"Aktivieren", "Aktivieren"}, Panels(form).Select(Function(p) p.Split(":"c)(0)))
        ClickFirstPanel(form)
        ClickFirstPanel(form)
        AssertAllOk(form)

        fw = Firewall()
        Assert.True(fw.GloballyOpenPorts.Concat(fw.AuthorizedApplications).All(Function(e) e.Enabled))
        ' There are still two entries, so activating changed the existing ones instead of adding
        ' more.
        Assert.Equal(2, fw.GloballyOpenPorts.Count + fw.AuthorizedApplications.Count)
    End Sub

    <Fact>
    Public Sub ScannerProduct_ShowsScannerPanels_ProposalCreatesAll()
        ' With scanner product 2, two more panels name the scanner service and scanner
        ' executables.
        Session.SetGlobalProperty("scanner.productid", "2")
        Dim form As frmMain = StartProgram()
        Dim shown = Panels(form)

        Assert.Equal(4, shown.Length)
        Assert.Contains("\melbedorscannerservice.exe'", shown(2))
        Assert.Contains("\melbedorscanner.exe'", shown(3))
        ' cmdStartConfig applies all four proposals at once, giving one port and three program
        ' entries.
        Click(form, Function() form.cmdStartConfig)
        AssertAllOk(form)

        Assert.Equal(1, Firewall().GloballyOpenPorts.Count)
        Assert.Equal(3, Firewall().AuthorizedApplications.Count)
    End Sub

    <Theory>
    <InlineData("\SQLEXPRESS", 2)>
    <InlineData("dbhost", 1)>
    Public Sub PortPanel_OnlyForDatabaseOnThisMachine(ByVal strServer As String, ByVal intPanels As Integer)
        ' "\SQLEXPRESS" becomes a named instance on this machine, whose port 50000 is read from
        ' its own registry key; "dbhost" is another machine, so only the program panel is shown.
        If strServer.StartsWith("\") Then strServer = Environment.MachineName & strServer
        DataService.ConnectionSettings.Server = strServer
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\SQLEXPRESS\MSSQLServer\SuperSocketNetLib\Tcp").SetValue("TcpPort", "50000")
        Dim form As frmMain = StartProgram()
        Dim shown = Panels(form)

        Assert.Equal(intPanels, shown.Length)
        Assert.Equal(intPanels = 2, shown(0).Contains("'tcp 50000'"))
    End Sub

    <Fact>
    Public Sub FirewallOff_ShowsItsMessageOverThePanels()
        File.WriteAllText(Environment.GetEnvironmentVariable("HNETCFG_STATE"), "<FwProfile><FirewallEnabled>false</FirewallEnabled></FwProfile>")
        Dim form As frmMain = StartProgram()

        ' GetChildAtPoint returns the topmost child at a point, so the label found 8 pixels inside
        ' its own bounds must lie over the panels.
        Assert.Same(form.lblInfoNoFWEnabled, OnUi(form, Function() form.GetChildAtPoint(form.lblInfoNoFWEnabled.Location + New Drawing.Size(8, 8))))
    End Sub

    <Fact>
    Public Sub OlderWindows_StopsWithMessage()
        ' With this BuildLab the program shows a message box titled "Firewall konfigurieren"
        ' instead of frmMain.
        SetBuildLab("2600.xpclient.010817-1148")
        Dim box As Form = StartProgram()

        Assert.Equal("Firewall konfigurieren", OnUi(box, Function() box.Text))
        ' Closing the box must end mdlMain.Main, and the assertion fails with its message if the
        ' thread still runs after 30 seconds.
        box.Invoke(New MethodInvoker(AddressOf box.Close))
        Assert.True(_program.Join(30000), "the program goes on")
    End Sub

End Class
