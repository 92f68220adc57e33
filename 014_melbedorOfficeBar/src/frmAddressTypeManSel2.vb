' Shows address types in a grid so the user can pick one or several, or manage them, depending on
' the window style passed in. Load restores saved window settings, lays out the buttons for that
' style and fills the grid from the "guimdAddressType" data set. The grid is filtered by an
' optional caller condition and by the search box. Each refill and each selection change re-checks
' the buttons against the user-right flags. In the modal select style, Ok stores the choice in
' properties that the caller reads after the window closes.
Imports rentelin.Framework
Imports rentelin.melbedor.ObjectModel
Imports System.Windows.Forms.DialogResult
Imports System.ComponentModel
Imports rentelin.melbedor.Settings

Partial Public Class frmAddressTypeManSel2

    Inherits System.Windows.Forms.Form

    Dim penmStyle As enmSelectWindowStyle
    ''' <summary>
    ''' SQL condition without a leading AND or WHERE; FillfgdSelect prefixes and combines it with
    ''' the search filter.
    ''' </summary>
    Dim pstrWhere As String
    ''' <summary>
    ''' Set after each grid fill from the grid's row count.
    ''' </summary>
    Dim pintRowCount As Integer
    Dim pblnMultiSelect As Boolean
    ''' <summary>
    ''' Filled only by Ok in the modal select style; the plural field is filled instead when
    ''' multi-select is on.
    ''' </summary>
    Dim pSelectedAddressType As AddressType
    Dim pSelectedAddressTypes As AddressTypes

    ''' <summary>
    ''' Bit flags; EnableControls tests each right with And against the flag value.
    ''' </summary>
    Dim pintUserRight As enmUserRight
    ''' <summary>
    ''' Watches txtSearch; its RefreshNow event is handled by refilling the grid, so the search text
    ''' takes effect.
    ''' </summary>
    Friend WithEvents oRefreshDelay As rentelin.Framework.Windows.Forms.RefreshDelay
    ''' <summary>
    ''' Stays True until Load has finished; the Closing handler refuses to close while it is set.
    ''' </summary>
    Dim blnIsLoading As Boolean = True

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    Public Sub New(ByVal objParentForm As Form, ByVal enmStyle As enmSelectWindowStyle)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.MdiParent = objParentForm
        penmStyle = enmStyle
    End Sub

    Public Sub New(ByVal objParentForm As Form, ByVal enmStyle As enmSelectWindowStyle, ByVal intUserRight As enmUserRight)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.MdiParent = objParentForm
        penmStyle = enmStyle
        pintUserRight = intUserRight
    End Sub

    ''' <summary>
    ''' Leaves MdiParent unset, unlike the other constructors that take a parent form.
    ''' </summary>
    Public Sub New(ByVal enmStyle As enmSelectWindowStyle, ByVal intUserRight As enmUserRight)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        penmStyle = enmStyle
        pintUserRight = intUserRight
    End Sub

    Public Property SelectedAddressType() As AddressType
        Get
            Return pSelectedAddressType
        End Get
        Set(ByVal Value As AddressType)
            pSelectedAddressType = Value
        End Set
    End Property

    Public Property SelectedAddressTypes() As AddressTypes
        Get
            Return pSelectedAddressTypes
        End Get
        Set(ByVal Value As AddressTypes)
            pSelectedAddressTypes = Value
        End Set
    End Property

    Public Property intUserRight() As enmUserRight
        Get
            Return pintUserRight
        End Get
        Set(ByVal Value As enmUserRight)
            pintUserRight = Value
        End Set
    End Property

    Public Property enmStyle() As enmSelectWindowStyle
        Get
            Return penmStyle
        End Get
        Set(ByVal Value As enmSelectWindowStyle)
            penmStyle = Value
        End Set
    End Property

    Public Property strWhere() As String
        Get
            Return pstrWhere
        End Get
        Set(ByVal Value As String)
            pstrWhere = Value
        End Set
    End Property

    Public Property intRowCount() As Integer
        Get
            Return pintRowCount
        End Get
        Set(ByVal Value As Integer)
            pintRowCount = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting True switches the grid to list-box selection; setting False does not change the
    ''' selection mode back.
    ''' </summary>
    Public Property blnMultiSelect() As Boolean
        Get
            Return pblnMultiSelect
        End Get
        Set(ByVal Value As Boolean)
            pblnMultiSelect = Value
            If Value Then
                Me.fgdSelect.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
            End If
        End Set
    End Property

    ''' <summary>
    ''' SetFormStyle shifts Ok and grows the grid relative to their current size, so it must run
    ''' exactly once. DoEvents lets the window paint before the query runs.
    ''' </summary>
    Private Sub frmAddressTypeManSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objFormSettings As New rentelin.Framework.Windows.Forms.ejFormSettings(Me, "rentelin software\melbedor 3.0", "OfficeWindowSettings.xml")
        objFormSettings.Load()
        SetFormStyle()
        Application.DoEvents()
        oRefreshDelay = New rentelin.Framework.Windows.Forms.RefreshDelay(New System.Windows.Forms.Control() {Me.txtSearch})
        FillfgdSelect()
        blnIsLoading = False
    End Sub

    Private Sub EnableControls()
        ' Example: rights enmAdd Or enmShow with row 5 selected enables New, Edit (Show suffices)
        ' and Ok, but not Delete. In the enmHisDat style, Ok stays enabled even with nothing
        ' selected.
        cmdNew.Enabled = (pintUserRight And enmUserRight.enmAdd) = enmUserRight.enmAdd
        cmdDelete.Enabled = fgdSelect.SelectedId > 0 And (pintUserRight And enmUserRight.enmDel) = enmUserRight.enmDel
        cmdEdit.Enabled = fgdSelect.SelectedId > 0 And ((pintUserRight And enmUserRight.enmEdit) = enmUserRight.enmEdit Or (pintUserRight And enmUserRight.enmShow) = enmUserRight.enmShow)
        cmdOk.Enabled = fgdSelect.SelectedId > 0 Or penmStyle = enmSelectWindowStyle.enmHisDat
    End Sub

