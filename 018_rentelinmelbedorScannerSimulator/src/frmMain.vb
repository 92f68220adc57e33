' Simulates a barcode scanner: grids load stock types, stock items, jobs and users from the
' database, and selecting a row writes a barcode string into the textbox beside a barcode picture.
' Dragging lblScan vertically over a picture turns it green and remembers that textbox's text.
' Releasing the label puts it back and sends the remembered text to the Session with Display1's
' scanner id. Display1 button presses go to the same Session, and when oSession is set to Nothing,
' scans and button presses are ignored.
Imports rentelin.melbedor.Scanner.Simulator.display
Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resting Top of lblScan, restored on every mouse release.
    ''' </summary>
    Dim lngScanTop As Long = 4
    Private oSes As New Session(False)
#Region "Properties"
    ''' <summary>
    ''' Replaceable session that receives scans and button presses.
    ''' </summary>
    Public Property oSession() As Session
        Get
            Return oSes
        End Get
        Set(ByVal Value As Session)
            oSes = Value
        End Set
    End Property
#End Region

#Region "Run Command"
    Public Sub RunCommand(ByVal strCmd As String)
        Display1.RunCommand(strCmd)
    End Sub
#End Region
#Region "ScannerId"
    Public Property ScannerId() As Long
        Get
            Return Display1.ScannerId
        End Get
        Set(ByVal Value As Long)
            Display1.ScannerId = Value
        End Set
    End Property
#End Region

#Region "Barcode Scann"
    ''' <summary>
    ''' Set only while the dragged label overlaps a barcode picture, and cleared on each release.
    ''' </summary>
    Dim strActiveBarcode As String
    ''' <summary>
    ''' Nothing means no picture was hit during the drag, so no scan is sent.
    ''' </summary>
    Public Sub Scann(ByVal strBarcode As String)

        If strBarcode Is Nothing Then Exit Sub
        If oSes Is Nothing Then Exit Sub

        oSes.BarcodeScann(strBarcode, ScannerId)
    End Sub
