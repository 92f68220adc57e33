' Shows a searchable address list in a grid, used as a history view, as a modal picker that
' returns one or more addresses, or as a plain viewer, depending on the style given at
' construction. Load applies saved window settings and the style's button layout, fills the type
' filter, then loads the grid. Typing in the search box or changing the type filter makes
' RefreshDelay raise RefreshNow, which reloads the grid through FillfgdSelect. After each load or
' selection change, EnableControls sets the buttons from the user-right flags, session permissions
' and the current grid selection. Ok stores the chosen address or addresses before closing.
Imports rentelin.melbedor.ObjectModel
Imports System.Text
Imports System.ComponentModel
Imports System.Xml
Imports rentelin.Framework.Windows.Forms
Imports rentelin.melbedor.Settings

Public Class frmAddressManSel2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read in Load, SetFormStyle, EnableControls, cmdOk_Click and fgdSelect_SelChoosed, so it must
    ''' be set before the form loads to take effect.
    ''' </summary>
    Private penmStyle As mdlMain.enmSelectWindowStyle
    Private pstrWhere As String
    Private pintRowCount As Integer
    Private pblnMultiSelect As Boolean
    Private pSelectedAddress As Address
    Private pSelectedAddresss As Addresses
    Dim blnListEditMode As Boolean = False
    ''' <summary>
    ''' Bit flags tested with And; for example, a value that includes enmAdd and enmEdit but not
    ''' enmDel enables New and Edit but never Delete.
    ''' </summary>
    Private pintUserRight As mdlMain.enmUserRight

    Private WithEvents oRefreshDelay As RefreshDelay

    ''' <summary>
    ''' With this constructor the style and user right keep their enum defaults unless set through
    ''' the properties before Load.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    'Dieser Konstruktor ist für Mdicalls erforderlich.
    Public Sub New(ByVal objParentForm As Form, ByVal enmStyle As mdlMain.enmSelectWindowStyle)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.MdiParent = objParentForm
        penmStyle = enmStyle

    End Sub

    Public Sub New(ByVal objParentForm As Form, ByVal enmStyle As mdlMain.enmSelectWindowStyle, ByVal intUserRight As mdlMain.enmUserRight)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.MdiParent = objParentForm
        penmStyle = enmStyle
        pintUserRight = intUserRight

    End Sub

    Public Sub New(ByVal enmStyle As mdlMain.enmSelectWindowStyle, ByVal intUserRight As mdlMain.enmUserRight)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        penmStyle = enmStyle
        pintUserRight = intUserRight

    End Sub

    ''' <summary>
    ''' Turning editing on also sets list edit mode, which Load uses for the title and focus style,
    ''' which removes the 300-row cap and which makes double-click selection do nothing; set it
    ''' before Load for the styling to apply.
    ''' </summary>
    Public Property blnAllowEditing() As Boolean
        Get
            Return fgdSelect.AllowEditing
        End Get
        Set(ByVal Value As Boolean)
            fgdSelect.AllowEditing = Value
            fgdSelect.blnEdit = Value
            blnListEditMode = Value
            If Value = True Then
                fgdSelect.strSpFieldnames = "guimdEditAddress"
            End If
        End Set
    End Property

    Public Property SelectedAddress() As Address
        Get
            Return pSelectedAddress
        End Get
        Set(ByVal Value As Address)
            pSelectedAddress = Value
        End Set
    End Property

    Public Property SelectedAddresss() As Addresses
        Get
            Return pSelectedAddresss
        End Get
        Set(ByVal Value As Addresses)
            pSelectedAddresss = Value
        End Set
    End Property

    Public Property intUserRight() As mdlMain.enmUserRight
        Get
            Return pintUserRight
        End Get
        Set(ByVal Value As mdlMain.enmUserRight)
            pintUserRight = Value
        End Set
    End Property

    Public Property enmStyle() As mdlMain.enmSelectWindowStyle
        Get
            Return penmStyle
        End Get
        Set(ByVal Value As mdlMain.enmSelectWindowStyle)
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
    ''' Setting True switches the grid to ListBox selection so several rows can be picked; setting
    ''' False does not switch the grid back.
    ''' </summary>
    Public Property blnMultiSelect() As Boolean
        Get
            Return pblnMultiSelect
        End Get
        Set(ByVal Value As Boolean)
            pblnMultiSelect = Value
            If Value = True Then
                fgdSelect.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
            End If
        End Set
    End Property

    Private Sub frmAddressManSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strWindowStyle As String

        ' Saved window settings are applied before the style changes below, so SetFormStyle moves
        ' and resizes controls starting from the restored layout.
        Dim oFormSettings As New ejFormSettings(Me, "rentelin software\melbedor 3.0", "OfficeWindowSettings.xml")
        oFormSettings.Load(ejFormSettings.enmLoadSave.Xml, "OfficeForm", Nothing)

        Select Case penmStyle
            Case mdlMain.enmSelectWindowStyle.enmHisDat
                strWindowStyle = "HisDat"
            Case mdlMain.enmSelectWindowStyle.enmSelectModal
                strWindowStyle = "SelectModal"
            Case mdlMain.enmSelectWindowStyle.enmView
                strWindowStyle = "View"
        End Select

        If blnListEditMode = True Then
            fgdSelect.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Light
            fgdSelect.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Always
            Me.Text = "Adressen Listeneditor"
        End If

        SetFormStyle()

        ' Lets pending window messages, such as repaints from the style changes, run before the
        ' grid is loaded.
        Application.DoEvents()

        ' The array has 38 entries; only the last two are "N", the rest are empty.
        fgdSelect.strColFormats = New String() {"", "", "", "", "", "", _
                                                "", "", "", "", "", "", _
                                                "", "", "", "", "", "", _
                                                "", "", "", "", "", "", _
                                                "", "", "", "", "", "", _
                                                "", "", "", "", "", "", _
                                                "N", "N"}

        ' Created before the combo is filled, so both watched controls are hooked before their
        ' contents change.
        oRefreshDelay = New RefreshDelay(New Control() {txtSearch, cboAddressType})

        FillcboAddressType()
        FillfgdSelect()

    End Sub

    ''' <summary>
    ''' Index 0 is the "&lt;Alle&gt;" entry, so FillfgdSelect treats any index above 0 as a real
    ''' AddressType and casts the selected item to it.
    ''' </summary>
    Public Sub FillcboAddressType()

        cboAddressType.Items.Clear()
        cboAddressType.Items.Add("<Alle>")

        Dim pAddressTypes As New rentelin.melbedor.ObjectModel.AddressTypes()
        Dim pAddressType As AddressType
        For Each pAddressType In pAddressTypes
            cboAddressType.Items.Add(pAddressType)
        Next
        cboAddressType.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Example: with a selected row, Edit is enabled if the rights hold either enmEdit or enmShow,
    ''' while New and Delete also need the matching session permission; in HisDat style Ok stays
    ''' enabled even with no row selected.
    ''' </summary>
    Private Sub EnableControls()

        cmdNew.Enabled = ((pintUserRight And mdlMain.enmUserRight.enmAdd) = mdlMain.enmUserRight.enmAdd) AndAlso rentelin.melbedor.Settings.Session.AllowAccess(rentelin.melbedor.ObjectModel.e_UserRight.AddressEditing, Nothing, Nothing)
        cmdDelete.Enabled = ((fgdSelect.SelectedId > 0) And ((pintUserRight And mdlMain.enmUserRight.enmDel) = mdlMain.enmUserRight.enmDel)) AndAlso rentelin.melbedor.Settings.Session.AllowAccess(rentelin.melbedor.ObjectModel.e_UserRight.AddressDeleting, Nothing, Nothing)
        cmdEdit.Enabled = (fgdSelect.SelectedId > 0) And (((pintUserRight And mdlMain.enmUserRight.enmEdit) = mdlMain.enmUserRight.enmEdit) Or ((pintUserRight And mdlMain.enmUserRight.enmShow) = mdlMain.enmUserRight.enmShow))
        cmdOk.Enabled = (fgdSelect.SelectedId > 0) Or (penmStyle = mdlMain.enmSelectWindowStyle.enmHisDat)

    End Sub

    ''' <summary>
    ''' The extra 4 pixels in each move or resize match the gap between the grid and the button row;
    ''' hiding buttons lets the grid grow by one button height plus that gap.
    ''' </summary>
    Private Sub SetFormStyle()

        If penmStyle = mdlMain.enmSelectWindowStyle.enmHisDat Then
            cmdCancel.Visible = False
            ' In HisDat there is no Cancel, so Escape triggers Ok and Enter opens the selected
            ' address for editing.
            Me.CancelButton = cmdOk
            Me.AcceptButton = cmdEdit
        ElseIf penmStyle = mdlMain.enmSelectWindowStyle.enmSelectModal Then
            ' Moves Ok left by its own width plus 4 so Cancel can take its former place.
            cmdOk.Left = cmdOk.Left - cmdOk.Width - 4
            cmdCancel.Visible = True

            cmdDelete.Visible = False
            cmdEdit.Visible = False
            cmdNew.Visible = False
            fgdSelect.Height = fgdSelect.Height + cmdNew.Height + 4

            Me.AcceptButton = cmdOk
            Me.CancelButton = cmdCancel
        ElseIf penmStyle = mdlMain.enmSelectWindowStyle.enmView Then
            Me.FormBorderStyle = FormBorderStyle.SizableToolWindow
            cmdClose.Visible = True

            cmdEdit.Visible = False
            ' Edit is hidden while being moved down one button height plus the gap, then shown
            ' again, so the grid grows over the space the hidden buttons leave.
            cmdEdit.Top = cmdEdit.Top + cmdEdit.Height + 4
            fgdSelect.Height = fgdSelect.Height + cmdNew.Height + 4
            cmdEdit.Visible = True

            cmdOk.Visible = False
            cmdCancel.Visible = False
            cmdDelete.Visible = False
            cmdNew.Visible = False

            Me.AcceptButton = cmdEdit
            Me.CancelButton = cmdClose
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Only the modal picker records a result; in the other styles Ok just closes, and callers then
    ''' read SelectedAddress or SelectedAddresss, whichever the multi-select mode filled.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        If penmStyle = mdlMain.enmSelectWindowStyle.enmSelectModal Then
            If pblnMultiSelect = False Then
                pSelectedAddress = New Address(fgdSelect.SelectedId)
            Else
                pSelectedAddresss = New Addresses(fgdSelect.SelectedIds)
            End If
        End If
        Me.Close()
    End Sub

    Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        If e.KeyCode = Keys.Down Then
            fgdSelect.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Every condition built here starts with " AND", so the builder text appends to the filter
    ''' that the stored procedure call combines with its own conditions.
    ''' </summary>
    Private Sub FillfgdSelect()

        '### Falls das Control nicht sichtbar ist, wird auch der
        '### Inhalt nicht gefüllt (Performance)
        If fgdSelect.Parent Is Nothing Then Exit Sub

        Dim builder As New StringBuilder

        Dim strWhere As String = ""
        Dim strOrderBy As String = ""
        Dim strTop As String = ""

        ' A chosen type restricts the rows through the address-to-type link table; with "<Alle>"
        ' and not in list edit mode, only the first 300 rows in sort order are loaded.
        If (cboAddressType.SelectedIndex > 0) Then
            builder.Append(" AND Address.IdAddress IN (SELECT IdAddress FROM Address2AddressType WHERE Address2AddressType.IdAddressType = ")
            builder.Append(CType(cboAddressType.SelectedItem, rentelin.melbedor.ObjectModel.AddressType).ID)
            builder.Append(")")
        Else
            If blnListEditMode = False Then
                strTop = " TOP 300 "
            End If
        End If

        ' Example: typing Mü*er becomes Mü%er, and every field is matched with LIKE 'Mü%er%', a
        ' prefix match with a wildcard inside; a single quote such as in O'Neil is doubled to
        ' O''Neil so it stays inside the string literal.
        Dim strSearch As String = Replace(txtSearch.Text, "*", "%")
        strSearch = Replace(strSearch, "'", "''")
        If strSearch <> "" Then
            ' A row matches when any one of the address, contact, number, phone or location fields
            ' starts with the search text.
            builder.Append(" AND ((Address.Company LIKE '" & strSearch & "%') ")
            builder.Append("or (Address.Number LIKE '" & strSearch & "%') ")
            builder.Append("or (Address.Customnumber LIKE '" & strSearch & "%') ")
            builder.Append("or (Address.Surname LIKE '" & strSearch & "%') ")
            builder.Append("or (Address.Firstname LIKE '" & strSearch & "%') ")
            builder.Append("or (Contact.Surname LIKE '" & strSearch & "%') ")
            builder.Append("or (Contact.Firstname LIKE '" & strSearch & "%') ")
            builder.Append("or (Address.Phone LIKE '" & strSearch & "%') ")
            builder.Append("or (Address.PhoneMobile LIKE '" & strSearch & "%') ")
            builder.Append("or (Address.PhoneCompany LIKE '" & strSearch & "%') ")
            builder.Append("or (Address.PhonePrivate LIKE '" & strSearch & "%') ")
            builder.Append("or (Address.Street LIKE '" & strSearch & "%') ")
            builder.Append("or (Address.Zip LIKE '" & strSearch & "%') ")
            builder.Append("or (Address.City LIKE '" & strSearch & "%')) ")
        End If
        strOrderBy = " ORDER BY Address.Company, Address.Surname, Address.Firstname, Typ "

        fgdSelect.Prepare()
        ' The first table of the returned data set becomes the grid source; the same ordering is
        ' used whether or not the row cap is applied.
        fgdSelect.DataSource = rentelin.Framework.Data.DataService.ExecuteDataSet("guimdAddress", strTop, builder.ToString(), strOrderBy, 1, 1).Tables(0)
        fgdSelect.Refresh()

        ' Stored after each load so callers can read the current count through intRowCount.
        pintRowCount = fgdSelect.Rows.Count

        ' Called here because a reload can clear or change the selection, which drives the button
        ' states.
        EnableControls()
    End Sub

    Public Sub RefreshFgd()
        FillfgdSelect()
    End Sub

    ''' <summary>
    ''' Keeps Ok, Edit and Delete in step with whether a row is selected.
    ''' </summary>
    Private Sub fgdSelect_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgdSelect.SelChange
        EnableControls()
    End Sub

    ''' <summary>
    ''' Written to the same settings file and section that Load read from, so column order and
    ''' widths carry over to the next opening.
    ''' </summary>
    Private Sub frmAddressManSel_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        'save order and width of columns
        Dim FormSettings As New ejFormSettings(Me, "rentelin software\melbedor 3.0", "OfficeWindowSettings.xml")
        FormSettings.Save(ejFormSettings.enmLoadSave.Xml, "OfficeForm")
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Raised by RefreshDelay after changes in the search box or type filter.
    ''' </summary>
    Private Sub oRefreshDelay_RefreshNow(ByVal sender As Object) Handles oRefreshDelay.RefreshNow
        FillfgdSelect()
    End Sub

    ''' <summary>
    ''' A chosen row acts like pressing Ok only in the modal picker and only when Ok is enabled,
    ''' that is, when a row is selected; in list edit mode, View or HisDat it does nothing.
    ''' </summary>
    Private Sub fgdSelect_SelChoosed(ByVal id As Integer) Handles fgdSelect.SelChoosed
        If blnListEditMode Then Exit Sub
        Select Case penmStyle
            Case mdlMain.enmSelectWindowStyle.enmView, mdlMain.enmSelectWindowStyle.enmHisDat
            Case mdlMain.enmSelectWindowStyle.enmSelectModal
                If cmdOk.Enabled = True Then
                    cmdOk_Click(Nothing, Nothing)
                End If
            Case Else
        End Select
    End Sub

    Private Sub frmAddressManSel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

    End Sub

    ''' <summary>
    ''' After an in-grid edit, only the salutation and country lookup columns force a full reload;
    ''' edits to other columns leave the grid as it is.
    ''' </summary>
    Private Sub fgdSelect_IdAfterUpdate(ByVal id As Integer, ByVal strColName As String, ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgdSelect.IdAfterUpdate
        '221109
        If strColName = "Salutation.Caption" OrElse strColName = "Salutation_1.Caption" Then
            RefreshFgd()
            Exit Sub
        End If
        If strColName = "Country.Caption" Then
            'we cannot simply update the cell, because it is linked with the unboundimage
            'in RefreshFgd we need to the country, not the caption.
            RefreshFgd()
            Exit Sub
        End If

    End Sub
End Class
