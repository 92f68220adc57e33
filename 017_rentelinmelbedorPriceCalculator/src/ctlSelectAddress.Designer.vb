<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlSelectAddress
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CtlcboStockTypeCategory2 = New rentelin.melbedor.usercontrols.ctlcboStockTypeCategory
        Me.CtlCustomSearch1 = New rentelin.Framework.Windows.Forms.ctlCustomSearch
        Me.RadioGroupBox1 = New rentelin.Framework.Windows.Forms.RadioGroupBox
        Me.optAll = New System.Windows.Forms.RadioButton
        Me.optSTCat = New System.Windows.Forms.RadioButton
        Me.optFilter = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.RadioGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CtlcboStockTypeCategory2
        '
        Me.CtlcboStockTypeCategory2.blnAllowChildsOnly = False
        Me.CtlcboStockTypeCategory2.blnChildCatSelected = False
        Me.CtlcboStockTypeCategory2.blnCloseOnClick = True
        Me.CtlcboStockTypeCategory2.blnShowCheckbox = False
        Me.CtlcboStockTypeCategory2.intSelectedId = 0
        Me.CtlcboStockTypeCategory2.Location = New System.Drawing.Point(44, 108)
        Me.CtlcboStockTypeCategory2.Name = "CtlcboStockTypeCategory2"
        Me.CtlcboStockTypeCategory2.oRootNode = Nothing
        Me.CtlcboStockTypeCategory2.oSelectedNode = Nothing
        Me.CtlcboStockTypeCategory2.SelectedStockTypeCategory = Nothing
        Me.CtlcboStockTypeCategory2.SelectedStockTypeCategoryParent = Nothing
        Me.CtlcboStockTypeCategory2.Size = New System.Drawing.Size(216, 128)
        Me.CtlcboStockTypeCategory2.strDropDownText = Nothing
        Me.CtlcboStockTypeCategory2.TabIndex = 1
        '
        'CtlCustomSearch1
        '
        Me.CtlCustomSearch1.blnEnabled = False
        Me.CtlCustomSearch1.blnSave2Doc = False
        Me.CtlCustomSearch1.Location = New System.Drawing.Point(44, 168)
        Me.CtlCustomSearch1.Name = "CtlCustomSearch1"
        Me.CtlCustomSearch1.oButtonStyle = CType(12, Infragistics.Win.UIElementButtonStyle)
        Me.CtlCustomSearch1.oControl1 = Nothing
        Me.CtlCustomSearch1.oControl2 = Nothing
        Me.CtlCustomSearch1.octlCustomSearchPreview = Nothing
        Me.CtlCustomSearch1.oXMLSettings = Nothing
        Me.CtlCustomSearch1.Size = New System.Drawing.Size(24, 24)
        Me.CtlCustomSearch1.strActWhereClause = Nothing
        Me.CtlCustomSearch1.strConfigObjects = New String() {"StockType", "StockTypeCategory", "Owner"}
        Me.CtlCustomSearch1.strExistingNames = Nothing
        Me.CtlCustomSearch1.strInstance = ""
        Me.CtlCustomSearch1.strXMLConfigPath = ""
        Me.CtlCustomSearch1.strXMLSettingsFileName = "WindowSettings.xml"
        Me.CtlCustomSearch1.strXMLSettingsPath = "rentelin software\melbedor 4.0"
        Me.CtlCustomSearch1.TabIndex = 2
        '
        'RadioGroupBox1
        '
        Me.RadioGroupBox1.CheckedIndex = 0
        Me.RadioGroupBox1.Controls.Add(Me.optAll)
        Me.RadioGroupBox1.Controls.Add(Me.optSTCat)
        Me.RadioGroupBox1.Controls.Add(Me.optFilter)
        Me.RadioGroupBox1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.RadioGroupBox1.Location = New System.Drawing.Point(24, 24)
        Me.RadioGroupBox1.Name = "RadioGroupBox1"
        Me.RadioGroupBox1.Size = New System.Drawing.Size(20, 168)
        Me.RadioGroupBox1.TabIndex = 0
        '
        'optAll
        '
        Me.optAll.AutoSize = True
        Me.optAll.Checked = True
        Me.optAll.Location = New System.Drawing.Point(3, 3)
        Me.optAll.Name = "optAll"
        Me.optAll.Size = New System.Drawing.Size(14, 13)
        Me.optAll.TabIndex = 0
        Me.optAll.TabStop = True
        Me.optAll.UseVisualStyleBackColor = True
        '
        'optSTCat
        '
        Me.optSTCat.AutoSize = True
        Me.optSTCat.Location = New System.Drawing.Point(3, 64)
        Me.optSTCat.Margin = New System.Windows.Forms.Padding(3, 45, 3, 3)
        Me.optSTCat.Name = "optSTCat"
        Me.optSTCat.Size = New System.Drawing.Size(14, 13)
        Me.optSTCat.TabIndex = 1
        Me.optSTCat.TabStop = True
        Me.optSTCat.UseVisualStyleBackColor = True
        '
        'optFilter
        '
        Me.optFilter.AutoSize = True
        Me.optFilter.Location = New System.Drawing.Point(3, 125)
        Me.optFilter.Margin = New System.Windows.Forms.Padding(3, 45, 3, 3)
        Me.optFilter.Name = "optFilter"
        Me.optFilter.Size = New System.Drawing.Size(14, 13)
        Me.optFilter.TabIndex = 2
        Me.optFilter.TabStop = True
        Me.optFilter.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(44, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Alle Artikel"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(44, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(114, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Zu einer Warengruppe"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(44, 148)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Filter"
        '
        'ctlSelectAddress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CtlCustomSearch1)
        Me.Controls.Add(Me.RadioGroupBox1)
        Me.Controls.Add(Me.CtlcboStockTypeCategory2)
        Me.Name = "ctlSelectAddress"
        Me.Size = New System.Drawing.Size(468, 244)
        Me.Tag = "blindtext"
        Me.RadioGroupBox1.ResumeLayout(False)
        Me.RadioGroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RadioGroupBox1 As rentelin.Framework.Windows.Forms.RadioGroupBox
    Friend WithEvents optAll As System.Windows.Forms.RadioButton
    Friend WithEvents optSTCat As System.Windows.Forms.RadioButton
    Friend WithEvents optFilter As System.Windows.Forms.RadioButton
    Friend WithEvents CtlcboStockTypeCategory2 As rentelin.melbedor.usercontrols.ctlcboStockTypeCategory
    Friend WithEvents CtlCustomSearch1 As rentelin.Framework.Windows.Forms.ctlCustomSearch
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
