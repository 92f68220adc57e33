''' <summary>
''' The selection dialog behind frmStockTypeManSel2, frmJobManSel2 and frmProjectManSel2: a keyword
''' box over a list that the stored procedure strProcedure fills (its first column the id). Ok
''' keeps the chosen ids in the enmSelectModal style.
''' </summary>
Public MustInherit Class frmSearchSel2
    Inherits System.Windows.Forms.Form

    Public intUserRight As mdlMain.enmUserRight
    ''' <summary>
    ''' Only enmSelectModal makes Ok store the chosen ids. With any other style, the dialog closes
    ''' without them and every Selected property returns Nothing.
    ''' </summary>
    Public enmStyle As mdlMain.enmSelectWindowStyle
    ''' <summary>
    ''' Stays Nothing until Ok is pressed in modal style, so Nothing means that the user cancelled
    ''' or that no modal selection was made.
    ''' </summary>
    Protected intSelectedIds() As Integer
    Private ReadOnly strProcedure As String
    Private pblnMultiSelect As Boolean

    ''' <summary>
    ''' Created in Load to watch txtSearch. Its RefreshNow event reloads the grid, so the search
    ''' runs from typing without a separate button.
    ''' </summary>
    Private WithEvents oRefreshDelay As rentelin.Framework.Windows.Forms.RefreshDelay
    Friend WithEvents txtSearch As New TextBox
    Friend WithEvents fgdSelect As New rentelin.Framework.Windows.Forms.CustomFlexGrid
    Friend WithEvents cmdOk As New Button
    Friend WithEvents cmdCancel As New Button

    ''' <summary>
    ''' Protected, so only subclasses create the dialog, each passing its caption and the name of
    ''' the stored procedure that fills the list. The anchors let the grid stretch and keep the
    ''' buttons at the bottom right when restored window settings change the size.
    ''' </summary>
    Protected Sub New(ByVal strCaption As String, ByVal strProcedure As String)
        MyBase.New()
        Me.strProcedure = strProcedure
        Me.Name = Me.GetType.Name
        Me.Text = strCaption
        Me.ClientSize = New Size(460, 400)
        Me.StartPosition = FormStartPosition.CenterScreen
        txtSearch.Name = "txtSearch"
        txtSearch.SetBounds(4, 8, 200, 20)
        fgdSelect.Name = "fgdSelect"
        fgdSelect.SetBounds(4, 36, 452, 324)
        fgdSelect.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' Single-row selection is the default. The blnMultiSelect setter switches to ListBox mode
        ' for picking several rows.
        fgdSelect.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        fgdSelect.AllowEditing = False
        ' With no fixed columns, the first column (the id) is an ordinary column.
        fgdSelect.Cols.Fixed = 0
        cmdOk.Name = "cmdOk"
        cmdOk.Text = "&Ok"
        cmdOk.SetBounds(292, 368, 80, 24)
        cmdOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Text = "&Abbrechen"
        ' Cancel closes the form without running cmdOk_Click, so intSelectedIds stays Nothing.
        cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        cmdCancel.SetBounds(376, 368, 80, 24)
        cmdCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Controls.AddRange(New Control() {txtSearch, fgdSelect, cmdOk, cmdCancel})
        ' Enter triggers cmdOk only while it is enabled, and that requires a selected row with an
        ' id above 0.
        Me.AcceptButton = cmdOk
        Me.CancelButton = cmdCancel
    End Sub

    Public Property blnMultiSelect() As Boolean
        Get
            Return pblnMultiSelect
        End Get
        Set(ByVal Value As Boolean)
            pblnMultiSelect = Value
            ' Only True changes the grid mode; assigning False afterwards keeps the ListBox mode
            ' already set.
            If Value = True Then
                fgdSelect.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
            End If
        End Set
    End Property

    ''' <summary>
    ''' Window settings are restored before the first fill. That fill runs with an empty search box,
    ''' so the list opens with every row the procedure returns for "%".
    ''' </summary>
    Private Sub frmSearchSel2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oFormSettings As New rentelin.Framework.Windows.Forms.ejFormSettings(Me, "rentelin software\melbedor 3.0", "OfficeWindowSettings.xml")
        oFormSettings.Load(rentelin.Framework.Windows.Forms.ejFormSettings.enmLoadSave.Xml, "OfficeForm", Nothing)
        oRefreshDelay = New rentelin.Framework.Windows.Forms.RefreshDelay(New Control() {txtSearch})
        FillfgdSelect()
    End Sub

    Private Sub FillfgdSelect()
        fgdSelect.Prepare()
        ' The procedure gets one parameter: asterisks become SQL wildcards and a trailing % is
        ' appended, so "Zoll*box" is sent as "Zoll%box%" and an empty box as "%". Only the first
        ' result table is shown.
        fgdSelect.DataSource = rentelin.Framework.Data.DataService.ExecuteDataSet(strProcedure, Replace(txtSearch.Text, "*", "%") & "%").Tables(0)
        fgdSelect.Refresh()
        ' Ok is disabled when the list is empty or the current row's id is not positive.
        cmdOk.Enabled = fgdSelect.SelectedId > 0
    End Sub

    Private Sub oRefreshDelay_RefreshNow(ByVal sender As Object) Handles oRefreshDelay.RefreshNow
        FillfgdSelect()
    End Sub

    Private Sub fgdSelect_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgdSelect.SelChange
        cmdOk.Enabled = fgdSelect.SelectedId > 0
    End Sub

    Private Sub fgdSelect_SelChoosed(ByVal id As Integer) Handles fgdSelect.SelChoosed
        ' Choosing a row in the grid goes through the same Ok path, but only when Ok is enabled,
        ' so a row without a valid id is ignored.
        If cmdOk.Enabled Then cmdOk_Click(Nothing, Nothing)
    End Sub

    Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        ' Down arrow moves from the search box into the grid, so selection works without the
        ' mouse.
        If e.KeyCode = Keys.Down Then fgdSelect.Focus()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If enmStyle = mdlMain.enmSelectWindowStyle.enmSelectModal Then
            If pblnMultiSelect Then
                intSelectedIds = fgdSelect.SelectedIds
            Else
                ' A single selection is still stored as a one-element array, so subclasses always
                ' read index 0 for the single object.
                intSelectedIds = New Integer() {fgdSelect.SelectedId}
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves under the same folder, file and "OfficeForm" key that Load reads, so the next dialog
    ''' of this type reopens with the same layout.
    ''' </summary>
    Private Sub frmSearchSel2_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        Dim oFormSettings As New rentelin.Framework.Windows.Forms.ejFormSettings(Me, "rentelin software\melbedor 3.0", "OfficeWindowSettings.xml")
        oFormSettings.Save(rentelin.Framework.Windows.Forms.ejFormSettings.enmLoadSave.Xml, "OfficeForm")
    End Sub
