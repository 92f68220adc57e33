Partial Class displayline
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lbl00 As System.Windows.Forms.Label
    Friend WithEvents lbl0F As System.Windows.Forms.Label
    Friend WithEvents lbl0E As System.Windows.Forms.Label
    Friend WithEvents lbl0D As System.Windows.Forms.Label
    Friend WithEvents lbl0C As System.Windows.Forms.Label
    Friend WithEvents lbl0B As System.Windows.Forms.Label
    Friend WithEvents lbl0A As System.Windows.Forms.Label
    Friend WithEvents lbl09 As System.Windows.Forms.Label
    Friend WithEvents lbl08 As System.Windows.Forms.Label
    Friend WithEvents lbl07 As System.Windows.Forms.Label
    Friend WithEvents lbl06 As System.Windows.Forms.Label
    Friend WithEvents lbl05 As System.Windows.Forms.Label
    Friend WithEvents lbl04 As System.Windows.Forms.Label
    Friend WithEvents lbl03 As System.Windows.Forms.Label
    Friend WithEvents lbl02 As System.Windows.Forms.Label
    Friend WithEvents lbl01 As System.Windows.Forms.Label

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl00 = New System.Windows.Forms.Label
        Me.lbl0F = New System.Windows.Forms.Label
        Me.lbl0E = New System.Windows.Forms.Label
        Me.lbl0D = New System.Windows.Forms.Label
        Me.lbl0C = New System.Windows.Forms.Label
        Me.lbl0B = New System.Windows.Forms.Label
        Me.lbl0A = New System.Windows.Forms.Label
        Me.lbl09 = New System.Windows.Forms.Label
        Me.lbl08 = New System.Windows.Forms.Label
        Me.lbl07 = New System.Windows.Forms.Label
        Me.lbl06 = New System.Windows.Forms.Label
        Me.lbl05 = New System.Windows.Forms.Label
        Me.lbl04 = New System.Windows.Forms.Label
        Me.lbl03 = New System.Windows.Forms.Label
        Me.lbl02 = New System.Windows.Forms.Label
        Me.lbl01 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lbl00
        '
        Me.lbl00.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl00.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl00.Location = New System.Drawing.Point(0, 0)
        Me.lbl00.Name = "lbl00"
        Me.lbl00.Size = New System.Drawing.Size(12, 20)
        Me.lbl00.TabIndex = 32
        Me.lbl00.Text = "0"
        Me.lbl00.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl0F
        '
        Me.lbl0F.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl0F.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl0F.Location = New System.Drawing.Point(180, 0)
        Me.lbl0F.Name = "lbl0F"
        Me.lbl0F.Size = New System.Drawing.Size(12, 20)
        Me.lbl0F.TabIndex = 31
        Me.lbl0F.Text = "F"
        Me.lbl0F.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl0E
        '
        Me.lbl0E.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl0E.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl0E.Location = New System.Drawing.Point(168, 0)
        Me.lbl0E.Name = "lbl0E"
        Me.lbl0E.Size = New System.Drawing.Size(12, 20)
        Me.lbl0E.TabIndex = 30
        Me.lbl0E.Text = "E"
        Me.lbl0E.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl0D
        '
        Me.lbl0D.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl0D.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl0D.Location = New System.Drawing.Point(156, 0)
        Me.lbl0D.Name = "lbl0D"
        Me.lbl0D.Size = New System.Drawing.Size(12, 20)
        Me.lbl0D.TabIndex = 29
        Me.lbl0D.Text = "D"
        Me.lbl0D.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl0C
        '
        Me.lbl0C.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl0C.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl0C.Location = New System.Drawing.Point(144, 0)
        Me.lbl0C.Name = "lbl0C"
        Me.lbl0C.Size = New System.Drawing.Size(12, 20)
        Me.lbl0C.TabIndex = 28
        Me.lbl0C.Text = "C"
        Me.lbl0C.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl0B
        '
        Me.lbl0B.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl0B.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl0B.Location = New System.Drawing.Point(132, 0)
        Me.lbl0B.Name = "lbl0B"
        Me.lbl0B.Size = New System.Drawing.Size(12, 20)
        Me.lbl0B.TabIndex = 27
        Me.lbl0B.Text = "B"
        Me.lbl0B.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl0A
        '
        Me.lbl0A.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl0A.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl0A.Location = New System.Drawing.Point(120, 0)
        Me.lbl0A.Name = "lbl0A"
        Me.lbl0A.Size = New System.Drawing.Size(12, 20)
        Me.lbl0A.TabIndex = 26
        Me.lbl0A.Text = "A"
        Me.lbl0A.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl09
        '
        Me.lbl09.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl09.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl09.Location = New System.Drawing.Point(108, 0)
        Me.lbl09.Name = "lbl09"
        Me.lbl09.Size = New System.Drawing.Size(12, 20)
        Me.lbl09.TabIndex = 25
        Me.lbl09.Text = "9"
        Me.lbl09.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl08
        '
        Me.lbl08.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl08.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl08.Location = New System.Drawing.Point(96, 0)
        Me.lbl08.Name = "lbl08"
        Me.lbl08.Size = New System.Drawing.Size(12, 20)
        Me.lbl08.TabIndex = 24
        Me.lbl08.Text = "8"
        Me.lbl08.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl07
        '
        Me.lbl07.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl07.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl07.Location = New System.Drawing.Point(84, 0)
        Me.lbl07.Name = "lbl07"
        Me.lbl07.Size = New System.Drawing.Size(12, 20)
        Me.lbl07.TabIndex = 23
        Me.lbl07.Text = "7"
        Me.lbl07.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl06
        '
        Me.lbl06.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl06.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl06.Location = New System.Drawing.Point(72, 0)
        Me.lbl06.Name = "lbl06"
        Me.lbl06.Size = New System.Drawing.Size(12, 20)
        Me.lbl06.TabIndex = 22
        Me.lbl06.Text = "6"
        Me.lbl06.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl05
        '
        Me.lbl05.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl05.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl05.Location = New System.Drawing.Point(60, 0)
        Me.lbl05.Name = "lbl05"
        Me.lbl05.Size = New System.Drawing.Size(12, 20)
        Me.lbl05.TabIndex = 21
        Me.lbl05.Text = "5"
        Me.lbl05.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl04
        '
        Me.lbl04.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl04.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl04.Location = New System.Drawing.Point(48, 0)
        Me.lbl04.Name = "lbl04"
        Me.lbl04.Size = New System.Drawing.Size(12, 20)
        Me.lbl04.TabIndex = 20
        Me.lbl04.Text = "4"
        Me.lbl04.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl03
        '
        Me.lbl03.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl03.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl03.Location = New System.Drawing.Point(36, 0)
        Me.lbl03.Name = "lbl03"
        Me.lbl03.Size = New System.Drawing.Size(12, 20)
        Me.lbl03.TabIndex = 19
        Me.lbl03.Text = "3"
        Me.lbl03.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl02
        '
        Me.lbl02.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl02.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl02.Location = New System.Drawing.Point(24, 0)
        Me.lbl02.Name = "lbl02"
        Me.lbl02.Size = New System.Drawing.Size(12, 20)
        Me.lbl02.TabIndex = 18
        Me.lbl02.Text = "2"
        Me.lbl02.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl01
        '
        Me.lbl01.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lbl01.Font = New System.Drawing.Font("Courier New", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl01.Location = New System.Drawing.Point(12, 0)
        Me.lbl01.Name = "lbl01"
        Me.lbl01.Size = New System.Drawing.Size(12, 20)
        Me.lbl01.TabIndex = 17
        Me.lbl01.Text = "1"
        Me.lbl01.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'displayline
        '
        Me.Controls.Add(Me.lbl00)
        Me.Controls.Add(Me.lbl0F)
        Me.Controls.Add(Me.lbl0E)
        Me.Controls.Add(Me.lbl0D)
        Me.Controls.Add(Me.lbl0C)
        Me.Controls.Add(Me.lbl0B)
        Me.Controls.Add(Me.lbl0A)
        Me.Controls.Add(Me.lbl09)
        Me.Controls.Add(Me.lbl08)
        Me.Controls.Add(Me.lbl07)
        Me.Controls.Add(Me.lbl06)
        Me.Controls.Add(Me.lbl05)
        Me.Controls.Add(Me.lbl04)
        Me.Controls.Add(Me.lbl03)
        Me.Controls.Add(Me.lbl02)
        Me.Controls.Add(Me.lbl01)
        Me.Name = "displayline"
        Me.Size = New System.Drawing.Size(192, 20)
        Me.ResumeLayout(False)

    End Sub

End Class
