' Splits SQL Server names of the form "host\instance" into host and instance name. Those parts
' decide whether a server is local and which registry key holds its TCP port. Client aliases that
' point to a host and port can be written into the ConnectTo key of HKEY_LOCAL_MACHINE, exported
' as a .reg file for later import, or read back as their comma-separated parts.
Option Strict On
Imports System.IO
Imports Microsoft.Win32

Namespace Databaseconfiguration
Public Class SqlConfig


#Region "Services"
#Region "Properties"
#End Region

#Region "Methods"

    ''' <summary>
    ''' Splits at every backslash, so "SRV01\INST" gives {"SRV01", "INST"} and a plain "SRV01" gives
    ''' a one-element array; the two methods below rely on this count.
    ''' </summary>
    Public Function GetSplitServerInstance(ByVal strServer As String) As String()
        Return strServer.Split("\".ToCharArray)
    End Function
    Public Function GetInstanceName(ByVal strServer As String) As String

        Dim str() As String = GetSplitServerInstance(strServer)
        ' Only the second part is returned, so "SRV01\INST" yields "INST". Without a backslash the
        ' result is an empty string, which GetServerTCPPort treats as the default instance.
        If str.Length > 1 Then
            Return str(1)
        Else
            Return ""
        End If

    End Function
    Public Function GetInstanceServer(ByVal strServer As String) As String

        Dim str() As String = GetSplitServerInstance(strServer)
        If str.Length > 1 Then
            Return str(0)
        Else
            Return strServer
        End If

    End Function

    ''' <summary>
    ''' Überprüft, ob die Datenbank des angegebenen Servers auf dem Rechner liegt, auf dem das Programm ausgeführt wird (durch Überprüfung des Servernamens auf Übereinstimmung)
    ''' </summary>
    Public Function IsLocalSQLServerConnection(ByVal strServer As String) As Boolean
      ' Only the host part is compared, ignoring case, so "srv01\INST" on machine SRV01 counts as
      ' local, while an IP address for the same machine does not match.
      Return (GetInstanceServer(strServer).ToLower = Environment.MachineName.ToLower)
    End Function

    ''' <summary>
    ''' Liest den verwendeten TCP-Port für den SQL-Server aus der Registry
    ''' </summary>
    ''' <param name="strServer">Zu überprüfender SQL-Servername (Instanz)</param>
    Public Function GetServerTCPPort(ByVal strServer As String) As String
        Dim oReg As RegistryKey
        Dim oSqlConfig As New SqlConfig
        Dim strInstanceName As String = oSqlConfig.GetInstanceName(strServer)

        'Bei benanntem Server
        If strInstanceName <> "" Then
            ' A named instance keeps its TCP settings under its own key; an empty instance name
            ' uses the default instance's key instead.
            oReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\" & strInstanceName & "\MSSQLServer\SuperSocketNetLib\Tcp")
        Else
            oReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\MSSQLServer\MSSQLServer\SuperSocketNetLib\Tcp")
        End If

        ' A missing key gives an empty string instead of an exception, so callers must treat "" as
        ' an unknown port.
        If oReg Is Nothing Then
            Return ""
        Else
            'Port auslesen
            Using oReg
                Return oReg.GetValue("TcpPort").ToString
            End Using
        End If
    End Function

    ''' <summary>
    ''' Instanziiert die Verbindung zwischen Appserver und Datenbank
    ''' </summary>
    Public Sub CreateServerTCPAlias(ByVal strAlias As String, ByVal strServer As String, ByVal strPort As String)
        Dim oReg As RegistryKey
        oReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\MSSQLServer\Client\ConnectTo", True)
        If oReg Is Nothing Then
            MessageBox.Show("Der Microsoft SQL Server Registrierungseintrag konnte nicht gefunden werden.", "")
        Else
            ' The value is stored as "DBMSSOCN,host,port", replacing any existing alias of the
            ' same name.
            oReg.SetValue(strAlias, "DBMSSOCN," & strServer & "," & strPort)
        End If
    End Sub

    Public Sub CreateServerAliasTCPReg(ByVal strAlias As String, ByVal strServer As String, ByVal strPort As String, ByVal oRegPath As DirectoryInfo)
        ' Backslashes in the alias become underscores in the file name, so "SRV01\INST" gives
        ' "SRV01_INST.reg". An older file of that name is deleted first.
        Dim fi As New FileInfo(oRegPath.ToString & "\" & strAlias.Replace("\", "_") & ".reg")
        If fi.Exists Then fi.Delete()

        Dim sw As New StreamWriter(fi.ToString)
        sw.WriteLine("Windows Registry Editor Version 5.00")
        sw.WriteLine()
        sw.WriteLine("[HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\MSSQLServer\Client\ConnectTo]")
        ' Backslashes in the value name are doubled as .reg syntax requires, giving for example
        ' "SRV01\\INST"="DBMSSOCN,SRV01,1433".
        sw.WriteLine("""" & Replace(strAlias, "\", "\\") & """=""DBMSSOCN," & strServer & "," & strPort & """")
        sw.Close()
    End Sub

    Public Function GetConnectionAliasString(ByVal strInstance As String) As String()
        Dim astr() As String = Nothing
        Dim oReg As RegistryKey
        oReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\MSSQLServer\Client\ConnectTo", True)
        ' There are three outcomes. The result is Nothing when the ConnectTo key is missing, after
        ' the message is shown, and an empty array when the alias is not set. Otherwise it is the
        ' comma-split entry, for example {"DBMSSOCN", "SRV01", "1433"}.
        If oReg Is Nothing Then
            MessageBox.Show("Der Microsoft SQL Server Registrierungseintrag konnte nicht gefunden werden.", "")
        Else
            If oReg.GetValue(strInstance) Is Nothing Then
                ReDim astr(-1)
            Else
                astr = oReg.GetValue(strInstance).ToString.Split(",".ToCharArray)
            End If
        End If

        Return astr
    End Function

#End Region

#Region "Events"
#End Region
#End Region


End Class
End Namespace
