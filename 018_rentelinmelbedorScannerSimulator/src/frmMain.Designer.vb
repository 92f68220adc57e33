Partial Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.tabSelect = New System.Windows.Forms.TabControl()
        Me.tabStockType = New System.Windows.Forms.TabPage()
        Me.txtBarcodeStockItem = New System.Windows.Forms.TextBox()
        Me.txtBarcodeStockType = New System.Windows.Forms.TextBox()
        Me.picBarcodeStockItem = New System.Windows.Forms.PictureBox()
        Me.fgdStockItem = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.picBarcodeStockType = New System.Windows.Forms.PictureBox()
        Me.fgdStockType = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.txtSearchStockType = New System.Windows.Forms.TextBox()
        Me.picBarcodeBlack = New System.Windows.Forms.PictureBox()
        Me.picBarcodeGreen = New System.Windows.Forms.PictureBox()
        Me.C1FlexGrid1 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tabJobs = New System.Windows.Forms.TabPage()
        Me.txtBarcodeJob = New System.Windows.Forms.TextBox()
        Me.picBarcodeJob = New System.Windows.Forms.PictureBox()
        Me.fgdJobs = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.txtSearchJobs = New System.Windows.Forms.TextBox()
        Me.tabUser = New System.Windows.Forms.TabPage()
        Me.txtBarcodeUser = New System.Windows.Forms.TextBox()
        Me.picBarcodeUser = New System.Windows.Forms.PictureBox()
        Me.fgdUser = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Display1 = New rentelin.melbedor.Scanner.Simulator.display()
        Me.lblScan = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tabSelect.SuspendLayout()
        Me.tabStockType.SuspendLayout()
        CType(Me.fgdStockItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fgdStockType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1FlexGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabJobs.SuspendLayout()
        CType(Me.fgdJobs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabUser.SuspendLayout()
        CType(Me.fgdUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabSelect
        '
        Me.tabSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabSelect.Controls.Add(Me.tabStockType)
        Me.tabSelect.Controls.Add(Me.tabJobs)
        Me.tabSelect.Controls.Add(Me.tabUser)
        Me.tabSelect.Location = New System.Drawing.Point(4, 376)
        Me.tabSelect.Name = "tabSelect"
        Me.tabSelect.SelectedIndex = 0
        Me.tabSelect.Size = New System.Drawing.Size(316, 392)
        Me.tabSelect.TabIndex = 3
        '
        'tabStockType
        '
        Me.tabStockType.Controls.Add(Me.txtBarcodeStockItem)
        Me.tabStockType.Controls.Add(Me.txtBarcodeStockType)
        Me.tabStockType.Controls.Add(Me.picBarcodeStockItem)
        Me.tabStockType.Controls.Add(Me.fgdStockItem)
        Me.tabStockType.Controls.Add(Me.picBarcodeStockType)
        Me.tabStockType.Controls.Add(Me.fgdStockType)
        Me.tabStockType.Controls.Add(Me.txtSearchStockType)
        Me.tabStockType.Controls.Add(Me.picBarcodeBlack)
        Me.tabStockType.Controls.Add(Me.picBarcodeGreen)
        Me.tabStockType.Controls.Add(Me.C1FlexGrid1)
        Me.tabStockType.Location = New System.Drawing.Point(4, 22)
        Me.tabStockType.Name = "tabStockType"
        Me.tabStockType.Size = New System.Drawing.Size(308, 366)
        Me.tabStockType.TabIndex = 0
        Me.tabStockType.Text = "Artikel"
        '
        'txtBarcodeStockItem
        '
        Me.txtBarcodeStockItem.BackColor = System.Drawing.SystemColors.Control
        Me.txtBarcodeStockItem.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBarcodeStockItem.Location = New System.Drawing.Point(106, 352)
        Me.txtBarcodeStockItem.Name = "txtBarcodeStockItem"
        Me.txtBarcodeStockItem.Size = New System.Drawing.Size(96, 13)
        Me.txtBarcodeStockItem.TabIndex = 12
        Me.txtBarcodeStockItem.Text = "1000000.00-00"
        Me.txtBarcodeStockItem.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtBarcodeStockType
        '
        Me.txtBarcodeStockType.BackColor = System.Drawing.SystemColors.Control
        Me.txtBarcodeStockType.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBarcodeStockType.Location = New System.Drawing.Point(106, 192)
        Me.txtBarcodeStockType.Name = "txtBarcodeStockType"
        Me.txtBarcodeStockType.Size = New System.Drawing.Size(96, 13)
        Me.txtBarcodeStockType.TabIndex = 11
        Me.txtBarcodeStockType.Text = "1000000.00-00"
        Me.txtBarcodeStockType.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'picBarcodeStockItem
        '
        Me.picBarcodeStockItem.Image = CType(resources.GetObject("picBarcodeStockItem.Image"), System.Drawing.Image)
        Me.picBarcodeStockItem.Location = New System.Drawing.Point(104, 308)
        Me.picBarcodeStockItem.Name = "picBarcodeStockItem"
        Me.picBarcodeStockItem.Size = New System.Drawing.Size(100, 40)
        Me.picBarcodeStockItem.TabIndex = 9
        Me.picBarcodeStockItem.TabStop = False
        '
        'fgdStockItem
        '
        Me.fgdStockItem.ColumnInfo = "2,0,0,0,0,75,Columns:"
        Me.fgdStockItem.Location = New System.Drawing.Point(0, 212)
        Me.fgdStockItem.Name = "fgdStockItem"
        Me.fgdStockItem.Rows.Fixed = 0
        Me.fgdStockItem.Size = New System.Drawing.Size(308, 88)
        Me.fgdStockItem.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Bl" & _
                "ack;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
                "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.fgdStockItem.TabIndex = 8
        '
        'picBarcodeStockType
        '
        Me.picBarcodeStockType.Image = CType(resources.GetObject("picBarcodeStockType.Image"), System.Drawing.Image)
        Me.picBarcodeStockType.Location = New System.Drawing.Point(104, 152)
        Me.picBarcodeStockType.Name = "picBarcodeStockType"
        Me.picBarcodeStockType.Size = New System.Drawing.Size(100, 40)
        Me.picBarcodeStockType.TabIndex = 2
        Me.picBarcodeStockType.TabStop = False
        '
        'fgdStockType
        '
        Me.fgdStockType.ColumnInfo = "2,0,0,0,0,75,Columns:"
        Me.fgdStockType.Location = New System.Drawing.Point(0, 28)
        Me.fgdStockType.Name = "fgdStockType"
        Me.fgdStockType.Rows.Fixed = 0
        Me.fgdStockType.Size = New System.Drawing.Size(308, 124)
        Me.fgdStockType.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Bl" & _
                "ack;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
                "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.fgdStockType.TabIndex = 1
        '
        'txtSearchStockType
        '
        Me.txtSearchStockType.Location = New System.Drawing.Point(4, 4)
        Me.txtSearchStockType.Name = "txtSearchStockType"
        Me.txtSearchStockType.TabIndex = 0
        Me.txtSearchStockType.Text = ""
        '
        'picBarcodeBlack
        '
        Me.picBarcodeBlack.Image = CType(resources.GetObject("picBarcodeBlack.Image"), System.Drawing.Image)
        Me.picBarcodeBlack.Location = New System.Drawing.Point(264, 320)
        Me.picBarcodeBlack.Name = "picBarcodeBlack"
        Me.picBarcodeBlack.Size = New System.Drawing.Size(100, 40)
        Me.picBarcodeBlack.TabIndex = 6
        Me.picBarcodeBlack.TabStop = False
        Me.picBarcodeBlack.Visible = False
        '
        'picBarcodeGreen
        '
        Me.picBarcodeGreen.Image = CType(resources.GetObject("picBarcodeGreen.Image"), System.Drawing.Image)
        Me.picBarcodeGreen.Location = New System.Drawing.Point(252, 332)
        Me.picBarcodeGreen.Name = "picBarcodeGreen"
        Me.picBarcodeGreen.Size = New System.Drawing.Size(100, 40)
        Me.picBarcodeGreen.TabIndex = 5
        Me.picBarcodeGreen.TabStop = False
        Me.picBarcodeGreen.Visible = False
        '
        'C1FlexGrid1
        '
        Me.C1FlexGrid1.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.C1FlexGrid1.Location = New System.Drawing.Point(208, 156)
        Me.C1FlexGrid1.Name = "C1FlexGrid1"
        Me.C1FlexGrid1.Size = New System.Drawing.Size(68, 60)
        Me.C1FlexGrid1.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Normal{Font:Microsoft Sans Serif, 8.25pt;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{B" & _
                "ackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColo" & _
                "r:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.C1FlexGrid1.TabIndex = 5
        Me.C1FlexGrid1.Visible = False
        '
        'tabJobs
        '
        Me.tabJobs.Controls.Add(Me.txtBarcodeJob)
        Me.tabJobs.Controls.Add(Me.picBarcodeJob)
        Me.tabJobs.Controls.Add(Me.fgdJobs)
        Me.tabJobs.Controls.Add(Me.txtSearchJobs)
        Me.tabJobs.Location = New System.Drawing.Point(4, 22)
        Me.tabJobs.Name = "tabJobs"
        Me.tabJobs.Size = New System.Drawing.Size(308, 366)
        Me.tabJobs.TabIndex = 1
        Me.tabJobs.Text = "Jobs"
        Me.tabJobs.Visible = False
        '
        'txtBarcodeJob
        '
        Me.txtBarcodeJob.BackColor = System.Drawing.SystemColors.Control
        Me.txtBarcodeJob.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBarcodeJob.Location = New System.Drawing.Point(106, 348)
        Me.txtBarcodeJob.Name = "txtBarcodeJob"
        Me.txtBarcodeJob.Size = New System.Drawing.Size(96, 13)
        Me.txtBarcodeJob.TabIndex = 13
        Me.txtBarcodeJob.Text = "1000000.00-00"
        Me.txtBarcodeJob.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'picBarcodeJob
        '
        Me.picBarcodeJob.Image = CType(resources.GetObject("picBarcodeJob.Image"), System.Drawing.Image)
        Me.picBarcodeJob.Location = New System.Drawing.Point(104, 304)
        Me.picBarcodeJob.Name = "picBarcodeJob"
        Me.picBarcodeJob.Size = New System.Drawing.Size(100, 40)
        Me.picBarcodeJob.TabIndex = 11
        Me.picBarcodeJob.TabStop = False
        '
        'fgdJobs
        '
        Me.fgdJobs.ColumnInfo = "2,0,0,0,0,75,Columns:"
        Me.fgdJobs.Location = New System.Drawing.Point(0, 32)
        Me.fgdJobs.Name = "fgdJobs"
        Me.fgdJobs.Size = New System.Drawing.Size(308, 268)
        Me.fgdJobs.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Bl" & _
                "ack;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
                "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.fgdJobs.TabIndex = 1
        '
        'txtSearchJobs
        '
        Me.txtSearchJobs.Location = New System.Drawing.Point(4, 4)
        Me.txtSearchJobs.Name = "txtSearchJobs"
        Me.txtSearchJobs.TabIndex = 0
        Me.txtSearchJobs.Text = ""
        '
        'tabUser
        '
        Me.tabUser.Controls.Add(Me.txtBarcodeUser)
        Me.tabUser.Controls.Add(Me.picBarcodeUser)
        Me.tabUser.Controls.Add(Me.fgdUser)
        Me.tabUser.Location = New System.Drawing.Point(4, 22)
        Me.tabUser.Name = "tabUser"
        Me.tabUser.Size = New System.Drawing.Size(308, 366)
        Me.tabUser.TabIndex = 2
        Me.tabUser.Text = "Benutzer"
        '
        'txtBarcodeUser
        '
        Me.txtBarcodeUser.BackColor = System.Drawing.SystemColors.Control
        Me.txtBarcodeUser.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBarcodeUser.Location = New System.Drawing.Point(108, 348)
        Me.txtBarcodeUser.Name = "txtBarcodeUser"
        Me.txtBarcodeUser.Size = New System.Drawing.Size(96, 13)
        Me.txtBarcodeUser.TabIndex = 15
        Me.txtBarcodeUser.Text = "1000000.00-00"
        Me.txtBarcodeUser.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'picBarcodeUser
        '
        Me.picBarcodeUser.Image = CType(resources.GetObject("picBarcodeUser.Image"), System.Drawing.Image)
        Me.picBarcodeUser.Location = New System.Drawing.Point(108, 308)
        Me.picBarcodeUser.Name = "picBarcodeUser"
        Me.picBarcodeUser.Size = New System.Drawing.Size(100, 40)
        Me.picBarcodeUser.TabIndex = 13
        Me.picBarcodeUser.TabStop = False
        '
        'fgdUser
        '
        Me.fgdUser.ColumnInfo = "2,0,0,0,0,75,Columns:"
        Me.fgdUser.Location = New System.Drawing.Point(0, 12)
        Me.fgdUser.Name = "fgdUser"
        Me.fgdUser.Size = New System.Drawing.Size(308, 292)
        Me.fgdUser.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDarkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Bl" & _
                "ack;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
                "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9))
        Me.fgdUser.TabIndex = 2
        '
        'Display1
        '
        Me.Display1.Location = New System.Drawing.Point(4, 12)
        Me.Display1.Name = "Display1"
        Me.Display1.ScannerId = 0
        Me.Display1.Size = New System.Drawing.Size(316, 364)
        Me.Display1.TabIndex = 2
        '
        'lblScan
        '
        Me.lblScan.BackColor = System.Drawing.Color.Red
        Me.lblScan.Location = New System.Drawing.Point(4, 4)
        Me.lblScan.Name = "lblScan"
        Me.lblScan.Size = New System.Drawing.Size(308, 4)
        Me.lblScan.TabIndex = 4
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(64, 64)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(320, 766)
        Me.Controls.Add(Me.lblScan)
        Me.Controls.Add(Me.tabSelect)
        Me.Controls.Add(Me.Display1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "Scannersimulator"
        Me.tabSelect.ResumeLayout(False)
        Me.tabStockType.ResumeLayout(False)
        CType(Me.fgdStockItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fgdStockType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1FlexGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabJobs.ResumeLayout(False)
        CType(Me.fgdJobs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabUser.ResumeLayout(False)
        CType(Me.fgdUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabJobs As System.Windows.Forms.TabPage
    Friend WithEvents Display1 As rentelin.melbedor.Scanner.Simulator.display
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lblScan As System.Windows.Forms.Label
    Friend WithEvents picBarcodeGreen As System.Windows.Forms.PictureBox
    Friend WithEvents picBarcodeBlack As System.Windows.Forms.PictureBox
    Friend WithEvents tabSelect As System.Windows.Forms.TabControl
    Friend WithEvents picBarcodeStockType As System.Windows.Forms.PictureBox
    Friend WithEvents tabStockType As System.Windows.Forms.TabPage
    Friend WithEvents picBarcodeStockItem As System.Windows.Forms.PictureBox
    Friend WithEvents picBarcodeJob As System.Windows.Forms.PictureBox
    Friend WithEvents tabUser As System.Windows.Forms.TabPage
    Friend WithEvents picBarcodeUser As System.Windows.Forms.PictureBox
    Friend WithEvents txtBarcodeStockType As System.Windows.Forms.TextBox
    Friend WithEvents txtBarcodeStockItem As System.Windows.Forms.TextBox
    Friend WithEvents txtBarcodeJob As System.Windows.Forms.TextBox
    Friend WithEvents txtBarcodeUser As System.Windows.Forms.TextBox
    Friend WithEvents fgdStockItem As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgdStockType As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgdJobs As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgdUser As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents txtSearchStockType As System.Windows.Forms.TextBox
    Friend WithEvents txtSearchJobs As System.Windows.Forms.TextBox
    Friend WithEvents C1FlexGrid1 As C1.Win.C1FlexGrid.C1FlexGrid

#End Region

End Class
