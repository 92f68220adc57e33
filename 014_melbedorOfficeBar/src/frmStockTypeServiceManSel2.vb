' Lets the user browse stock type services in a filterable grid and, in the modal select style,
' hand the chosen record or records back through properties. On Load the form fills the service
' type list, sets a default 30-day date range, adjusts the buttons to the window style and then
' fills the grid once. After that, the date pickers, search box and service type list refresh the
' grid through a RefreshDelay, while the open/closed checkboxes and the stock type buttons refresh
' it directly. FillfgdSelect builds one WHERE clause from every active filter, binds the result
' and then updates which buttons are enabled.
Imports C1.Win.C1FlexGrid
Imports rentelin.Framework.Windows.Forms
Imports rentelin.Framework.Data
Imports rentelin.Framework

Public Class frmStockTypeServiceManSel2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Window style chosen by the constructor or the enmStyle property; it decides the button
    ''' layout, when OK is enabled and whether OK stores a selection.
    ''' </summary>
    Private penmStyle As enmSelectWindowStyle
    ''' <summary>
    ''' Extra caller-supplied condition, ANDed onto the generated filter as it stands, so it must be
    ''' a bare condition without a leading AND or WHERE.
    ''' </summary>
    Private pstrWhere As String
    Private pintRowCount As Integer
    Private pblnMultiSelect As Boolean
    Private pblndatStartEnabled As Boolean
    Private pblndatEndEnabled As Boolean
    Private pSelectedStockTypeService As rentelin.melbedor.ObjectModel.StockTypeService
    Private pSelectedStockTypeServices As rentelin.melbedor.ObjectModel.StockTypeServices
    ''' <summary>
    ''' Bit flags tested with And in EnableControls; combined with the session's own access check to
    ''' enable New, Delete and Edit.
    ''' </summary>
    Private pintUserRight As enmUserRight

    ''' <summary>
    ''' True while Load sets up the controls, so any FillfgdSelect call raised by those changes
    ''' returns early and only the final call at the end of Load queries the data.
    ''' </summary>
    Private blnFormIsLoading As Boolean
    Private WithEvents oRefreshDelay As rentelin.Framework.Windows.Forms.RefreshDelay

#Region "Windows Form Designer generated code"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Opens the form as an MDI child of the given parent; the other constructors leave MdiParent
    ''' unset.
    ''' </summary>
    Public Sub New(ByVal objParentForm As System.Windows.Forms.Form, ByVal enmStyle As enmSelectWindowStyle)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MdiParent = objParentForm
        penmStyle = enmStyle
    End Sub

    Public Sub New(ByVal objParentForm As System.Windows.Forms.Form, ByVal enmStyle As enmSelectWindowStyle, ByVal intUserRight As enmUserRight)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MdiParent = objParentForm
        penmStyle = enmStyle
        pintUserRight = intUserRight
    End Sub

    Public Sub New(ByVal enmStyle As enmSelectWindowStyle, ByVal intUserRight As enmUserRight)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        penmStyle = enmStyle
        pintUserRight = intUserRight
    End Sub

