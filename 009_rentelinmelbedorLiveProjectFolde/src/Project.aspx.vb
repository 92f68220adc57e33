' Serves a project page only to a logged-in user who has view rights in that project's ACL.
' Page_Load checks the login, stores the requested project number in session and loads the project
' object into oProject. It then checks access through CheckCurrentUserACLAcces and, if a file
' parameter is present, passes it to GetDownloadFile.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Project
    Inherits System.Web.UI.Page
    Dim oProject As WebXml.Projects.Project = Nothing

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If WebpartCompactFramework.GlobalFunctions.IsUserLoggedIn() = False Then
            WebpartCompactFramework.GlobalFunctions.SetProjectSession(Nothing)
            System.Web.Security.FormsAuthentication.SignOut()
            Response.Redirect("Default.aspx")
            Exit Sub
        End If

        ' The query value goes into session before any check, so the ACL refusal branch below has
        ' to clear it again.
        WebpartCompactFramework.GlobalFunctions.SetProjectSession(Request.QueryString("project"))
        oProject = WebpartCompactFramework.GlobalFunctions.GetProjectFileObject(WebpartCompactFramework.GlobalFunctions.GetProjectSession())


        If oProject Is Nothing Then
            Response.Clear()
            Response.Write("An Error occured reading project data." & vbCrLf)
            Response.End()
            Exit Sub
        End If

        If CheckCurrentUserACLAcces(oProject) = False Then
            oProject = Nothing
            WebpartCompactFramework.GlobalFunctions.SetProjectSession(Nothing)
            Response.Clear()
            Response.Write("An Error occured reading project data." & vbCrLf)
            Response.End()
            Exit Sub
        End If

        If Not String.IsNullOrEmpty(Request.QueryString("file")) Then
            WebpartCompactFramework.GlobalFunctions.GetDownloadFile(Request.QueryString("file"))
            ' Redirects back with only the project parameter, which drops the file parameter from
            ' the address.
            Response.Redirect(WebpartCompactFramework.GlobalFunctions.GetAppPath() & "/Project.aspx?project=" & WebpartCompactFramework.GlobalFunctions.GetProjectSession())
        End If


    End Sub

    ''' <summary>
    ''' Returns the View flag of the first ACL entry whose IdAddress equals the current user's. A
    ''' null project, no matching entry, or a match with View set to False all give False, and any
    ''' later duplicate entries are ignored.
    ''' </summary>
    Private Function CheckCurrentUserACLAcces(ByVal Project As WebXml.Projects.Project) As Boolean
        Dim retval As Boolean = False
        If Project Is Nothing Then
            Return False
        End If

        For Each oItem As WebXml.ACL In Project.ACLs
            If oItem.IdAddress = WebpartCompactFramework.GlobalFunctions.GetCurrentUserIdAddress() Then
                retval = oItem.View
                Exit For
            End If
        Next
        If retval = False Then
            Return False
        End If

        Return True

    End Function

End Class
