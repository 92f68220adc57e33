<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddressManSel2
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboAddressType As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents fgdSelect As rentelin.Framework.Windows.Forms.CustomFlexGrid
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddressManSel2))
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboAddressType = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.fgdSelect = New rentelin.Framework.Windows.Forms.CustomFlexGrid
        CType(Me.fgdSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(176, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Adresstyp"
        '
        'cboAddressType
        '
        Me.cboAddressType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAddressType.Location = New System.Drawing.Point(176, 24)
        Me.cboAddressType.Name = "cboAddressType"
        Me.cboAddressType.Size = New System.Drawing.Size(160, 21)
        Me.cboAddressType.TabIndex = 15
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 16)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Schlagwort"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(4, 24)
        Me.txtSearch.MaxLength = 50
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(168, 20)
        Me.txtSearch.TabIndex = 14
        Me.txtSearch.Text = ""
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(376, 366)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 24)
        Me.cmdOk.TabIndex = 21
        Me.cmdOk.Text = "&Ok"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(376, 366)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(80, 24)
        Me.cmdClose.TabIndex = 22
        Me.cmdClose.Text = "&Schließen"
        Me.cmdClose.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(376, 366)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 23
        Me.cmdCancel.Text = "&Abbrechen"
        Me.cmdCancel.Visible = False
        '
        'cmdNew
        '
        Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNew.Location = New System.Drawing.Point(208, 338)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(80, 24)
        Me.cmdNew.TabIndex = 18
        Me.cmdNew.Text = "&Hinzufügen"
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.Location = New System.Drawing.Point(292, 338)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(80, 24)
        Me.cmdEdit.TabIndex = 19
        Me.cmdEdit.Text = "&Bearbeiten"
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(376, 338)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(80, 24)
        Me.cmdDelete.TabIndex = 20
        Me.cmdDelete.Text = "&Löschen"
        '
        'fgdSelect
        '
        Me.fgdSelect.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgdSelect.AllowEditing = False
        Me.fgdSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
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
        Me.fgdSelect.intIdFields = 2
        Me.fgdSelect.intLastSelectedRow = 0
        Me.fgdSelect.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgdSelect.Location = New System.Drawing.Point(4, 48)
        Me.fgdSelect.Name = "fgdSelect"
        Me.fgdSelect.oXMLSettings = Nothing
        Me.fgdSelect.Rows.Count = 1
        Me.fgdSelect.SelectedId = 0
        Me.fgdSelect.SelectedIds = New Integer(-1) {}
        Me.fgdSelect.SelectedRows = New Integer(-1) {}
        Me.fgdSelect.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.fgdSelect.Size = New System.Drawing.Size(452, 288)
        Me.fgdSelect.strColFormats = Nothing
        Me.fgdSelect.strInstanceName = Nothing
        Me.fgdSelect.strSpFieldnames = Nothing
        Me.fgdSelect.strXmlFilename = "OfficeWindowSettings.xml"
        Me.fgdSelect.strXmlPath = "rentelin software\melbedor 3.0"
        Me.fgdSelect.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightTe" & _
                "xt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{Bac" & _
                "kColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlD" & _
                "arkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal" & _
                "0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Su" & _
                "btotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
                "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "")
        Me.fgdSelect.TabIndex = 24
        '
        'frmAddressManSel2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(460, 394)
        Me.Controls.Add(Me.fgdSelect)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboAddressType)
        Me.Controls.Add(Me.Label3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(456, 396)
        Me.Name = "frmAddressManSel2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Adressen"
        CType(Me.fgdSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
