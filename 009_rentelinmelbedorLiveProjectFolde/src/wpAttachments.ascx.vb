' Lists the current project's attachments that the current user may view, in a grid with file
' name, creation date and change date. On each load the settings object is fetched and FillMe
' rebuilds the grid columns. FillMe then fills a DataTable from the project's attachments,
' filtered by their ACL entries, sorts it by file name and binds it. Rows whose file exists link
' to Project.aspx, and the RowCreated handler marks the name cell of rows without a link. Paging
' rebinds through FillMe with the new page index.
Imports System.Data
Imports System
Imports System.Web.UI.WebControls.WebControl
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports System.Xml.XPath
Imports System.Xml.Xsl

Imports rentelin.melbedor.LiveProjectFolder.Web.Portal.WebpartCompactFramework.GlobalFunctions

Partial Public Class wpAttachments
    Inherits System.Web.UI.UserControl
    Implements System.Web.UI.WebControls.WebParts.IWebPart


#Region "Private Properties"
    Dim _oSettings As WebXml.Settings.Settings
#End Region

#Region "Events"

#Region "Page Load"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Load runs on every request, postbacks included, so the grid is rebuilt and bound before
        ' any grid event handler runs.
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

        Dim column As BoundField
        Dim columnAttachments As New HyperLinkField

        ' Columns are cleared first because FillMe runs a second time in a paging request; without
        ' this the three columns would be added again.
        GridView1.Columns.Clear()

        columnAttachments.DataTextField = "Filename"
        columnAttachments.HeaderText = "Dateiname"
        ' The URL is the Link value unchanged, since the format string only inserts it; Link
        ' itself is never shown as a column.
        columnAttachments.DataNavigateUrlFields = New String() {"Link"}
        columnAttachments.DataNavigateUrlFormatString = "{0}"

        GridView1.Columns.Add(columnAttachments)

        column = New BoundField
        column.DataField = "Created"
        column.HeaderText = "Erstellt"
        column.DataFormatString = "{0:d}"
        GridView1.Columns.Add(column)
        ' Index 1 is Created because the columns were cleared and then added in order: name 0,
        ' Created 1, Updated 2.
        GridView1.Columns(1).ItemStyle.Width = New Unit(70, UnitType.Pixel)

        column = New BoundField
        column.DataField = "Updated"
        column.HeaderText = "Geändert"
        column.DataFormatString = "{0:d}"
        GridView1.Columns.Add(column)
        GridView1.Columns(2).ItemStyle.Width = New Unit(70, UnitType.Pixel)

        ' These column names must match the DataTextField, DataNavigateUrlFields and DataField
        ' names set above for the binding to find them.
        Dim dTable As New DataTable
        dTable.Columns.Add(New DataColumn("Filename", GetType(System.String)))
        dTable.Columns.Add(New DataColumn("Created", GetType(System.DateTime)))
        dTable.Columns.Add(New DataColumn("Updated", GetType(System.DateTime)))
        dTable.Columns.Add(New DataColumn("Link", GetType(System.String)))

        Dim projectObject As WebXml.Projects.Project = GetProjectFileObject(GetProjectSession)
        Dim dRow As DataRow
        Dim rightView As Boolean = False

        For Each attachment As WebXml.Projects.Attachment In projectObject.Attachments
            rightView = False
            ' Only the first ACL entry whose address equals the current user's decides visibility,
            ' and later entries for the same address are ignored. With no matching entry the
            ' attachment stays hidden. For example, entries (user, View False) then (user, View
            ' True) hide it.
            For Each acl As WebXml.ACL In attachment.ACLs
                If acl.IdAddress = GetCurrentUserIdAddress() Then
                    rightView = acl.View
                    Exit For
                End If
            Next
            If rightView Then
                dRow = dTable.NewRow
                ' The file name is HTML-encoded, then a space and the result of
                ' GetNewGfxByNewEntry for the update date are appended without encoding.
                dRow("Filename") = HttpUtility.HtmlEncode(attachment.Filename) & " " & GetNewGfxByNewEntry(attachment.UpdateDate)
                dRow("Created") = attachment.CreationDate
                dRow("Updated") = attachment.UpdateDate
                ' An attachment whose file is not found still gets a row, but with an empty link,
                ' which the RowCreated handler uses to mark the cell.
                If CheckProjectFileExist(attachment.Filename) Then
                    ' The file name is URL-encoded for the query string, while the project number
                    ' is inserted as it is.
                    dRow("Link") = "/Project.aspx?project=" & projectObject.Number & "&file=" & HttpUtility.UrlEncode(attachment.Filename)
                Else
                    dRow("Link") = ""
                End If
                dTable.Rows.Add(dRow)
            End If
        Next

        ' A bound DataTable is shown through its DefaultView, so this sort applies. It sorts by
        ' the encoded display text, e.g. "a&b" sorts as "a&amp;b".
        dTable.DefaultView.Sort = "Filename"
        GridView1.DataSource = dTable
        GridView1.DataBind()
    End Sub
#End Region

    Private Sub GridView1_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        ' Load has already bound the old page, so the new index is set and the grid is filled and
        ' bound again.
        GridView1.PageIndex = e.NewPageIndex
        FillMe()
    End Sub

    Private Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
        ' DataItem is set only while the grid is being data-bound; rows recreated from view state
        ' on a postback have none and are skipped.
        If e.Row.RowType = DataControlRowType.DataRow And e.Row.DataItem IsNot Nothing Then
            ' An empty Link, the missing-file case, gives the name cell the class noFile.
            If String.IsNullOrEmpty(CType(e.Row.DataItem, DataRowView).Row("Link")) Then
                e.Row.Cells(0).CssClass = "noFile"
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
            ' Title gives the fixed heading Dokumente for this web part.
            Return ("Dokumente")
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
