Imports System.Collections.Specialized
Imports System.Configuration.Provider
Imports System.IO
Imports System.Web.UI.WebControls.WebParts
Imports System.Security.Permissions
Imports System.Web
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Text
Public Class xmlPersonalizationProvider
    Inherits PersonalizationProvider

    Public Overrides Sub Initialize(ByVal name As String, ByVal config As NameValueCollection)

        If (config Is Nothing) Then
            Throw New ArgumentNullException("config")
        End If
        If String.IsNullOrEmpty(name) Then
            name = "xmlPersonalizationProvider"
        End If
        If String.IsNullOrEmpty(config("description")) Then
            config.Remove("description")
            config.Add("description", "Text file personalization provider")
        End If

        ' Initialize the abstract base class.
        MyBase.Initialize(name, config)

        ' Check for invalid parameters in the config collection.
        If config.Count > 0 Then
            Dim attribUnrecognized As String = config.GetKey(0)
            If Not String.IsNullOrEmpty(attribUnrecognized) Then
                Throw New ProviderException("Unrecognized attribute: " + attribUnrecognized)
            End If
        End If

        ' Demand permissions to read and write files in the application - App_Data folder directory scope.
        Dim permission As New FileIOPermission(FileIOPermissionAccess.AllAccess, HttpContext.Current.Server.MapPath("~/App_Data"))
        permission.Demand()
        Try
            Dim memberDirectory As DirectoryInfo = New DirectoryInfo(HttpContext.Current.Server.MapPath("~/App_Data/Personalization_Data"))
            If (memberDirectory.Exists = False) Then
                memberDirectory.Create()
            End If
            ' Demand permissions to read and write files in the application - App_Data\Personalization_Data folder directory scope.
            permission = New FileIOPermission(FileIOPermissionAccess.AllAccess, HttpContext.Current.Server.MapPath("~/App_Data/Personalization_Data"))
            permission.Demand()
        Catch
            ' Most likely there is no permission to read/create directory along given path.
        End Try
    End Sub

    ' -----------------------------------------------
    ' Not Supported Functionality
    Public Overrides Function FindState(ByVal scope As PersonalizationScope, ByVal query As PersonalizationStateQuery, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As PersonalizationStateInfoCollection
        Throw New NotSupportedException
    End Function

    Public Overrides Function GetCountOfState(ByVal scope As PersonalizationScope, ByVal query As PersonalizationStateQuery) As Integer
        Throw New NotSupportedException
    End Function

    Public Overrides Function ResetState(ByVal scope As PersonalizationScope, ByVal paths() As String, ByVal usernames() As String) As Integer
        Throw New NotSupportedException
    End Function

    Public Overrides Function ResetUserState(ByVal path As String, ByVal userInactiveSinceDate As Date) As Integer
        Throw New NotSupportedException
    End Function

    Public Overrides Property ApplicationName() As String
        Get
            Throw New NotSupportedException
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException
        End Set
    End Property

    ' Not Supported Functionality
    ' ---------------------------------



    ' ===========================================================
    ' PersonalizationProvider abstract class MUST implement TWO methods: 1. LoadPersonalizationBlobs(..) 2. SavePersonalizationBlob(..)
    '  - LoadPersonalizationBlobs(..) called by system before sending WebPart web control to the web browser.
    '  - SavePersonalizationBlob(..) called by system after system receives WebPart web control data from the web browser.

    ' Makes call to parse 'xml string' returns Personalized 'byte' array.
    Protected Overrides Sub LoadPersonalizationBlobs(ByVal webPartManager As WebPartManager, ByVal path As String, ByVal userName As String, ByRef sharedDataBlob As Byte(), ByRef userDataBlob As Byte())
        blnLoginState = WebpartCompactFramework.GlobalFunctions.IsUserLoggedIn()

        If blnLoginState = True And Not String.IsNullOrEmpty(userName) Then
            sharedDataBlob = Nothing

            Try  ' deserialize a string back to 'byte' array
                Dim xmlDoc As XmlDocument = New XmlDocument
                xmlDoc.XmlResolver = Nothing
                xmlDoc.Load(GetPath(userName, path))
                sharedDataBlob = System.Convert.FromBase64String(xmlDoc.GetElementsByTagName("Personalization").Item(0).InnerText)
                If System.Web.HttpContext.Current.Session("LlpLastUserLogin") Is Nothing Then
                    Try
                        System.Web.HttpContext.Current.Session("LlpLastUserLogin") = CDate(xmlDoc.GetElementsByTagName("LastLoginAction").Item(0).InnerText)
                        xmlDoc.GetElementsByTagName("LastLoginAction").Item(0).InnerText = CStr(Now)
                        xmlDoc.Save(GetPath(userName, path))
                    Catch ex As Exception
                        ' LastLoginAction not available
                    End Try
                End If
            Catch ex As FileNotFoundException ' in the event there is no Personalization data

                If File.Exists(GetPath(userName, path)) = False Then
                    SavePersonalizationBlob(webPartManager, path, userName, userDataBlob)
                    ' Set Last LoginAction
                    System.Web.HttpContext.Current.Session("LlpLastUserLogin") = Now
                End If
            Catch ex As Exception

            End Try

        End If
    End Sub

    ' makes call to convert Personalized 'byte' array and convert to 'xml string'; writes file to disk.
    Protected Overrides Sub SavePersonalizationBlob(ByVal webPartManager As WebPartManager, ByVal path As String, ByVal userName As String, ByVal dataBlob As Byte())

        If blnLoginState = True Then
            Dim xmlDoc As XmlDocument = New XmlDocument
            ' convert 'dataBlob' to 'string' && serialize `string` to disk
            Dim strBytes As String = "" ' initialize string

            ' declare xml tags/nodes
            '----------------------------------------------------------
            Dim xmlDeclare As XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
            Dim xmlPersonalization As XmlElement = xmlDoc.CreateElement("Personalizations")
            xmlDoc.InsertBefore(xmlDeclare, xmlDoc.DocumentElement)
            xmlDoc.AppendChild(xmlPersonalization)

            ' add 'LastLoginAction' node & Value
            Dim xmlLastLoginAction As XmlElement = xmlDoc.CreateElement("LastLoginAction")
            xmlDoc.DocumentElement.PrependChild(xmlLastLoginAction)
            Dim xmlTextLastLoginAction As XmlText = xmlDoc.CreateTextNode(CStr(Now))
            xmlLastLoginAction.AppendChild(xmlTextLastLoginAction)


            ' add 'Personalization' node & Value
            Dim xmlPersonalizationData As XmlElement = xmlDoc.CreateElement("Personalization")
            xmlDoc.DocumentElement.PrependChild(xmlPersonalizationData)

            If Not dataBlob Is Nothing Then

                ' serialize `string` to disk
                strBytes = System.Convert.ToBase64String(dataBlob)

            End If

            Dim xmlText As XmlText = xmlDoc.CreateTextNode(strBytes)
            xmlPersonalizationData.AppendChild(xmlText)

            Try
                'write to disk
                xmlDoc.Save(GetPath(userName, path))

            Catch ex As Exception

            End Try
        End If
    End Sub

    Private blnLoginState As Boolean

    Protected Overrides Sub ResetPersonalizationBlob(ByVal webPartManager As System.Web.UI.WebControls.WebParts.WebPartManager, ByVal path As String, ByVal userName As String)
        If blnLoginState = True Then
            Try
                ' delete "personalization file" for current user
                File.Delete(GetPath(userName, path))
            Catch ex As FileNotFoundException

            End Try
        End If
    End Sub

    ' ===========================================================

    ' path doesn't have the file extension.
    Private Function GetPath(ByVal userName As String, ByVal path As String) As String
        If blnLoginState = True And Not String.IsNullOrEmpty(userName) Then
            Return HttpContext.Current.Server.MapPath(String.Format("~/App_Data/Personalization_Data/Personalization_{0}", WebpartCompactFramework.GlobalFunctions.GetUserPersonalizationFileName()))
        Else
            Return String.Empty
        End If
    End Function

End Class
