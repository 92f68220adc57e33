<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Configure
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDigitsToTruncate As System.Windows.Forms.TextBox
    Friend WithEvents txtDigitsInExtension As System.Windows.Forms.TextBox
    Friend WithEvents txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents cboProvider As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtInternationalDialPrefix As System.Windows.Forms.TextBox
    Friend WithEvents chkActivity As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoMSTapi As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Configure))
        Me.txtDigitsToTruncate = New System.Windows.Forms.TextBox
        Me.txtDigitsInExtension = New System.Windows.Forms.TextBox
        Me.txtPrefix = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboProvider = New System.Windows.Forms.ComboBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtInternationalDialPrefix = New System.Windows.Forms.TextBox
        Me.chkNoMSTapi = New System.Windows.Forms.CheckBox
        Me.chkActivity = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'txtDigitsToTruncate
        '
        Me.txtDigitsToTruncate.Location = New System.Drawing.Point(236, 80)
        Me.txtDigitsToTruncate.Name = "txtDigitsToTruncate"
        Me.txtDigitsToTruncate.Size = New System.Drawing.Size(48, 20)
        Me.txtDigitsToTruncate.TabIndex = 3
        Me.txtDigitsToTruncate.Text = "0"
        '
        'txtDigitsInExtension
        '
        Me.txtDigitsInExtension.Location = New System.Drawing.Point(236, 56)
        Me.txtDigitsInExtension.Name = "txtDigitsInExtension"
        Me.txtDigitsInExtension.Size = New System.Drawing.Size(48, 20)
        Me.txtDigitsInExtension.TabIndex = 2
        Me.txtDigitsInExtension.Text = "0"
        '
        'txtPrefix
        '
        Me.txtPrefix.Location = New System.Drawing.Point(236, 32)
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(48, 20)
        Me.txtPrefix.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Provider"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2.Location = New System.Drawing.Point(8, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(228, 23)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Anzahl Ziffern kommend abschneiden"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.Location = New System.Drawing.Point(8, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(192, 23)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Anzahl Stellen Durchwahl"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label4.Location = New System.Drawing.Point(8, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(152, 23)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Vorwahl Amt extern"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboProvider
        '
        Me.cboProvider.Location = New System.Drawing.Point(62, 8)
        Me.cboProvider.Name = "cboProvider"
        Me.cboProvider.Size = New System.Drawing.Size(224, 21)
        Me.cboProvider.TabIndex = 0
        Me.cboProvider.Text = "ComboBox1"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(210, 179)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "&Abbrechen"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(126, 179)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "&OK"
        '
        'Label5
        '
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.Location = New System.Drawing.Point(8, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(228, 23)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Internationale Vorwahl"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInternationalDialPrefix
        '
        Me.txtInternationalDialPrefix.Location = New System.Drawing.Point(236, 104)
        Me.txtInternationalDialPrefix.Name = "txtInternationalDialPrefix"
        Me.txtInternationalDialPrefix.Size = New System.Drawing.Size(48, 20)
        Me.txtInternationalDialPrefix.TabIndex = 4
        Me.txtInternationalDialPrefix.Text = "0"
        '
        'chkNoMSTapi
        '
        Me.chkNoMSTapi.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNoMSTapi.Location = New System.Drawing.Point(8, 132)
        Me.chkNoMSTapi.Name = "chkNoMSTapi"
        Me.chkNoMSTapi.Size = New System.Drawing.Size(242, 20)
        Me.chkNoMSTapi.TabIndex = 5
        Me.chkNoMSTapi.Text = "Microsoft Tapi3 dll umgehen"
        '
        'chkActivity
        '
        Me.chkActivity.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkActivity.Location = New System.Drawing.Point(8, 152)
        Me.chkActivity.Name = "chkActivity"
        Me.chkActivity.Size = New System.Drawing.Size(242, 20)
        Me.chkActivity.TabIndex = 5
        Me.chkActivity.Text = "Automatisch neue Aktivität öffnen"
        Me.chkActivity.Visible = False
        '
        'Configure
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(294, 207)
        Me.Controls.Add(chkActivity)
        Me.Controls.Add(chkNoMSTapi)
        Me.Controls.Add(txtPrefix)
        Me.Controls.Add(txtDigitsInExtension)
        Me.Controls.Add(txtDigitsToTruncate)
        Me.Controls.Add(btnOK)
        Me.Controls.Add(btnCancel)
        Me.Controls.Add(cboProvider)
        Me.Controls.Add(Label4)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Label5)
        Me.Controls.Add(txtInternationalDialPrefix)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Configure"
        Me.Text = "melbedor Tapi Einstellungen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