#End Region


    Public Property SelectedStockTypeService() As rentelin.melbedor.ObjectModel.StockTypeService
        Get
            Return Me.pSelectedStockTypeService
        End Get
        Set(ByVal Value As rentelin.melbedor.ObjectModel.StockTypeService)
            Me.pSelectedStockTypeService = Value
        End Set
    End Property

    Public Property SelectedStockTypeServices() As rentelin.melbedor.ObjectModel.StockTypeServices
        Get
            Return Me.pSelectedStockTypeServices
        End Get
        Set(ByVal Value As rentelin.melbedor.ObjectModel.StockTypeServices)
            Me.pSelectedStockTypeServices = Value
        End Set
    End Property

    Public Property intUserRight() As mdlMain.enmUserRight
        Get
            intUserRight = pintUserRight
        End Get
        Set(ByVal Value As mdlMain.enmUserRight)
            pintUserRight = Value
        End Set
    End Property

    Public Property enmStyle() As enmSelectWindowStyle
        Get
            enmStyle = penmStyle
        End Get
        Set(ByVal Value As enmSelectWindowStyle)
            penmStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' The date properties read and write the pickers directly; the Enabled variants map to the
    ''' pickers' Checked state, which decides whether that date bound is applied in FillfgdSelect.
    ''' </summary>
    Public Property datStart() As Date
        Get
            datStart = dtpStart.Value
        End Get
        Set(ByVal Value As Date)
            dtpStart.Value = Value
        End Set
    End Property

    Public Property datEnd() As Date
        Get
            datEnd = dtpEnd.Value
        End Get
        Set(ByVal Value As Date)
            dtpEnd.Value = Value
        End Set
    End Property

    Public Property blndatStartEnabled() As Boolean
        Get
            blndatStartEnabled = dtpStart.Checked
        End Get
        Set(ByVal Value As Boolean)
            dtpStart.Checked = Value
        End Set
    End Property

    Public Property blndatEndEnabled() As Boolean
        Get
            blndatEndEnabled = dtpEnd.Checked
        End Get
        Set(ByVal Value As Boolean)
            dtpEnd.Checked = Value
        End Set
    End Property

    Public Property strWhere() As String
        Get
            strWhere = pstrWhere
        End Get
        Set(ByVal Value As String)
            pstrWhere = Value
        End Set
    End Property

    Public Property intRowCount() As Integer
        Get
            intRowCount = pintRowCount
        End Get
        Set(ByVal Value As Integer)
            pintRowCount = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting True switches the grid to ListBox selection so several rows can be picked; setting
    ''' False stores the flag but does not change the grid's mode. The flag must be set before OK is
    ''' pressed, because cmdOk_Click reads it to choose which property to fill.
    ''' </summary>
    Public Property blnMultiSelect() As Boolean
        Get
            blnMultiSelect = pblnMultiSelect
        End Get
        Set(ByVal Value As Boolean)
            pblnMultiSelect = Value
            If Value = True Then
                fgdSelect.SelectionMode = SelectionModeEnum.ListBox
            End If
        End Set
    End Property

    Private Sub frmStockTypeServiceManSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oFormSettings As New ejFormSettings(Me, "ExampleVendor\melbedor 3.0", "OfficeWindowSettings.xml")
        oFormSettings.Load(ejFormSettings.enmLoadSave.Form, "OfficeForm", Nothing)

        ' Set before the filter controls are filled so that change events raised here cannot run a
        ' query against half-initialised filters.
        blnFormIsLoading = True

        FillcboServiceType()
        LoadFormSettings()
        SetFormStyle()
        System.Windows.Forms.Application.DoEvents()
        ' Seven format entries, one per grid column; only the last column gets the standard "C"
        ' (currency) format.
        fgdSelect.strColFormats = New String() {"", "", "", "", "", "", "C"}

        ' Constructed after the initial control values are set; from then on, changes to these
        ' four controls raise RefreshNow, which refills the grid.
        oRefreshDelay = New Windows.Forms.RefreshDelay(New Control() {txtSearch, dtpEnd, dtpStart, cboServiceType})

        blnFormIsLoading = False

        FillfgdSelect()
    End Sub

    Private Sub FillcboServiceType()
        Dim oServiceType As rentelin.melbedor.ObjectModel.ServiceType


        ' Index 0 is a plain string meaning no filter. FillfgdSelect only casts SelectedItem to
        ' ServiceType when the index is above 0.
        cboServiceType.Items.Add("<alle>")


        For Each oServiceType In New rentelin.melbedor.ObjectModel.ServiceTypes
            cboServiceType.Items.Add(oServiceType)
        Next


        cboServiceType.SelectedIndex = 0

    End Sub

    Private Sub LoadFormSettings()

        dtpStart.Checked = True
        dtpEnd.Checked = True
        dtpStart.Value = Today
        ' Default range runs from today to 30 days after today, with both bounds active.
        dtpEnd.Value = DateAdd(DateInterval.Day, 30, Today)

    End Sub

    Private Sub EnableControls()
        ' Each button needs both the form's right bit and the session's permission. For example,
        ' rights that include enmAdd enable New only if AllowAccess also grants the add right.
        ' Delete and Edit also require a selected row (SelectedId > 0), and Edit accepts either
        ' the edit or the show right.
        cmdNew.Enabled = ((pintUserRight And enmUserRight.enmAdd) = enmUserRight.enmAdd) AndAlso rentelin.melbedor.Settings.Session.AllowAccess(rentelin.melbedor.ObjectModel.e_UserRight.e_serviceadd, Nothing, Nothing)
        cmdDelete.Enabled = ((fgdSelect.SelectedId > 0 And (pintUserRight And enmUserRight.enmDel) = enmUserRight.enmDel)) AndAlso rentelin.melbedor.Settings.Session.AllowAccess(rentelin.melbedor.ObjectModel.e_UserRight.e_servicedel, Nothing, Nothing)
        cmdEdit.Enabled = ((fgdSelect.SelectedId > 0 And ((pintUserRight And enmUserRight.enmEdit) = enmUserRight.enmEdit Or (pintUserRight And enmUserRight.enmShow) = enmUserRight.enmShow))) AndAlso rentelin.melbedor.Settings.Session.AllowAccess(rentelin.melbedor.ObjectModel.e_UserRight.e_servicemod, Nothing, Nothing)
        ' In the enmHisDat style OK stays enabled even with nothing selected.
        cmdOk.Enabled = (fgdSelect.SelectedId > 0 Or penmStyle = enmSelectWindowStyle.enmHisDat)
    End Sub

    Private Sub SetFormStyle()
        If penmStyle = enmSelectWindowStyle.enmHisDat Then
            cmdCancel.Visible = False
            Me.AcceptButton = cmdEdit
        ElseIf penmStyle = enmSelectWindowStyle.enmSelectModal Then
            ' Moves OK one button width plus 4 pixels to the left; the hidden bottom buttons free
            ' one row of space, which the grid then takes over by growing by one button height
            ' plus 4.
            cmdOk.Left = cmdOk.Left - cmdOk.Width - 4
            cmdCancel.Visible = True
            cmdDelete.Visible = False
            cmdEdit.Visible = False
            cmdNew.Visible = False
            Me.AcceptButton = cmdOk
            fgdSelect.Height = fgdSelect.Height + cmdNew.Height + 4
        ElseIf penmStyle = enmSelectWindowStyle.enmView Then
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
            cmdOk.Visible = False
            cmdCancel.Visible = False
            cmdClose.Visible = True
            cmdDelete.Visible = False
            ' Moves Edit down one button row plus 4 pixels, and the grid grows by the same amount
            ' into the freed space.
            cmdEdit.Top = cmdEdit.Top + cmdEdit.Height + 4
            Me.AcceptButton = cmdEdit
            cmdNew.Visible = False
            fgdSelect.Height = fgdSelect.Height + cmdNew.Height + 4
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' Only the modal select style records a result. The single or the multi property is filled
        ' depending on pblnMultiSelect, and the other one keeps its previous value. Other styles
        ' just close.
        If penmStyle = enmSelectWindowStyle.enmSelectModal Then
            If pblnMultiSelect = False Then
                pSelectedStockTypeService = New rentelin.melbedor.ObjectModel.StockTypeService(fgdSelect.SelectedId)
            Else
                pSelectedStockTypeServices = New rentelin.melbedor.ObjectModel.StockTypeServices(fgdSelect.SelectedIds)
            End If
        End If
        Me.Close()
    End Sub

    Private Sub txtSearch_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        ' Down arrow in the search box moves focus into the result grid.
        If e.KeyCode = Keys.Down Then
            fgdSelect.Focus()
        End If
    End Sub

    Private Sub FillfgdSelect()

        ' Skips calls made before the grid is placed on the form, such as events raised during
        ' InitializeComponent.
        If fgdSelect.Parent Is Nothing Then Exit Sub

        Dim strSearch As String
        Dim strWhereSp As String
        Dim strOrderSp As String

        strWhereSp = ""

        If blnFormIsLoading Then Exit Sub

        ' Every condition is first appended with a leading " AND ", and the first one is stripped
        ' further down.
        If pstrWhere <> "" Then
            strWhereSp = " AND " & pstrWhere
        End If

        If txtSearch.Text <> "" Then
            strSearch = GetSqlTextForSearch(txtSearch.Text)
            strWhereSp = strWhereSp & " AND (StockTypeService.Caption LIKE " & strSearch & " )"
        End If

        If dtpStart.Checked = True Then
            ' Together with the end test, these keep rows whose StartDate falls on a day from the
            ' start date through the end date inclusive. A start date earlier than the chosen day
            ' gives a positive DATEDIFF and is excluded.
            strWhereSp = strWhereSp & " AND DATEDIFF(d, StockTypeService.StartDate, " & GetSqlDate(dtpStart.Value) & ") <= 0 "
        End If
        If dtpEnd.Checked = True Then
            strWhereSp = strWhereSp & " AND DATEDIFF(d, StockTypeService.StartDate, " & GetSqlDate(dtpEnd.Value) & ") >= 0 "
        End If
        ' With both boxes checked, or neither, no Closed condition is added, so open and closed
        ' rows are both shown.
        If chkClosed.Checked And Not chkOpen.Checked Then
            strWhereSp = strWhereSp & " AND StockTypeService.Closed = 1 "
        ElseIf chkOpen.Checked And Not chkClosed.Checked Then
            strWhereSp = strWhereSp & " AND StockTypeService.Closed = 0 "
        End If

        If cboServiceType.SelectedIndex > 0 Then
            strWhereSp = strWhereSp & " AND ServiceType2StockTypeService.IdServiceType = " & CType(cboServiceType.SelectedItem, rentelin.melbedor.ObjectModel.ServiceType).ID
        End If

        ' The stock type filter is active whenever the text box is non-empty. Its ID comes from
        ' Tag, which cmdChoose_Click sets together with the text.
        If txtStockType.Text <> "" Then
            strWhereSp = strWhereSp & " AND StockItem.IdStockType = " & CInt(txtStockType.Tag)
        End If

        strOrderSp = " ORDER BY StockTypeService.StartDate, StockTypeService.Caption"

        If strWhereSp <> "" Then
            ' Mid from position 5 drops the leading " AND" of the first condition. For example, "
            ' AND X = 1 AND Y = 2" becomes "WHERE  X = 1 AND Y = 2".
            strWhereSp = "WHERE " & Mid(strWhereSp, 5)
        End If

        fgdSelect.Prepare()
        ' The procedure name, filter and order are passed as strings, and the first returned table
        ' is bound to the grid.
        fgdSelect.DataSource = DataService.ExecuteDataSet("guimdStockTypeService", strWhereSp, strOrderSp).Tables(0)
        fgdSelect.Refresh()

        ' Recorded after every fill so callers can read the count through intRowCount.
        pintRowCount = fgdSelect.Rows.Count

        ' Buttons depend on the new selection, so they are re-evaluated after the data changes.
        EnableControls()

    End Sub

    Private Sub dtpStart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpStart.ValueChanged
        If dtpStart.Parent Is Nothing Then Exit Sub

        ' Moving the start past the end pulls the end forward to the start. Moving the end before
        ' the start snaps it back to the start, so the range never runs backwards.
        If DateDiff(DateInterval.Day, dtpStart.Value, dtpEnd.Value) < 0 Then
            dtpEnd.Value = dtpStart.Value
        End If

    End Sub

    Private Sub dtpEnd_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpEnd.ValueChanged
        If dtpEnd.Parent Is Nothing Then Exit Sub

        If DateDiff(DateInterval.Day, dtpStart.Value, dtpEnd.Value) < 0 Then
            dtpEnd.Value = dtpStart.Value
        End If
    End Sub


    Public Sub RefreshFgd()
        FillfgdSelect()
    End Sub

    Private Sub fgdSelect_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgdSelect.SelChange
        EnableControls()
    End Sub

    Private Sub frmStockTypeServiceManSel_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Uses the same settings file and key as Load, so the saved form settings come back the
        ' next time the form opens.
        Dim oFormSettings As New ejFormSettings(Me, "ExampleVendor\melbedor 3.0", "OfficeWindowSettings.xml")
        oFormSettings.Save(ejFormSettings.enmLoadSave.Form, "OfficeForm", True, Nothing)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdChoose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChoose.Click
        Dim stockType As rentelin.melbedor.ObjectModel.StockType
        ' Opens the stock type picker modally with this form's rights. A cancelled pick returns
        ' Nothing and leaves the current filter unchanged.
        Dim oForm As New frmStockTypeManSel2()

        oForm.intUserRight = pintUserRight
        oForm.enmStyle = enmSelectWindowStyle.enmSelectModal
        oForm.ShowDialog()

        stockType = oForm.SelectedStockType
        oForm.Dispose()

        If stockType Is Nothing Then
            Exit Sub
        End If

        txtStockType.Text = stockType.Caption
        txtStockType.Tag = stockType.ID
        FillfgdSelect()
    End Sub

    Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        ' Clearing both text and Tag turns the stock type filter off, since FillfgdSelect tests
        ' the text.
        txtStockType.Text = ""
        txtStockType.Tag = Nothing
        FillfgdSelect()
    End Sub

    Private Sub chkClosed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkClosed.CheckedChanged
        If chkClosed.Parent Is Nothing Then Exit Sub
        ' Unchecking the last box re-checks both, so at least one state is always shown and "both"
        ' means no Closed filter.
        If Not chkOpen.Checked And Not chkClosed.Checked Then
            chkOpen.Checked = True
            chkClosed.Checked = True
        End If
        FillfgdSelect()
    End Sub

    Private Sub chkOpen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOpen.CheckedChanged
        If chkOpen.Parent Is Nothing Then Exit Sub
        If Not chkOpen.Checked And Not chkClosed.Checked Then
            chkOpen.Checked = True
            chkClosed.Checked = True
        End If
        FillfgdSelect()
    End Sub

    Private Sub oRefreshDelay_RefreshNow(ByVal sender As System.Object) Handles oRefreshDelay.RefreshNow
        FillfgdSelect()
    End Sub

    ''' <summary>
    ''' Raised when a row is chosen in the grid. In the modal style it acts like pressing OK, but
    ''' only while OK is enabled, which means a row is selected.
    ''' </summary>
    Private Sub fgdSelect_SelChoosed(ByVal id As Integer) Handles fgdSelect.SelChoosed
        If penmStyle = enmSelectWindowStyle.enmHisDat And cmdEdit.Enabled Then
        ElseIf penmStyle = enmSelectWindowStyle.enmSelectModal And cmdOk.Enabled Then
            cmdOk_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub frmStockTypeServiceManSel_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown


    End Sub

    Private Sub frmStockTypeServiceManSel_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested

    End Sub

    Private Sub fgdSelect_ChangeCustomHeader(ByVal strFieldname As String, ByRef strNewCustomName As String) Handles fgdSelect.ChangeCustomHeader
    End Sub
End Class
