<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMailMergeWizard
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMailMergeWizard))
        Me.lblHeadInfo = New System.Windows.Forms.Label
        Me.lblHeadTitle = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.pnlFilter = New System.Windows.Forms.Panel
        Me.CtlCustomSearch1 = New rentelin.Framework.Windows.Forms.ctlCustomSearch
        Me.CtlCustomSearchPreview1 = New rentelin.Framework.Windows.Forms.ctlCustomSearchPreview
        Me.chkContacts = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlPreview = New System.Windows.Forms.Panel
        Me.fgdPreview = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.cmdBack = New Infragistics.Win.Misc.UltraButton
        Me.cmdNext = New Infragistics.Win.Misc.UltraButton
        Me.cmdOk = New Infragistics.Win.Misc.UltraButton
        Me.cmdCancel = New Infragistics.Win.Misc.UltraButton
        Me.CtlSmartline3 = New rentelin.Framework.Windows.Forms.ctlSmartline
        Me.CtlSmartline4 = New rentelin.Framework.Windows.Forms.ctlSmartline
        Me.pnlFilter.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        CType(Me.fgdPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblHeadInfo
        '
        Me.lblHeadInfo.BackColor = System.Drawing.Color.White
        Me.lblHeadInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHeadInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeadInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHeadInfo.Location = New System.Drawing.Point(40, 28)
        Me.lblHeadInfo.Name = "lblHeadInfo"
        Me.lblHeadInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHeadInfo.Size = New System.Drawing.Size(385, 29)
        Me.lblHeadInfo.TabIndex = 38
        Me.lblHeadInfo.Text = "Der Assistent hilft Empfänger aus der melbedor Datenbank auszuwählen."
        '
        'lblHeadTitle
        '
        Me.lblHeadTitle.BackColor = System.Drawing.Color.White
        Me.lblHeadTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHeadTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeadTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHeadTitle.Location = New System.Drawing.Point(20, 8)
        Me.lblHeadTitle.Name = "lblHeadTitle"
        Me.lblHeadTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHeadTitle.Size = New System.Drawing.Size(412, 16)
        Me.lblHeadTitle.TabIndex = 37
        Me.lblHeadTitle.Text = "Serienbrief erstellen"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.White
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(986, 60)
        Me.Label7.TabIndex = 36
        '
        'pnlFilter
        '
        Me.pnlFilter.Controls.Add(Me.CtlCustomSearch1)
        Me.pnlFilter.Controls.Add(Me.chkContacts)
        Me.pnlFilter.Controls.Add(Me.CtlCustomSearchPreview1)
        Me.pnlFilter.Location = New System.Drawing.Point(4, 64)
        Me.pnlFilter.Name = "pnlFilter"
        Me.pnlFilter.Size = New System.Drawing.Size(460, 224)
        Me.pnlFilter.TabIndex = 51
        '
        'CtlCustomSearch1
        '
        Me.CtlCustomSearch1.blnEnabled = False
        Me.CtlCustomSearch1.blnSave2Doc = True
        Me.CtlCustomSearch1.Location = New System.Drawing.Point(428, 8)
        Me.CtlCustomSearch1.Name = "CtlCustomSearch1"
        Me.CtlCustomSearch1.oControl1 = Nothing
        Me.CtlCustomSearch1.oControl2 = Nothing
        Me.CtlCustomSearch1.octlCustomSearchPreview = Me.CtlCustomSearchPreview1
        Me.CtlCustomSearch1.oXMLSettings = Nothing
        Me.CtlCustomSearch1.Size = New System.Drawing.Size(24, 24)
        Me.CtlCustomSearch1.strActWhereClause = Nothing
        Me.CtlCustomSearch1.strConfigObjects = New String() {"Address", "AddressType"}
        Me.CtlCustomSearch1.strExistingNames = Nothing
        Me.CtlCustomSearch1.strInstance = ""
        Me.CtlCustomSearch1.strXMLConfigPath = ""
        Me.CtlCustomSearch1.strXMLSettingsFileName = "WindowSettings.xml"
        Me.CtlCustomSearch1.strXMLSettingsPath = "rentelin software\melbedor 3.0"
        Me.CtlCustomSearch1.TabIndex = 60
        '
        'CtlCustomSearchPreview1
        '
        Me.CtlCustomSearchPreview1.Location = New System.Drawing.Point(4, 4)
        Me.CtlCustomSearchPreview1.Name = "CtlCustomSearchPreview1"
        Me.CtlCustomSearchPreview1.oXmlCustomSelectNodes = Nothing
        Me.CtlCustomSearchPreview1.Size = New System.Drawing.Size(420, 56)
        Me.CtlCustomSearchPreview1.TabIndex = 58
        '
        'chkContacts
        '
        Me.chkContacts.Location = New System.Drawing.Point(4, 64)
        Me.chkContacts.Name = "chkContacts"
        Me.chkContacts.Size = New System.Drawing.Size(420, 16)
        Me.chkContacts.TabIndex = 59
        Me.chkContacts.Text = "Kontakte einbeziehen"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'pnlPreview
        '
        Me.pnlPreview.Controls.Add(Me.fgdPreview)
        Me.pnlPreview.Location = New System.Drawing.Point(488, 72)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(460, 224)
        Me.pnlPreview.TabIndex = 52
        '
        'fgdPreview
        '
        Me.fgdPreview.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgdPreview.AllowEditing = False
        Me.fgdPreview.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.fgdPreview.BackColor = System.Drawing.SystemColors.Window
        Me.fgdPreview.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.fgdPreview.Location = New System.Drawing.Point(4, 4)
        Me.fgdPreview.Name = "fgdPreview"
        Me.fgdPreview.Rows.Count = 1
        Me.fgdPreview.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgdPreview.Size = New System.Drawing.Size(452, 216)
        Me.fgdPreview.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:Microsoft Sans Serif, 8.25pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:" & _
            "Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,Con" & _
            "trolDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & _
            Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "")
        Me.fgdPreview.TabIndex = 0
        '
        'cmdBack
        '
        Me.cmdBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBack.Location = New System.Drawing.Point(738, 510)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(80, 26)
        Me.cmdBack.TabIndex = 55
        Me.cmdBack.Text = "<< Zurück"
        '
        'cmdNext
        '
        Me.cmdNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNext.Location = New System.Drawing.Point(820, 510)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(80, 26)
        Me.cmdNext.TabIndex = 55
        Me.cmdNext.Text = "Weiter >>"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(820, 510)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 26)
        Me.cmdOk.TabIndex = 55
        Me.cmdOk.Text = "&Fertigstellen"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(902, 510)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 26)
        Me.cmdCancel.TabIndex = 55
        Me.cmdCancel.Text = "&Abbrechen"
        '
        'CtlSmartline3
        '
        Me.CtlSmartline3.Location = New System.Drawing.Point(-8, 48)
        Me.CtlSmartline3.Name = "CtlSmartline3"
        Me.CtlSmartline3.Size = New System.Drawing.Size(864, 16)
        Me.CtlSmartline3.SmartCaption = ""
        Me.CtlSmartline3.TabIndex = 57
        '
        'CtlSmartline4
        '
        Me.CtlSmartline4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CtlSmartline4.Location = New System.Drawing.Point(-12, 492)
        Me.CtlSmartline4.Name = "CtlSmartline4"
        Me.CtlSmartline4.Size = New System.Drawing.Size(864, 16)
        Me.CtlSmartline4.SmartCaption = ""
        Me.CtlSmartline4.TabIndex = 57
        '
        'frmMailMergeWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(986, 540)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.lblHeadInfo)
        Me.Controls.Add(Me.lblHeadTitle)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.pnlFilter)
        Me.Controls.Add(Me.pnlPreview)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.CtlSmartline3)
        Me.Controls.Add(Me.CtlSmartline4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMailMergeWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Daten selektieren"
        Me.pnlFilter.ResumeLayout(False)
        Me.pnlPreview.ResumeLayout(False)
        CType(Me.fgdPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents lblHeadInfo As System.Windows.Forms.Label
	Public WithEvents lblHeadTitle As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents fgdPreview As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlFilter As System.Windows.Forms.Panel
	Friend WithEvents pnlPreview As System.Windows.Forms.Panel
    Friend WithEvents cmdBack As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdNext As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdOk As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents CtlSmartline3 As rentelin.Framework.Windows.Forms.ctlSmartline
    Friend WithEvents CtlSmartline4 As rentelin.Framework.Windows.Forms.ctlSmartline
    Friend WithEvents CtlCustomSearchPreview1 As rentelin.Framework.Windows.Forms.ctlCustomSearchPreview
    Friend WithEvents chkContacts As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents CtlCustomSearch1 As rentelin.Framework.Windows.Forms.ctlCustomSearch
#End Region
End Class
