Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Web.HttpContext
Imports System.Web.HttpUtility
Imports System.Xml
Imports System.IO
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml

Namespace WebpartCompactFramework
''' <summary>
''' Shared helpers for the portal pages, most of them reading the current HttpContext. Login state
''' comes from an object stored in Session under "MemberSessionManager", accessed late-bound. The
''' current project number lives in Session "projectNR". Project XML files sit in App_Data/Projects
''' and are found by the project number before the first comma of the file name. Attachments sit in
''' a subfolder named after that number. GetDownloadFile ties these together: it reads the session
''' project, loads the project file, checks the attachment ACL for the user's IdAddress, checks path
''' containment, then streams the bytes.
''' </summary>
Module GlobalFunctions

#Region "Logic"
    ''' <summary>
    ''' Check if User is Logged into LPF
    ''' </summary>
    ''' <returns>TRUE = User is Logged In </returns>
    ''' <remarks></remarks>
    Public Function IsUserLoggedIn() As Boolean
        ' The session value is typed Object, so IsLoggedIn resolves at run time. If it is a
        ' MemberSessionManager, reading IsLoggedIn also refreshes its LastActionStamp.
        Dim obj As Object = System.Web.HttpContext.Current.Session("MemberSessionManager")
        If (Not obj Is Nothing) Then
            Return obj.IsLoggedIn
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Das LogIn des aktuell in die Session Eingeloggteten Users
    ''' </summary>
    ''' <returns>Loginname als String </returns>
    ''' <remarks></remarks>
    Public Function GetUserLoggedInName() As String
        Dim obj As Object = System.Web.HttpContext.Current.Session("MemberSessionManager")
        If (Not obj Is Nothing) Then
            Return obj.Username
        Else
            Return ""
        End If

    End Function


    ''' <summary>
    ''' Aktueller User Personalization File Path Folder
    ''' </summary>
    ''' <returns>Dateiname mit Pfad relativ zum root</returns>
    ''' <remarks></remarks>
    Public Function GetCurrentUserXmlFile() As String
        Dim obj As Object = System.Web.HttpContext.Current.Session("MemberSessionManager")
        If (Not obj Is Nothing) Then
            Return obj.UserFileName
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' UserPersonalizationFileName
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function GetUserPersonalizationFileName() As String
        Dim obj As Object = System.Web.HttpContext.Current.Session("MemberSessionManager")
        If (Not obj Is Nothing) Then
            ' When the name holds no "/", LastIndexOf returns -1 and Substring(0) keeps the whole
            ' string. UserFileName, built with backslashes from App_Data\Logins\, is such a case.
            Return obj.UserFileName.Substring(obj.UserFileName.LastIndexOf("/") + 1)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Gibt den aus dem aktuellen LPF User Personalisierungs File generierten Login Datenbank Object zurück 
    ''' </summary>
    ''' <returns>Ein WebXml.Logins.Login Object </returns>
    ''' <remarks></remarks>

    Public Function GetLoginXmlObject() As WebXml.Logins.Login
        Dim xmlDoc As XmlDocument = Nothing

        xmlDoc = New XmlDocument
        xmlDoc.XmlResolver = Nothing
        ' Without a session manager the path is Nothing and Load throws; nothing in this function
        ' catches that.
        xmlDoc.Load(GetCurrentUserXmlFile)

        Return rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml.Deserialization.GetDeserializedLoginObject(xmlDoc.OuterXml)

    End Function

    ''' <summary>
    ''' Gibt Settings.xml Einstellungen zurück  
    ''' </summary>
    ''' <returns>Settings Object</returns>
    ''' <remarks></remarks>
    Public Function GetLPFSettingsObject() As WebXml.Settings.Settings
        Dim fileDoc As System.Xml.XmlDocument = New XmlDocument
        fileDoc.XmlResolver = Nothing
        Dim PersonalisierungsordnerPfad As String = "App_Data/"
        ' Definieren des Ordners in dem nach dem Personalisierungsordner gesucht wird 
        fileDoc.Load(System.Web.HttpRuntime.AppDomainAppPath & PersonalisierungsordnerPfad & "Settings.xml")
        Return rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml.Deserialization.GetDeserializedSettingsObject(fileDoc.OuterXml)
    End Function

    ''' <summary>
    ''' Dwonloads a File
    ''' </summary>
    ''' <param name="Filename">Filename URLEncoded</param>
    ''' <returns>[true|false] False= no access rights or fule not found</returns>
    ''' <remarks></remarks>
    Public Function GetDownloadFile(ByVal Filename As String) As Boolean
        ' With no project in session the number is empty and this becomes "App_Data/Projects//".
        Dim PathFolder As String = "App_Data/Projects/" & GetProjectSession & "/"
        ' The name arrives URL-encoded, so "a%20b.pdf" becomes "a b.pdf". It is then compared as
        ' is with Attachment.Filename.
        Dim File As String = System.Web.HttpUtility.UrlDecode(Filename)
        Dim FileExists As Boolean = False
        Dim fileContent() As Byte
        Dim downloadStream As System.IO.FileStream


        ' With an empty session number, GetProjectFileObject returns Nothing, so the download is
        ' refused here.
        Dim prjObject As WebXml.Projects.Project = GetProjectFileObject(GetProjectSession)
        If prjObject Is Nothing Then
            Return False
        End If

        ' Exit For leaves only the inner ACL loop. A later attachment with the same file name and
        ' an ACL entry for the user therefore overwrites FileExists again.
        For Each att As WebXml.Projects.Attachment In prjObject.Attachments
            For Each acl As WebXml.ACL In att.ACLs
                If acl.IdAddress = GetCurrentUserIdAddress() And att.Filename = File Then
                    ' The View flag, not the mere presence of an entry, decides access: an entry
                    ' with View False keeps FileExists False.
                    FileExists = acl.View
                    Exit For
                End If
            Next
        Next

        If Not FileExists Then
            Return False
        End If

        ' Two containment checks run: the project folder must resolve inside App_Data/Projects,
        ' and the file inside the project folder. For project "100", File "../200/a.pdf"
        ' normalizes to Projects\200\a.pdf, which does not start with Projects\100\, so the
        ' download is refused.
        If Not IsPathInsideFolder(System.Web.HttpRuntime.AppDomainAppPath & "App_Data/Projects/", System.Web.HttpRuntime.AppDomainAppPath & PathFolder) _
            OrElse Not IsPathInsideFolder(System.Web.HttpRuntime.AppDomainAppPath & PathFolder, System.Web.HttpRuntime.AppDomainAppPath & PathFolder & File) Then
            Return False
        End If

        If Not System.IO.File.Exists(System.Web.HttpRuntime.AppDomainAppPath & PathFolder & File) Then
            Return False
        End If
        downloadStream = System.IO.File.Open(System.Web.HttpRuntime.AppDomainAppPath & PathFolder & File, IO.FileMode.Open)

        ' The buffer is sized to the whole file. Length is a Long, and CInt narrows it to Integer.
        ReDim fileContent(CInt(downloadStream.Length) - 1)
        downloadStream.Read(fileContent, 0, downloadStream.Length)
        downloadStream.Close()
        System.Web.HttpContext.Current.Response.AddHeader("Content-disposition", "attachment; filename=" & File)
        System.Web.HttpContext.Current.Response.ContentType = "application/octet-stream"
        System.Web.HttpContext.Current.Response.BinaryWrite(fileContent)
        ' Response.End ends the request by throwing ThreadAbortException, so a successful download
        ' never reaches a normal return.
        System.Web.HttpContext.Current.Response.End()

    End Function

    ''' <summary>
    ''' Checks if the specified project File Exists
    ''' </summary>
    ''' <param name="strFile">Filename of the File without extension and without Path </param>
    ''' <returns>[true| error string(for referer)]</returns>
    ''' <remarks></remarks>
    Public Function CheckProjectFileExist(ByVal strFile As String)
        ' No return type is declared, so the Boolean results come back as Object. strFile is
        ' appended unchanged, so File.Exists only succeeds if it carries the extension.
        Dim PathFolder As String = "App_Data/Projects/" & GetProjectSession & "/"
        Try
            If Not IsPathInsideFolder(System.Web.HttpRuntime.AppDomainAppPath & "App_Data/Projects/", System.Web.HttpRuntime.AppDomainAppPath & PathFolder) Then Return False
            If Not IsPathInsideFolder(System.Web.HttpRuntime.AppDomainAppPath & PathFolder, System.Web.HttpRuntime.AppDomainAppPath & PathFolder & strFile) Then Return False
            If Not System.IO.File.Exists(System.Web.HttpRuntime.AppDomainAppPath & PathFolder & strFile) Then Return False
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Function IsPathInsideFolder(ByVal BaseFolder As String, ByVal TargetPath As String) As Boolean
        Try
            ' Normalizes the base and forces exactly one trailing separator. A base of
            ' ...\Projects\100 therefore rejects a sibling such as ...\Projects\1000\a.pdf.
            Dim baseFull As String = System.IO.Path.GetFullPath(BaseFolder).TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
            Dim targetFull As String = System.IO.Path.GetFullPath(TargetPath)
            Return targetFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' GetFullPath throws on invalid or empty paths; such paths count as outside.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gibt einen Wert eines LPF WebProperty Settings zurück
    ''' </summary>
    ''' <param name="Name">WebProperty Name</param>
    ''' <param name="SettingsObject">WebXml.Settings.Settings Object</param>
    ''' <returns>Wert des Webproperty als String</returns>
    ''' <remarks></remarks>
    Public Function GetWebPropertyValueByName(ByVal Name As String, ByVal SettingsObject As WebXml.Settings.Settings) As String
        ' Returns "" when no property has the name, and the first match wins on duplicates. A
        ' Nothing Properties array or SettingsObject throws in the loop.
        Dim ReturnString As String = ""

        For Each WP As WebXml.Settings.WebProperty In SettingsObject.Properties
            If WP.Name = Name Then
                ReturnString = WP.Value
                Exit For
            End If
        Next
        Return ReturnString

    End Function
#End Region

#Region "Project-Login"
    ''' <summary>
    ''' Löschen der Projekt Session 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearProjectSession()
        System.Web.HttpContext.Current.Session.Remove("projectNR")


    End Sub

    ''' <summary>
    ''' Setzen der Projekt Session 
    ''' </summary>
    ''' <param name="ProjectNumber">Projektnummer</param>
    ''' <returns>[true|false] False = Keine Projektnummer angegeben </returns>
    ''' <remarks></remarks>
    Public Function SetProjectSession(ByVal ProjectNumber As String) As Boolean
        ' Or evaluates both sides. VB string comparison treats Nothing as equal to "", so the
        ' first test alone already catches both cases.
        If ProjectNumber = "" Or ProjectNumber = Nothing Then
            Return False
        End If
        System.Web.HttpContext.Current.Session("projectNR") = ProjectNumber
        Return True
    End Function

    ''' <summary>
    ''' Abrufen der Projekt Session 
    ''' </summary>
    ''' <returns>[string] Projektnummer </returns>
    ''' <remarks></remarks>
    Public Function GetProjectSession() As String
        ' A missing session entry gives Nothing, which string concatenation and comparison treat
        ' as "".
        Return CStr(System.Web.HttpContext.Current.Session("projectNR"))
    End Function

    ''' <summary>
    ''' Liefert das Projektfile einer Projektnummer  
    ''' </summary>
    ''' <param name="ProjectNumber">Projektnummer als String</param>
    ''' <returns>null wenn kein File für die Projktnummer existiert </returns>
    ''' <remarks></remarks>
    Public Function GetProjectFilenameByProjectNumber(ByVal ProjectNumber As String) As String
        ' Values that are not numeric once dashes are removed return Nothing. "100-4" is checked
        ' as "1004" and passes, while "100a" fails.
        If ProjectNumber = "" Or ProjectNumber Is Nothing Then Return Nothing
        If Not IsNumeric(ProjectNumber.Replace("-", "")) Then Return Nothing
        Dim PathFolder As String = "App_Data/Projects/"
        Dim PathProjects() As String
        Dim ProjectFile As String = ""
        ' The pattern "<number>*" also lists files such as "1004,IdProject=9.xml" for "100". The
        ' loop rejects them by comparing the text before the first comma, and returns "" if
        ' nothing matches.
        PathProjects = System.IO.Directory.GetFiles(System.Web.HttpRuntime.AppDomainAppPath & PathFolder, ProjectNumber & "*")

        For Each file As String In PathProjects
            If System.IO.Path.GetFileNameWithoutExtension(file).Split(","c)(0) = ProjectNumber Then
                ProjectFile = file
                Exit For
            End If
        Next
        Return ProjectFile
    End Function


    Public Function GetProjectFileUpdateDate() As DateTime
        Dim file As IO.FileInfo = Nothing
        Try
            ' A Nothing or "" file name makes FileInfo throw. The Catch then returns Nothing,
            ' which for DateTime is DateTime.MinValue.
            file = New IO.FileInfo(GetProjectFilenameByProjectNumber(GetProjectSession))
        Catch ex As Exception
            Return Nothing
        End Try

        Return file.LastWriteTime
    End Function

    Public Function GetOverviewFileUpdateDate() As DateTime
        Dim file As IO.FileInfo = Nothing
        Try
            ' Without a session manager the path is Nothing, and the result is DateTime.MinValue.
            file = New IO.FileInfo(GetCurrentUserXmlFile)
        Catch ex As Exception
            Return Nothing
        End Try

        Return file.LastWriteTime
    End Function


    ''' <summary>
    ''' Liefert das Projket Object zu einer Projektnummer 
    ''' </summary>
    ''' <param name="ProjectNumber">Projektnummer</param>
    ''' <returns>WebXml.Projects.Project</returns>
    ''' <remarks></remarks>
    Public Function GetProjectFileObject(ByVal ProjectNumber As String) As WebXml.Projects.Project
        Dim ProjectFile As String = GetProjectFilenameByProjectNumber(ProjectNumber)
        If ProjectNumber = "" Or ProjectNumber Is Nothing Or ProjectFile = "" Then Return Nothing
        Dim fileDoc As XmlDocument = Nothing
        Dim prjObject As WebXml.Projects.Project
        fileDoc = New XmlDocument
        fileDoc.XmlResolver = Nothing
        ' Load or deserialization failures, such as malformed XML, give Nothing instead of an
        ' exception.
        Try
            fileDoc.Load(ProjectFile)
            prjObject = rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml.Deserialization.GetDeserializedProjectObject(fileDoc.OuterXml)
        Catch ex As Exception
            Return Nothing
        End Try
        Return prjObject
    End Function

    ''' <summary>
    ''' Gibt die IdAddress des aktuellen WebUsers zurück 
    ''' </summary>
    ''' <returns>IdAddress als Integer</returns>
    ''' <remarks></remarks>
    Public Function GetCurrentUserIdAddress() As Integer
        Dim UserPersonalizationFile As String = GetUserPersonalizationFileName()
        Dim strTemp As String = ""
        strTemp = UserPersonalizationFile.Substring(UserPersonalizationFile.LastIndexOf("IdAddress"), UserPersonalizationFile.LastIndexOf(".") - UserPersonalizationFile.LastIndexOf("IdAddress"))
        Return CInt(strTemp.Substring(strTemp.IndexOf("=") + 1, strTemp.Length - strTemp.IndexOf("=") - 1))
    End Function
#End Region

#Region "Newsign"
    Public Function GetLastUserLogin() As DateTime
        If Not System.Web.HttpContext.Current.Session("LlpLastUserLogin") Is Nothing Then
            ' The value is round-tripped through ToString and CDate, so it is parsed with the
            ' current culture. Without an entry the function ends without a Return and yields
            ' DateTime.MinValue.
            Return CDate(System.Web.HttpContext.Current.Session("LlpLastUserLogin").ToString)
        End If
    End Function

    Public Function IsChangedAfterLastLogin(ByVal FileDate As Date) As Boolean
        ' With no stored login time the comparison is against DateTime.MinValue, so any real file
        ' date counts as changed.
        If FileDate <= GetLastUserLogin() Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function GetNewGfxByNewEntry(ByVal FileDate As Date) As String
        If Not IsChangedAfterLastLogin(FileDate) Then Return ""
        Return "<img src=""" & GetAppPath() & "/Images/new.jpg"" />"
    End Function
#End Region

#Region "App Path"

    Public Function GetAppPath() As String
        ' Trimming the trailing slash turns the root path "/" into "" and "/portal/" into
        ' "/portal". Callers can then append "/Images/new.jpg" without doubling the slash.
        Return System.Web.HttpContext.Current.Request.ApplicationPath.TrimEnd("/")
    End Function


#End Region

End Module
End Namespace
