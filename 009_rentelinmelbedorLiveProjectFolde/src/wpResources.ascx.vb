' Builds a day-by-day resource chart for the project in the current session. On load it reads the
' settings and the project. It then keeps the jobs whose resource-function-allocation ACL grants
' the current user View, gathers their allocations and finds the overall date range. It lays out a
' server-side Table with one header cell per day, then for each allocation a bar row followed by
' one row per assigned resource, each bar offset and sized in DAYWIDTH pixels per day. The table
' is rendered to an HTML string and written into an iframe by client script.
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.Classes
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml.Projects.Jobs
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml.Projects
Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebXml
Partial Public Class wpResources
    Inherits System.Web.UI.UserControl
    Implements System.Web.UI.WebControls.WebParts.IWebPart

    ''' <summary>
    ''' Default web part title, returned by Title until a caller assigns another.
    ''' </summary>
    Private _WpTitle As String = "Ressourcen"
    ''' <summary>
    ''' Pixel width of one day column; bar offsets and widths are multiples of it, so changing it
    ''' rescales the whole chart.
    ''' </summary>
    Dim DAYWIDTH As Integer = 120
    ''' <summary>
    ''' Read once, when the control is constructed, from the session's project.
    ''' </summary>
    Dim strProjectNumber As String = GlobalFunctions.GetProjectSession
    Dim oProject As WebXml.Projects.Project = Nothing
    Dim oSettings As Settings.Settings

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Settings and project must be loaded before the diagram is built, because the row helpers
        ' read oSettings and the fill reads oProject.
        oSettings = GetLPFSettingsObject()
        oProject = GetProjectFileObject(GetProjectSession)
        FillPanelWithJobDiagram(pnlRessources)
    End Sub

    ''' <summary>
    ''' Returns the View flag of the first ACL entry whose IdAddress matches the current user; with
    ''' no project, no matching entry, or a match without View it returns False.
    ''' </summary>
    Private Function CheckCurrentUserACLAcces(ByVal Project As WebXml.Projects.Project) As Boolean
        Dim bHasAccess As Boolean = False
        If Project Is Nothing Then
            Return False
        End If
        For Each oACL As ACL In Project.ACLs
            If oACL.IdAddress = GetCurrentUserIdAddress() Then
                bHasAccess = oACL.View
                Exit For
            End If
        Next
        If bHasAccess = False Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False and adds nothing to the panel when no visible allocation exists; otherwise it
    ''' adds the iframe literal and returns True. Only the panel's Controls collection is changed.
    ''' </summary>
    Private Function FillPanelWithJobDiagram(ByRef Panel As Panel) As Boolean
        Dim bHasAccess As Boolean = False
        Dim oJobList As New Generic.List(Of Job)
        Dim oRFAList As New Generic.List(Of ResourceFunctionAllocation)
        For Each oJob In oProject.Jobs
            ' Only the first ACL entry for the current user decides; its View flag is taken even
            ' if a later entry for the same user differs.
            For Each oACL In oJob.ACLsRessourceFunctionAllocations
                If oACL.IdAddress = GetCurrentUserIdAddress() Then
                    bHasAccess = oACL.View
                    Exit For
                End If
            Next
            If bHasAccess Then
                oJobList.Add(oJob)
            End If
            ' Reset for each job so a grant on one job does not carry over to the next.
            bHasAccess = False
        Next
        For Each oJob In oJobList
            For Each oResourceFunctionAllocation In oJob.ResourceFunctionAllocations
                oRFAList.Add(oResourceFunctionAllocation)
            Next
        Next
        ' Stopping on an empty list also keeps the oRFAList(0) lookup below from running on an
        ' empty list.
        If oRFAList.Count = 0 Then
            Return False
        End If
        Dim StartDate As DateTime
        Dim EndDate As DateTime
        ' Sorting by start gives the earliest start, sorting by end gives the latest end, and the
        ' final sort by start sets the order of the rows.
        oRFAList.Sort(AddressOf SortRFAByStartDateASC)
        StartDate = oRFAList(0).StartDate
        oRFAList.Sort(AddressOf SortRFAByEndDateASC)
        EndDate = oRFAList(oRFAList.Count - 1).EndDate
        oRFAList.Sort(AddressOf SortRFAByStartDateASC)
        ' Whole days between earliest start and latest end; the 1st to the 5th of a month gives 4,
        ' and the header loop below runs 0 to 4, giving five day cells.
        Dim DateDif As Long = DateDiff(Microsoft.VisualBasic.DateInterval.Day, StartDate, EndDate)

        Dim i As Integer = 0
        Dim y As Integer = 0
        Dim currentStartDate As DateTime
        Dim currentEndDate As DateTime
        Dim oTable As Table
        Dim oRow As TableRow
        Dim oCell As TableCell
        Dim theDate As DateTime
        oTable = New Table
        oTable.CellPadding = 0
        oTable.CellSpacing = 0
        oTable.BorderStyle = BorderStyle.None
        oTable.BorderWidth = Unit.Pixel(0)
        oRow = New TableRow
        oRow.CssClass = "WPJobLineHead"
        theDate = StartDate
        For y = 0 To DateDif
            oCell = New TableCell
            oCell.CssClass = "WPJobLineHead"
            ' Header cells are drawn 7 pixels narrower than DAYWIDTH.
            oCell.Width = New Unit(DAYWIDTH - 7, UnitType.Pixel)
            ' CStr of a midnight date gives the date alone, in the current culture's format.
            oCell.Text = CStr(theDate.Date)
            theDate = theDate.AddDays(1)
            oRow.Cells.Add(oCell)
        Next
        oTable.Rows.Add(oRow)
        oTable.Rows.Add(GetEmptyTableRowSpacer())
        Dim LastRFAEndDate As DateTime
        LastRFAEndDate = StartDate
        For Each oRFA In oRFAList
            ' i counts days from the chart start through the allocation start, both ends included.
            ' An allocation starting on StartDate gives i = 1 and a zero margin, and one starting
            ' two days later gives i = 3 and a 240-pixel margin. y is the inclusive length: the
            ' 1st to the 3rd gives 3, a 360-pixel bar.
            i = CInt(GetDaysByDates(StartDate, oRFA.StartDate))
            y = CInt(GetDaysByDates(oRFA.StartDate, oRFA.EndDate))
            oRow = New TableRow
            oCell = New TableCell
            ' The function name is HTML-encoded; the output of GetNewGfxByNewEntry and the dates
            ' are appended as they are.
            Dim funcTable As Table = GetTableFunctionHead(i, y, "<b>" & System.Web.HttpUtility.HtmlEncode(oRFA.ResourceFunction) & "</b> " & GetNewGfxByNewEntry(oRFA.LastUpdateDate) & "<br> (" & oRFA.StartDate & " - " & oRFA.EndDate & ")")
            oCell.Controls.Add(funcTable)
            ' Each bar cell spans every day column, so the nested table's margin alone positions
            ' the bar.
            oCell.ColumnSpan = CInt(DateDif + 1)
            oRow.Cells.Add(oCell)
            oTable.Rows.Add(oRow)
            ' Each resource gets its own row, placed with the same i and y as its function's bar.
            For Each oResource In oRFA.ResourceAllocations
                oRow = New TableRow
                oCell = New TableCell
                Dim customerTable As Table = GetTableCustomerFunction(i, y, System.Web.HttpUtility.HtmlEncode(oResource.Displayname) & " " & GetNewGfxByNewEntry(oResource.LastUpdateDate), oResource.IdResourceAllocationState)
                oCell.Controls.Add(customerTable)
                oCell.ColumnSpan = CInt(DateDif + 1)
                oRow.Cells.Add(oCell)
                oTable.Rows.Add(oRow)
            Next
            ' A spacer row separates one allocation group from the next.
            oTable.Rows.Add(GetEmptyTableRowSpacer)
        Next

        ' The table is rendered to a string rather than added as a control, because script writes
        ' it into the iframe.
        Dim sb As New System.Text.StringBuilder
        Dim sw As New System.IO.StringWriter(sb)
        Dim htw As System.Web.UI.HtmlTextWriter = New System.Web.UI.HtmlTextWriter(sw)
        oTable.RenderControl(htw)
        Panel.Controls.Add(CreateFrameWithContent("ResouceLines", "100%", "200", sb.ToString))

        Return True
    End Function
    ''' <summary>
    ''' MarginDays is the one-based day index from GetDaysByDates, which is why one is subtracted;
    ''' Days is the bar length in days. The first cell holds a 12-pixel image, and the row carries a
    ''' repeating background image over a grey color.
    ''' </summary>
    Private Function GetTableFunctionHead(ByVal MarginDays As Integer, ByVal Days As Long, ByVal Caption As String) As Table
        Dim oTable As Table
        Dim oRow As TableRow
        Dim oCell As TableCell
        oTable = New Table
        oRow = New TableRow
        oCell = New TableCell
        oTable.Style.Add("margin-left", CStr((MarginDays - 1) * DAYWIDTH))
        oTable.Width = New Unit(Days * DAYWIDTH, UnitType.Pixel)
        oTable.CellSpacing = 2
        oCell.Width = Unit.Pixel(12)
        oCell.Text = "<img src=""" & GetAppPath() & "/Images/mw.jpg"">"
        oRow.Cells.Add(oCell)
        oCell = New TableCell
        oRow.Style.Add("background", "url(" & GetAppPath() & "/Images/resrowt.jpg) repeat-x #CDCDCD")
        oCell.Text = Caption
        oRow.Cells.Add(oCell)
        oTable.Rows.Add(oRow)
        Return oTable
    End Function

    ''' <summary>
    ''' Uses the same geometry as GetTableFunctionHead. State picks which of the three JobState
    ''' color settings fills the row background, and any other state leaves the row without a
    ''' background.
    ''' </summary>
    Private Function GetTableCustomerFunction(ByVal MarginDays As Integer, ByVal Days As Long, ByVal Caption As String, ByVal State As Integer) As Table
        Dim oTable As Table
        Dim oRow As TableRow
        Dim oCell As TableCell
        oTable = New Table
        oRow = New TableRow
        oCell = New TableCell
        oTable.Style.Add("margin-left", CStr((MarginDays - 1) * DAYWIDTH))
        oTable.Width = New Unit(Days * DAYWIDTH, UnitType.Pixel)
        If State = 1 Then
            ' The setting becomes an ARGB integer. Hex gives its eight hex digits and Substring(2)
            ' drops the alpha pair, so FF336699 becomes the CSS color #336699.
            oRow.Style.Add("background", "url(" & GetAppPath() & "/Images/jobFadeBg.png) #" & Hex(Color.FromArgb(GetWebPropertyValueByName("JobState.1.Color", oSettings)).ToArgb).Substring(2) & " repeat-x 0 -10")
        End If
        If State = 2 Then
            oRow.Style.Add("background", "url(" & GetAppPath() & "/Images/jobFadeBg.png) #" & Hex(Color.FromArgb(GetWebPropertyValueByName("JobState.2.Color", oSettings)).ToArgb).Substring(2) & " repeat-x 0 -10")
        End If
        If State = 3 Then
            oRow.Style.Add("background", "url(" & GetAppPath() & "/Images/jobFadeBg.png) #" & Hex(Color.FromArgb(GetWebPropertyValueByName("JobState.3.Color", oSettings)).ToArgb).Substring(2) & " repeat-x 0 -10")
        End If
        oCell.Text = Caption
        oRow.Cells.Add(oCell)
        oTable.Rows.Add(oRow)
        Return oTable
    End Function
    ''' <summary>
    ''' A one-cell row holding a non-breaking space, so the empty row still takes up height.
    ''' </summary>
    Private Function GetEmptyTableRowSpacer() As TableRow
        Dim oRow As TableRow
        Dim oCell As TableCell
        oRow = New TableRow
        oCell = New TableCell
        oCell.Text = "&nbsp;"
        oRow.Cells.Add(oCell)
        Return oRow
    End Function
    ''' <summary>
    ''' Adding a day to Date2 counts both ends: the 1st to the 3rd gives 3, and the same date twice
    ''' gives 1.
    ''' </summary>
    Private Function GetDaysByDates(ByVal Date1 As DateTime, ByVal Date2 As DateTime) As Long
        Return DateDiff(Microsoft.VisualBasic.DateInterval.Day, Date1, Date2.AddDays(1))
    End Function

    ''' <summary>
    ''' Comparison delegates for List.Sort, ascending by start date or by end date.
    ''' </summary>
    Private Shared Function SortRFAByStartDateASC(ByVal x As ResourceFunctionAllocation, ByVal y As ResourceFunctionAllocation) As Integer
        Return x.StartDate.CompareTo(y.StartDate)
    End Function

    Private Shared Function SortRFAByEndDateASC(ByVal x As ResourceFunctionAllocation, ByVal y As ResourceFunctionAllocation) As Integer
        Return x.EndDate.CompareTo(y.EndDate)
    End Function

    ''' <summary>
    ''' Emits an empty iframe followed by a script that opens the frame's document, writes the
    ''' wrapped content and closes it. FrameName serves as the element id, the frame name and the
    ''' prefix of the script variable, so it has to be a valid JavaScript identifier.
    ''' </summary>
    Private Function CreateFrameWithContent(ByVal FrameName As String, ByVal Width As String, ByVal Height As String, ByVal Content As String) As LiteralControl
        Dim oLiteral As New LiteralControl()
        Content = SetHTMLBody(Content)
        oLiteral.Text = "<iframe src=""about:blank"" width=""" & Width & """ height=""" & Height & """ frameborder=""0"" scrolling=""auto"" id=""" & FrameName & """ name=""" & FrameName & """></iframe>"
        oLiteral.Text = oLiteral.Text & "<script type=""text/javascript"">"
        oLiteral.Text = oLiteral.Text & "var " & FrameName & "_doc = document.getElementById(""" & FrameName & """).contentWindow.document;"
        oLiteral.Text = oLiteral.Text & FrameName & "_doc.open();"
        ' Content is escaped for a double-quoted script string. Line breaks become spaces, and
        ' backslashes and quotes are escaped. Escaping "/" keeps a "</" in the content from ending the script
        ' block, and JavaScript reads \; and \: as plain characters.
        oLiteral.Text = oLiteral.Text & FrameName & "_doc.write(""" & Content.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace("" & Chr(13) & Chr(10), " ").Replace(vbLf, " ").Replace("\", "\\").Replace("/", "\/").Replace(";", "\;").Replace(":", "\:").Replace("""", "\""") & """);"
        oLiteral.Text = oLiteral.Text & FrameName & "_doc.close();"
        oLiteral.Text = oLiteral.Text & "</script> "
        Return oLiteral
    End Function

    ''' <summary>
    ''' Wraps the content in a full HTML page so the iframe loads the frame stylesheet, which is
    ''' linked by a path relative to the page.
    ''' </summary>
    Private Function SetHTMLBody(ByVal Content As String) As String
        Dim TextBuilder As New System.Text.StringBuilder
        TextBuilder.Append("<html>")
        TextBuilder.Append("<head><link href=""App_Themes/Default/ps_live_project_folder_frame.css"" type=""text/css"" rel=""stylesheet"" /></head>")
        TextBuilder.Append("<body class=""root"">" & Content & "</body>")
        TextBuilder.Append("</html>")
        Return TextBuilder.ToString
    End Function

    ''' <summary>
    ''' Only Title keeps a value; this and the remaining IWebPart members return Nothing and ignore
    ''' assignments.
    ''' </summary>
    Public Property CatalogIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.CatalogIconImageUrl
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property Description() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Description
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public ReadOnly Property Subtitle() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Subtitle
        Get
            Return Nothing
        End Get
    End Property

    Public Property Title() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Title
        Get
            Return _WpTitle
        End Get
        Set(ByVal value As String)
            _WpTitle = value
        End Set
    End Property

    Public Property TitleIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleIconImageUrl
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property TitleUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleUrl
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

End Class
