Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	'Form überschreibt Dispose, um die Komponentenliste zu bereinigen.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer

	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents lblInfo As System.Windows.Forms.Label
	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
		Me.Button1 = New System.Windows.Forms.Button
		Me.lblInfo = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(132, 72)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(92, 36)
		Me.Button1.TabIndex = 0
		Me.Button1.Text = "Start Simulator"
		Me.Button1.Visible = False
		'
		'lblInfo
		'
		Me.lblInfo.Location = New System.Drawing.Point(16, 16)
		Me.lblInfo.Name = "lblInfo"
		Me.lblInfo.Size = New System.Drawing.Size(176, 40)
		Me.lblInfo.TabIndex = 1
		'
		'frmMain
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(212, 68)
		Me.Controls.Add(Me.lblInfo)
		Me.Controls.Add(Me.Button1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "frmMain"
		Me.ShowInTaskbar = False
		Me.Text = "melbedor Scanner"
		Me.ResumeLayout(False)

	End Sub

End Class
