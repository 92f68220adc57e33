' Lists the projects from GetLoginXmlObject.MyProjects that are running today, in a paged grid web
' part. Page_Load fetches the settings and calls FillMe. FillMe rebuilds the two link columns and
' a fresh DataTable on each request, filters the projects by date, sorts them by start and
' caption, and binds them. Paging stores the new index and reruns FillMe. Among the IWebPart
' members only Title returns a value.
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework.GlobalFunctions
Imports System.Web.UI.WebControls

Partial Class wpMyRunningProjects
    Inherits System.Web.UI.UserControl
    Implements System.Web.UI.WebControls.WebParts.IWebPart


    ''' <summary>
    ''' Filled by each Page_Load from GetLPFSettingsObject; FillMe does not read it.
    ''' </summary>
    Private _oSettings As Settings.Settings

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        _oSettings = GetLPFSettingsObject()

        FillMe()

    End Sub

    Private Sub FillMe()

        ' Clearing keeps the columns from being duplicated when paging calls FillMe a second time
        ' in one request.
        GridView1.Columns.Clear()

        Dim oHyperLinkField As New System.Web.UI.WebControls.HyperLinkField
        With oHyperLinkField
            .DataTextField = "Number"
            .HeaderText = "Nummer"
            ' The table has no separate project number column, so the link uses the stored Number
            ' value. The loop fills that value with the HtmlEncoded project number, so a number P1
            ' links to GetAppPath() & "/Project.aspx?project=P1".
            .DataNavigateUrlFields = New String() {"Number"}
            .DataNavigateUrlFormatString = GetAppPath() & "/Project.aspx?project={0}"
        End With

        GridView1.Columns.Add(oHyperLinkField)

        ' Index 0 is the Number column, the first one added after the clear.
        Me.GridView1.Columns(0).ItemStyle.Width = New Unit(75, UnitType.Pixel)

        oHyperLinkField = New System.Web.UI.WebControls.HyperLinkField
        With oHyperLinkField
            .DataTextField = "Caption"
            .HeaderText = "Projektname"
            .DataNavigateUrlFields = New String() {"Number"}
            .DataNavigateUrlFormatString = GetAppPath() & "/Project.aspx?project={0}"
        End With
        GridView1.Columns.Add(oHyperLinkField)

        Dim data As New DataTable
        data.Columns.Add(New DataColumn("Number", GetType(String)))
        data.Columns.Add(New DataColumn("Caption", GetType(String)))
        ' Not displayed in the grid; it is used only as the first sort key.
        data.Columns.Add(New DataColumn("Start", GetType(DateTime)))

        Dim row As DataRow, project As WebXml.Logins.Project

        For Each project In GetLoginXmlObject.MyProjects
            ' Same window as the jobs panel: start before midnight tonight and not ended yet at
            ' the time of the request. For today D, a project from D-1 to D 20:00 is kept before then.
            If project.EndDate < Now Or project.StartDate >= Today.AddDays(1) Then Continue For

            row = data.NewRow
            row.Item("Number") = System.Web.HttpUtility.HtmlEncode(project.Number)
            row.Item("Start") = project.StartDate
            ' The caption text is encoded, and the GetNewGfxByNewEntry output for the last update
            ' date is appended unencoded.
            row.Item("Caption") = System.Web.HttpUtility.HtmlEncode(project.Caption) & " " & GetNewGfxByNewEntry(project.LastUpdateDate)

            data.Rows.Add(row)
        Next

        ' Binding a DataTable goes through its DefaultView, so this sort decides the row order:
        ' start ascending, then caption.
        data.DefaultView.Sort = "Start, Caption"

        Me.GridView1.DataSource = data
        Me.GridView1.DataBind()
    End Sub

    Private Sub GridView1_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        ' The new index must be set before FillMe rebinds, or the old page would be shown.
        Me.GridView1.PageIndex = e.NewPageIndex
        FillMe()
    End Sub

    Private Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
    End Sub


#Region " Not in use "

    Public Property CatalogIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.CatalogIconImageUrl
        Get
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property Description() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Description
        Get
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public ReadOnly Property Subtitle() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Subtitle
        Get
        End Get
    End Property

    ''' <summary>
    ''' Fixed caption for the web part; the setter discards any value, and the other IWebPart
    ''' getters return Nothing.
    ''' </summary>
    Public Property Title() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Title
        Get
            Return "Meine laufenden Projekte"
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property TitleIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleIconImageUrl
        Get
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property TitleUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleUrl
        Get
        End Get
        Set(ByVal value As String)
        End Set
    End Property

#End Region

End Class
