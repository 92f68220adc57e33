Imports C1.Win.C1FlexGrid

''' <summary>
''' The program's list grid: the first intIdFields columns hold record ids and stay hidden, the
''' column in idColumn gives SelectedId, strColFormats formats the columns after the ids (one entry
''' per column, in order), and a double click or Enter on a row raises SelChoosed with its id.
''' Fill it between Prepare and Refresh.
''' </summary>
Public Class CustomFlexGrid
    Inherits C1FlexGrid

    Public Event SelChoosed(ByVal id As Integer)
    Public Event IdAfterUpdate(ByVal id As Integer, ByVal strColName As String, ByVal sender As Object, ByVal e As RowColEventArgs)
    Public Event ChangeCustomHeader(ByVal strFieldname As String, ByRef strNewCustomName As String)

    Public strColFormats() As String
    Public strSpFieldnames As String
    Public blnEdit As Boolean
    Public idColumn As Integer
    Public intIdFields As Integer = 1

    ' Set by the designers, kept for the callers.
    Public arrKeepVisibleCols As Object
    Public arrUnvisibleMenus As Object
    Public blnAllowColMove, blnAutoSizeCols, blnAutoSizeHeight, blnEditColsFormated As Boolean
    Public blnFieldChooser, blnInitMenuEveryTime, blnSetSelectedRowOnRefresh, blnUnvisibleCurrencyCols As Boolean
    Public CopyHiddenFieldsButNotIds As Boolean
    Public intFixedColSize As Integer
    Public intLastSelectedRow As Integer
    Public intLeaveColorsOnHighlight As Object
    Public oXMLSettings As XmlDocument
    Public strColIndexs As String
    Public strInstanceName As String
    Public strXmlFilename As String
    Public strXmlPath As String

    ''' <summary>Stops drawing until Refresh, while the grid is filled.</summary>
    Public Sub Prepare()
        Me.Redraw = False
    End Sub

    ''' <summary>Hides the id columns, formats the others, lets the caller rename headers and draws.</summary>
    Public Overrides Sub Refresh()
        For intCol As Integer = 0 To Me.Cols.Count - 1
            Me.Cols(intCol).Visible = intCol >= intIdFields
            Dim intFormat As Integer = intCol - intIdFields
            If strColFormats IsNot Nothing AndAlso intFormat >= 0 AndAlso intFormat < strColFormats.Length Then
                Me.Cols(intCol).Format = strColFormats(intFormat)
            End If
            If Me.Rows.Fixed > 0 AndAlso Me.Rows.Count > 0 AndAlso Me(0, intCol) IsNot Nothing Then
                Dim strNewName As String = CStr(Me(0, intCol))
                RaiseEvent ChangeCustomHeader(CStr(Me(0, intCol)), strNewName)
                Me(0, intCol) = strNewName
            End If
        Next
        If blnAutoSizeCols Then Me.AutoSizeCols()
        Me.Redraw = True
        MyBase.Refresh()
    End Sub

    ''' <summary>The id of the row at the cursor, 0 where there is none.</summary>
    Public Property SelectedId() As Integer
        Get
            If Me.Row < Me.Rows.Fixed OrElse Me.Row >= Me.Rows.Count Then Return 0
            Return CInt(Val(Me(Me.Row, idColumn)))
        End Get
        Set(ByVal value As Integer)
            For intRow As Integer = Me.Rows.Fixed To Me.Rows.Count - 1
                If CInt(Val(Me(intRow, idColumn))) = value Then
                    Me.Select(intRow, Math.Max(Me.Col, Me.Cols.Fixed))
                    Exit Property
                End If
            Next
        End Set
    End Property

    ''' <summary>The selected rows (ListBox selection), else the row at the cursor.</summary>
    Public Property SelectedRows() As Integer()
        Get
            Dim lst As New List(Of Integer)
            For intRow As Integer = Me.Rows.Fixed To Me.Rows.Count - 1
                If Me.Rows(intRow).Selected Then lst.Add(intRow)
            Next
            If lst.Count = 0 AndAlso Me.Row >= Me.Rows.Fixed AndAlso Me.Row < Me.Rows.Count Then lst.Add(Me.Row)
            Return lst.ToArray()
        End Get
        Set(ByVal value As Integer())
            For intRow As Integer = 0 To Me.Rows.Count - 1
                Me.Rows(intRow).Selected = Array.IndexOf(value, intRow) >= 0
            Next
        End Set
    End Property

    Public Property SelectedIds() As Integer()
        Get
            Dim lst As New List(Of Integer)
            For Each intRow As Integer In Me.SelectedRows
                lst.Add(CInt(Val(Me(intRow, idColumn))))
            Next
            Return lst.ToArray()
        End Get
        Set(ByVal value As Integer())
            Dim lst As New List(Of Integer)
            For intRow As Integer = Me.Rows.Fixed To Me.Rows.Count - 1
                If Array.IndexOf(value, CInt(Val(Me(intRow, idColumn)))) >= 0 Then lst.Add(intRow)
            Next
            Me.SelectedRows = lst.ToArray()
        End Set
    End Property

    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        MyBase.OnDoubleClick(e)
        If Me.SelectedId > 0 Then RaiseEvent SelChoosed(Me.SelectedId)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Enter AndAlso Me.SelectedId > 0 Then RaiseEvent SelChoosed(Me.SelectedId)
    End Sub
End Class
