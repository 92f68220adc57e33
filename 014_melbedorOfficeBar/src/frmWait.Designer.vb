<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWait
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pgbWait = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar()
        Me.lblRuntext = New System.Windows.Forms.Label()
        Me.cmdCancelButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'pgbWait
        '
        Me.pgbWait.Location = New System.Drawing.Point(20, 48)
        Me.pgbWait.Name = "pgbWait"
        Me.pgbWait.Size = New System.Drawing.Size(256, 16)
        Me.pgbWait.TabIndex = 0
        Me.pgbWait.Text = "[Formatted]"
        '
        'lblRuntext
        '
        Me.lblRuntext.Location = New System.Drawing.Point(4, 4)
        Me.lblRuntext.Name = "lblRuntext"
        Me.lblRuntext.Size = New System.Drawing.Size(288, 40)
        Me.lblRuntext.TabIndex = 1
        '
        'cmdCancelButton
        '
        Me.cmdCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancelButton.Location = New System.Drawing.Point(108, 76)
        Me.cmdCancelButton.Name = "cmdCancelButton"
        Me.cmdCancelButton.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancelButton.TabIndex = 2
        Me.cmdCancelButton.Text = "&Abbrechen"
        '
        'frmWait
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancelButton
        Me.ClientSize = New System.Drawing.Size(292, 104)
        Me.Controls.Add(Me.cmdCancelButton)
        Me.Controls.Add(Me.lblRuntext)
        Me.Controls.Add(Me.pgbWait)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximumSize = New System.Drawing.Size(298, 128)
        Me.Name = "frmWait"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wait"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pgbWait As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents lblRuntext As System.Windows.Forms.Label
    Friend WithEvents cmdCancelButton As System.Windows.Forms.Button

End Class
