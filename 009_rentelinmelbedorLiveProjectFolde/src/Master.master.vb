' Master page code that builds the shared frame for logged-in users: a C1 menu, a breadcrumb and a
' footer with last update dates. Page_Load first handles a logout request by clearing session
' entries, signing out and redirecting to Default.aspx. It then applies an optional Web Parts
' display mode taken from the view query parameter. The menu, breadcrumb and footer are built only
' on the first, non-postback request, so later postbacks rely on the controls keeping that state.
' Anonymous users get the menu hidden. The current page is recognised from the request file path,
' and the current project comes from the session through GlobalFunctions.
Imports C1.Web.UI
Imports C1.Web.UI.Controls.C1Menu
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml

Imports System.Web
Imports System.Web.Security
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts

''' <summary>
''' Masterpage Code behind
''' </summary>
''' <remarks></remarks>
Partial Class Master
    Inherits System.Web.UI.MasterPage

    ''' <summary>
    ''' Web part manager of the current page, fetched again on each load and used by the view
    ''' handling.
    ''' </summary>
    Dim wpm As WebPartManager

    ''' <summary>
    ''' Beim Laden der Seite einstellen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblFooterText.Text = "Best viewed with MS Internet Explorer - LiveProjectFolder v1.0 (c) 2009 rentelin software GmbH"


        'Perform logout
        If Me.Request.QueryString("action") IsNot Nothing AndAlso Me.Request.QueryString("action") = "logout" Then
            Me.Session("MemberSessionManager") = Nothing
            HttpContext.Current.Session("LlpLastUserLogin") = Nothing
            FormsAuthentication.SignOut()
            ' Redirect ends the response here, so the rest of Page_Load does not run after a
            ' logout.
            Me.Response.Redirect("Default.aspx")
        End If

        'Help internal page handling
        wpm = WebPartManager.GetCurrentWebPartManager(Page)

        'Redirect to anonymous user site if not logged in
        If GlobalFunctions.IsUserLoggedIn Then
            'Processing
            If Me.Request.QueryString("view") IsNot Nothing Then
                Dim displayMode As WebPartDisplayMode
                Dim displayModeName As String = Me.Request.QueryString("view")
                ' view is read as an index into the supported display modes, so view=2 picks the
                ' third mode; the Anpassen menu links pass this value.
                displayMode = wpm.SupportedDisplayModes.Item(CInt(displayModeName))
                If displayMode IsNot Nothing Then
                    wpm.DisplayMode = displayMode
                End If
            End If

            'only add stuff once!
            If Me.IsPostBack = True Then
                ' Menu items added on a postback would come on top of the ones kept from the first
                ' request and appear twice.
                Exit Sub
            End If

            Me.C1Menu1.Visible = True
            Me.CreateMenu() 'Create menu
            SetTitle() 'Set Page Title
            CheckLastUpdate()
        Else
            Me.C1Menu1.Visible = False
        End If

    End Sub

    Private Sub CheckLastUpdate()

        If GlobalFunctions.IsUserLoggedIn Then
            ' Both texts are built on every call, though at most one is shown. Each text appends
            ' whatever GetNewGfxByNewEntry returns for its date.
            Dim overView As String = String.Format("Letzte Aktualisierung der Übersicht am {0} {1} ", GlobalFunctions.GetOverviewFileUpdateDate, GlobalFunctions.GetNewGfxByNewEntry(GlobalFunctions.GetOverviewFileUpdateDate))
            Dim project As String = String.Format("Letzte Aktualisierung des Projekts am {0} {1}", GlobalFunctions.GetProjectFileUpdateDate, GlobalFunctions.GetNewGfxByNewEntry(GlobalFunctions.GetProjectFileUpdateDate))

            ' This match is case-sensitive, unlike the one in CreateMenu. A path that matches
            ' neither check leaves the footer label unchanged.
            If HttpContext.Current.Request.FilePath.Contains("MyOverview") Then
                Me.lblUpdateFoot.Text = overView
            ElseIf HttpContext.Current.Request.FilePath.Contains("Project") Then
                Me.lblUpdateFoot.Text = project
            End If
        End If
    End Sub

    ''' <summary>
    ''' Menü erstellen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateMenu()
        Dim mi As New C1MenuItem
        mi.Text = String.Format("Willkommen {0}", GlobalFunctions.GetUserLoggedInName)

        Dim submi As New C1MenuItem
        submi.Text = "Anpassen"

        ' On a page matching neither path, the Anpassen item gets no link.
        If HttpContext.Current.Request.FilePath.ToLower.Contains("myoverview") Then

            submi.NavigateUrl = GlobalFunctions.GetAppPath & "/MyOverview.aspx?view=2"
        ElseIf HttpContext.Current.Request.FilePath.ToLower.Contains("project") Then

            submi.NavigateUrl = GlobalFunctions.GetAppPath & "/Project.aspx?view=2"
        End If


        mi.Items.Add(submi)

        submi = New C1MenuItem
        submi.Text = "Logout"
        ' The action=logout parameter triggers the logout branch of Page_Load on any page that
        ' uses this master.
        submi.NavigateUrl = GlobalFunctions.GetAppPath & "/MyOverview.aspx?action=logout"
        mi.Items.Add(submi)
        Me.C1Menu1.Items.Add(mi)

        mi = New C1MenuItem
        mi.Text = "Home"
        mi.NavigateUrl = GlobalFunctions.GetAppPath & "/MyOverview.aspx"
        Me.C1Menu1.Items.Add(mi)

        mi = New C1MenuItem
        mi.Text = "Projekte"

        ' Client-side vertical scrolling limits the project list to 500 pixels in height, with
        ' buttons at both ends, so a long list stays usable.
        mi.ScrollSettings.ScrollMode = DOMScrollMode.Client
        mi.ScrollSettings.ScrollContentHeight = New Unit(500, UnitType.Pixel)
        mi.ScrollSettings.ScrollButtonAlign = DOMScrollButtonAlign.Both
        mi.ScrollSettings.ScrollOrientation = DOMScrollOrientation.Vertical
        mi.ScrollSettings.ScrollStep = 1
        mi.ScrollSettings.AdjustScrollSpeed = True


        ' Adds one entry per project the user can access, linked by number; for example, project
        ' 12 links to Project.aspx?project=12.
        For Each Project As Logins.Project In GlobalFunctions.GetLoginXmlObject.AccessableProjects
            submi = New C1MenuItem
            submi.Text = Project.Number & " " & Project.Caption
            submi.NavigateUrl = GlobalFunctions.GetAppPath & "/Project.aspx?project=" & Project.Number
            mi.Items.Add(submi)
        Next
        Me.C1Menu1.Items.Add(mi)
    End Sub

    ''' <summary>
    ''' Setzt den Breadcrumb
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTitle()
        ' A project in the session gives a project breadcrumb, and no project gives the overview.
        ' A session project that GetProjectFileObject cannot load blanks the breadcrumb.
        Dim ProjNumber As String = GlobalFunctions.GetProjectSession
        If ProjNumber IsNot Nothing Then
            Dim CurrentProject As Projects.Project = GlobalFunctions.GetProjectFileObject(GlobalFunctions.GetProjectSession)
            If CurrentProject IsNot Nothing Then
                Me.ctlCrumb.Text = String.Format("Projekt {0} - {1}", CurrentProject.Number, CurrentProject.Caption)
            Else
                Me.ctlCrumb.Text = ""
            End If
        Else
            Me.ctlCrumb.Text = "Übersicht"
        End If
    End Sub
End Class
