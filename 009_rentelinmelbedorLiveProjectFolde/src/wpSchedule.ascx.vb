' Shows a paged list of appointments from the jobs of the current project for which the current
' user holds View in the job-appointment ACL. On every load FillMe rebuilds the GridView columns
' in code. It then fills a DataTable with one row per visible appointment and binds it sorted by
' start date and caption. Changing the page sets the new index and calls FillMe again, since the
' data is rebuilt on each request.
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.Classes
Imports System.Web.UI.WebControls
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework
Partial Public Class wpSchedule
    Inherits System.Web.UI.UserControl
    Implements System.Web.UI.WebControls.WebParts.IWebPart

    Private _oSettings As WebXml.Settings.Settings
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _oSettings = GlobalFunctions.GetLPFSettingsObject
        FillMe()
    End Sub
    Private Sub FillMe()
        ' Columns are cleared first because FillMe runs on every load and again on paging, and
        ' would otherwise add the three columns each time.
        GridView1.Columns.Clear()
        Dim oField As System.Web.UI.WebControls.BoundField
        oField = New BoundField
        oField.DataField = "Start"
        oField.HeaderText = "Von"
        ' "{0:d}" shows the short date of the current culture, without the time.
        oField.DataFormatString = "{0:d}"
        GridView1.Columns.Add(oField)
        ' Index 0 and index 1 refer to the columns just added, so each width must be set after its
        ' Add.
        GridView1.Columns(0).ItemStyle.Width = New Unit(70, UnitType.Pixel)
        oField = New BoundField
        oField.DataField = "End"
        oField.HeaderText = "Bis"
        oField.DataFormatString = "{0:d}"
        GridView1.Columns.Add(oField)
        GridView1.Columns(1).ItemStyle.Width = New Unit(70, UnitType.Pixel)
        oField = New BoundField
        oField.DataField = "Caption"
        oField.HeaderText = "Bezeichnung"
        ' Encoding is off because the caption is already encoded below and carries the output of
        ' GetNewGfxByNewEntry.
        oField.HtmlEncode = False
        GridView1.Columns.Add(oField)
        Dim oAppointmentTable As DataTable = New DataTable
        oAppointmentTable.Columns.Add(New DataColumn("Start", GetType(DateTime)))
        oAppointmentTable.Columns.Add(New DataColumn("End", GetType(DateTime)))
        oAppointmentTable.Columns.Add(New DataColumn("Caption", GetType(String)))
        Dim oRow As DataRow
        Dim CurrentProject As WebXml.Projects.Project
        CurrentProject = GlobalFunctions.GetProjectFileObject(GlobalFunctions.GetProjectSession())
        Dim HasAccess As Boolean = False

        For Each oJob As WebXml.Projects.Jobs.Job In CurrentProject.Jobs
            ' Only the first ACL entry for the current user counts; its View flag decides.
            For Each oACL As WebXml.ACL In oJob.ACLsJobAppointments
                If oACL.IdAddress = GlobalFunctions.GetCurrentUserIdAddress() Then
                    HasAccess = oACL.View
                    Exit For
                End If
            Next
            If HasAccess Then
                For Each JobAppointment As WebXml.Projects.Jobs.JobAppointment In oJob.JobAppointments
                    oRow = oAppointmentTable.NewRow
                    oRow("Start") = JobAppointment.StartDate
                    oRow("End") = JobAppointment.EndDate
                    oRow("Caption") = System.Web.HttpUtility.HtmlEncode(JobAppointment.Caption) & " " & GlobalFunctions.GetNewGfxByNewEntry(JobAppointment.LastUpdateDate)
                    oAppointmentTable.Rows.Add(oRow)
                Next
            End If
            ' Reset for each job so access on one job does not carry over to the next.
            HasAccess = False
        Next
        ' Binding a DataTable goes through its DefaultView, so this sort applies to the grid;
        ' appointments with equal start order by caption.
        oAppointmentTable.DefaultView.Sort = "Start, Caption"
        GridView1.DataSource = oAppointmentTable
        GridView1.DataBind()
    End Sub
    Private Sub GridView1_PageIndexChanging(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        ' The page index is set before rebinding so the DataBind in FillMe shows the requested
        ' page.
        GridView1.PageIndex = e.NewPageIndex
        FillMe()
    End Sub
    Private Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated

    End Sub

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
    ''' Returns the fixed title "Termine" and ignores assignments; the other IWebPart getters here
    ''' have empty bodies and so return Nothing.
    ''' </summary>
    Public Property Title() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Title
        Get
            Return "Termine"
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

End Class