#Region "Formatierung"
    ''' <summary>
    ''' In enmHisDat, Enter triggers Edit and Esc triggers Ok, which there only closes. Other styles
    ''' hide the management buttons, move Ok left by its width plus 4 pixels, and stretch the grid
    ''' into the freed row.
    ''' </summary>
    Private Sub SetFormStyle()
        If penmStyle = enmSelectWindowStyle.enmHisDat Then
            cmdCancel.Visible = False
            Me.AcceptButton = cmdEdit
            Me.CancelButton = cmdOk
        Else
            cmdOk.Left = cmdOk.Left - cmdOk.Width - 4
            cmdCancel.Visible = True
            cmdDelete.Visible = False
            cmdEdit.Visible = False
            cmdNew.Visible = False
            fgdSelect.Height += cmdNew.Height + 4
            Me.AcceptButton = cmdOk
            Me.CancelButton = cmdCancel
        End If
    End Sub

#End Region

#Region "Ok/Abbrechen"
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only enmSelectModal records the selection, built from the grid's selected id or ids; other
    ''' styles just close.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If penmStyle = enmSelectWindowStyle.enmSelectModal Then
            If Not pblnMultiSelect Then
                pSelectedAddressType = New AddressType(fgdSelect.SelectedId)
            Else
                pSelectedAddressTypes = New AddressTypes(fgdSelect.SelectedIds)
            End If
        End If
        Me.Close()
    End Sub
#End Region

#Region "fgdSelect"

    Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        If e.KeyCode = Keys.Down Then
            fgdSelect.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Every filter part starts with " AND ". Mid(…, 5) then drops the first " AND" before "WHERE"
    ''' is added. Example: pstrWhere "X=1" plus search text gives "WHERE  X=1 AND
    ''' (AddressType.Caption LIKE … )". The method returns early when the grid has no parent.
    ''' </summary>
    Private Sub FillfgdSelect()
        Dim strSort As String
        Dim strWhere As String = ""

        If fgdSelect.Parent Is Nothing Then Exit Sub

        If Me.pstrWhere <> "" Then
            strWhere = " AND " & Me.pstrWhere
        End If

        If Me.txtSearch.Text <> "" Then
            strWhere &= " AND (AddressType.Caption LIKE " & GetSqlTextForSearch(Me.txtSearch.Text) & " )"
        End If

        strSort = " ORDER BY AddressType.Caption"
        If strWhere <> "" Then strWhere = "WHERE " & Mid(strWhere, 5)
        fgdSelect.Prepare()
        fgdSelect.DataSource = rentelin.Framework.Data.DataService.ExecuteDataSet("guimdAddressType", strWhere, strSort).Tables(0)
        fgdSelect.Refresh()

        Me.pintRowCount = fgdSelect.Rows.Count
        EnableControls()
    End Sub

    ''' <summary>
    ''' Public entry so callers can reload the grid, for example after changing strWhere.
    ''' </summary>
    Public Sub RefreshFgd()
        FillfgdSelect()
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click

    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

    End Sub

    ''' <summary>
    ''' Selection decides whether Edit, Delete and Ok are available.
    ''' </summary>
    Private Sub fgdSelect_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgdSelect.SelChange

        EnableControls()

    End Sub

    ''' <summary>
    ''' Saves the window settings restored in Load.
    ''' </summary>
    Private Sub frmAddressTypeManSel_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim objFormSettings As New rentelin.Framework.Windows.Forms.ejFormSettings(Me)
        objFormSettings.Save()
    End Sub

    ''' <summary>
    ''' Refills with the current search text.
    ''' </summary>
    Private Sub oRefreshDelay_RefreshNow(ByVal sender As Object) Handles oRefreshDelay.RefreshNow
        FillfgdSelect()
    End Sub

    ''' <summary>
    ''' Choosing a row acts like Edit in enmHisDat and like Ok in enmSelectModal. The action runs
    ''' only if that button is enabled; other styles ignore the choice.
    ''' </summary>
    Private Sub fgdSelect_SelChoosed(ByVal id As Integer) Handles fgdSelect.SelChoosed
        If penmStyle = enmSelectWindowStyle.enmHisDat And cmdEdit.Enabled Then
            cmdEdit_Click(Nothing, Nothing)
        ElseIf penmStyle = enmSelectWindowStyle.enmSelectModal And cmdOk.Enabled Then
            cmdOk_Click(Nothing, Nothing)
        End If
    End Sub

#End Region

    Private Sub frmAddressTypeManSel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    End Sub

    ''' <summary>
    ''' Help is shown through Session for this form.
    ''' </summary>
    Private Sub frmAddressTypeManSel_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Session.ShowHelp(Me)
    End Sub

    ''' <summary>
    ''' Prevents the window from closing while Load is still running, for example during its
    ''' DoEvents call.
    ''' </summary>
    Private Sub frmAddressTypeManSel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If blnIsLoading Then e.Cancel = True
    End Sub
End Class
