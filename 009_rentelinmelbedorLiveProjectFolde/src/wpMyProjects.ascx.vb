' Web part that lists the logged-in user's projects in a paged GridView, with each number and name
' linking to that project's page. Page_Load loads the settings into _oSettings before FillMe,
' which rebuilds the five grid columns, fills a DataTable from the login object's MyProjects and
' binds it. GridView1_PageIndexChanging calls FillMe again for the new page. During binding,
' GridView1_RowCreated colours the State cell from the configured project state colour and blanks
' its text.
Imports System
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class wpMyProjects2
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


        ' The columns are rebuilt on every call; without the clear, each rebind would append five
        ' more columns.
        GridView1.Columns.Clear()

        Dim oBoundField As BoundField

        Dim oColHyperLinkField As New HyperLinkField
        oColHyperLinkField.DataTextField = "Number"
        oColHyperLinkField.HeaderText = "Nummer"
        ' Number is both the link text and the project parameter, and it holds the HTML-encoded
        ' value from the table, so the link carries the encoded form.
        oColHyperLinkField.DataNavigateUrlFields = New String() {"Number"}
        oColHyperLinkField.DataNavigateUrlFormatString = WebpartCompactFramework.GlobalFunctions.GetAppPath & "/Project.aspx?project={0}"
        GridView1.Columns.Add(oColHyperLinkField)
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
        ' Columns are sized by index, so the state column must stay fourth both here and in the
        ' table, where RowCreated reads Row.Item(3).
        GridView1.Columns(3).ItemStyle.Width = New Unit(0, UnitType.Pixel)

        oColHyperLinkField = New HyperLinkField
        oColHyperLinkField.DataTextField = "Caption"
        oColHyperLinkField.HeaderText = "Projektname"
        oColHyperLinkField.DataNavigateUrlFields = New String() {"Number"}
        oColHyperLinkField.DataNavigateUrlFormatString = WebpartCompactFramework.GlobalFunctions.GetAppPath & "/Project.aspx?project={0}"
        GridView1.Columns.Add(oColHyperLinkField)


        Dim oDT As New DataTable
        oDT.Columns.Add(New DataColumn("Number", GetType(String)))
        oDT.Columns.Add(New DataColumn("Start", GetType(Date)))
        oDT.Columns.Add(New DataColumn("End", GetType(Date)))
        oDT.Columns.Add(New DataColumn("State", GetType(String)))
        oDT.Columns.Add(New DataColumn("Caption", GetType(String)))

        Dim oLogin As WebXml.Logins.Login
        oLogin = WebpartCompactFramework.GlobalFunctions.GetLoginXmlObject()
        Dim oRow As DataRow
        Dim oItem As WebXml.Logins.Project
        For Each oItem In oLogin.MyProjects
            oRow = oDT.NewRow
            oRow.Item("Number") = System.Web.HttpUtility.HtmlEncode(oItem.Number)
            oRow.Item("Start") = oItem.StartDate
            oRow.Item("End") = oItem.EndDate
            ' The project state id is stored as text and becomes part of the settings key looked
            ' up in GridView1_RowCreated.
            oRow.Item("State") = oItem.IdProjectState
            ' The name is encoded before GetNewGfxByNewEntry's suffix is appended, so the suffix
            ' is emitted exactly as returned.
            oRow.Item("Caption") = System.Web.HttpUtility.HtmlEncode(oItem.Caption) & " " & WebpartCompactFramework.GlobalFunctions.GetNewGfxByNewEntry(oItem.LastUpdateDate)
            oDT.Rows.Add(oRow)
        Next
        ' The bound DefaultView orders rows by start date, then by the caption string including
        ' its suffix.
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
        ' Load has already bound the grid with the old index; rebinding here after setting
        ' PageIndex shows the chosen page.
        GridView1.PageIndex = e.NewPageIndex
        FillMe()
    End Sub

    ''' <summary>
    ''' Handles the RowCreated event of the GridView1 control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.Web.UI.WebControls.GridViewRowEventArgs" /> instance containing the event data.</param>
    Private Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
        ' DataItem is Nothing for rows recreated from view state on a postback, so colouring
        ' happens only during an actual bind.
        If e.Row.RowType = DataControlRowType.DataRow And Not e.Row.DataItem Is Nothing Then
            ' Reads ProjectState.<state>.Color, converts it to ARGB and drops the two alpha hex
            ' digits. For example, -65536 gives Hex FFFF0000 and the colour #FF0000. The stored
            ' value needs a nonzero alpha byte for Hex to return eight digits.
            e.Row.Cells(3).Style.Item("background") = "url(" & WebpartCompactFramework.GlobalFunctions.GetAppPath() & "/Images/jobFadeBg.png) #" & Hex(System.Drawing.Color.FromArgb(CInt(WebpartCompactFramework.GlobalFunctions.GetWebPropertyValueByName("ProjectState." & DirectCast(e.Row.DataItem, DataRowView).Row.Item(3) & ".Color", Me._oSettings))).ToArgb).Substring(2) & " repeat-x 0px -20px"
            ' Clearing the state in the source row before the cell is bound leaves only the
            ' coloured strip visible.
            DirectCast(e.Row.DataItem, DataRowView).Row.Item(3) = ""
        End If
    End Sub

    Public Property CatalogIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.CatalogIconImageUrl
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property Description() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Description
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public ReadOnly Property Subtitle() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Subtitle
        Get

        End Get
    End Property

    Public Property Title() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Title
        Get
            ' Returns this fixed title; assignments through the setter have no effect.
            Return "Meine Projekte"
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property TitleIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleIconImageUrl
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property TitleUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleUrl
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

End Class
