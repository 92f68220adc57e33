' Lists every task from GetLoginXmlObject.MyTasks with its due date, and for finished tasks its
' completion date, in a paged grid web part. Page_Load fetches the settings and calls FillMe.
' FillMe rebuilds the three columns and a fresh DataTable on each request, sorts the rows by due
' and completion date, and binds them. Unlike the job and project panels, it applies no date
' filter. The paging handler sets the new index and reruns FillMe.
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework.GlobalFunctions
Imports System.Web.UI.WebControls


Partial Class wpMyTasks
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

        ' The columns are added in code, so clearing them keeps the second FillMe of a paging
        ' postback from doubling them.
        GridView1.Columns.Clear()

        Dim oBoundField As New System.Web.UI.WebControls.BoundField
        With oBoundField
            .DataField = "Caption"
            .HeaderText = "Bezeichnung"
            ' The field does not encode because the loop encodes the caption itself and appends
            ' GetNewGfxByNewEntry output that must render as it is.
            .HtmlEncode = False
        End With
        Me.GridView1.Columns.Add(oBoundField)

        oBoundField = New System.Web.UI.WebControls.BoundField
        With oBoundField
            .DataField = "Due"
            .HeaderText = "Fällig am"
            .DataFormatString = "{0:d}"
        End With
        Me.GridView1.Columns.Add(oBoundField)

        ' Counting from the Caption column added first after the clear, index 1 is Due here and
        ' index 2 below is Complete.
        Me.GridView1.Columns(1).ItemStyle.Width = New Unit(70, UnitType.Pixel)

        oBoundField = New System.Web.UI.WebControls.BoundField
        With oBoundField
            .DataField = "Complete"
            .HeaderText = "Erledigt"
            .DataFormatString = "{0:d}"
        End With

        Me.GridView1.Columns.Add(oBoundField)

        Me.GridView1.Columns(2).ItemStyle.Width = New Unit(70, UnitType.Pixel)

        Dim data As New DataTable
        data.Columns.Add(New DataColumn("Caption", GetType(String)))
        data.Columns.Add(New DataColumn("Due", GetType(DateTime)))
        data.Columns.Add(New DataColumn("Complete", GetType(DateTime)))

        Dim row As DataRow, task As WebXml.Logins.Task

        For Each task In GetLoginXmlObject.MyTasks
            row = data.NewRow
            row.Item("Caption") = System.Web.HttpUtility.HtmlEncode(task.Caption) & " " & GetNewGfxByNewEntry(task.LastUpdateDate)
            row.Item("Due") = task.ToDoDate
            ' An unfinished task leaves Complete as DBNull, which shows as an empty cell whatever
            ' its CompleteDate holds.
            If task.Finalized = True Then
                row.Item("Complete") = task.CompleteDate
            End If

            data.Rows.Add(row)
        Next

        ' The GridView binds through the DefaultView, where DBNull sorts before any date in
        ' ascending order, so among tasks due on the same day the unfinished ones come first.
        data.DefaultView.Sort = "Due, Complete"

        Me.GridView1.DataSource = data
        Me.GridView1.DataBind()
    End Sub

    Private Sub GridView1_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        ' The index is set before FillMe rebinds so the bind shows the requested page.
        Me.GridView1.PageIndex = e.NewPageIndex
        FillMe()
    End Sub

    Private Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
    End Sub

#Region " Not in use "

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
            Return "Meine Aufgaben"
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property CatalogIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.CatalogIconImageUrl
        Get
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
