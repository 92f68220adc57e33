' Configures Windows Firewall exceptions for the application through late-bound HNetCfg COM
' objects, so every call on an Object variable depends on Option Strict being off. Main first
' rejects Windows versions below the required build. It then stores the binary install path in
' oBinPath, loads the registry settings, records whether the firewall is on and runs the main
' form. Start opens the current firewall profile, adds a global TCP port for a local SQL Server
' and authorizes the program executables under oBinPath. The Fill helpers look up an existing
' exception and classify it through fwToDoAction as missing, enabled or disabled.
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.io
Imports System


Module mdlMain

    ''' <summary>
    ''' Install directory of the binaries, set by Main; Start appends executable names to its
    ''' FullName, so Main must run before Start.
    ''' </summary>
    Public oBinPath As IO.FileInfo
    ''' <summary>
    ''' Snapshot of the current profile's FirewallEnabled, taken once at startup; nothing in this
    ''' module refreshes it later.
    ''' </summary>
    Public blnFirewallInstalled As Boolean

    Enum fwExceptionType
        Service
        GlobalOpenPort
        Application
    End Enum

    ''' <summary>
    ''' Ready means the exception exists and is enabled, Create means no matching exception was
    ''' found, and Enable means one exists but is disabled.
    ''' </summary>
    Enum fwToDoAction
        [Ready]
        Create
        Enable
    End Enum

    '
    ' Constants for this demo
    ' 
    '
    ' Scope
    '
    Private Const NET_FW_SCOPE_ALL As Integer = 0
    ''' <summary>
    ''' The integer values are written straight into the Scope property of the firewall COM objects;
    ''' the paired _NAME strings are label text.
    ''' </summary>
    Private Const NET_FW_SCOPE_ALL_NAME As String = "All subnets"
    Private Const NET_FW_SCOPE_LOCAL_SUBNET As Integer = 1
    Private Const NET_FW_SCOPE_LOCAL_SUBNET_NAME As String = "Local subnet only"
    Private Const NET_FW_SCOPE_CUSTOM As Integer = 2
    Private Const NET_FW_SCOPE_CUSTOM_NAME As String = "Custom Scope (see RemoteAddresses)"
    ' 
    ' Profiles
    ' 
    Private Const NET_FW_PROFILE_DOMAIN As Integer = 0
    Private Const NET_FW_PROFILE_DOMAIN_NAME As String = "Domain"
    Private Const NET_FW_PROFILE_STANDARD As Integer = 1
    Private Const NET_FW_PROFILE_STANDARD_NAME As String = "Standard"
    ' 
    ' IP Version
    ' 
    Private Const NET_FW_IP_VERSION_V4 As Integer = 0
    Private Const NET_FW_IP_VERSION_V4_NAME As String = "IPv4"
    Private Const NET_FW_IP_VERSION_V6 As Integer = 1
    Private Const NET_FW_IP_VERSION_V6_NAME As String = "IPv6"
    Private Const NET_FW_IP_VERSION_ANY As Integer = 2
    Private Const NET_FW_IP_VERSION_ANY_NAME As String = "ANY"
    ' 
    ' Protocols
    ' 
    Private Const NET_FW_IP_PROTOCOL_TCP As Integer = 6
    ''' <summary>
    ''' 6 and 17 are the standard IP protocol numbers of TCP and UDP, the values the firewall's
    ''' Protocol property takes.
    ''' </summary>
    Private Const NET_FW_IP_PROTOCOL_TCP_NAME As String = "TCP"
    Private Const NET_FW_IP_PROTOCOL_UDP As Integer = 17
    Private Const NET_FW_IP_PROTOCOL_UDP_NAME As String = "UDP"


    Sub Main()
        Dim frmMain As frmMain

        ' The version check runs before any settings or COM access, so an unsupported system exits
        ' after only the message box.
        If Not IsWinGreaterXP1() Then
            Dim strCaption = "Firewall konfigurieren"
            MessageBox.Show("Die Windows Firewall kann erst ab Windows XP Servicepack 2 konfiguriert werden", strCaption)
            Exit Sub
        End If

        'Auffinden der Installationspfades
        Dim PrgPath As Settings.ejPath
        PrgPath = Settings.ejPath.BinaryPath
        ' Wrapping the path in FileInfo gives Start the FullName it uses to build executable
        ' paths.
        oBinPath = New FileInfo(Settings.Session.GetInstallPath(PrgPath))

        'Einlesen der Konfigurationsdaten aus der Registry
        Settings.Session.ReadSettings()

        ' Set before the form is created, so blnFirewallInstalled already holds a value when
        ' frmMain is constructed.
        blnFirewallInstalled = IsFWEnabled()
        frmMain = New frmMain
        Application.Run(frmMain)

    End Sub

    ''' <summary>
    ''' Returns False at once for any version below 5.1, for example 5.0 or 4.x. Otherwise the build
    ''' number parsed from the BuildLab registry value must be at least 40522.
    ''' </summary>
    Function IsWinGreaterXP1() As Boolean
        '---------------------------
        ' Auswertung der Windowsversion
        '---------------------------
        If System.Environment.OSVersion.Version.Major < 5 Or _
           (System.Environment.OSVersion.Version.Major = 5 And System.Environment.OSVersion.Version.Minor < 1) Then
            IsWinGreaterXP1 = False
            Exit Function
        End If

        Dim ReVersion As RegistryKey
        Dim strVersion As String
        Dim arrVersion() As String

        ' The key and its BuildLab value must exist; a missing key or value leaves Nothing, and
        ' the next line then throws.
        ReVersion = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows NT\CurrentVersion", False)
        strVersion = ReVersion.GetValue("BuildLab").ToString
        ReVersion.Close()
        ' BuildLab needs at least three dot-separated parts, the third starting with digits before
        ' a hyphen. For example, 1234.abc.050301-1200 gives the part 050301-1200, which yields
        ' 50301 and passes the 40522 threshold.
        arrVersion = strVersion.Split(".".ToCharArray)
        If CInt(arrVersion(2).Split("-".ToCharArray)(0)) < 40522 Then
            IsWinGreaterXP1 = False
        Else
            IsWinGreaterXP1 = True
        End If
        '---------------------------

    End Function

    Sub InitfgdFwInfo()

    End Sub

    Sub InsertfgdFwInfo(ByVal fwExceptionType As fwExceptionType, _
        ByVal fwToDoAction As fwToDoAction, _
        ByVal strName As String, ByVal strParameter As String)

    End Sub

    Friend Function IsFWEnabled() As Boolean
        Dim fwMgr As Object
        Dim currentProfile As Object
        ' Only the profile active at call time is inspected, not every profile.
        fwMgr = CreateObject("HNetCfg.FwMgr")

        currentProfile = fwMgr.LocalPolicy.CurrentProfile

        Return currentProfile.FirewallEnabled
    End Function

    ''' <summary>
    ''' Changes the firewall as it runs: the SQL port and any missing applications are added to the
    ''' current profile, while entries that already exist are only classified.
    ''' </summary>
    Sub Start()
        Dim ofwApps As Object
        Dim ofwservice As Object
        Dim ofwOpenPort As Object
        Dim fwMgr As Object
        Dim currentProfile As Object
        fwMgr = CreateObject("HNetCfg.FwMgr")
        currentProfile = fwMgr.LocalPolicy.CurrentProfile

        If currentProfile.ExceptionsNotAllowed Then
        End If

        'daten einlesen
        Settings.Session.ReadSettings()

        ' A port is added only when the configured server is on this machine; a remote server gets
        ' no local port entry.
        Dim oSQLConfig As New Databaseconfiguration.SqlConfig
        'if Datenbank auf dem gleichen Rechner liegt
        If oSQLConfig.IsLocalSQLServerConnection(rentelin.Framework.Data.DataService.ConnectionSettings.Server) Then
            ' AddGlobalPort needs a protocol prefix, so the port is passed as "tcp " plus the
            ' number, e.g. "tcp 1433". FillGlobalOpenPorts then looks up the entry by the same
            ' name after it has been added.
            AddGlobalPort("melbedor SQL Server", "tcp " & oSQLConfig.GetServerTCPPort(rentelin.Framework.Data.DataService.ConnectionSettings.Server), currentProfile)
            FillGlobalOpenPorts("melbedor SQL Server", oSQLConfig.GetServerTCPPort(rentelin.Framework.Data.DataService.ConnectionSettings.Server), currentProfile)
        End If

        'Programme
        FillAutorization("melbedor Anwendung", oBinPath.FullName & "\" & "melbedor.exe", currentProfile.AuthorizedApplications)
        'if scannerapplication installiert
        If rentelin.melbedor.Settings.Session.PrgSet.typServerScanSettings.intProductId > 0 Then
            ' Both scanner executables are authorized only when the scanner product ID is greater
            ' than zero.
            FillAutorization("melbedor Scannerservice", oBinPath.FullName & "\" & "melbedorscannerservice.exe", currentProfile.AuthorizedApplications)
            FillAutorization("melbedor Scannerintegratoin", oBinPath.FullName & "\" & "melbedorscanner.exe", currentProfile.AuthorizedApplications)
        End If

        ' Vorhandene Services prüfen ob schon vorhanden Einfügen in die grid
        For Each ofwservice In currentProfile.Services
            Select Case ofwservice.IpVersion
                Case NET_FW_IP_VERSION_V4
                Case NET_FW_IP_VERSION_V6
                Case NET_FW_IP_VERSION_ANY
            End Select

            Select Case ofwservice.Scope
                Case NET_FW_SCOPE_ALL
                Case NET_FW_SCOPE_LOCAL_SUBNET
                Case NET_FW_SCOPE_CUSTOM
            End Select

            'Port holen
            For Each ofwOpenPort In ofwservice.GloballyOpenPorts
                Select Case ofwOpenPort.Protocol
                    Case NET_FW_IP_PROTOCOL_TCP
                    Case NET_FW_IP_PROTOCOL_UDP
                End Select
                Select Case ofwOpenPort.IpVersion
                    Case NET_FW_IP_VERSION_V4
                    Case NET_FW_IP_VERSION_V6
                    Case NET_FW_IP_VERSION_ANY
                End Select
                Select Case ofwOpenPort.Scope
                    Case NET_FW_SCOPE_ALL
                    Case NET_FW_SCOPE_LOCAL_SUBNET
                    Case NET_FW_SCOPE_CUSTOM
                End Select
            Next
        Next

        For Each ofwApps In currentProfile.AuthorizedApplications
            Select Case ofwApps.IpVersion
                Case NET_FW_IP_VERSION_V4
                Case NET_FW_IP_VERSION_V6
                Case NET_FW_IP_VERSION_ANY
            End Select
            Select Case ofwApps.Scope
                Case NET_FW_SCOPE_ALL
                Case NET_FW_SCOPE_LOCAL_SUBNET
                Case NET_FW_SCOPE_CUSTOM
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Compares names in lowercase and returns the first match. If nothing matches, the loop ends
    ''' without Return and the function yields Nothing.
    ''' </summary>
    Function GetServiceByName(ByVal strName As String, ByVal strPorts As String, ByVal oServices As Object) As Object
        'Sucht ein Service durch vergleich des namens und des ports
        'Nichts gefunden --> nothing
        Dim oservice As Object
        For Each oservice In oServices
            If oservice.Name.tolower = strName.ToLower Then

                Return oservice
            End If
        Next
    End Function

    Sub FillGlobalOpenPorts(ByVal strName As String, ByVal strPort As String, ByVal ofwProfile As Object)
        'anzeigen des grid

        'daten aus der Firewall holen
        Dim oOpenPort As Object
        ' The name alone decides the case; strPort is only passed on to InsertfgdFwInfo and is
        ' never compared.
        oOpenPort = GetGlobalPortByName(strName, ofwProfile)

        If oOpenPort Is Nothing Then
            'neuer Eintrag zum Anlegen
            InsertfgdFwInfo(fwExceptionType.GlobalOpenPort, fwToDoAction.Create, strName, strPort)
        Else
            If oOpenPort.Enabled Then
                'vorhanden und f+r Konfiguration vorgesehen
                InsertfgdFwInfo(fwExceptionType.GlobalOpenPort, fwToDoAction.Ready, strName, strPort)
            Else
                'vorhanden aber deaktiviert
                InsertfgdFwInfo(fwExceptionType.GlobalOpenPort, fwToDoAction.Enable, strName, strPort)
            End If
        End If
    End Sub

    ''' <summary>
    ''' strPort must carry a four-character prefix such as "tcp ": Substring(4) of "tcp 1433" gives
    ''' "1433" for comparison. A string shorter than four characters throws
    ''' ArgumentOutOfRangeException, and no match returns Nothing.
    ''' </summary>
    Function GetGlobalPortByPort(ByVal strPort As String, ByVal ofwProfile As Object) As Object

        Dim ofwGlobPort As Object
        For Each ofwGlobPort In ofwProfile.GloballyOpenPorts
            If ofwGlobPort.Port = strPort.Substring(4) Then
                Return ofwGlobPort
            End If
        Next
    End Function

    Function GetGlobalPortByName(ByVal strName As String, ByVal ofwProfile As Object) As Object

        Dim ofwGlobPort As Object
        For Each ofwGlobPort In ofwProfile.GloballyOpenPorts
            ' Uses = without ToLower, so case handling follows the project's Option Compare
            ' setting, unlike the lowercase lookups of services and applications.
            If ofwGlobPort.Name = strName Then
                Return ofwGlobPort
            End If
        Next
    End Function

    Sub FillAutorization(ByVal strName As String, ByVal strFilename As String, ByVal oAutApps As Object)
        'anzeigen des Grid

        'daten aus der Firewall holen
        Dim oAut As Object
        ' The match is by full executable path, not by display name.
        oAut = GetAutorizationByFileName(strFilename, oAutApps)

        ' Unlike FillGlobalOpenPorts, a missing application is authorized at once instead of being
        ' recorded as Create.
        If oAut Is Nothing Then
            'neuer Eintrag zum Anlegen
            AutorizeApp(strName, strFilename, oAutApps)
        Else
            If oAut.Enabled Then
                'vorhanden und f+r Konfiguration vorgesehen
                InsertfgdFwInfo(fwExceptionType.Application, fwToDoAction.Ready, strName, strFilename)
            Else
                'vorhanden aber deaktiviert
                InsertfgdFwInfo(fwExceptionType.Application, fwToDoAction.Enable, strName, strFilename)
            End If
        End If
    End Sub

    Function GetAutorizationByFileName(ByVal strFile As String, ByVal oAutApps As Object) As Object
        Dim oAuth As Object

        For Each oAuth In oAutApps
            ' Both sides are lowercased, so C:\Prog\App.exe matches c:\prog\app.exe; no other path
            ' normalization is done.
            If oAuth.ProcessImageFileName.toLower = strFile.ToLower Then
                Return oAuth
            End If
        Next
    End Function

    Function GetGlobalPortInService(ByVal oService As Object, ByVal strPort As String) As Object

    End Function

    ''' <summary>
    ''' strPort must be "udp " or "tcp " followed by the port, e.g. "tcp 1433". The first three
    ''' characters, lowercased, select protocol 17 or 6, and the text from index 4 becomes the port.
    ''' The entry is enabled for any IP version and all subnets before being added to the profile's
    ''' global ports.
    ''' </summary>
    Sub AddGlobalPort(ByVal strPortname As String, ByVal strPort As String, ByVal ofwProfile As Object)
        Dim fwOpenPort As Object
        fwOpenPort = CreateObject("HNetCfg.FwOpenPort")

        Select Case strPort.Substring(0, 3).ToLower
            Case "udp"
                fwOpenPort.Protocol = NET_FW_IP_PROTOCOL_UDP
            Case "tcp"
                fwOpenPort.Protocol = NET_FW_IP_PROTOCOL_TCP
        End Select

        fwOpenPort.Name = strPortname
        fwOpenPort.port = strPort.Substring(4)
        fwOpenPort.IpVersion = NET_FW_IP_VERSION_ANY
        fwOpenPort.Scope = NET_FW_SCOPE_ALL
        fwOpenPort.Enabled = True

        ofwProfile.GloballyOpenPorts.add(fwOpenPort)

    End Sub

    Sub AutorizeApp(ByVal strName As String, ByVal strFile As String, ByVal oAutApps As Object)
        Dim fwApp As Object

        ' The new entry is enabled with the given display name and full path, then added to the
        ' collection passed in, which Start supplies as the current profile's
        ' AuthorizedApplications.
        fwApp = CreateObject("HNetCfg.FwAuthorizedApplication")

        fwApp.Enabled = True
        fwApp.Name = strName
        fwApp.ProcessImageFileName = strFile

        oAutApps.Add(fwApp)
    End Sub

End Module
