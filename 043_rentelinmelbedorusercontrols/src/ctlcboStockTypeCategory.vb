Imports rentelin.melbedor.ObjectModel

''' <summary>
''' A combo box whose drop-down is the tree of article categories: the groups
''' (StockTypeCategoryParent) with their categories (StockTypeCategory) below. A choice sets
''' intSelectedId to the group's or the category's id and blnChildCatSelected to whether it is a
''' category.
''' </summary>
Public Class ctlcboStockTypeCategory
    Inherits UserControl

    ''' <summary>
    ''' When True, choosing a group is ignored in tvwCategories_AfterSelect: the selection fields
    ''' keep their earlier values and the drop-down stays open, though the tree still highlights the
    ''' group's node.
    ''' </summary>
    Public blnAllowChildsOnly As Boolean
    Public blnChildCatSelected As Boolean
    ''' <summary>
    ''' When True, each accepted choice closes the drop-down; when False it stays open until the
    ''' user clicks outside it.
    ''' </summary>
    Public blnCloseOnClick As Boolean = True
    ''' <summary>
    ''' Holds a group id or a category id; only blnChildCatSelected tells which. It stays 0 until
    ''' the first accepted choice.
    ''' </summary>
    Public intSelectedId As Integer
    ''' <summary>
    ''' Set by RefreshTreeView to the first group read (lowest SortPosition, then Caption), or
    ''' Nothing when there are no groups.
    ''' </summary>
    Public oRootNode As TreeNode
    Public oSelectedNode As TreeNode
    Public SelectedStockTypeCategory As StockTypeCategory
    Public SelectedStockTypeCategoryParent As StockTypeCategoryParent

    Private WithEvents txtText As New TextBox
    Private WithEvents cmdDropDown As New Button
    Private WithEvents tvwCategories As New TreeView
    Private ReadOnly oDropDown As New ToolStripDropDown
    ''' <summary>
    ''' Wraps the tree so the ToolStripDropDown can show it as a popup; its size is set again on
    ''' each opening.
    ''' </summary>
    Private ReadOnly oHost As New ToolStripControlHost(tvwCategories)
    ''' <summary>
    ''' The tree's height in the drop-down; SetBoundsCore only ever raises it.
    ''' </summary>
    Private pintDropDownHeight As Integer = 128

    Public Sub New()
        txtText.ReadOnly = True
        txtText.Dock = DockStyle.Fill
        cmdDropDown.Text = "v"
        cmdDropDown.Width = 21
        cmdDropDown.Dock = DockStyle.Right
        Me.Controls.Add(txtText)
        Me.Controls.Add(cmdDropDown)
        oDropDown.Items.Add(oHost)
        oDropDown.Padding = Padding.Empty
    End Sub

    Public Property blnShowCheckbox() As Boolean
        Get
            Return tvwCategories.CheckBoxes
        End Get
        Set(ByVal value As Boolean)
            tvwCategories.CheckBoxes = value
        End Set
    End Property

    Public Property strDropDownText() As String
        Get
            Return txtText.Text
        End Get
        Set(ByVal value As String)
            txtText.Text = value
        End Set
    End Property

    ''' <summary>The control stays one line high; the largest height it is given is the drop-down's.</summary>
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
        ' A requested height goes to the drop-down, and the control keeps the text box's height.
        ' For example, a height of 200 sets the drop-down to 200, and a later 100 leaves it at 200
        ' because of Math.Max.
        If (specified And BoundsSpecified.Height) <> 0 Then pintDropDownHeight = Math.Max(pintDropDownHeight, height)
        MyBase.SetBoundsCore(x, y, width, txtText.PreferredHeight, specified)
    End Sub

    ''' <summary>Reads the groups and categories again.</summary>
    Public Sub RefreshTreeView()
        ' The tree is empty until this method runs, because the constructor does not load it.
        ' Clearing it does not reset oSelectedNode or the selection fields, which keep the earlier
        ' choice.
        tvwCategories.Nodes.Clear()
        oRootNode = Nothing
        ' Maps each group id to its node so that every category can be hung under its group in one
        ' pass.
        Dim oParents As New Dictionary(Of Integer, TreeNode)
        For Each row As DataRow In rentelin.Framework.Data.DataService.ExecuteDataSet("SELECT IdStockTypeCategoryParent, Caption FROM StockTypeCategoryParent ORDER BY SortPosition, Caption").Tables(0).Rows
            Dim oParent As New StockTypeCategoryParent With {.IdStockTypeCategoryParent = CInt(row(0)), .Caption = row(1).ToString}
            Dim oNode As TreeNode = tvwCategories.Nodes.Add(oParent.Caption)
            oNode.Tag = oParent
            oParents(oParent.IdStockTypeCategoryParent) = oNode
            If oRootNode Is Nothing Then oRootNode = oNode
        Next
        For Each row As DataRow In rentelin.Framework.Data.DataService.ExecuteDataSet("SELECT IdStockTypeCategory, IdStockTypeCategoryParent, Caption FROM StockTypeCategory ORDER BY SortPosition, Caption").Tables(0).Rows
            ' A NULL group id becomes an empty string, Val makes that 0, and the category then
            ' only shows if a group has id 0.
            Dim oCategory As New StockTypeCategory With {.IdStockTypeCategory = CInt(row(0)), .IdStockTypeCategoryParent = CInt(Val(row(1).ToString)), .Caption = row(2).ToString}
            ' Categories whose group was not read are left out of the tree.
            If Not oParents.ContainsKey(oCategory.IdStockTypeCategoryParent) Then Continue For
            oParents(oCategory.IdStockTypeCategoryParent).Nodes.Add(oCategory.Caption).Tag = oCategory
        Next
        tvwCategories.ExpandAll()
    End Sub

    Private Sub cmdDropDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDropDown.Click
        ' The tree takes the control's current width at each opening, so a resized control gives a
        ' drop-down of the same width.
        tvwCategories.Size = New Size(Me.Width, pintDropDownHeight)
        oHost.Size = tvwCategories.Size
        ' Opens the drop-down directly below the control, level with its left edge.
        oDropDown.Show(Me, New Point(0, Me.Height))
    End Sub

    Private Sub tvwCategories_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvwCategories.AfterSelect
        If blnAllowChildsOnly AndAlso TypeOf e.Node.Tag Is StockTypeCategoryParent Then Exit Sub
        oSelectedNode = e.Node
        ' The type of the node's Tag, not its depth in the tree, decides whether the choice is a
        ' category or a group.
        blnChildCatSelected = TypeOf e.Node.Tag Is StockTypeCategory
        If blnChildCatSelected Then
            SelectedStockTypeCategory = CType(e.Node.Tag, StockTypeCategory)
            SelectedStockTypeCategoryParent = Nothing
            intSelectedId = SelectedStockTypeCategory.IdStockTypeCategory
        Else
            SelectedStockTypeCategoryParent = CType(e.Node.Tag, StockTypeCategoryParent)
            SelectedStockTypeCategory = Nothing
            intSelectedId = SelectedStockTypeCategoryParent.IdStockTypeCategoryParent
        End If
        txtText.Text = e.Node.Text
        If blnCloseOnClick Then oDropDown.Close()
    End Sub
End Class
