Imports System.Collections.Generic
Imports System.IO
Imports System.Text
Imports System.Drawing

Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml.Projects.Jobs
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class wpJobs
    Inherits System.Web.UI.UserControl
    Implements System.Web.UI.WebControls.WebParts.IWebPart

    Private _WpTitle As String = "Jobs"
    ''' <summary>
    ''' This is the pixel width of one day column, and the table width below is derived from it.
    ''' </summary>
    Private DAYWIDTH As Integer = 120
    Private strProjectNumber As String = WebpartCompactFramework.GlobalFunctions.GetProjectSession()
    Private oProject As WebXml.Projects.Project = Nothing

#Region "Page Based Functions"

    ''' <summary>
    ''' Page Load Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' FillPanelWithJobDiagram reads oProject, so it must be loaded first.
        oProject = WebpartCompactFramework.GlobalFunctions.GetProjectFileObject(WebpartCompactFramework.GlobalFunctions.GetProjectSession())
        FillPanelWithJobDiagram(pnlJobs)

    End Sub

    ''' <summary>
    ''' Check ACL for given Job
    ''' </summary>
    ''' <param name="Project"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckCurrentUserACLAcces(ByVal Project As WebXml.Projects.Project) As Boolean

        Dim ret As Boolean = False

        ' A missing project means no access.
        If Project Is Nothing Then Return False

        ' Only the first ACL entry for the current user counts, and only its View flag is
        ' returned.
        For Each acl As WebXml.ACL In Project.ACLs
            If (acl.IdAddress = WebpartCompactFramework.GlobalFunctions.GetCurrentUserIdAddress) Then
                ret = acl.View
                Exit For
            End If

        Next

        If ret = False Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Fill the panel with the job diagram
    ''' </summary>
    ''' <param name="Panel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FillPanelWithJobDiagram(ByRef Panel As Panel) As Boolean

        Dim ret As Boolean = False

        Dim oJobList As New List(Of Job)

        Dim _scalePeriodStartDate As DateTime

        Dim _minJobStartDate As DateTime
        Dim _maxJobEndDate As DateTime

        Dim CurrentJobStartDate As DateTime
        Dim i As Integer = 0

        Dim sCellDays As Int64

        Dim NewRow As TableRow
        Dim NewCel As TableCell


        'seed jobs
        For Each SeedJob As Job In oProject.Jobs
            For Each acl As WebXml.ACL In SeedJob.ACLs
                If (acl.IdAddress = WebpartCompactFramework.GlobalFunctions.GetCurrentUserIdAddress) Then
                    ret = acl.View
                    Exit For
                End If
            Next
            ' A job with no ACL entry for the current user is left out. The first matching entry
            ' decides.
            If ret = True Then oJobList.Add(SeedJob)
            ' This resets the flag for each job; otherwise a job with no matching entry would take
            ' the previous job's View value.
            ret = False
        Next

        ' When the user may view no jobs, nothing is added to the panel and False is returned.
        If oJobList.Count <= 0 Then Return False

        oJobList.Sort(AddressOf SortJobByStartDateASC)
        _minJobStartDate = oJobList(0).StartDate
        'loop until list is empty
        'and pop these elements which have an initial no overlap

        oJobList.Sort(AddressOf SortJobByEndDateASC)
        _maxJobEndDate = oJobList(oJobList.Count - 1).EndDate
        ' The header draws sCellDays + 1 columns. Example: earliest start on the 1st and latest
        ' end on the 5th at midnight gives 4, so 5 day columns.
        sCellDays = Microsoft.VisualBasic.DateAndTime.DateDiff(DateInterval.Day, _minJobStartDate, _maxJobEndDate)
        'END SET TIME SPAN STARTDATE TO ENDDATE 

        'create table
        Dim oTable As New Table

        oTable.CellPadding = 3
        oTable.CellSpacing = 0
        oTable.BorderWidth = 0

        'Add the Days to Row
        NewRow = New TableRow
        NewRow.CssClass = "WPJobLineHead"

        CurrentJobStartDate = _minJobStartDate
        For c As Integer = 0 To CInt(sCellDays)
            NewCel = New TableCell
            NewCel.CssClass = "WPJobLineHead"
            NewCel.Width = New Unit(DAYWIDTH, UnitType.Pixel)
            NewCel.Text = CurrentJobStartDate.Date
            CurrentJobStartDate = CurrentJobStartDate.AddDays(1)
            NewRow.Cells.Add(NewCel)
        Next
        oTable.Rows.Add(NewRow)

        ' Load The Jobs and create the content
        _scalePeriodStartDate = _minJobStartDate
        Dim _scaleStartDate As DateTime = _minJobStartDate
        i = 0

        Dim DeleteJobs As New List(Of Job)
        Dim CurrentJob As Job
        Dim oLPFSettings As WebXml.Settings.Settings = WebpartCompactFramework.GlobalFunctions.GetLPFSettingsObject()
        Dim TableHeight As Integer = 42

        Do While oJobList.Count <> 0

            NewRow = New TableRow
            NewRow.Height = New Unit(30, UnitType.Pixel)
            NewRow.VerticalAlign = VerticalAlign.Top
            For Each tmpJob As Job In oJobList

                CurrentJob = tmpJob

                ' A job joins this row only if it starts after the end of the last job placed in
                ' the row. The other branch lets a job starting on the first chart day open a row.
                ' Because the list is in end-date order, the first job of every pass always
                ' qualifies, so each pass removes at least one job and the loop ends.
                If CurrentJob.StartDate > _scaleStartDate Or (CurrentJob.StartDate = _minJobStartDate And _scaleStartDate = _scalePeriodStartDate) Then

                    ' get empty column span with correct days
                    i = CInt(GetDaysByDates(If(NewRow.Cells.Count = 0, _scaleStartDate, _scaleStartDate.AddDays(1)), CurrentJob.StartDate.AddDays(-1)))
                    ' For an Integer, Nothing is 0, so only a positive gap adds a blank cell.
                    If i > Nothing Then
                        SetSpanColumn(i, NewRow)
                    End If

                    ' load jobs
                    SetJobColumn(GetDaysByDates(CurrentJob.StartDate, CurrentJob.EndDate), "<div style=""padding:3px;""><b>" & System.Web.HttpUtility.HtmlEncode(CurrentJob.Number) & "</b> " & WebpartCompactFramework.GlobalFunctions.GetNewGfxByNewEntry(CurrentJob.LastUpdateDateHeader) & "<br>" & System.Web.HttpUtility.HtmlEncode(CurrentJob.Caption) & "</div>", NewRow, CurrentJob.IdJobState, oLPFSettings)
                    ' Later jobs in this row must start after this end date.
                    _scaleStartDate = CurrentJob.EndDate
                    ' job is finished, add to delete list
                    DeleteJobs.Add(CurrentJob)
                End If

            Next

            'Delete Finished Jobs
            For c As Integer = 0 To DeleteJobs.Count - 1
                oJobList.Remove(DeleteJobs(c))
            Next

            oTable.Rows.Add(NewRow)
            _scalePeriodStartDate = _minJobStartDate
            _scaleStartDate = _minJobStartDate
            ' The frame height is 42 px for the header plus 40 px per job row. Example: 3 rows
            ' give 162 px.
            TableHeight = TableHeight + 40
        Loop

        ' calc width
        Try
            ' The width is header cells × the first cell's width. Example: 5 days × 120 px = 600
            ' px. If the header has no cells, the exception is swallowed and the table gets no
            ' explicit width.
            oTable.Width = New Unit((oTable.Rows(0).Cells.Count * oTable.Rows(0).Cells(0).Width.Value), UnitType.Pixel)
        Catch
        End Try

        Dim sb As New System.Text.StringBuilder()
        Dim sw As New StringWriter(sb)
        Dim htmlTW As New HtmlTextWriter(sw)
        oTable.RenderControl(htmlTW)
        Panel.Controls.Add(CreateFrameWithContent("JobLine", "100%", TableHeight.ToString(), sb.ToString()))

        Return True

    End Function

    ''' <summary>
    ''' Set a column with spaned days
    ''' </summary>
    ''' <param name="Cells"></param>
    ''' <param name="Row"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetSpanColumn(ByVal Cells As Integer, ByRef Row As TableRow) As Boolean

        ' A zero span adds no cell.
        If Cells = Nothing Then Return False

        Dim EmptyColumnSpan As New TableCell
        EmptyColumnSpan.ColumnSpan = Cells 'before
        Row.Cells.Add(EmptyColumnSpan)

        Return True

    End Function

    ''' <summary>
    ''' set a column with some days and job because we have a triangle chart
    ''' </summary>
    ''' <param name="Cells"></param>
    ''' <param name="Text"></param>
    ''' <param name="Row"></param>
    ''' <param name="IdJobstate"></param>
    ''' <param name="oSettings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetJobColumn(ByVal Cells As Integer, ByVal Text As String, ByRef Row As TableRow, ByVal IdJobstate As Integer, ByVal oSettings As WebXml.Settings.Settings) As Boolean

        ' A job spanning zero days adds no cell.
        If Cells = Nothing Then Return False

        Dim Column As New TableCell
        Column.ColumnSpan = Cells
        ' The state colour goes through Color.FromArgb and Hex, and the first two hex digits (the
        ' alpha byte) are dropped. Example: &HFF336699 becomes "FF336699", then "336699".
        Column.Style("background") = "url(" & WebpartCompactFramework.GlobalFunctions.GetAppPath & "/Images/jobFadeBg.png) #" & Hex(Color.FromArgb(CInt(WebpartCompactFramework.GlobalFunctions.GetWebPropertyValueByName("JobState." & IdJobstate & ".Color", oSettings))).ToArgb).Substring(2) & " repeat-x"
        Column.Text = Text
        Row.Cells.Add(Column)

        Return True

    End Function

    ''' <summary>
    ''' get the days between two dates
    ''' </summary>
    ''' <param name="Date1"></param>
    ''' <param name="Date2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDaysByDates(ByVal Date1 As DateTime, ByVal Date2 As DateTime) As Long

        ' The end day is counted too. Example: the 3rd to the 5th gives 3 columns, and a single
        ' day gives 1.
        Return Microsoft.VisualBasic.DateAndTime.DateDiff(DateInterval.Day, Date1, Date2.AddDays(1))

    End Function

#End Region

#Region "List Sort Functions"

    ''' <summary>
    ''' Sort function for Joblist object
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SortJobByStartDateASC(ByVal x As Job, ByVal y As Job) As Integer

        Return x.StartDate.CompareTo(y.StartDate)

    End Function

    ''' <summary>
    ''' Sort function for Joblist object
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SortJobByEndDateASC(ByVal x As Job, ByVal y As Job) As Integer

        Return x.EndDate.CompareTo(y.EndDate)

    End Function

#End Region

#Region "HTML Functions"

    ''' <summary>
    ''' Create an IFrame to handle a good HTML Interface
    ''' </summary>
    ''' <param name="FrameName"></param>
    ''' <param name="Width"></param>
    ''' <param name="Height"></param>
    ''' <param name="Content"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateFrameWithContent(ByVal FrameName As String, ByVal Width As String, ByVal Height As String, ByVal Content As String) As LiteralControl

        Dim iFrame As New LiteralControl()
        Content = SetHTMLBody(Content)

        ' FrameName is used both as the element id and as a JavaScript variable prefix, so it must
        ' be a valid identifier.
        iFrame.Text = "<iframe src=""about:blank"" width=""" & Width & """ height=""" & Height & """ frameborder=""0"" scrolling=""auto"" id=""" & FrameName & """ name=""" & FrameName & """></iframe>"
        iFrame.Text &= "<script type=""text/javascript"">"
        iFrame.Text &= "var " & FrameName & "_doc = document.getElementById(""" & FrameName & """).contentWindow.document;"
        iFrame.Text &= FrameName & "_doc.open();"
        ' Line breaks become spaces and the content is JavaScript-string encoded. "/" is escaped
        ' so a "</" inside the content cannot end the surrounding script element.
        iFrame.Text &= FrameName & "_doc.write(""" & System.Web.HttpUtility.JavaScriptStringEncode(Content.Replace(Chr(13) & Chr(10), " ").Replace(vbCrLf, " ")).Replace("/", "\/") & """);"
        iFrame.Text &= FrameName & "_doc.close();"
        iFrame.Text &= "</script> "

        Return iFrame

    End Function

    ''' <summary>
    ''' Create an HTML Body with some Stylesheets
    ''' </summary>
    ''' <param name="Content"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetHTMLBody(ByVal Content As String) As String

        Dim HTMLBody As New StringBuilder

        HTMLBody.Append("<html>")
        HTMLBody.Append("<head><link href=""App_Themes/Default/ps_live_project_folder_frame.css"" type=""text/css"" rel=""stylesheet"" /></head>")
        HTMLBody.Append("<body class=""root"">" & Content & "</body>")
        HTMLBody.Append("</html>")

        Return HTMLBody.ToString

    End Function

#End Region

#Region "Webpart Interface Functions"

    ''' <summary>
    ''' Get/Set Webpart Catalog Icon Image Url
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CatalogIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.CatalogIconImageUrl
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ''' <summary>
    ''' Get/Set Webpart Title
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Title() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Title
        Get
            Return _WpTitle
        End Get
        Set(ByVal value As String)
            _WpTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Set/Get Webpart Description
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Description() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Description
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ''' <summary>
    ''' Get Webpart Subtitle
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Subtitle() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Subtitle
        Get

        End Get
    End Property

    ''' <summary>
    ''' Get/Set  IWebpart Titleiconimageurl
    ''' </summary>
    ''' <remarks></remarks>
    Public Property TitleIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleIconImageUrl
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ''' <summary>
    ''' Get/Set Webparts Titleurl
    ''' </summary>
    ''' <remarks></remarks>
    Public Property TitleUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleUrl
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

#End Region

End Class
