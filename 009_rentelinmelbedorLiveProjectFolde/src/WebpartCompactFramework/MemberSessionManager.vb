Imports System.IO
Imports System.Xml

Namespace WebpartCompactFramework
''' <summary>
''' Checks a user's credentials against the login XML files in App_Data\Logins and keeps the result
''' for the session. The constructor does all the work. It deserializes each file whose name starts
''' with the user name. On a Loginname and Password match, it records the name, file path and time
''' stamps. Afterwards only the IsLoggedIn getter changes state.
''' </summary>
Public Class MemberSessionManager
    Private _IsLoggedIn As Boolean = False
    Private _Username As String = ""
    Private _UserFileName As String = ""
    Private _LoginStamp As DateTime = Nothing
    Private _LastActionStamp As DateTime = Nothing
    Private _UserFilePathFolder As String = "App_Data\Logins\"


    Sub New(ByVal UserName As String, ByVal UserPassword As String)
        ' The pattern "<name>*" also lists "user10,IdAddress=5.xml" for "user1"; the exact
        ' Loginname comparison below rejects such files.
        Dim PathLogins() As String = System.IO.Directory.GetFiles(System.Web.HttpRuntime.AppDomainAppPath & _UserFilePathFolder, UserName & "*")
        Dim fileDoc As XmlDocument = Nothing
        Dim lObjectLogin As WebXml.Logins.Login = Nothing
        Dim LoginFolder As String = System.IO.Path.GetFullPath(System.Web.HttpRuntime.AppDomainAppPath & _UserFilePathFolder).TrimEnd(System.IO.Path.DirectorySeparatorChar)

        For Each file As String In PathLogins

            ' Skips any result whose resolved directory is not exactly the login folder.
            If Not String.Equals(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(file)), LoginFolder, StringComparison.OrdinalIgnoreCase) Then Continue For

            fileDoc = New XmlDocument
            fileDoc.XmlResolver = Nothing
            fileDoc.Load(file)
            lObjectLogin = WebXml.Deserialization.GetDeserializedLoginObject(fileDoc.OuterXml)


            With lObjectLogin.Address

                ' Checking continues after a match, so when several files match, the last one in
                ' GetFiles order sets UserFileName.
                If .Loginname = UserName And UserPassword = .Password Then
                    _IsLoggedIn = True
                    _Username = .Loginname
                    _UserFileName = file
                    _LoginStamp = DateTime.Now
                    _LastActionStamp = DateTime.Now
                End If

            End With


        Next


    End Sub

    Public ReadOnly Property IsLoggedIn() As Boolean
        Get
            ' Reading the flag counts as activity, so each IsUserLoggedIn call updates
            ' LastActionStamp.
            _LastActionStamp = DateTime.Now
            Return _IsLoggedIn
        End Get
    End Property

    Public ReadOnly Property Username() As String
        Get
            Return _Username
        End Get
    End Property

    Public ReadOnly Property UserFileName() As String
        Get
            Return _UserFileName
        End Get
    End Property

    Public ReadOnly Property LoginStamp() As DateTime
        Get
            Return _LoginStamp
        End Get
    End Property

    Public ReadOnly Property LastActionStamp() As DateTime
        Get
            Return _LastActionStamp
        End Get
    End Property

End Class
End Namespace
