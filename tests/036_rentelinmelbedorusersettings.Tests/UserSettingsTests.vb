Imports System.IO
Imports System.IO.Compression
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports rentelin.melbedor.usersettings

' Each test starts the program at Main.Main (needs Xvfb and MONO_IOMAP=all), clicks a button, answers the
' file dialog with a path as a user types it, and ends the program with "Schließen".
Public Class UserSettingsTests

    ''' <summary>
    ''' Each test gets its own home folder, and the program reads and writes its settings in the
    ''' folder below it.
    ''' </summary>
    Private ReadOnly _home As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly _settings As String = Path.Combine(_home, "rentelin software", "melbedor 4.0")

    Public Sub New()
        ' ApplicationData is XDG_CONFIG_HOME on Mono.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _home)
        ' Mono's file dialog falls back to the desktop when its remembered folder is gone, and stops on a
        ' message box when the desktop is missing too.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", _home)
    End Sub

    ''' <summary>
    ''' Polls 300 times every 100 ms for a visible form that fits accepts, so one helper finds both
    ''' the main form and the dialog; InvalidOperationException while forms change is retried.
    ''' </summary>
    Private Shared Function WaitForForm(ByVal fits As Func(Of Form, Boolean)) As Form
        For i As Integer = 1 To 300
            Try
                For Each f As Form In Application.OpenForms
                    If f.Visible AndAlso fits(f) Then Return f
                Next
            Catch ex As InvalidOperationException
            End Try
            Thread.Sleep(100)
        Next
        Throw New TimeoutException()
    End Function

    Private Shared Sub RunProgram(ByVal export As Boolean, ByVal archive As String)
        ' Main.Main runs on its own STA thread so that the test thread stays free to drive its
        ' windows.
        Dim program As New Thread(AddressOf Main.Main)
        program.SetApartmentState(ApartmentState.STA)
        program.Start()
        Dim form As frmMain = WaitForForm(Function(f) TypeOf f Is frmMain)
        Dim button As Button = If(export, form.cmdSaveUserSettings, form.cmdRestoreUserSettings)
        ' BeginInvoke does not wait, because the click opens a modal file dialog that would keep
        ' an Invoke blocked until the dialog closed.
        form.BeginInvoke(New MethodInvoker(AddressOf button.PerformClick))
        ' The file dialog is the first visible form other than the main form.
        Dim dialog As Form = WaitForForm(Function(f) f IsNot form)
        dialog.Invoke(New MethodInvoker(
            Sub()
                Dim controls As New List(Of Control)
                ' Collects the dialog and all nested controls depth first, because the file-name
                ' box and the buttons sit inside containers.
                Dim all As Action(Of Control) = Sub(c)
                                                    controls.Add(c)
                                                    For Each child As Control In c.Controls : all(child) : Next
                                                End Sub
                all(dialog)
                ' The editable combo box is the file-name field, and typing the full path into it
                ' acts like a user's entry before Save or Open confirms.
                controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = archive
                controls.OfType(Of Button).First(Function(b) b.Text = If(export, "Save", "Open")).PerformClick()
            End Sub))
        ' Waits until the dialog is gone before Schließen is sent to the main form.
        While dialog.Visible : Thread.Sleep(50) : End While
        form.Invoke(New MethodInvoker(Sub() form.cmdClose.PerformClick()))
        ' The program must end within 30 seconds of Schließen.
        Assert.True(program.Join(30000))
    End Sub

    Private Sub WriteSettings()
        Directory.CreateDirectory(_settings)
        File.WriteAllText(Path.Combine(_settings, "layout.xml"), "<layout/>")
        File.WriteAllText(Path.Combine(_settings, "user.config"), "a=1")
        ' Writes three files, one of them with the bytes 0 and 255, so that a restore can be
        ' compared byte for byte.
        File.WriteAllBytes(Path.Combine(_settings, "grid.bin"), New Byte() {0, 1, 2, 255})
    End Sub

    <Fact>
    Public Sub Export_ZipsEachSettingsFileUnderUser()
        WriteSettings()
        Dim archive As String = Path.Combine(_home, "backup.ejconfig")

        RunProgram(True, archive)

        Using zip = ZipFile.OpenRead(archive)
            ' Each file sits under "user/" with its own name, and the ordinal sort makes the check
            ' independent of entry order.
            Assert.Equal({"user/grid.bin", "user/layout.xml", "user/user.config"}, zip.Entries.Select(Function(e) e.FullName).OrderBy(Function(n) n, StringComparer.Ordinal))
        End Using
    End Sub

    <Fact>
    Public Sub Import_RestoresExportedFilesIntoEmptyFolder()
        WriteSettings()
        Dim archive As String = Path.Combine(_home, "backup.ejconfig")
        RunProgram(True, archive)
        ' Moving the folder away makes the import write into a folder that no longer exists and
        ' keeps the originals for comparison.
        Directory.Move(_settings, _settings & ".old")

        RunProgram(False, archive)

        For Each original In Directory.GetFiles(_settings & ".old")
            Assert.Equal(File.ReadAllBytes(original), File.ReadAllBytes(Path.Combine(_settings, Path.GetFileName(original))))
        Next
        ' Exactly the three exported files come back, with nothing added.
        Assert.Equal(3, Directory.GetFiles(_settings).Length)
    End Sub

    <Fact>
    Public Sub Import_SkipsEntryOutsideTheFolder()
        Dim archive As String = Path.Combine(_home, "evil.ejconfig")
        Directory.CreateDirectory(_home)
        Using zip = ZipFile.Open(archive, ZipArchiveMode.Create)
            ' Resolved against the settings folder, "user/../../escaped.txt" would land two levels
            ' up, which is _home itself.
            For Each name In {"user/ok.txt", "user/../../escaped.txt"}
                Using w As New StreamWriter(zip.CreateEntry(name).Open())
                    w.Write(name)
                End Using
            Next
        End Using

        RunProgram(False, archive)

        ' The normal entry is restored with its own name as its content, while escaped.txt must
        ' not appear in _home.
        Assert.Equal("user/ok.txt", File.ReadAllText(Path.Combine(_settings, "ok.txt")))
        Assert.False(File.Exists(Path.Combine(_home, "escaped.txt")))
    End Sub

End Class
