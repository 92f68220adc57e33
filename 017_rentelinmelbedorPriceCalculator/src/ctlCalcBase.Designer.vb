<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlCalcBase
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCalcFieldName = New System.Windows.Forms.Label()
        Me.txtPercent = New System.Windows.Forms.TextBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblBaseFieldName = New System.Windows.Forms.Label()
        Me.rgbPriceList = New rentelin.Framework.Windows.Forms.RadioGroupBox()
        Me.optPLLeasePrice = New System.Windows.Forms.RadioButton()
        Me.optPLSalesPrice = New System.Windows.Forms.RadioButton()
        Me.optPLMDLeasePrice = New System.Windows.Forms.RadioButton()
        Me.optPLMDSalesPrice = New System.Windows.Forms.RadioButton()
        Me.rgbMasterData = New rentelin.Framework.Windows.Forms.RadioGroupBox()
        Me.optPurchasePrice = New System.Windows.Forms.RadioButton()
        Me.optSalesPrice = New System.Windows.Forms.RadioButton()
        Me.optSubHirePrice = New System.Windows.Forms.RadioButton()
        Me.optLeasePrice = New System.Windows.Forms.RadioButton()
        Me.optImputedPrice = New System.Windows.Forms.RadioButton()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.rgbPriceList.SuspendLayout()
        Me.rgbMasterData.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(195, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Zu welcher Basis soll kalkuliert werden?"
        '
        'lblCalcFieldName
        '
        Me.lblCalcFieldName.AutoSize = True
        Me.lblCalcFieldName.Location = New System.Drawing.Point(3, 7)
        Me.lblCalcFieldName.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.lblCalcFieldName.Name = "lblCalcFieldName"
        Me.lblCalcFieldName.Size = New System.Drawing.Size(59, 13)
        Me.lblCalcFieldName.TabIndex = 4
        Me.lblCalcFieldName.Text = "Der {0} soll"
        '
        'txtPercent
        '
        Me.txtPercent.Location = New System.Drawing.Point(68, 3)
        Me.txtPercent.Name = "txtPercent"
        Me.txtPercent.Size = New System.Drawing.Size(44, 20)
        Me.txtPercent.TabIndex = 7
        Me.txtPercent.Text = "100"
        Me.txtPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.lblCalcFieldName)
        Me.FlowLayoutPanel1.Controls.Add(Me.txtPercent)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblBaseFieldName)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(12, 168)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(408, 28)
        Me.FlowLayoutPanel1.TabIndex = 8
        '
        'lblBaseFieldName
        '
        Me.lblBaseFieldName.AutoSize = True
        Me.lblBaseFieldName.Location = New System.Drawing.Point(118, 7)
        Me.lblBaseFieldName.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.lblBaseFieldName.Name = "lblBaseFieldName"
        Me.lblBaseFieldName.Size = New System.Drawing.Size(145, 13)
        Me.lblBaseFieldName.TabIndex = 4
        Me.lblBaseFieldName.Text = "Prozent des {0} entsprechen."
        '
        'rgbPriceList
        '
        Me.rgbPriceList.CheckedIndex = 0
        Me.rgbPriceList.Controls.Add(Me.optPLLeasePrice)
        Me.rgbPriceList.Controls.Add(Me.optPLSalesPrice)
        Me.rgbPriceList.Controls.Add(Me.optPLMDLeasePrice)
        Me.rgbPriceList.Controls.Add(Me.optPLMDSalesPrice)
        Me.rgbPriceList.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.rgbPriceList.Location = New System.Drawing.Point(256, 36)
        Me.rgbPriceList.Name = "rgbPriceList"
        Me.rgbPriceList.Size = New System.Drawing.Size(168, 124)
        Me.rgbPriceList.TabIndex = 6
        Me.rgbPriceList.Visible = False
        '
        'optPLLeasePrice
        '
        Me.optPLLeasePrice.AutoSize = True
        Me.optPLLeasePrice.Checked = True
        Me.optPLLeasePrice.Location = New System.Drawing.Point(3, 3)
        Me.optPLLeasePrice.Name = "optPLLeasePrice"
        Me.optPLLeasePrice.Size = New System.Drawing.Size(67, 17)
        Me.optPLLeasePrice.TabIndex = 0
        Me.optPLLeasePrice.TabStop = True
        Me.optPLLeasePrice.Tag = "PriceListItem.LeasePrice"
        Me.optPLLeasePrice.Text = "Mietpreis"
        Me.optPLLeasePrice.UseVisualStyleBackColor = True
        '
        'optPLSalesPrice
        '
        Me.optPLSalesPrice.AutoSize = True
        Me.optPLSalesPrice.Location = New System.Drawing.Point(3, 26)
        Me.optPLSalesPrice.Name = "optPLSalesPrice"
        Me.optPLSalesPrice.Size = New System.Drawing.Size(89, 17)
        Me.optPLSalesPrice.TabIndex = 0
        Me.optPLSalesPrice.Tag = "PriceListItem.SalesPrice"
        Me.optPLSalesPrice.Text = "Verkaufspreis"
        Me.optPLSalesPrice.UseVisualStyleBackColor = True
        '
        'optPLMDLeasePrice
        '
        Me.optPLMDLeasePrice.AutoSize = True
        Me.optPLMDLeasePrice.Location = New System.Drawing.Point(3, 49)
        Me.optPLMDLeasePrice.Name = "optPLMDLeasePrice"
        Me.optPLMDLeasePrice.Size = New System.Drawing.Size(129, 17)
        Me.optPLMDLeasePrice.TabIndex = 0
        Me.optPLMDLeasePrice.Tag = "StockType.LeasePrice"
        Me.optPLMDLeasePrice.Text = "Stammdaten Mietpreis"
        Me.optPLMDLeasePrice.UseVisualStyleBackColor = True
        '
        'optPLMDSalesPrice
        '
        Me.optPLMDSalesPrice.AutoSize = True
        Me.optPLMDSalesPrice.Location = New System.Drawing.Point(3, 72)
        Me.optPLMDSalesPrice.Name = "optPLMDSalesPrice"
        Me.optPLMDSalesPrice.Size = New System.Drawing.Size(151, 17)
        Me.optPLMDSalesPrice.TabIndex = 0
        Me.optPLMDSalesPrice.Tag = "StockType.SalesPrice"
        Me.optPLMDSalesPrice.Text = "Stammdaten Verkaufspreis"
        Me.optPLMDSalesPrice.UseVisualStyleBackColor = True
        '
        'rgbMasterData
        '
        Me.rgbMasterData.CheckedIndex = 0
        Me.rgbMasterData.Controls.Add(Me.optPurchasePrice)
        Me.rgbMasterData.Controls.Add(Me.optSalesPrice)
        Me.rgbMasterData.Controls.Add(Me.optSubHirePrice)
        Me.rgbMasterData.Controls.Add(Me.optLeasePrice)
        Me.rgbMasterData.Controls.Add(Me.optImputedPrice)
        Me.rgbMasterData.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.rgbMasterData.Location = New System.Drawing.Point(12, 36)
        Me.rgbMasterData.Name = "rgbMasterData"
        Me.rgbMasterData.Size = New System.Drawing.Size(236, 124)
        Me.rgbMasterData.TabIndex = 5
        '
        'optPurchasePrice
        '
        Me.optPurchasePrice.AutoSize = True
        Me.optPurchasePrice.Checked = True
        Me.optPurchasePrice.Location = New System.Drawing.Point(3, 3)
        Me.optPurchasePrice.Name = "optPurchasePrice"
        Me.optPurchasePrice.Size = New System.Drawing.Size(88, 17)
        Me.optPurchasePrice.TabIndex = 0
        Me.optPurchasePrice.TabStop = True
        Me.optPurchasePrice.Tag = "StockType.PurchasePrice"
        Me.optPurchasePrice.Text = "Einkaufspreis"
        Me.optPurchasePrice.UseVisualStyleBackColor = True
        '
        'optSalesPrice
        '
        Me.optSalesPrice.AutoSize = True
        Me.optSalesPrice.Location = New System.Drawing.Point(3, 26)
        Me.optSalesPrice.Name = "optSalesPrice"
        Me.optSalesPrice.Size = New System.Drawing.Size(89, 17)
        Me.optSalesPrice.TabIndex = 0
        Me.optSalesPrice.Tag = "StockType.SalesPrice"
        Me.optSalesPrice.Text = "Verkaufspreis"
        Me.optSalesPrice.UseVisualStyleBackColor = True
        '
        'optSubHirePrice
        '
        Me.optSubHirePrice.AutoSize = True
        Me.optSubHirePrice.Location = New System.Drawing.Point(3, 49)
        Me.optSubHirePrice.Name = "optSubHirePrice"
        Me.optSubHirePrice.Size = New System.Drawing.Size(79, 17)
        Me.optSubHirePrice.TabIndex = 0
        Me.optSubHirePrice.Tag = "StockType.SubHirePrice"
        Me.optSubHirePrice.Text = "Anmietpreis"
        Me.optSubHirePrice.UseVisualStyleBackColor = True
        '
        'optLeasePrice
        '
        Me.optLeasePrice.AutoSize = True
        Me.optLeasePrice.Location = New System.Drawing.Point(3, 72)
        Me.optLeasePrice.Name = "optLeasePrice"
        Me.optLeasePrice.Size = New System.Drawing.Size(67, 17)
        Me.optLeasePrice.TabIndex = 0
        Me.optLeasePrice.Tag = "StockType.LeasePrice"
        Me.optLeasePrice.Text = "Mietpreis"
        Me.optLeasePrice.UseVisualStyleBackColor = True
        '
        'optImputedPrice
        '
        Me.optImputedPrice.AutoSize = True
        Me.optImputedPrice.Location = New System.Drawing.Point(3, 95)
        Me.optImputedPrice.Name = "optImputedPrice"
        Me.optImputedPrice.Size = New System.Drawing.Size(145, 17)
        Me.optImputedPrice.TabIndex = 0
        Me.optImputedPrice.Tag = "StockType.ImputedPrice"
        Me.optImputedPrice.Text = "Kalkulatorischer Mietpreis"
        Me.optImputedPrice.UseVisualStyleBackColor = True
        '
        'ctlCalcBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.rgbPriceList)
        Me.Controls.Add(Me.rgbMasterData)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ctlCalcBase"
        Me.Size = New System.Drawing.Size(468, 244)
        Me.Tag = "blindtext"
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.rgbPriceList.ResumeLayout(False)
        Me.rgbPriceList.PerformLayout()
        Me.rgbMasterData.ResumeLayout(False)
        Me.rgbMasterData.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rgbPriceList As rentelin.Framework.Windows.Forms.RadioGroupBox
    Friend WithEvents optPLLeasePrice As System.Windows.Forms.RadioButton
    Friend WithEvents optPLSalesPrice As System.Windows.Forms.RadioButton
    Friend WithEvents rgbMasterData As rentelin.Framework.Windows.Forms.RadioGroupBox
    Friend WithEvents optPurchasePrice As System.Windows.Forms.RadioButton
    Friend WithEvents optSalesPrice As System.Windows.Forms.RadioButton
    Friend WithEvents optSubHirePrice As System.Windows.Forms.RadioButton
    Friend WithEvents optLeasePrice As System.Windows.Forms.RadioButton
    Friend WithEvents optImputedPrice As System.Windows.Forms.RadioButton
    Friend WithEvents optPLMDLeasePrice As System.Windows.Forms.RadioButton
    Friend WithEvents optPLMDSalesPrice As System.Windows.Forms.RadioButton
    Friend WithEvents lblCalcFieldName As System.Windows.Forms.Label
    Friend WithEvents txtPercent As System.Windows.Forms.TextBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblBaseFieldName As System.Windows.Forms.Label

End Class
