Option Strict On
Option Explicit On 

Partial Class display
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(display))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblBack = New System.Windows.Forms.Label
        Me.Displayline1 = New displayline
        Me.Displayline2 = New displayline
        Me.picLedRed = New System.Windows.Forms.PictureBox
        Me.picLedGreen = New System.Windows.Forms.PictureBox
        Me.Displayline3 = New displayline
        Me.Displayline4 = New displayline
        Me.picAntenna = New System.Windows.Forms.PictureBox
        Me.picBattery = New System.Windows.Forms.PictureBox
        Me.lblTime = New System.Windows.Forms.Label
        Me.tmrTime = New System.Windows.Forms.Timer(Me.components)
        Me.lblIdScanner = New System.Windows.Forms.Label
        Me.picButtonRight = New System.Windows.Forms.PictureBox
        Me.picButtonLeft = New System.Windows.Forms.PictureBox
        Me.picButtonMiddle = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(-8, -24)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(332, 384)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'lblBack
        '
        Me.lblBack.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lblBack.Location = New System.Drawing.Point(52, 68)
        Me.lblBack.Name = "lblBack"
        Me.lblBack.Size = New System.Drawing.Size(200, 112)
        Me.lblBack.TabIndex = 65
        '
        'Displayline1
        '
        Me.Displayline1.Location = New System.Drawing.Point(4, 24)
        Me.Displayline1.Name = "Displayline1"
        Me.Displayline1.Size = New System.Drawing.Size(192, 20)
        Me.Displayline1.TabIndex = 114
        '
        'Displayline2
        '
        Me.Displayline2.Location = New System.Drawing.Point(4, 44)
        Me.Displayline2.Name = "Displayline2"
        Me.Displayline2.Size = New System.Drawing.Size(192, 20)
        Me.Displayline2.TabIndex = 115
        '
        'picLedRed
        '
        Me.picLedRed.BackColor = System.Drawing.Color.Red
        Me.picLedRed.Image = CType(resources.GetObject("picLedRed.Image"), System.Drawing.Image)
        Me.picLedRed.Location = New System.Drawing.Point(80, 259)
        Me.picLedRed.Name = "picLedRed"
        Me.picLedRed.Size = New System.Drawing.Size(56, 40)
        Me.picLedRed.TabIndex = 116
        Me.picLedRed.TabStop = False
        Me.picLedRed.Visible = False
        '
        'picLedGreen
        '
        Me.picLedGreen.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.picLedGreen.Image = CType(resources.GetObject("picLedGreen.Image"), System.Drawing.Image)
        Me.picLedGreen.Location = New System.Drawing.Point(165, 259)
        Me.picLedGreen.Name = "picLedGreen"
        Me.picLedGreen.Size = New System.Drawing.Size(64, 40)
        Me.picLedGreen.TabIndex = 117
        Me.picLedGreen.TabStop = False
        Me.picLedGreen.Visible = False
        '
        'Displayline3
        '
        Me.Displayline3.Location = New System.Drawing.Point(4, 64)
        Me.Displayline3.Name = "Displayline3"
        Me.Displayline3.Size = New System.Drawing.Size(192, 20)
        Me.Displayline3.TabIndex = 118
        '
        'Displayline4
        '
        Me.Displayline4.Location = New System.Drawing.Point(4, 84)
        Me.Displayline4.Name = "Displayline4"
        Me.Displayline4.Size = New System.Drawing.Size(192, 20)
        Me.Displayline4.TabIndex = 119
        '
        'picAntenna
        '
        Me.picAntenna.Image = CType(resources.GetObject("picAntenna.Image"), System.Drawing.Image)
        Me.picAntenna.Location = New System.Drawing.Point(100, 4)
        Me.picAntenna.Name = "picAntenna"
        Me.picAntenna.Size = New System.Drawing.Size(24, 16)
        Me.picAntenna.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picAntenna.TabIndex = 120
        Me.picAntenna.TabStop = False
        '
        'picBattery
        '
        Me.picBattery.Image = CType(resources.GetObject("picBattery.Image"), System.Drawing.Image)
        Me.picBattery.Location = New System.Drawing.Point(128, 4)
        Me.picBattery.Name = "picBattery"
        Me.picBattery.Size = New System.Drawing.Size(28, 16)
        Me.picBattery.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picBattery.TabIndex = 122
        Me.picBattery.TabStop = False
        '
        'lblTime
        '
        Me.lblTime.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTime.Location = New System.Drawing.Point(156, 4)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(40, 16)
        Me.lblTime.TabIndex = 123
        Me.lblTime.Text = "00:00"
        '
        'tmrTime
        '
        Me.tmrTime.Enabled = True
        Me.tmrTime.Interval = 1000
        '
        'lblIdScanner
        '
        Me.lblIdScanner.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIdScanner.Location = New System.Drawing.Point(8, 4)
        Me.lblIdScanner.Name = "lblIdScanner"
        Me.lblIdScanner.Size = New System.Drawing.Size(48, 16)
        Me.lblIdScanner.TabIndex = 124
        '
        'picButtonRight
        '
        Me.picButtonRight.Image = CType(resources.GetObject("picButtonRight.Image"), System.Drawing.Image)
        Me.picButtonRight.Location = New System.Drawing.Point(192, 196)
        Me.picButtonRight.Name = "picButtonRight"
        Me.picButtonRight.Size = New System.Drawing.Size(40, 40)
        Me.picButtonRight.TabIndex = 125
        Me.picButtonRight.TabStop = False
        '
        'picButtonLeft
        '
        Me.picButtonLeft.Image = CType(resources.GetObject("picButtonLeft.Image"), System.Drawing.Image)
        Me.picButtonLeft.Location = New System.Drawing.Point(76, 196)
        Me.picButtonLeft.Name = "picButtonLeft"
        Me.picButtonLeft.Size = New System.Drawing.Size(40, 40)
        Me.picButtonLeft.TabIndex = 126
        Me.picButtonLeft.TabStop = False
        '
        'picButtonMiddle
        '
        Me.picButtonMiddle.Image = CType(resources.GetObject("picButtonMiddle.Image"), System.Drawing.Image)
        Me.picButtonMiddle.Location = New System.Drawing.Point(132, 220)
        Me.picButtonMiddle.Name = "picButtonMiddle"
        Me.picButtonMiddle.Size = New System.Drawing.Size(40, 40)
        Me.picButtonMiddle.TabIndex = 127
        Me.picButtonMiddle.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Displayline1)
        Me.Panel1.Controls.Add(Me.Displayline2)
        Me.Panel1.Controls.Add(Me.Displayline3)
        Me.Panel1.Controls.Add(Me.Displayline4)
        Me.Panel1.Controls.Add(Me.lblTime)
        Me.Panel1.Controls.Add(Me.lblIdScanner)
        Me.Panel1.Controls.Add(Me.picBattery)
        Me.Panel1.Controls.Add(Me.picAntenna)
        Me.Panel1.Location = New System.Drawing.Point(52, 72)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(200, 104)
        Me.Panel1.TabIndex = 128
        '
        'display
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.picButtonMiddle)
        Me.Controls.Add(Me.picButtonLeft)
        Me.Controls.Add(Me.picButtonRight)
        Me.Controls.Add(Me.picLedGreen)
        Me.Controls.Add(Me.picLedRed)
        Me.Controls.Add(Me.lblBack)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "display"
        Me.Size = New System.Drawing.Size(316, 364)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Displayline1 As displayline
    Friend WithEvents Displayline2 As displayline
    Friend WithEvents picLedRed As System.Windows.Forms.PictureBox
    Friend WithEvents picLedGreen As System.Windows.Forms.PictureBox
    Friend WithEvents Displayline3 As displayline
    Friend WithEvents Displayline4 As displayline
    Friend WithEvents lblBack As System.Windows.Forms.Label
    Friend WithEvents picAntenna As System.Windows.Forms.PictureBox
    Friend WithEvents picBattery As System.Windows.Forms.PictureBox
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents tmrTime As System.Windows.Forms.Timer
    Friend WithEvents lblIdScanner As System.Windows.Forms.Label
    Friend WithEvents picButtonRight As System.Windows.Forms.PictureBox
    Friend WithEvents picButtonLeft As System.Windows.Forms.PictureBox
    Friend WithEvents picButtonMiddle As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
