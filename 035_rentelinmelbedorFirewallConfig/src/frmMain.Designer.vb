Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblInfoNoFWEnabled As System.Windows.Forms.Label
    Friend WithEvents cmdStartConfig As System.Windows.Forms.Button
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents lblAllSettingsOk As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.cmdStartConfig = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblInfoNoFWEnabled = New System.Windows.Forms.Label
        Me.pnlInfo = New System.Windows.Forms.Panel
        Me.lblAllSettingsOk = New System.Windows.Forms.Label
        Me.pnlInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdStartConfig
        '
        Me.cmdStartConfig.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdStartConfig.Location = New System.Drawing.Point(286, 272)
        Me.cmdStartConfig.Name = "cmdStartConfig"
        Me.cmdStartConfig.Size = New System.Drawing.Size(116, 24)
        Me.cmdStartConfig.TabIndex = 0
        Me.cmdStartConfig.Text = "Vorschalg ausführen"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(20, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(36, 36)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(410, 272)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(80, 24)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "&Schließen"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(68, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(372, 52)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Für den Betrieb von melbedor im Netzwerk mit einer aktivierten Windows Firewall mü" & _
            "ssen einzelne Einstellungen vorgenommen werden:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(68, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(376, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Empfehlung der Firewallkonfiguration:"
        '
        'lblInfoNoFWEnabled
        '
        Me.lblInfoNoFWEnabled.Location = New System.Drawing.Point(68, 116)
        Me.lblInfoNoFWEnabled.Name = "lblInfoNoFWEnabled"
        Me.lblInfoNoFWEnabled.Size = New System.Drawing.Size(304, 100)
        Me.lblInfoNoFWEnabled.TabIndex = 5
        Me.lblInfoNoFWEnabled.Text = "Die Windows Firewall ist nicht aktiviert. Es sind keine Einstellungen notwendig."
        Me.lblInfoNoFWEnabled.Visible = False
        '
        'pnlInfo
        '
        Me.pnlInfo.AutoScroll = True
        Me.pnlInfo.BackColor = System.Drawing.SystemColors.Control
        Me.pnlInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlInfo.Controls.Add(Me.lblAllSettingsOk)
        Me.pnlInfo.Location = New System.Drawing.Point(64, 96)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(424, 172)
        Me.pnlInfo.TabIndex = 6
        '
        'lblAllSettingsOk
        '
        Me.lblAllSettingsOk.Location = New System.Drawing.Point(8, 8)
        Me.lblAllSettingsOk.Name = "lblAllSettingsOk"
        Me.lblAllSettingsOk.Size = New System.Drawing.Size(380, 124)
        Me.lblAllSettingsOk.TabIndex = 7
        Me.lblAllSettingsOk.Text = "Alle Einstellungen in der Firewall sind korrekt durchgeführt. Es müssen keine Änd" & _
            "erungen vorgenommen werden."
        Me.lblAllSettingsOk.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(494, 300)
        Me.Controls.Add(Me.lblInfoNoFWEnabled)
        Me.Controls.Add(Me.pnlInfo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.cmdStartConfig)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Text = "Firewall für Windows XP konfigurieren"
        Me.pnlInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
