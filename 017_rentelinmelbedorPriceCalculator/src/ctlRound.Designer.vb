<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlRound
    Inherits System.Windows.Forms.UserControl

    'ctlRound overrides dispose to clean up the component list.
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
        Me.rgbRoundType = New rentelin.Framework.Windows.Forms.RadioGroupBox
        Me.optNormal = New System.Windows.Forms.RadioButton
        Me.optUp = New System.Windows.Forms.RadioButton
        Me.optDown = New System.Windows.Forms.RadioButton
        Me.RadioGroupBox2 = New rentelin.Framework.Windows.Forms.RadioGroupBox
        Me.optZeroEnd = New System.Windows.Forms.RadioButton
        Me.optFiveEnd = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.fgdDigits = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.rgbRoundType.SuspendLayout()
        Me.RadioGroupBox2.SuspendLayout()
        CType(Me.fgdDigits, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rgbRoundType
        '
        Me.rgbRoundType.CheckedIndex = 0
        Me.rgbRoundType.Controls.Add(Me.optNormal)
        Me.rgbRoundType.Controls.Add(Me.optUp)
        Me.rgbRoundType.Controls.Add(Me.optDown)
        Me.rgbRoundType.Location = New System.Drawing.Point(12, 36)
        Me.rgbRoundType.Name = "rgbRoundType"
        Me.rgbRoundType.Size = New System.Drawing.Size(120, 76)
        Me.rgbRoundType.TabIndex = 0
        '
        'optNormal
        '
        Me.optNormal.AutoSize = True
        Me.optNormal.Checked = True
        Me.optNormal.Location = New System.Drawing.Point(3, 3)
        Me.optNormal.Name = "optNormal"
        Me.optNormal.Size = New System.Drawing.Size(92, 17)
        Me.optNormal.TabIndex = 0
        Me.optNormal.TabStop = True
        Me.optNormal.Text = "Kaufmännisch"
        Me.optNormal.UseVisualStyleBackColor = True
        '
        'optUp
        '
        Me.optUp.AutoSize = True
        Me.optUp.Location = New System.Drawing.Point(3, 26)
        Me.optUp.Name = "optUp"
        Me.optUp.Size = New System.Drawing.Size(74, 17)
        Me.optUp.TabIndex = 0
        Me.optUp.Text = "Aufrunden"
        Me.optUp.UseVisualStyleBackColor = True
        '
        'optDown
        '
        Me.optDown.AutoSize = True
        Me.optDown.Location = New System.Drawing.Point(3, 49)
        Me.optDown.Name = "optDown"
        Me.optDown.Size = New System.Drawing.Size(71, 17)
        Me.optDown.TabIndex = 0
        Me.optDown.Text = "Abrunden"
        Me.optDown.UseVisualStyleBackColor = True
        '
        'RadioGroupBox2
        '
        Me.RadioGroupBox2.CheckedIndex = 0
        Me.RadioGroupBox2.Controls.Add(Me.optZeroEnd)
        Me.RadioGroupBox2.Controls.Add(Me.optFiveEnd)
        Me.RadioGroupBox2.Location = New System.Drawing.Point(140, 36)
        Me.RadioGroupBox2.Name = "RadioGroupBox2"
        Me.RadioGroupBox2.Size = New System.Drawing.Size(200, 76)
        Me.RadioGroupBox2.TabIndex = 0
        '
        'optZeroEnd
        '
        Me.optZeroEnd.AutoSize = True
        Me.optZeroEnd.Checked = True
        Me.optZeroEnd.Location = New System.Drawing.Point(3, 3)
        Me.optZeroEnd.Name = "optZeroEnd"
        Me.optZeroEnd.Size = New System.Drawing.Size(93, 17)
        Me.optZeroEnd.TabIndex = 0
        Me.optZeroEnd.TabStop = True
        Me.optZeroEnd.Text = "0 als Endstelle"
        Me.optZeroEnd.UseVisualStyleBackColor = True
        '
        'optFiveEnd
        '
        Me.optFiveEnd.AutoSize = True
        Me.optFiveEnd.Location = New System.Drawing.Point(3, 26)
        Me.optFiveEnd.Name = "optFiveEnd"
        Me.optFiveEnd.Size = New System.Drawing.Size(179, 17)
        Me.optFiveEnd.TabIndex = 0
        Me.optFiveEnd.Text = "5 als Endstelle (Rappenrundung)"
        Me.optFiveEnd.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Wie soll gerundet werden?"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(149, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Anzahl der gerundeten Stellen"
        '
        'fgdDigits
        '
        Me.fgdDigits.AllowEditing = False
        Me.fgdDigits.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.fgdDigits.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgdDigits.ColumnInfo = "11,0,0,0,0,85,Columns:"
        Me.fgdDigits.Location = New System.Drawing.Point(12, 140)
        Me.fgdDigits.Name = "fgdDigits"
        Me.fgdDigits.Rows.Count = 5
        Me.fgdDigits.Rows.DefaultSize = 17
        Me.fgdDigits.Rows.Fixed = 0
        Me.fgdDigits.Size = New System.Drawing.Size(444, 92)
        Me.fgdDigits.TabIndex = 3
        '
        'ctlRound
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.fgdDigits)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RadioGroupBox2)
        Me.Controls.Add(Me.rgbRoundType)
        Me.Name = "ctlRound"
        Me.Size = New System.Drawing.Size(468, 244)
        Me.Tag = "blindtext"
        Me.rgbRoundType.ResumeLayout(False)
        Me.rgbRoundType.PerformLayout()
        Me.RadioGroupBox2.ResumeLayout(False)
        Me.RadioGroupBox2.PerformLayout()
        CType(Me.fgdDigits, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rgbRoundType As rentelin.Framework.Windows.Forms.RadioGroupBox
    Friend WithEvents optNormal As System.Windows.Forms.RadioButton
    Friend WithEvents optUp As System.Windows.Forms.RadioButton
    Friend WithEvents optDown As System.Windows.Forms.RadioButton
    Friend WithEvents RadioGroupBox2 As rentelin.Framework.Windows.Forms.RadioGroupBox
    Friend WithEvents optZeroEnd As System.Windows.Forms.RadioButton
    Friend WithEvents optFiveEnd As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents fgdDigits As C1.Win.C1FlexGrid.C1FlexGrid

End Class
