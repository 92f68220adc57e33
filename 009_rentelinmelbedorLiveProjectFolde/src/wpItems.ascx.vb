' Shows the current project's material as a grid. Each job the current user may view is listed,
' followed by its groups, categories, subcategories and items, flattened into one table in
' depth-first order. A Type column records the level, from 1 for a job to 5 for an item, and
' captions carry an indent prefix per level. Page load rebuilds the columns and rebinds on every
' request, and paging sets the page and rebinds. During binding, rows of levels 1 to 4 get a group
' style and have their caption stretched across the quantity cell, so only item rows show a
' quantity.
Imports System.Data
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports System.Xml.XPath
Imports System.Xml.Xsl

Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework.GlobalFunctions

Partial Public Class wpItems
    Inherits System.Web.UI.UserControl
    Implements System.Web.UI.WebControls.WebParts.IWebPart


#Region "Private Properties"
    Dim _oSettings As WebXml.Settings.Settings
#End Region

#Region "Events"

#Region "Page Load"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _oSettings = GetLPFSettingsObject()
        FillMe()
    End Sub
#End Region

#End Region

#Region "Sub 'FillMe'"
    ' ''' <summary>
    ' ''' Füllt die Seite mit den Informationen
    ' ''' </summary>
    Private Sub FillMe()

        ' Clearing avoids duplicate columns when FillMe runs again for paging in the same request.
        GridView1.Columns.Clear()

        Dim column As New BoundField
        column.DataField = "Quantity"
        column.HeaderText = "Anzahl"
        GridView1.Columns.Add(column)
        ' Index 0 is the quantity column, the first one added after the clear. Its cell class is
        ' leftalgin as spelled.
        GridView1.Columns(0).ItemStyle.Width = New Unit(50, UnitType.Pixel)
        GridView1.Columns(0).ItemStyle.CssClass = "leftalgin"

        column = New BoundField
        column.DataField = "Caption"
        column.HeaderText = "Bezeichnung"
        ' Captions carry &nbsp indentation markup, so encoding is off here. The text parts are
        ' encoded in FillMe before the indent is prefixed.
        column.HtmlEncode = False
        GridView1.Columns.Add(column)

        ' Caption labels per level.
        Dim jobLabel As String = "Job"
        Dim groupLabel As String = "Gruppe"
        Dim categoryLabel As String = "Kategorie"
        Dim subcategoryLabel As String = "Warengruppe"

        Dim dTable As New DataTable
        ' Type must stay the first table column, because both row event handlers read the level
        ' through Row(0).
        dTable.Columns.Add(New DataColumn("Type", GetType(System.Int32)))
        dTable.Columns.Add(New DataColumn("Quantity", GetType(System.Int32)))
        dTable.Columns.Add(New DataColumn("Caption", GetType(System.String)))

        Dim projectObject As WebXml.Projects.Project = GetProjectFileObject(GetProjectSession)
        Dim dRow As DataRow
        Dim rightView As Boolean = False

        For Each job As WebXml.Projects.Jobs.Job In projectObject.Jobs
            rightView = False
            ' Visibility is decided per job only, from the first entry in ACLsGroups whose address
            ' is the current user's. Every group, category, subcategory and item under a visible
            ' job is then listed without further checks. A job with no matching entry is skipped
            ' along with its whole subtree.
            For Each acl As WebXml.ACL In job.ACLsGroups
                If acl.IdAddress = GetCurrentUserIdAddress() Then
                    rightView = acl.View
                    Exit For
                End If
            Next
            If rightView Then
                dRow = dTable.NewRow
                dRow("Type") = 1
                ' Levels above items get quantity 0; that cell is removed during binding, so the 0
                ' does not show.
                dRow("Quantity") = 0
                ' Label, number and caption are encoded together, e.g. job number 7 with caption
                ' A&B becomes Job: 7 A&amp;B.
                dRow("Caption") = HttpUtility.HtmlEncode(jobLabel & ": " & job.Number & " " & job.Caption)
                dTable.Rows.Add(dRow)
                For Each group As WebXml.Projects.Jobs.Group In job.Groups
                    dRow = dTable.NewRow
                    dRow("Type") = 2
                    dRow("Quantity") = 0
                    ' The indent is four &nbsp per level: group 4, category 8, subcategory 12.
                    ' Jobs and items get none.
                    dRow("Caption") = "&nbsp&nbsp&nbsp&nbsp" & HttpUtility.HtmlEncode(groupLabel & ": " & group.caption)
                    dTable.Rows.Add(dRow)
                    For Each category As WebXml.Projects.Jobs.Category In group.Categories
                        dRow = dTable.NewRow
                        dRow("Type") = 3
                        dRow("Quantity") = 0
                        dRow("Caption") = "&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp" & HttpUtility.HtmlEncode(categoryLabel & ": " & category.Caption)
                        dTable.Rows.Add(dRow)
                        For Each subcategory As WebXml.Projects.Jobs.Subcategory In category.Subcategories
                            dRow = dTable.NewRow
                            dRow("Type") = 4
                            dRow("Quantity") = 0
                            dRow("Caption") = "&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp" & HttpUtility.HtmlEncode(subcategoryLabel & ": " & subcategory.Caption)
                            dTable.Rows.Add(dRow)
                            For Each item As WebXml.Projects.Jobs.Item In subcategory.Items
                                dRow = dTable.NewRow
                                dRow("Type") = 5
                                ' Only item rows carry a real quantity and level 5, which the row
                                ' handlers treat as the one level shown as a normal two-cell row.
                                dRow("Quantity") = item.Quantity
                                ' Items get no label and no indent, so they start at the left edge
                                ' like job rows.
                                dRow("Caption") = HttpUtility.HtmlEncode(item.Caption)
                                dTable.Rows.Add(dRow)
                            Next
                        Next
                    Next
                Next
            End If
        Next

        GridView1.DataSource = dTable
        GridView1.DataBind()
    End Sub
#End Region

    Private Sub GridView1_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        ' Load has already bound the old page, so the new index is set and the table is rebuilt
        ' and bound again.
        GridView1.PageIndex = e.NewPageIndex
        FillMe()
    End Sub

    Private Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
        ' DataItem is present only while binding; rows recreated from view state on a postback
        ' carry no level and are skipped.
        If e.Row.RowType = DataControlRowType.DataRow And e.Row.DataItem IsNot Nothing Then
            ' ----------- Aktuelles Level abfragen
            If CType(e.Row.DataItem, DataRowView).Row(0) <> 5 Then
                e.Row.CssClass = "WPGridItemGroupStyle"
            End If
        End If
    End Sub

    Private Sub GridView1_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow And e.Row.DataItem IsNot Nothing Then
            ' ----------- Aktuelles Level abfragen
            If CType(e.Row.DataItem, DataRowView).Row(0) <> 5 Then
                ' For heading rows the caption cell is widened to two columns and the quantity
                ' cell is removed, so the row keeps the grid's two-column width. The span is set
                ' on Cells(1) before index 0 is removed; after the removal the caption is
                ' Cells(0).
                e.Row.Cells(1).ColumnSpan = 2
                e.Row.Cells.RemoveAt(0)
            End If
        End If
    End Sub

#Region "Interfaces IWebPart"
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

    Public Property Title() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Title
        Get
            ' Title gives the fixed heading Material for this web part.
            Return ("Material")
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
