' Loads the database connection on a separate thread and keeps it in module-wide fields. Run finds
' the install folder in the registry and reads ConnectionSettings.xml there. It decrypts the
' password, fills the connection fields and the DataService settings, then builds the connection
' string and reads session settings; each step needs the fields the previous one filled. The
' module also builds SQL literals and appends debug lines to a log in the temp folder.
Imports System.Windows.Forms
Imports System.Threading
Imports System.Xml
Imports System.IO
Imports Microsoft.Win32

Public Module mdlMain
    Private strInstallPath As String
    Public strServer As String
    Public strDatabase As String
    Public strPassword As String
    Public strUser As String
    Public strConnection As String
    ''' <summary>
    ''' Starts as False, so WriteLog writes nothing until it is set to True.
    ''' </summary>
    Public blnAdvanceDebug As Boolean

    Public Sub Main()

        ' Main returns at once; the new thread is a foreground thread, so the process stays alive
        ' until Run ends.
        Dim thread As Thread = New Thread(AddressOf Run)
        thread.Start()

    End Sub

    Private Sub Run()
        WriteLog("Run1")
        strInstallPath = GetInstallPath()
        WriteLog("Run2")
        ' The file name is appended with no separator, so the registry value must end with one; if
        ' GetInstallPath returned Nothing, the check is made against a bare relative file name.
        If Not System.IO.File.Exists(strInstallPath & "ConnectionSettings.xml") Then
            System.Windows.Forms.MessageBox.Show("Die Datenbankeinstellungsdatei '%1ConnectionSettings.xml' kann nicht gefunden werden.".Replace("%1", strInstallPath))
            Exit Sub
        End If
        FillConnectionsettings(strInstallPath)
        WriteLog("Run3")
        strConnection = GetDbConnection()
        WriteLog("Run4")
        rentelin.melbedor.Settings.Session.ReadSettings()
        WriteLog("Run5")
    End Sub

    Public Function GetInstallPath() As String
        ' ist melbedor 3.5 installiert ?
        Dim strInstallPath As String = GetInstallPathReg("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\71180C6F9A8ED104FBF1F7996D4BD895\InstallProperties")
        ' A value of 10 characters or fewer, including the empty string for a missing key or
        ' value, counts as not found and the second registry location is tried.
        If strInstallPath.Length > 10 Then
            Return strInstallPath
        Else
            ' ist melbedor 3.5 Version 3.5.0.83 oder höher deinstalliert
            strInstallPath = GetInstallPathReg("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{F3AF139B-7845-407C-9404-0D75D37E92EB}")
            If strInstallPath.Length > 10 Then
                Return strInstallPath
            Else
                Return Nothing
            End If
        End If
    End Function

    Private Function GetInstallPathReg(ByVal strRegPath As String) As String
        Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(strRegPath)
        If regKey Is Nothing Then
            Return ""
        Else
            Dim objValue As Object = regKey.GetValue("InstallLocation", "")
            regKey.Close()
            Return objValue.ToString
        End If
    End Function

    Private Function GetDbConnection() As String
        Return GetConnectionOldSession(strDatabase, strServer, strUser, strPassword)
    End Function

    Private Function GetConnectionOldSession(ByVal strDbName As String, ByVal strServer As String, ByVal strUser As String, ByVal strPsw As String) As String
        ' Without a database name the string targets master; pooling is switched off in both
        ' forms.
        If strDbName = "" Then
            Return "user id=" & strUser & ";password=" & strPsw & ";initial catalog=" & "master" & ";data source=" & strServer & ";Pooling=false"
        Else
            Return "user id=" & strUser & ";password=" & strPsw & ";initial catalog=" & strDbName & ";data source=" & strServer & ";Pooling=false"
        End If
    End Function


    Private Sub FillConnectionsettings(ByVal strSettingspath As String)
        Dim document As New XmlDocument
        document.Load(strSettingspath & "ConnectionSettings.xml")
        ' Each level must exist: a missing element makes SelectSingleNode return Nothing, and the
        ' next call then throws NullReferenceException.
        Dim node As XmlNode = document.SelectSingleNode("configuration").SelectSingleNode("Data.ConnectionSettings").SelectSingleNode("XmlSerializerSection").SelectSingleNode("ConnectionSettings")
        strServer = node.SelectSingleNode("Server").InnerText
        strDatabase = node.SelectSingleNode("Database").InnerText
        strUser = node.SelectSingleNode("User").InnerText

        Dim crypt As New rentelin.Framework.Encryption.RijndaelCrypto( _
            "<RIJNDAEL-KEY>", _
            "<RIJNDAEL-IV>")
        strPassword = crypt.Decrypt(node.SelectSingleNode("EncryptedPassword").InnerText)

        rentelin.Framework.Data.DataService.ConnectionSettings = New rentelin.Framework.Data.ConnectionSettings(strServer, strDatabase, strUser, strPassword, 0)

    End Sub ' FillConnectionsettings

    Public Function GetSqlDate(ByRef datDatum As Date) As String

        Dim strDatumRechn As New System.Text.StringBuilder

        ' An unset Date equals the time-only string after conversion, because both are midnight of
        ' the first day; that case becomes the SQL date '01/01/1900'.
        If datDatum = "00:00:00" Then
            GetSqlDate = "'01/01/1900'"
            Exit Function
        End If
        ' Writes month/day/year without zero padding, so month 3 and day 7 give '3/7/ followed by
        ' the four-digit year and a closing quote.
        strDatumRechn.Append("'")
        strDatumRechn.Append(datDatum.Month)
        strDatumRechn.Append("/")
        strDatumRechn.Append(datDatum.Day)
        strDatumRechn.Append("/")
        strDatumRechn.Append(datDatum.Year)
        strDatumRechn.Append("'")

        GetSqlDate = strDatumRechn.ToString

    End Function

    'wandelt in 'blabla%' um
    Public Function GetSqlTextForSearch(ByVal strSearchText As String) As String
        ' For example, ab*c becomes 'ab%c%' and it's becomes 'it''s%': asterisks turn into SQL
        ' wildcards and single quotes are doubled.
        Return "'" & Replace(Replace(strSearchText, "*", "%"), "'", "''") & "%'"
    End Function


    Public Sub WriteLog(ByVal strLine As String)
        If Not blnAdvanceDebug Then
            Exit Sub
        End If
        If Not Directory.Exists(System.IO.Path.GetTempPath & "\melbedor3Debug") Then
            Directory.CreateDirectory(System.IO.Path.GetTempPath & "\melbedor3Debug")
        End If

        ' The file is opened in append mode and closed on every call, so lines from separate runs
        ' accumulate.
        Dim tw As StreamWriter = New StreamWriter(System.IO.Path.GetTempPath & "\melbedor3Debug\melbedorOfficeBar.log", True)
        tw.WriteLine(Now.ToString & vbTab & strLine)
        tw.Close()
    End Sub

    ' The different types of view 
    '**** Wird in rentelin.melbedor.ObjectModel.WindowStyleEnum zusammengefaßt ****
    Public Enum enmSelectWindowStyle
        enmSelectModal = 0
        enmHisDat = 1
        enmView = 2
    End Enum

    ' Types for different possible access rights
    ' "Restricts user actions with views."
    <Flags()> _
    Public Enum enmUserRight
        ''' <summary>
        ''' Each right is a single bit from &amp;H2 upward, so rights combine with Or and are tested
        ''' with And; enmAll is &amp;H1E.
        ''' </summary>
        enmAdd = &H2
        enmEdit = &H4
        enmDel = &H8
        enmShow = &H10
        enmAll = enmAdd Or enmEdit Or enmDel Or enmShow
    End Enum

End Module '  mdlMain
