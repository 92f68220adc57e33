<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPrice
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.rgbPriceList = New rentelin.Framework.Windows.Forms.RadioGroupBox
        Me.optPLLeasePrice = New System.Windows.Forms.RadioButton
        Me.optPLSalesPrice = New System.Windows.Forms.RadioButton
        Me.rgbMasterData = New rentelin.Framework.Windows.Forms.RadioGroupBox
        Me.optPurchasePrice = New System.Windows.Forms.RadioButton
        Me.optSalesPrice = New System.Windows.Forms.RadioButton
        Me.optSubHirePrice = New System.Windows.Forms.RadioButton
        Me.optLeasePrice = New System.Windows.Forms.RadioButton
        Me.optImputedPrice = New System.Windows.Forms.RadioButton
        Me.rgbPriceList.SuspendLayout()
        Me.rgbMasterData.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(180, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Welcher Preis soll geändert werden?"
        '
        'rgbPriceList
        '
        Me.rgbPriceList.CheckedIndex = 0
        Me.rgbPriceList.Controls.Add(Me.optPLLeasePrice)
        Me.rgbPriceList.Controls.Add(Me.optPLSalesPrice)
        Me.rgbPriceList.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.rgbPriceList.Location = New System.Drawing.Point(256, 36)
        Me.rgbPriceList.Name = "rgbPriceList"
        Me.rgbPriceList.Size = New System.Drawing.Size(140, 60)
        Me.rgbPriceList.TabIndex = 3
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
        Me.rgbMasterData.TabIndex = 2
        '
        'optPurchasePrice
        '
        Me.optPurchasePrice.AutoSize = True
        Me.optPurchasePrice.Checked = True
        Me.optPurchasePrice.Location = New System.Drawing.Point(3, 3)
        Me.optPurchasePrice.Name = "optPurchasePrice"
        Me.optPurchasePrice.Size = New System.Drawing.Size(85, 17)
        Me.optPurchasePrice.TabIndex = 0
        Me.optPurchasePrice.TabStop = True
        Me.optPurchasePrice.Tag = "StockType.PurchasePrice"
        Me.optPurchasePrice.Text = "Einkauspreis"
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
        'ctlPrice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.rgbPriceList)
        Me.Controls.Add(Me.rgbMasterData)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ctlPrice"
        Me.Size = New System.Drawing.Size(468, 244)
        Me.Tag = "blindtext"
        Me.rgbPriceList.ResumeLayout(False)
        Me.rgbPriceList.PerformLayout()
        Me.rgbMasterData.ResumeLayout(False)
        Me.rgbMasterData.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optImputedPrice As System.Windows.Forms.RadioButton
    Friend WithEvents optLeasePrice As System.Windows.Forms.RadioButton
    Friend WithEvents optSubHirePrice As System.Windows.Forms.RadioButton
    Friend WithEvents optSalesPrice As System.Windows.Forms.RadioButton
    Friend WithEvents optPurchasePrice As System.Windows.Forms.RadioButton
    Friend WithEvents optPLLeasePrice As System.Windows.Forms.RadioButton
    Friend WithEvents optPLSalesPrice As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rgbMasterData As rentelin.Framework.Windows.Forms.RadioGroupBox
    Friend WithEvents rgbPriceList As rentelin.Framework.Windows.Forms.RadioGroupBox

End Class
