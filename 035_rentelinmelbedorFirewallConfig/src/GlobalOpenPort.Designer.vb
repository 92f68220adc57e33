<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GlobalOpenPort
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.cmdPortAdd = New System.Windows.Forms.Button()
        Me.cmdPortEnable = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(8, 8)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(296, 64)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "Label1"
        '
        'cmdPortAdd
        '
        Me.cmdPortAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPortAdd.Location = New System.Drawing.Point(312, 60)
        Me.cmdPortAdd.Name = "cmdPortAdd"
        Me.cmdPortAdd.Size = New System.Drawing.Size(80, 24)
        Me.cmdPortAdd.TabIndex = 1
        Me.cmdPortAdd.Text = "Erstellen"
        Me.cmdPortAdd.Visible = False
        '
        'cmdPortEnable
        '
        Me.cmdPortEnable.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPortEnable.Location = New System.Drawing.Point(312, 60)
        Me.cmdPortEnable.Name = "cmdPortEnable"
        Me.cmdPortEnable.Size = New System.Drawing.Size(80, 24)
        Me.cmdPortEnable.TabIndex = 2
        Me.cmdPortEnable.Text = "Aktivieren"
        Me.cmdPortEnable.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, -4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(396, 92)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'GlobalOpenPort
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.cmdPortEnable)
        Me.Controls.Add(Me.cmdPortAdd)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "GlobalOpenPort"
        Me.Size = New System.Drawing.Size(396, 88)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdPortAdd As System.Windows.Forms.Button
    Friend WithEvents cmdPortEnable As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

End Class