End Class

''' <summary>Picks articles (guimdStockType).</summary>
Public Class frmStockTypeManSel2
    Inherits frmSearchSel2

    Public Sub New()
        MyBase.New("Artikel auswählen", "guimdStockType")
    End Sub

    Public ReadOnly Property SelectedStockType() As rentelin.melbedor.ObjectModel.StockType
        Get
            ' Nothing means no Ok in modal style. Otherwise the first stored id builds the object,
            ' and the plural property wraps the whole array; the Job and Project dialogs below
            ' follow the same pattern.
            If intSelectedIds Is Nothing Then Return Nothing
            Return New rentelin.melbedor.ObjectModel.StockType(intSelectedIds(0))
        End Get
    End Property

    Public ReadOnly Property SelectedStockTypes() As rentelin.melbedor.ObjectModel.StockTypes
        Get
            If intSelectedIds Is Nothing Then Return Nothing
            Return New rentelin.melbedor.ObjectModel.StockTypes(intSelectedIds)
        End Get
    End Property
End Class

''' <summary>Picks jobs (guimdJob).</summary>
Public Class frmJobManSel2
    Inherits frmSearchSel2

    Public Sub New()
        MyBase.New("Auftrag auswählen", "guimdJob")
    End Sub

    Public ReadOnly Property SelectedJob() As rentelin.melbedor.ObjectModel.Job
        Get
            If intSelectedIds Is Nothing Then Return Nothing
            Return New rentelin.melbedor.ObjectModel.Job(intSelectedIds(0))
        End Get
    End Property

    Public ReadOnly Property SelectedJobs() As rentelin.melbedor.ObjectModel.Jobs
        Get
            If intSelectedIds Is Nothing Then Return Nothing
            Return New rentelin.melbedor.ObjectModel.Jobs(intSelectedIds)
        End Get
    End Property
End Class

''' <summary>Picks projects (guimdProject).</summary>
Public Class frmProjectManSel2
    Inherits frmSearchSel2

    Public Sub New()
        MyBase.New("Projekt auswählen", "guimdProject")
    End Sub

    Public ReadOnly Property SelectedProject() As rentelin.melbedor.ObjectModel.Project
        Get
            If intSelectedIds Is Nothing Then Return Nothing
            Return New rentelin.melbedor.ObjectModel.Project(intSelectedIds(0))
        End Get
    End Property

    Public ReadOnly Property SelectedProjects() As rentelin.melbedor.ObjectModel.Projects
        Get
            If intSelectedIds Is Nothing Then Return Nothing
            Return New rentelin.melbedor.ObjectModel.Projects(intSelectedIds)
        End Get
    End Property
End Class
