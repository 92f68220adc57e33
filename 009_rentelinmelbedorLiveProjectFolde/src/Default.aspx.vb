' Entry page logic: on PreInit, a user who is logged in and authenticated, with no action query
' parameter, is sent to MyOverview.aspx. Anyone else is signed out and loses the member session.
' Load always clears the project session.
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework

Partial Class _Default
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        GlobalFunctions.ClearProjectSession()
    End Sub

    Private Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        Dim bUserLoggedIn As Boolean = GlobalFunctions.IsUserLoggedIn

        ' Any action value keeps even a logged-in user here and takes the sign-out branch.
        If bUserLoggedIn AndAlso Context.User.Identity.IsAuthenticated AndAlso Request.QueryString("action") Is Nothing Then
            Response.Redirect("MyOverview.aspx")
        Else
            'ensure logout
            FormsAuthentication.SignOut()
            Session("MemberSessionManager") = Nothing
        End If
    End Sub


End Class
