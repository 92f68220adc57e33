Imports System.Web

Partial Class wpPortalAuthentication
    Inherits System.Web.UI.UserControl
    Implements System.Web.UI.WebControls.WebParts.IWebPart

    ''' <summary>
    ''' Backing field for ResultsPerPage; nothing else in this control reads it.
    ''' </summary>
    Dim _results As Integer
    Dim _WebpartTitle As String = "Benutzer Login"

    ''' <summary>
    ''' Personalizable lets the WebPartManager store this value per user and restore it on later
    ''' requests.
    ''' </summary>
    <System.Web.UI.WebControls.WebParts.Personalizable() _
    > _
Public Property ResultsPerPage() As Integer
        Get
            Return _results
        End Get

        Set(ByVal Value As Integer)
            _results = Value
        End Set
    End Property

    ''' <summary>
    ''' Subtitle, Description, TitleIconImageUrl, TitleUrl and CatalogIconImageUrl all return
    ''' Nothing, and their setters discard what they are given, so only Title carries a value.
    ''' </summary>
    ReadOnly Property Subtitle() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Subtitle
        Get
            Return Nothing
        End Get
    End Property

    Public Property Description() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Description
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property Title() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Title
        Get
            Return _WebpartTitle
        End Get
        Set(ByVal Value As String)
            _WebpartTitle = Value
        End Set
    End Property

    Public Property TitleIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleIconImageUrl
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property TitleUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleUrl
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property CatalogIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.CatalogIconImageUrl
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)

        End Set
    End Property


    ''' <summary>
    ''' Runs on every load, postbacks included, and configures the Login control before it handles
    ''' its own button click. The Login control stays hidden once the user is signed in, and a
    ''' successful login through it goes to MyOverview.aspx.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ctlLogin.UserNameLabelText = "E-Mail:"
        ctlLogin.PasswordLabelText = "Passwort:"
        ctlLogin.FailureText = "Login fehlgeschlagen. Versuchen Sie es erneut."
        ctlLogin.VisibleWhenLoggedIn = False
        ctlLogin.DestinationPageUrl = "~/MyOverview.aspx"
        ctlLogin.DisplayRememberMe = False
        ' A second login path works without the form: it runs only when the query string has both
        ' LoginUsername and LoginPassword. VB's And evaluates both checks.
        If Not Request.QueryString("LoginUsername") Is Nothing And Not Request.QueryString("LoginPassword") Is Nothing Then
            Dim strName As String = Request.QueryString("LoginUsername")
            Dim strPass As String = Request.QueryString("LoginPassword")
            ' The existing forms ticket and the MemberSessionManager entry are cleared before
            ' validation, so a rejected attempt still leaves the visitor signed out with no member
            ' session.
            System.Web.Security.FormsAuthentication.SignOut()
            Session("MemberSessionManager") = Nothing
            If System.Web.Security.Membership.ValidateUser(strName, strPass) Then
                ' The cookie is not persistent and lasts only for the browser session. If
                ' validation fails, there is no redirect and the page renders the Login control as
                ' usual.
                System.Web.Security.FormsAuthentication.SetAuthCookie(strName, False)
                Response.Redirect("MyOverview.aspx")
            End If
        End If
    End Sub
End Class
