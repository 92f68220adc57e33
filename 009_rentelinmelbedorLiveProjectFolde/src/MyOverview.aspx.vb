Imports System.Web.UI

Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.Security
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework

''' <summary>
''' Code-Behind der Übersicht
''' </summary>
''' <remarks></remarks>
Partial Class MyOverview
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Überprüft die Sessioninformationen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Redirect ends the request, so the project session is cleared only for logged-in users.
        If Not GlobalFunctions.IsUserLoggedIn Then
            'ensure logout
            FormsAuthentication.SignOut()
            Response.Redirect("Default.aspx")
        End If
        ' Content Page_Load runs before the master's, which builds the breadcrumb from
        ' GetProjectSession.
        GlobalFunctions.ClearProjectSession()

    End Sub

End Class
