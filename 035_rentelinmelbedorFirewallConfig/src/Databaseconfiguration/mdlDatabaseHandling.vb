Imports Microsoft.Win32

Namespace Databaseconfiguration
Module mdlDatabaseHandling
    ''' <summary>
    ''' Überprüft, ob die Datenbank des angegebenen Servers auf dem Rechner liegt, auf dem das Programm ausgeführt wird (durch Überprüfung des Servernamens auf Übereinstimmung)
    ''' </summary>
    Friend Function IsConnectedDbLocalServer(ByVal strServer As String) As Boolean
        Dim oSqlConfig As New SqlConfig()
        Dim strReturn As String = oSqlConfig.GetInstanceServer(strServer)
        ' Comparison ignores case, so "SRV01\SQLEXPRESS" matches machine "srv01", but "." or
        ' "localhost" do not.
        Return strReturn.ToLower = Environment.MachineName.ToLower
    End Function

End Module
End Namespace
