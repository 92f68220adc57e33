<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Autorization
#Region "Vom Windows Form-Designer generierter Code "

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.cmdPortEnable = New System.Windows.Forms.Button
    Me.cmdPortAdd = New System.Windows.Forms.Button
    Me.lblInfo = New System.Windows.Forms.Label
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.SuspendLayout()
    '
    'cmdPortEnable
    '
    Me.cmdPortEnable.BackColor = System.Drawing.SystemColors.Control
    Me.cmdPortEnable.Location = New System.Drawing.Point(312, 56)
    Me.cmdPortEnable.Name = "cmdPortEnable"
    Me.cmdPortEnable.Size = New System.Drawing.Size(80, 24)
    Me.cmdPortEnable.TabIndex = 5
    Me.cmdPortEnable.Text = "Aktivieren"
    Me.cmdPortEnable.Visible = False
    '
    'cmdPortAdd
    '
    Me.cmdPortAdd.BackColor = System.Drawing.SystemColors.Control
    Me.cmdPortAdd.Location = New System.Drawing.Point(312, 56)
    Me.cmdPortAdd.Name = "cmdPortAdd"
    Me.cmdPortAdd.Size = New System.Drawing.Size(80, 24)
    Me.cmdPortAdd.TabIndex = 4
    Me.cmdPortAdd.Text = "Erstellen"
    Me.cmdPortAdd.Visible = False
    '
    'lblInfo
    '
    Me.lblInfo.Location = New System.Drawing.Point(8, 8)
    Me.lblInfo.Name = "lblInfo"
    Me.lblInfo.Size = New System.Drawing.Size(296, 72)
    Me.lblInfo.TabIndex = 3
    Me.lblInfo.Text = "Label1"
    '
    'GroupBox1
    '
    Me.GroupBox1.Location = New System.Drawing.Point(0, -4)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(396, 88)
    Me.GroupBox1.TabIndex = 6
    Me.GroupBox1.TabStop = False
    '
    'Autorization
    '
    Me.BackColor = System.Drawing.Color.White
    Me.Controls.Add(Me.cmdPortEnable)
    Me.Controls.Add(Me.cmdPortAdd)
    Me.Controls.Add(Me.lblInfo)
    Me.Controls.Add(Me.GroupBox1)
    Me.Name = "Autorization"
    Me.Size = New System.Drawing.Size(396, 84)
    Me.ResumeLayout(False)

  End Sub

	'UserControl überschreibt den Löschvorgang zum Bereinigen der Komponentenliste.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

#End Region

	'Wird vom Windows Form-Designer benötigt.
  Private components As System.ComponentModel.IContainer

  Friend WithEvents cmdPortEnable As System.Windows.Forms.Button
  Friend WithEvents cmdPortAdd As System.Windows.Forms.Button
  Friend WithEvents lblInfo As System.Windows.Forms.Label
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
  'Nur mit Hilfe des Windows Form-Designer können Änderungen vorgenommen werden.
  'Mit dem Code-Editor sind Änderungen nicht möglich.

End Class
