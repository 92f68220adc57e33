' Lists the resource assignments from GetLoginXmlObject.MyResourceAssignments in a paged grid web
' part. Page_Load fetches the settings object and calls FillMe. FillMe rebuilds the grid's columns
' and a fresh DataTable on every request, sorts the rows by start and resource type, and binds
' them. The paging handler stores the new page index and runs the same FillMe again, so a paging
' postback builds and binds the grid twice. Of the IWebPart members only Title returns a value.
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework.GlobalFunctions
Imports System.Web.UI.WebControls


Partial Class MyResourceAssignments
    Inherits System.Web.UI.UserControl
    Implements System.Web.UI.WebControls.WebParts.IWebPart

    ''' <summary>
    ''' Filled by each Page_Load from GetLPFSettingsObject; FillMe does not read it.
    ''' </summary>
    Private _oSettings As Settings.Settings

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        _oSettings = GetLPFSettingsObject()

        ' Runs on postbacks too, so the rows always come from the current login data rather than
        ' from earlier state.
        FillMe()

    End Sub

    Private Sub FillMe()

        ' The columns are added in code, so clearing them first keeps the second FillMe of a
        ' paging request from doubling every column.
        GridView1.Columns.Clear()

        Dim oBoundField As New System.Web.UI.WebControls.BoundField
        With oBoundField
            .DataField = "Start"
            .HeaderText = "Von"
            .DataFormatString = "{0:d}"
        End With
        Me.GridView1.Columns.Add(oBoundField)

        ' Index 0 is the Start column just added, because the collection was cleared above.
        Me.GridView1.Columns(0).ItemStyle.Width = New Unit(70, UnitType.Pixel)

        oBoundField = New System.Web.UI.WebControls.BoundField
        With oBoundField
            .DataField = "End"
            .HeaderText = "Bis"
            .DataFormatString = "{0:d}"
        End With

        Me.GridView1.Columns.Add(oBoundField)

        Me.GridView1.Columns(1).ItemStyle.Width = New Unit(70, UnitType.Pixel)

        oBoundField = New System.Web.UI.WebControls.BoundField
        With oBoundField
            .DataField = "ResourceFunction"
            .HeaderText = "Ressourcentyp"
            ' The field does not encode because the loop already encodes the function text by hand
            ' and appends GetNewGfxByNewEntry output, which must render as it is.
            .HtmlEncode = False
        End With

        Me.GridView1.Columns.Add(oBoundField)

        Dim oHyperLinkField As New System.Web.UI.WebControls.HyperLinkField
        With oHyperLinkField
            .DataTextField = "Job"
            .HeaderText = "Job"
            ' The link target comes from the hidden pNumber column, not the displayed Job text, so
            ' a row with pNumber P1 links to GetAppPath() & "/Project.aspx?project=P1".
            .DataNavigateUrlFields = New String() {"pNumber"}
            .DataNavigateUrlFormatString = GetAppPath() & "/Project.aspx?project={0}"
        End With

        Me.GridView1.Columns.Add(oHyperLinkField)

        Dim data As New DataTable
        data.Columns.Add(New DataColumn("Start", GetType(DateTime)))
        data.Columns.Add(New DataColumn("End", GetType(DateTime)))
        data.Columns.Add(New DataColumn("ResourceFunction", GetType(String)))
        data.Columns.Add(New DataColumn("Job", GetType(String)))
        ' Has no grid column of its own; it only feeds the hyperlink URL.
        data.Columns.Add(New DataColumn("pNumber", GetType(String)))

        Dim row As DataRow, assignment As WebXml.Logins.ResourceAssignment

        For Each assignment In GetLoginXmlObject.MyResourceAssignments

            row = data.NewRow
            row.Item("Start") = assignment.StartDate
            row.Item("End") = assignment.EndDate
            ' Only the function text is encoded; the GetNewGfxByNewEntry output for the last
            ' update date is appended unencoded.
            row.Item("ResourceFunction") = System.Web.HttpUtility.HtmlEncode(assignment.ResourceFunction) & " " & GetNewGfxByNewEntry(assignment.LastUpdateDate)
            row.Item("Job") = assignment.Job
            row.Item("pNumber") = assignment.ProjectNumber

            data.Rows.Add(row)

        Next

        ' A GridView binds a DataTable through its DefaultView, so this sort sets the row order:
        ' start ascending, and rows with equal starts ordered by the ResourceFunction text, suffix
        ' included.
        data.DefaultView.Sort = "Start, ResourceFunction"

        Me.GridView1.DataSource = data
        Me.GridView1.DataBind()
    End Sub

    Private Sub GridView1_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        ' The index has to be set before FillMe rebinds, otherwise the bind would show the old
        ' page.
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
            Return "Geplant als Ressource"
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
