<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlType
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
        Me.optMasterData = New System.Windows.Forms.RadioButton
        Me.optPriceList = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboPriceList = New System.Windows.Forms.ComboBox
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'optMasterData
        '
        Me.optMasterData.AutoSize = True
        Me.optMasterData.Checked = True
        Me.optMasterData.Location = New System.Drawing.Point(8, 8)
        Me.optMasterData.Name = "optMasterData"
        Me.optMasterData.Size = New System.Drawing.Size(84, 17)
        Me.optMasterData.TabIndex = 0
        Me.optMasterData.TabStop = True
        Me.optMasterData.Text = "Stammdaten"
        Me.optMasterData.UseVisualStyleBackColor = True
        '
        'optPriceList
        '
        Me.optPriceList.AutoSize = True
        Me.optPriceList.Location = New System.Drawing.Point(8, 28)
        Me.optPriceList.Name = "optPriceList"
        Me.optPriceList.Size = New System.Drawing.Size(66, 17)
        Me.optPriceList.TabIndex = 0
        Me.optPriceList.Text = "Preisliste"
        Me.optPriceList.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optPriceList)
        Me.Panel1.Controls.Add(Me.optMasterData)
        Me.Panel1.Location = New System.Drawing.Point(20, 36)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(120, 48)
        Me.Panel1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(202, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Welche Preise sollen angepasst werden?"
        '
        'cboPriceList
        '
        Me.cboPriceList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPriceList.Enabled = False
        Me.cboPriceList.FormattingEnabled = True
        Me.cboPriceList.Location = New System.Drawing.Point(44, 84)
        Me.cboPriceList.Name = "cboPriceList"
        Me.cboPriceList.Size = New System.Drawing.Size(176, 21)
        Me.cboPriceList.TabIndex = 3
        '
        'ctlType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cboPriceList)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ctlType"
        Me.Size = New System.Drawing.Size(468, 244)
        Me.Tag = "blindtext"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optMasterData As System.Windows.Forms.RadioButton
    Friend WithEvents optPriceList As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboPriceList As System.Windows.Forms.ComboBox

End Class
