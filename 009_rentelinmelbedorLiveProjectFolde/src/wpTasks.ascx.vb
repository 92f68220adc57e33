Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml.Projects
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework.GlobalFunctions
Imports System.Web
Imports System.Web.UI.WebControls


Partial Class wpTasks
    Inherits System.Web.UI.UserControl
    Implements System.Web.UI.WebControls.WebParts.IWebPart

    ''' <summary>
    ''' Loaded on each Load, but nothing else in this control reads it.
    ''' </summary>
    Private _oSettings As WebXml.Settings.Settings

    ''' <summary>
    ''' The grid is rebuilt on every request, postbacks included, so it always reflects the current
    ''' project file.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _oSettings = WebpartCompactFramework.GlobalFunctions.GetLPFSettingsObject()
        FillMe()
    End Sub

    Private Sub FillMe()
        ' FillMe runs on Load and again from PageIndexChanging in the same request. The grid keeps
        ' its columns across calls, so without this Clear they would be added twice.
        GridView1.Columns.Clear()

        Dim bfCaption As BoundField
        bfCaption = New BoundField
        bfCaption.DataField = "Caption"
        bfCaption.HeaderText = "Bezeichnung"
        ' Encoding is turned off because each caption is encoded when its row is built. This lets
        ' the output of GetNewGfxByNewEntry appended to it reach the cell unescaped.
        bfCaption.HtmlEncode = False
        GridView1.Columns.Add(bfCaption)

        Dim bound As BoundField
        bound = New BoundField
        bound.DataField = "Due"
        bound.HeaderText = "Fällig am"
        bound.DataFormatString = "{0:d}"
        GridView1.Columns.Add(bound)
        ' The index follows the order of adding: Caption is 0, Due is 1 and Complete is 2, so the
        ' Due and Complete columns are fixed at 70 pixels.
        GridView1.Columns(1).ItemStyle.Width = New Unit(70, UnitType.Pixel)

        bound = New BoundField
        bound.DataField = "Complete"
        bound.HeaderText = "Erledigt"
        bound.DataFormatString = "{0:d}"
        GridView1.Columns.Add(bound)
        GridView1.Columns(2).ItemStyle.Width = New Unit(70, UnitType.Pixel)

        Dim dt As New DataTable

        dt.Columns.Add(New DataColumn("Caption", GetType(String)))
        dt.Columns.Add(New DataColumn("Due", GetType(DateTime)))
        dt.Columns.Add(New DataColumn("Complete", GetType(DateTime)))

        Dim dr As DataRow

        ' The project comes from the file named by the project held in the session, so every job
        ' and task shown belongs to that one project.
        Dim oProject As WebXml.Projects.Project = GetProjectFileObject(GetProjectSession)
        Dim oJob As WebXml.Projects.Jobs.Job
        Dim oTask As WebXml.Projects.Jobs.Task
        Dim oACL As WebXml.ACL
        Dim blnView As Boolean = False

        ' For each job, visibility is decided by the first entry in ACLsTasks whose IdAddress
        ' equals the current user's. If no entry matches, blnView stays False and all of that
        ' job's tasks are left out.
        For Each oJob In oProject.Jobs
            blnView = False
            For Each oACL In oJob.ACLsTasks
                If oACL.IdAddress = GetCurrentUserIdAddress() Then
                    blnView = oACL.View
                    Exit For
                End If
            Next
            If blnView = True Then
                For Each oTask In oJob.Tasks
                    dr = dt.NewRow
                    dr.Item("Caption") = HttpUtility.HtmlEncode(oTask.Caption) & " " & GetNewGfxByNewEntry(oTask.LastUpdateDate)
                    dr.Item("Due") = oTask.ToDoDate
                    ' Unfinished tasks leave Complete as DBNull, so the Erledigt cell stays empty.
                    If oTask.Finalized = True Then
                        dr.Item("Complete") = oTask.CompleteDate
                    End If
                    dt.Rows.Add(dr)
                Next
            End If
        Next

        ' Binding a DataTable uses its DefaultView, so rows appear ordered by due date. Ties are
        ' broken by completion date, across all visible jobs, not grouped per job.
        dt.DefaultView.Sort = "Due, Complete"

        GridView1.DataSource = dt
        GridView1.DataBind()
    End Sub

    Private Sub GridView1_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        ' The grid has no data source control behind it, so paging only takes effect once the new
        ' index is set and the data is bound again.
        GridView1.PageIndex = e.NewPageIndex
        FillMe()
    End Sub

    Private Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated

    End Sub

    Property CatalogIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.CatalogIconImageUrl
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Property Description() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Description
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ReadOnly Property Subtitle() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Subtitle
        Get

        End Get
    End Property

    ''' <summary>
    ''' The title is fixed. Assigned values are dropped, and the remaining IWebPart getters return
    ''' Nothing.
    ''' </summary>
    Property Title() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Title
        Get
            Return "Aufgaben"
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Property TitleIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleIconImageUrl
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Property TitleUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleUrl
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property


End Class
