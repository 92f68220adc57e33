<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStockTypeServiceManSel2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents fgdSelect As rentelin.Framework.Windows.Forms.CustomFlexGrid
    Friend WithEvents cmdAll As System.Windows.Forms.Button
    Friend WithEvents cmdChoose As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtStockType As System.Windows.Forms.TextBox
    Friend WithEvents chkClosed As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents cboServiceType As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents chkOpen As Infragistics.Win.UltraWinEditors.UltraCheckEditor

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmStockTypeServiceManSel2))
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.fgdSelect = New rentelin.Framework.Windows.Forms.CustomFlexGrid
        Me.cmdAll = New System.Windows.Forms.Button
        Me.cmdChoose = New System.Windows.Forms.Button
        Me.txtStockType = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkClosed = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker
        Me.dtpStart = New System.Windows.Forms.DateTimePicker
        Me.cboServiceType = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.chkOpen = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        CType(Me.fgdSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.Location = New System.Drawing.Point(304, 390)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(80, 24)
        Me.cmdEdit.TabIndex = 11
        Me.cmdEdit.Text = "&Bearbeiten"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Location = New System.Drawing.Point(388, 418)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 24)
        Me.cmdOk.TabIndex = 13
        Me.cmdOk.Text = "&Ok"
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(388, 390)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(80, 24)
        Me.cmdDelete.TabIndex = 12
        Me.cmdDelete.Text = "&Löschen"
        '
        'cmdNew
        '
        Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNew.Location = New System.Drawing.Point(220, 390)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(80, 24)
        Me.cmdNew.TabIndex = 10
        Me.cmdNew.Text = "&Hinzufügen"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(388, 418)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "&Abbrechen"
        Me.cmdCancel.Visible = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(388, 418)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(80, 24)
        Me.cmdClose.TabIndex = 15
        Me.cmdClose.Text = "&Schließen"
        Me.cmdClose.Visible = False
        '
        'fgdSelect
        '
        Me.fgdSelect.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgdSelect.AllowEditing = False
        Me.fgdSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fgdSelect.arrUnvisibleMenus = Nothing
        Me.fgdSelect.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.fgdSelect.BackColor = System.Drawing.SystemColors.Window
        Me.fgdSelect.blnAutoSizeCols = False
        Me.fgdSelect.blnEdit = False
        Me.fgdSelect.blnEditColsFormated = False
        Me.fgdSelect.blnFieldChooser = True
        Me.fgdSelect.blnInitMenuEveryTime = False
        Me.fgdSelect.blnSetSelectedRowOnRefresh = False
        Me.fgdSelect.ColumnInfo = "0,0,0,0,0,75,Columns:"
        Me.fgdSelect.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.fgdSelect.idColumn = 0
        Me.fgdSelect.intIdFields = 1
        Me.fgdSelect.intLastSelectedRow = 0
        Me.fgdSelect.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgdSelect.Location = New System.Drawing.Point(4, 100)
        Me.fgdSelect.Name = "fgdSelect"
        Me.fgdSelect.oXMLSettings = Nothing
        Me.fgdSelect.Rows.Count = 1
        Me.fgdSelect.SelectedId = 0
        Me.fgdSelect.SelectedIds = New Integer(-1) {}
        Me.fgdSelect.SelectedRows = New Integer(-1) {}
        Me.fgdSelect.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgdSelect.Size = New System.Drawing.Size(464, 286)
        Me.fgdSelect.strColFormats = Nothing
        Me.fgdSelect.strInstanceName = Nothing
        Me.fgdSelect.strSpFieldnames = Nothing
        Me.fgdSelect.strXmlFilename = "OfficeWindowSettings.xml"
        Me.fgdSelect.strXmlPath = "ExampleVendor\melbedor 3.0"
        Me.fgdSelect.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & vbTab & _
            "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & vbTab & _
            "Search{BackColor:Highlight;ForeColor:HighlightText;}" & vbTab & _
            "Frozen{BackColor:Beige;}" & vbTab & _
            "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & vbTab & _
            "GrandTotal{BackColor:Black;ForeColor:White;}" & vbTab & _
            "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab & _
            "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & vbTab)
        Me.fgdSelect.TabIndex = 9
        '
        'cmdAll
        '
        Me.cmdAll.Location = New System.Drawing.Point(412, 76)
        Me.cmdAll.Name = "cmdAll"
        Me.cmdAll.Size = New System.Drawing.Size(32, 20)
        Me.cmdAll.TabIndex = 8
        Me.cmdAll.Text = "Alle"
        '
        'cmdChoose
        '
        Me.cmdChoose.Location = New System.Drawing.Point(384, 76)
        Me.cmdChoose.Name = "cmdChoose"
        Me.cmdChoose.Size = New System.Drawing.Size(24, 20)
        Me.cmdChoose.TabIndex = 7
        Me.cmdChoose.Text = "..."
        '
        'txtStockType
        '
        Me.txtStockType.Location = New System.Drawing.Point(72, 76)
        Me.txtStockType.Name = "txtStockType"
        Me.txtStockType.ReadOnly = True
        Me.txtStockType.Size = New System.Drawing.Size(308, 20)
        Me.txtStockType.TabIndex = 30
        Me.txtStockType.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 16)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Artikel"
        '
        'chkClosed
        '
        Me.chkClosed.Checked = True
        Me.chkClosed.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClosed.Location = New System.Drawing.Point(312, 52)
        Me.chkClosed.Name = "chkClosed"
        Me.chkClosed.Size = New System.Drawing.Size(100, 16)
        Me.chkClosed.TabIndex = 6
        Me.chkClosed.Text = "Geschlossen"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 20)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Schlagwort"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(72, 52)
        Me.txtSearch.MaxLength = 50
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(176, 20)
        Me.txtSearch.TabIndex = 0
        Me.txtSearch.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 12)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Bis"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 12)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Von"
        '
        'dtpEnd
        '
        Me.dtpEnd.Checked = False
        Me.dtpEnd.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpEnd.Location = New System.Drawing.Point(72, 28)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.ShowCheckBox = True
        Me.dtpEnd.Size = New System.Drawing.Size(96, 20)
        Me.dtpEnd.TabIndex = 2
        '
        'dtpStart
        '
        Me.dtpStart.Checked = False
        Me.dtpStart.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpStart.Location = New System.Drawing.Point(72, 4)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.ShowCheckBox = True
        Me.dtpStart.Size = New System.Drawing.Size(96, 20)
        Me.dtpStart.TabIndex = 1
        '
        'cboServiceType
        '
        Me.cboServiceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboServiceType.Location = New System.Drawing.Point(252, 28)
        Me.cboServiceType.Name = "cboServiceType"
        Me.cboServiceType.Size = New System.Drawing.Size(196, 21)
        Me.cboServiceType.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(176, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(76, 16)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "Servicetyp"
        '
        'chkOpen
        '
        Me.chkOpen.Checked = True
        Me.chkOpen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOpen.Location = New System.Drawing.Point(252, 52)
        Me.chkOpen.Name = "chkOpen"
        Me.chkOpen.Size = New System.Drawing.Size(56, 16)
        Me.chkOpen.TabIndex = 5
        Me.chkOpen.Text = "Offen"
        '
        'frmStockTypeServiceManSel2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(472, 446)
        Me.Controls.Add(Me.chkOpen)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cboServiceType)
        Me.Controls.Add(Me.txtStockType)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.dtpEnd)
        Me.Controls.Add(Me.dtpStart)
        Me.Controls.Add(Me.fgdSelect)
        Me.Controls.Add(Me.cmdAll)
        Me.Controls.Add(Me.cmdChoose)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.chkClosed)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdClose)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(456, 454)
        Me.Name = "frmStockTypeServiceManSel2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Werkstattvorgang"
        CType(Me.fgdSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
