<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddressTypeManSel2
#Region "Vom Windows Form-Designer generierter Code "
	'Die Form überschreibt den Löschvorgang der Basisklasse und bereinigt die Komponentenliste.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents fgdSelect As rentelin.Framework.Windows.Forms.CustomFlexGrid
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
	'Sie kann mit dem Windows Form-Designer modifiziert werden.
	'Die Verwendung des Code-Editors ist zum Modifizieren nicht möglich.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddressTypeManSel2))
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.fgdSelect = New rentelin.Framework.Windows.Forms.CustomFlexGrid
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.fgdSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(404, 374)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 24)
        Me.cmdOk.TabIndex = 5
        Me.cmdOk.Text = "&Ok"
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(404, 346)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(80, 24)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "&Löschen"
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.Location = New System.Drawing.Point(320, 346)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(80, 24)
        Me.cmdEdit.TabIndex = 3
        Me.cmdEdit.Text = "&Bearbeiten"
        '
        'cmdNew
        '
        Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNew.Location = New System.Drawing.Point(236, 346)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(80, 24)
        Me.cmdNew.TabIndex = 2
        Me.cmdNew.Text = "&Hinzufügen"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(404, 374)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "&Abbrechen"
        Me.cmdCancel.Visible = False
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(64, 4)
        Me.txtSearch.MaxLength = 50
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(160, 20)
        Me.txtSearch.TabIndex = 0
        Me.txtSearch.Text = ""
        '
        'fgdSelect
        '
        Me.fgdSelect.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgdSelect.AllowEditing = False
        Me.fgdSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.fgdSelect.BackColor = System.Drawing.SystemColors.Window
        Me.fgdSelect.blnAutoSizeCols = False
        Me.fgdSelect.blnEdit = False
        Me.fgdSelect.blnFieldChooser = True
        Me.fgdSelect.blnInitMenuEveryTime = False
        Me.fgdSelect.ColumnInfo = "0,0,0,0,0,75,Columns:"
        Me.fgdSelect.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.fgdSelect.idColumn = 0
        Me.fgdSelect.intIdFields = 1
        Me.fgdSelect.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgdSelect.Location = New System.Drawing.Point(4, 28)
        Me.fgdSelect.Name = "fgdSelect"
        Me.fgdSelect.Rows.Count = 1
        Me.fgdSelect.SelectedId = 0
        Me.fgdSelect.SelectedIds = New Integer(-1) {}
        Me.fgdSelect.SelectedRows = New Integer(-1) {}
        Me.fgdSelect.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgdSelect.Size = New System.Drawing.Size(480, 314)
        Me.fgdSelect.strColFormats = CType(Nothing, String())
        Me.fgdSelect.strInstanceName = Nothing
        Me.fgdSelect.strSpFieldnames = Nothing
        Me.fgdSelect.strXmlPath = "rentelin software\melbedor 3.0"
        Me.fgdSelect.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & _
                    Chr(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Chr(9) & "Search{BackColor:High" & _
                    "light;ForeColor:HighlightText;}" & Chr(9) & "Frozen{BackColor:Beige;}" & Chr(9) & "EmptyArea{Bac" & _
                    "kColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Chr(9) & "GrandTotal{BackColor:Blac" & _
                    "k;ForeColor:White;}" & Chr(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Chr(9) & "S" & _
                    "ubtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Chr(9) & "Subtotal2{BackColor:ControlDarkDark" & _
                    ";ForeColor:White;}" & Chr(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Chr(9) & "S" & _
                    "ubtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Chr(9) & "Subtotal5{BackColor:ControlDarkD" & _
                    "ark;ForeColor:White;}" & Chr(9))
        Me.fgdSelect.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Schlagwort"
        '
        'frmAddressTypeManSel
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(488, 402)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.fgdSelect)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdCancel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(456, 396)
        Me.Name = "frmAddressTypeManSel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Adresstypen"
        CType(Me.fgdSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
