Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports rentelin.Framework.Data
Imports Sim = rentelin.melbedor.Scanner.Simulator

' Each test starts the application as main.Main does with -simulation (needs Xvfb and
' MONO_IOMAP=all) on a database of its own; App.config opens one scanner window.
Public Class ScannerApplicationTests
    Implements IDisposable

    ''' <summary>
    ''' ESC starts the display's escape sequences sent through ProcessData.
    ''' </summary>
    Private ReadOnly ESC As String = Chr(27)
    Private _app As frmMain
    Private ReadOnly _program As Thread
    Private ReadOnly _scanner As Sim.frmMain

    Public Sub New()
        DataService.ConnectionSettings = New ConnectionSettings("localhost", Path.GetTempFileName(), "", "", 0)
        DataService.ExecuteNonQuery(File.ReadAllText("Schema.sql"))
        DataService.ExecuteNonQuery("INSERT INTO StockType (IdStockType, Number, Caption, Barcode) VALUES (1, 'ST-1', 'Podest', '4000001'), (2, 'ST-2', 'Scheinwerfer', '4000002')")
        DataService.ExecuteNonQuery("INSERT INTO Job (IdJob, Number, Caption) VALUES (7, '100-1', 'Aufbau'), (8, '200-1', 'Abbau')")
        ' The application runs on its own STA thread with its own message loop. The test thread
        ' touches the forms only through Invoke (see OnUi).
        _program = New Thread(Sub()
                                  _app = New frmMain()
                                  _app.Simulation = True
                                  Application.Run(_app)
                              End Sub)
        _program.SetApartmentState(ApartmentState.STA)
        _program.Start()
        ' Waits until the timer's tick has opened the scanner window and hidden the application's.
        For i As Integer = 1 To 300
            Thread.Sleep(100)
            Try
                _scanner = Application.OpenForms.OfType(Of Sim.frmMain).FirstOrDefault(Function(f) f.IsHandleCreated)
            Catch ex As InvalidOperationException
            End Try
            If _scanner IsNot Nothing AndAlso OnUi(Function() Not _app.Visible) Then Exit For
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Close must run on the application's thread. Closing ends Application.Run, so the thread
        ' can finish within 30 seconds, and the scanner window is disposed along with it.
        _app.Invoke(New MethodInvoker(AddressOf _app.Close))
        Assert.True(_program.Join(30000))
        Assert.True(_scanner.IsDisposed)
    End Sub

    Private Function OnUi(Of T)(ByVal f As Func(Of T)) As T
        ' Runs f on the thread that owns the scanner window and returns its result.
        Return CType(_scanner.Invoke(f), T)
    End Function

    Private Shared Sub Raise(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        ' The On* methods are protected, so they are invoked by reflection to raise the event as
        ' real input would.
        GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ' The sixteen cells of display line n.
    Private Function Cells(ByVal n As Integer) As Label()
        ' Cell labels are named "lbl0" plus one hex digit, from lbl00 to lbl0F. The line container
        ' is searched anywhere below Display1.
        Return OnUi(Function() Enumerable.Range(0, 16).Select(Function(i) CType(_scanner.Display1.Controls.Find("Displayline" & n, True)(0).Controls("lbl0" & Hex(i)), Label)).ToArray())
    End Function

    Private Function Line(ByVal n As Integer) As String
        Return OnUi(Function() String.Concat(Cells(n).Select(Function(c) c.Text)))
    End Function

    <Fact>
    Public Sub DragScanLineOverArticleBarcode_ShowsItOnTheDisplay()
        ' While the line is over it, the barcode shows the green picture.
        Dim green As Drawing.Image = OnUi(Function()
                 _scanner.fgdStockType.Select(1, 2)
                 ' The cursor where the scan line lands in the middle of the article's barcode.
                 Dim pic As PictureBox = _scanner.picBarcodeStockType
                 ' The Y coordinate is the barcode picture's vertical middle within the tab, plus
                 ' the tab's top, plus the form's top, plus the border height above the client
                 ' area (Height − ClientSize.Height). X stays at 0.
                 Cursor.Position = New Drawing.Point(0, pic.Top + pic.Height \ 2 + _scanner.tabSelect.Top + _scanner.Top + _scanner.Height - _scanner.ClientSize.Height - 20)
                 Raise(_scanner.lblScan, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 0, 0, 0))
                 ' The image is captured between the move and the release because the assertion
                 ' needs what is shown while the line is over the barcode.
                 Dim shown As Drawing.Image = pic.Image
                 Raise(_scanner.lblScan, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 0, 0, 0, 0))
                 Return shown
             End Function)

        Assert.NotNull(green)
        Assert.Same(OnUi(Function() _scanner.picBarcodeGreen.Image), green)
        Assert.Equal("4000002         ", Line(1))
        Assert.True(OnUi(Function() _scanner.Display1.picLedGreen.Visible))

        ' A second release that touched no barcode scans nothing.
        OnUi(Function()
                 _scanner.oSession.ProcessData("001" & Chr(254) & ESC & "[2J")
                 Raise(_scanner.lblScan, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 0, 0, 0, 0))
                 Return 0
             End Function)
        Assert.Equal(New String(" "c, 16), Line(1))
    End Sub

    <Fact>
    Public Sub KeyPress_IsAnsweredOnTheDisplay()
        OnUi(Function()
                 Raise(_scanner.Display1.picButtonRight, "OnClick", EventArgs.Empty)
                 Return 0
             End Function)

        Assert.Equal(">               ", Line(1))
    End Sub

    <Fact>
    Public Sub DisplayCommands_SetLinesInverseTextLedsAndSound()
        rentelin.melbedor.Sound.Played.Clear()
        OnUi(Function()
                 ' After the clear, ESC [2;12H moves to row 2, column 12 (1-based), so "xy" lands
                 ' in cells 11 and 12. ESC [7m makes "AB" inverse in cells 13 and 14. The two q
                 ' commands turn on the red LED and play one sound, as checked below.
                 _scanner.oSession.ProcessData("001" & Chr(254) & ESC & "[2J" & ESC & "[2;12Hxy" & ESC & "[7mAB" & ESC & "[8q" & ESC & "[3q")
                 Return 0
             End Function)

        Assert.Equal(New String(" "c, 16), Line(1))
        Assert.Equal("           xyAB ", Line(2))
        Dim cell As Label() = Cells(2)
        ' An inverse cell swaps the colours, so its background equals a normal cell's foreground,
        ' while cell 11 keeps the normal background.
        Assert.Equal(cell(0).ForeColor, cell(13).BackColor)
        Assert.Equal(cell(0).BackColor, cell(11).BackColor)
        Assert.True(OnUi(Function() _scanner.Display1.picLedRed.Visible))
        Assert.EndsWith("BeepGoodRead.wav", rentelin.melbedor.Sound.Played.Single())

        OnUi(Function()
                 _scanner.oSession.ProcessData("001" & Chr(254) & ESC & "9" & ESC & "[9q" & ESC & "[2K" & ESC & "[1;9H!")
                 Return 0
             End Function)
        Assert.Equal(New String(" "c, 16), Line(2))
        Assert.Equal("        !       ", Line(1))
        Assert.False(OnUi(Function() _scanner.Display1.picLedRed.Visible))
    End Sub

    <Fact>
    Public Sub SearchText_FiltersTheLists()
        Dim shown = OnUi(Function()
                             _scanner.txtSearchStockType.Text = "schein"
                             _scanner.txtSearchJobs.Text = "200"
                             ' Setting the search text filters at once. "schein" leaves only
                             ' Scheinwerfer (ST-2), and "200" leaves job 200-1.
                             Return {_scanner.fgdStockType.Rows.Count, _scanner.fgdStockType(0, 2), _scanner.fgdJobs.Rows.Count, _scanner.fgdJobs(1, 2)}
                         End Function)

        Assert.Equal(New Object() {1, "ST-2", 2, "200-1"}, shown)
    End Sub
End Class
