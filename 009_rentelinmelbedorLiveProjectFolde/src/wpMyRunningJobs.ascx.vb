' Lists the jobs from GetLoginXmlObject.MyJobs that are running today, in a paged grid web part
' with two link columns. Page_Load fetches the settings and calls FillMe. FillMe rebuilds the
' columns and a fresh DataTable on each request, filters the jobs by date, sorts them by start and
' caption, and binds them. The paging handler stores the new page index and reruns FillMe. Title
' is the only IWebPart member that returns a value.
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework.GlobalFunctions
Imports System.Web.UI.WebControls


Partial Class wpMyRunningJobs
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

        ' The columns are built in code, so clearing them keeps the second FillMe of a paging
        ' postback from adding duplicates.
        GridView1.Columns.Clear()

        Dim oHyperLinkField As New System.Web.UI.WebControls.HyperLinkField
        With oHyperLinkField
            .DataTextField = "Number"
            .HeaderText = "Nummer"
            ' Both columns link through the same pNumber value, so clicking either the job number
            ' or its name opens the same Project.aspx page.
            .DataNavigateUrlFields = New String() {"pNumber"}
            .DataNavigateUrlFormatString = GetAppPath() & "/Project.aspx?project={0}"
        End With

        GridView1.Columns.Add(oHyperLinkField)

        ' Index 0 is the Number column, the first one added after the clear.
        Me.GridView1.Columns(0).ItemStyle.Width = New Unit(75, UnitType.Pixel)

        oHyperLinkField = New System.Web.UI.WebControls.HyperLinkField
        With oHyperLinkField
            .DataTextField = "Caption"
            .HeaderText = "Jobname"
            .DataNavigateUrlFields = New String() {"pNumber"}
            .DataNavigateUrlFormatString = GetAppPath() & "/Project.aspx?project={0}"
        End With
        GridView1.Columns.Add(oHyperLinkField)

        Dim data As New DataTable
        data.Columns.Add(New DataColumn("Number", GetType(String)))
        ' Not shown in the grid; it is kept only so the view can sort by it.
        data.Columns.Add(New DataColumn("Start", GetType(DateTime)))
        data.Columns.Add(New DataColumn("Caption", GetType(String)))
        ' Holds the raw ProjectNumber for the URLs, separate from the encoded Number that is
        ' displayed.
        data.Columns.Add(New DataColumn("pNumber", GetType(String)))

        Dim row As DataRow, job As WebXml.Logins.Job

        For Each job In GetLoginXmlObject.MyJobs
            ' A job is kept only if it starts before midnight tonight and has not ended yet at the
            ' time of the request. For today D, a job from D-3 to D+1 09:00 is kept, as is one
            ' ending D 18:00 when requested before then, while one starting D+1 00:00 is skipped.
            If job.EndDate < Now Or job.StartDate >= Today.AddDays(1) Then Continue For

            row = data.NewRow
            row.Item("Number") = System.Web.HttpUtility.HtmlEncode(job.Number)
            row.Item("Start") = job.StartDate
            ' The caption is encoded, but the GetNewGfxByNewEntry output for the last update date
            ' is appended unencoded.
            row.Item("Caption") = System.Web.HttpUtility.HtmlEncode(job.Caption) & " " & GetNewGfxByNewEntry(job.LastUpdateDate)
            row.Item("pNumber") = job.ProjectNumber

            data.Rows.Add(row)
        Next

        ' The GridView binds the DataTable through its DefaultView, so rows appear by start
        ' ascending, then by caption text.
        data.DefaultView.Sort = "Start, Caption"

        Me.GridView1.DataSource = data
        Me.GridView1.DataBind()
    End Sub

    Private Sub GridView1_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        ' Set before FillMe rebinds, so the bind uses the new page.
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
            Return "Meine laufenden Jobs"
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
