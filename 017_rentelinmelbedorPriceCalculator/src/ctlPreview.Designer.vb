<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPreview
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CtlSmartline1 = New rentelin.Framework.Windows.Forms.ctlSmartline()
        Me.fgd = New rentelin.Framework.Windows.Forms.CustomFlexGrid()
        CType(Me.fgd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CtlSmartline1
        '
        Me.CtlSmartline1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlSmartline1.Location = New System.Drawing.Point(0, 0)
        Me.CtlSmartline1.Name = "CtlSmartline1"
        Me.CtlSmartline1.oBottomColor = System.Drawing.Color.White
        Me.CtlSmartline1.oTopColor = System.Drawing.Color.FromArgb(CType(CType(172, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.CtlSmartline1.Size = New System.Drawing.Size(472, 20)
        Me.CtlSmartline1.SmartCaption = "Vorschau"
        Me.CtlSmartline1.TabIndex = 1
        Me.CtlSmartline1.TabStop = False
        '
        'fgd
        '
        Me.fgd.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgd.AllowEditing = False
        Me.fgd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)), System.Windows.Forms.AnchorStyles)
        Me.fgd.arrKeepVisibleCols = Nothing
        Me.fgd.arrUnvisibleMenus = Nothing
        Me.fgd.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.fgd.blnAllowColMove = False
        Me.fgd.blnAutoSizeCols = False
        Me.fgd.blnAutoSizeHeight = False
        Me.fgd.blnEdit = False
        Me.fgd.blnEditColsFormated = False
        Me.fgd.blnFieldChooser = False
        Me.fgd.blnInitMenuEveryTime = False
        Me.fgd.blnSetSelectedRowOnRefresh = False
        Me.fgd.blnUnvisibleCurrencyCols = False
        Me.fgd.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.fgd.CopyHiddenFieldsButNotIds = False
        Me.fgd.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.fgd.idColumn = 0
        Me.fgd.intFixedColSize = 8
        Me.fgd.intIdFields = 1
        Me.fgd.intLastSelectedRow = 0
        Me.fgd.intLeaveColorsOnHighlight = Nothing
        Me.fgd.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.fgd.Location = New System.Drawing.Point(4, 24)
        Me.fgd.Name = "fgd"
        Me.fgd.oXMLSettings = Nothing
        Me.fgd.Rows.Count = 1
        Me.fgd.Rows.DefaultSize = 17
        Me.fgd.SelectedId = 0
        Me.fgd.SelectedIds = New Integer(-1) {}
        Me.fgd.SelectedRows = New Integer(-1) {}
        Me.fgd.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgd.Size = New System.Drawing.Size(460, 216)
        Me.fgd.strColFormats = Nothing
        Me.fgd.strColIndexs = Nothing
        Me.fgd.strInstanceName = Nothing
        Me.fgd.strSpFieldnames = Nothing
        Me.fgd.strXmlFilename = "WindowSettings.xml"
        Me.fgd.strXmlPath = "rentelin software\melbedor 4.0"
        Me.fgd.TabIndex = 0
        '
        'ctlPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CtlSmartline1)
        Me.Controls.Add(Me.fgd)
        Me.Name = "ctlPreview"
        Me.Size = New System.Drawing.Size(468, 244)
        Me.Tag = "blindtext"
        CType(Me.fgd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fgd As rentelin.Framework.Windows.Forms.CustomFlexGrid
    Friend WithEvents CtlSmartline1 As rentelin.Framework.Windows.Forms.ctlSmartline

End Class