#End Region
 
    ''' <summary>
    ''' Stock items start with type id "0" until a stock type row is selected.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        FillfgdStockType()
        FillfgdJobs()
        FillfgdStockItem("0")
        FillfgdUser()

    End Sub
 
    Private Sub lblScan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblScan.Click
      
    End Sub


    Private Sub lblScan_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblScan.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Converts the cursor's screen Y to a client Y by removing the window top and the
            ' non-client height. For example, Top 100, Height 600, ClientSize.Height 570 and
            ' cursor Y 300 give 300-100-600+570+20 = 190.
            lblScan.Top = System.Windows.Forms.Cursor.Position.Y - Me.Top - Me.Height + Me.ClientSize.Height + 20
        End If

        ' On the stock type tab both pictures are tested in order, so if the label overlaps both,
        ' the stock item text wins.
        Select Case tabSelect.SelectedTab.Name

            Case "tabStockType"
                HigliteButton(picBarcodeStockType, txtBarcodeStockType)
                HigliteButton(picBarcodeStockItem, txtBarcodeStockItem)
            Case "tabJobs"
                HigliteButton(picBarcodeJob, txtBarcodeJob)
            Case "tabUser"
                HigliteButton(picBarcodeUser, txtBarcodeUser)

            Case Else
                Exit Sub
        End Select

    End Sub
    Sub HigliteButton(ByVal oPictureBox As System.Windows.Forms.PictureBox, ByVal oTxt As System.Windows.Forms.TextBox)
        With oPictureBox
            ' Picture coordinates are taken relative to the tab control, so tabSelect.Top is added
            ' to compare them with the label's form position.
            If (lblScan.Top > .Top + tabSelect.Top And lblScan.Top < .Top + .Height + tabSelect.Top) Then
                .Image = picBarcodeGreen.Image
                ' Leaving a picture turns it black again but keeps this value until release.
                strActiveBarcode = oTxt.Text

            Else
                .Image = picBarcodeBlack.Image
            End If

        End With



    End Sub

    Private Sub lblScan_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblScan.MouseUp
        lblScan.Top = lngScanTop


        ' A remembered barcode equal to this literal is never sent.
        If strActiveBarcode <> "1000000.00-00" Then
            Scann(strActiveBarcode)
        End If
        ' Cleared so the next drag must hit a picture again.
        strActiveBarcode = Nothing

        picBarcodeJob.Image = picBarcodeBlack.Image
        picBarcodeStockItem.Image = picBarcodeBlack.Image
        picBarcodeStockType.Image = picBarcodeBlack.Image
        picBarcodeUser.Image = picBarcodeBlack.Image



    End Sub

    Private Sub Display1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Display1.Load

    End Sub

    ''' <summary>
    ''' Forwards Display1's button to the session, tagged with the current scanner id.
    ''' </summary>
    Private Sub Display1_ButtonPress(ByVal Button As display.ScanButton) Handles Display1.ButtonPress
        If oSes Is Nothing Then Exit Sub
        oSes.ButtonPress(Button, ScannerId)
    End Sub
    Sub FillfgdStockType()
        Dim ds As New DataSet
        ' The search text is wrapped in % so that it matches anywhere in the field. Empty text
        ' matches all rows.
        ds = rentelin.Framework.Data.DataService.ExecuteDataSet("ScanSimShowStockType", "%" & txtSearchStockType.Text & "%")
        fgdStockType.DataSource = ds.Tables(0)
        fgdStockType.Refresh()
        ' The first two columns hold ids and stay hidden. The handlers below still read them by
        ' index.
        fgdStockType.Cols(0).Visible = False
        fgdStockType.Cols(1).Visible = False

    End Sub
    Sub FillfgdStockItem(ByVal IdStockType As String)
        Dim ds As New DataSet
        Dim lngIdStockType As Long
        ' If parsing fails, lngIdStockType stays 0.
        Long.TryParse(IdStockType, lngIdStockType)
        ds = rentelin.Framework.Data.DataService.ExecuteDataSet("select IdStockItem, Barcode,  Serialnumber, Inventorynumber from StockItem where IdstockType = " & lngIdStockType.ToString())

        fgdStockItem.DataSource = ds.Tables(0)
        fgdStockItem.Refresh()
        fgdStockItem.Cols(0).Visible = False
        fgdStockItem.Cols(1).Visible = False

    End Sub
    Sub FillfgdJobs()
        Dim ds As New DataSet
        ds = rentelin.Framework.Data.DataService.ExecuteDataSet("ScanSimShowJobs", "%" & txtSearchJobs.Text & "%")
        fgdJobs.DataSource = ds.Tables(0)
        fgdJobs.Refresh()
        fgdJobs.Cols(0).Visible = False
        fgdJobs.Cols(1).Visible = False

    End Sub
    Sub FillfgdUser()
        Dim ds As New DataSet
        ' Column 1 is IdAddress, which the user handler turns into the barcode.
        ds = rentelin.Framework.Data.DataService.ExecuteDataSet("SELECT     dbo.[User].IdUser, dbo.Address.IdAddress, dbo.[User].Loginname " & _
        "FROM         dbo.[User] INNER JOIN " & _
        "                      dbo.Address ON dbo.[User].IdAddress = dbo.Address.IdAddress")

        fgdUser.DataSource = ds.Tables(0)
        fgdUser.Refresh()
        fgdUser.Cols(0).Visible = False
        fgdUser.Cols(1).Visible = False
    End Sub

    Private Sub fgdStockType_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgdStockType.EnterCell


    End Sub

    Private Sub fgdStockType_AfterSelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgdStockType.AfterSelChange
        ' Ignores selections in column 0 or with negative rows.
        If e.NewRange.c1 < 1 Or e.NewRange.c2 < 1 Or e.NewRange.r1 < 0 Or e.NewRange.r2 < 0 Then Exit Sub

        ' Column 1 of the stock type row is used as its barcode text.
        txtBarcodeStockType.Text = fgdStockType(e.NewRange.r1, 1).ToString

        ' Column 0 is the stock type id that filters the item grid.
        FillfgdStockItem(fgdStockType(e.NewRange.r1, 0).ToString)

    End Sub

    Private Sub tabStockType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabStockType.Click
     
    End Sub

    Private Sub txtSearchJobs_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearchJobs.TextChanged
        FillfgdJobs()
    End Sub

    Private Sub txtSearchStockType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearchStockType.TextChanged
        FillfgdStockType()
    End Sub

    Private Sub fgdJobs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgdJobs.Click

    End Sub

    Private Sub fgdJobs_AfterSelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgdJobs.AfterSelChange
        ' Unlike the stock grids, row 0 is also rejected here.
        If e.NewRange.c1 < 1 Or e.NewRange.c2 < 1 Or e.NewRange.r1 < 1 Or e.NewRange.r2 < 1 Then Exit Sub


        ' Builds the job barcode from the "@jb" prefix and the job id in column 0.
        txtBarcodeJob.Text = "@jb" & fgdJobs(e.NewRange.r1, 0).ToString

    End Sub

    Private Sub fgdUser_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgdUser.EnterCell
        If fgdUser.Row < 1 Then Exit Sub
        ' Builds the user barcode from the "@ad" prefix and the address id in column 1.
        txtBarcodeUser.Text = "@ad" & fgdUser(fgdUser.Row, 1).ToString

    End Sub

    Private Sub fgdUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgdUser.Click

    End Sub

    Private Sub fgdStockItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgdStockItem.Click

    End Sub

    Private Sub fgdStockItem_AfterSelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles fgdStockItem.AfterSelChange
        If e.NewRange.c1 < 1 Or e.NewRange.c2 < 1 Or e.NewRange.r1 < 0 Or e.NewRange.r2 < 0 Then Exit Sub

        ' Column 1 is the item's Barcode field.
        txtBarcodeStockItem.Text = fgdStockItem(e.NewRange.r1, 1).ToString
    End Sub

    Private Sub fgdStockType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgdStockType.Click

    End Sub
End Class
