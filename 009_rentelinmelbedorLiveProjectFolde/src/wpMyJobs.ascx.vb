' Web part that lists the logged-in user's jobs in a paged GridView, with each row linking to the
' project the job belongs to. Page_Load loads the settings into _oSettings and then calls FillMe,
' which rebuilds the five grid columns, copies the jobs from the login object into a DataTable and
' binds it. GridView1_PageIndexChanging runs FillMe again for the new page. While rows are bound,
' GridView1_RowCreated paints the State cell with that job state's configured colour, so the
' settings must be loaded before binding starts.
Imports System
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class wpMyJobs
    Inherits System.Web.UI.UserControl
    Implements System.Web.UI.WebControls.WebParts.IWebPart
    Dim _oSettings As WebXml.Settings.Settings

    ''' <summary>
    ''' Handles the Load event of the Page control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _oSettings = WebpartCompactFramework.GlobalFunctions.GetLPFSettingsObject()
        FillMe()
    End Sub

    ''' <summary>
    ''' Fills the me.
    ''' </summary>
    Private Sub FillMe()


        ' Columns are added in code on every call, so clearing first stops repeated calls, such as
        ' a page change after Load, from stacking duplicate columns.
        GridView1.Columns.Clear()

        Dim oBoundField As BoundField

        Dim oColHyperLinkField As New HyperLinkField
        oColHyperLinkField.DataTextField = "Number"
        oColHyperLinkField.HeaderText = "Nummer"
        ' The link uses the job's project number rather than the job number, so both link columns
        ' open the owning project's page.
        oColHyperLinkField.DataNavigateUrlFields = New String() {"pNumber"}
        oColHyperLinkField.DataNavigateUrlFormatString = WebpartCompactFramework.GlobalFunctions.GetAppPath & "/Project.aspx?project={0}"
        GridView1.Columns.Add(oColHyperLinkField)
        ' Columns are styled by position, so indexes 0 to 3 depend on the order in which they are
        ' added here.
        GridView1.Columns(0).ItemStyle.Width = New Unit(75, UnitType.Pixel)

        oBoundField = New BoundField
        oBoundField.DataField = "Start"
        oBoundField.HeaderText = "Von"
        oBoundField.DataFormatString = "{0:d}"
        GridView1.Columns.Add(oBoundField)
        GridView1.Columns(1).ItemStyle.Width = New Unit(70, UnitType.Pixel)

        oBoundField = New BoundField
        oBoundField.DataField = "End"
        oBoundField.HeaderText = "Bis"
        oBoundField.DataFormatString = "{0:d}"
        GridView1.Columns.Add(oBoundField)
        GridView1.Columns(2).ItemStyle.Width = New Unit(70, UnitType.Pixel)

        oBoundField = New BoundField
        oBoundField.DataField = "State"
        oBoundField.HeaderText = " "
        GridView1.Columns.Add(oBoundField)
        ' A zero width leaves the state cell to show only the background strip set in
        ' GridView1_RowCreated.
        GridView1.Columns(3).ItemStyle.Width = New Unit(0, UnitType.Pixel)

        oColHyperLinkField = New HyperLinkField
        oColHyperLinkField.DataTextField = "Caption"
        oColHyperLinkField.HeaderText = "Jobname"
        oColHyperLinkField.DataNavigateUrlFields = New String() {"pNumber"}
        oColHyperLinkField.DataNavigateUrlFormatString = WebpartCompactFramework.GlobalFunctions.GetAppPath & "/Project.aspx?project={0}"
        GridView1.Columns.Add(oColHyperLinkField)


        Dim oDT As New DataTable
        oDT.Columns.Add(New DataColumn("Number", GetType(String)))
        oDT.Columns.Add(New DataColumn("Start", GetType(Date)))
        oDT.Columns.Add(New DataColumn("End", GetType(Date)))
        ' State must stay the fourth table column, because GridView1_RowCreated reads it as
        ' Row.Item(3).
        oDT.Columns.Add(New DataColumn("State", GetType(String)))
        oDT.Columns.Add(New DataColumn("Caption", GetType(String)))
        oDT.Columns.Add(New DataColumn("pNumber", GetType(String)))

        Dim oLogin As WebXml.Logins.Login
        oLogin = WebpartCompactFramework.GlobalFunctions.GetLoginXmlObject()
        Dim oRow As DataRow
        Dim oItem As WebXml.Logins.Job
        For Each oItem In oLogin.MyJobs
            oRow = oDT.NewRow
            ' Number and Caption are HTML-encoded before they become hyperlink text.
            oRow.Item("Number") = System.Web.HttpUtility.HtmlEncode(oItem.Number)
            oRow.Item("Start") = oItem.StartDate
            oRow.Item("End") = oItem.EndDate
            oRow.Item("State") = oItem.IdJobState
            ' The suffix from GetNewGfxByNewEntry is appended after the encoding, so it is emitted
            ' exactly as returned.
            oRow.Item("Caption") = System.Web.HttpUtility.HtmlEncode(oItem.Caption) & " " & WebpartCompactFramework.GlobalFunctions.GetNewGfxByNewEntry(oItem.LastUpdateDate)
            oRow.Item("pNumber") = oItem.ProjectNumber
            oDT.Rows.Add(oRow)
        Next
        ' Binding to a DataTable goes through its DefaultView, so rows appear ordered by start
        ' date and then by the caption string, which includes the encoded name and the appended
        ' suffix.
        oDT.DefaultView.Sort = "Start, Caption"
        GridView1.DataSource = oDT
        GridView1.DataBind()


    End Sub

    ''' <summary>
    ''' Handles the PageIndexChanging event of the GridView1 control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.Web.UI.WebControls.GridViewPageEventArgs" /> instance containing the event data.</param>
    Private Sub GridView1_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        ' Load has already bound the grid with the old index; binding again after setting
        ' PageIndex renders the requested page.
        GridView1.PageIndex = e.NewPageIndex
        FillMe()
    End Sub

    ''' <summary>
    ''' Handles the RowCreated event of the GridView1 control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.Web.UI.WebControls.GridViewRowEventArgs" /> instance containing the event data.</param>
    Private Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
        ' DataItem is only set while the grid is being bound, so rows rebuilt from view state on a
        ' postback skip this block.
        If e.Row.RowType = DataControlRowType.DataRow And Not e.Row.DataItem Is Nothing Then
            ' Builds the key JobState.<state>.Color, converts its setting to an Integer ARGB value
            ' and writes it as hex, with Substring(2) dropping the alpha digits. For example,
            ' -16776961 gives Hex FF0000FF and the colour #0000FF. The alpha byte must be nonzero
            ' so that Hex yields eight digits.
            e.Row.Cells(3).Style.Item("background") = "url(" & WebpartCompactFramework.GlobalFunctions.GetAppPath() & "/Images/jobFadeBg.png) #" & Hex(System.Drawing.Color.FromArgb(CInt(WebpartCompactFramework.GlobalFunctions.GetWebPropertyValueByName("JobState." & DirectCast(e.Row.DataItem, DataRowView).Row.Item(3) & ".Color", Me._oSettings))).ToArgb).Substring(2) & " repeat-x 0px -20px"
            ' RowCreated runs before the row's fields are bound, so blanking the state in the
            ' underlying row leaves the cell showing only the coloured strip.
            DirectCast(e.Row.DataItem, DataRowView).Row.Item(3) = ""
        End If
    End Sub

#Region "Implementation"
    ''' <summary>
    ''' Icon for WebPart.
    ''' </summary>
    Public Property CatalogIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.CatalogIconImageUrl
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' WebPart description, not supported at this time.
    ''' </summary>
    Public Property Description() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Description
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' Little Subtitle next to title, not supported at this time.
    ''' </summary>
    Public ReadOnly Property Subtitle() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Subtitle
        Get

        End Get
    End Property

    ''' <summary>
    ''' WebPart Head 
    ''' </summary>
    Public Property Title() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Title
        Get
            ' Returns this fixed title; anything assigned through the setter is discarded.
            Return "Meine Jobs"
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' WebPart TitleIconImageUrl (Image next to WebPart Title) 
    ''' </summary>
    Public Property TitleIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleIconImageUrl
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' Makes WebPart Title clickable if set.
    ''' </summary>
    Public Property TitleUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleUrl
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property
#End Region

End Class
