' Stand-in for the appliance tester at the far end of part 034's serial line: a pseudo-terminal whose
' program end is reached through a symbolic link (e.g. "COM4" in the program's working folder). It answers
' from the records it holds, each line followed by an empty one: "prx?n" with "PRXx=<count>", "prx?<i>x",
' "y" or "z" with that part of record i (".Nx" when there is none); "prx!del<i>" deletes record i (".Yx").
' Run: SecutestTester.exe <records file, one "x|y|z" line per record> <link>
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

Public Class Tester
    Implements IDisposable

    ''' <summary>The stored records, each as its x, y and z fields.</summary>
    Public ReadOnly Records As New List(Of String())
    ''' <summary>False: commands are received and not answered.</summary>
    Public Answering As Boolean = True

    Private ReadOnly _master As FileStream
    Private ReadOnly _slave As FileStream
    Private _closed As Boolean

    <DllImport("libc")> Private Shared Function grantpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function unlockpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function ptsname(ByVal fd As Integer) As IntPtr
    End Function
    <DllImport("libc")> Private Shared Function symlink(ByVal target As String, ByVal link As String) As Integer
    End Function

    Public Sub New(ByVal link As String, ByVal records As IEnumerable(Of String()))
        Me.Records.AddRange(records)
        _master = New FileStream("/dev/ptmx", FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        Dim fd As Integer = _master.SafeFileHandle.DangerousGetHandle().ToInt32()
        If grantpt(fd) <> 0 OrElse unlockpt(fd) <> 0 Then Throw New IOException("No pseudo-terminal")
        Dim slaveName As String = Marshal.PtrToStringAnsi(ptsname(fd))
        ' Held open so that the line stays up while the program opens and closes its end.
        _slave = New FileStream(slaveName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        File.Delete(link)
        If symlink(slaveName, link) <> 0 Then Throw New IOException("Cannot link " & link)
        Dim serve As New Thread(AddressOf Listen)
        serve.IsBackground = True
        serve.Start()
    End Sub

    Private Sub Listen()
        Dim line As New StringBuilder
        Dim chunk(255) As Byte
        Try
            Do Until _closed
                Dim n As Integer = _master.Read(chunk, 0, chunk.Length)
                For Each c As Char In Encoding.ASCII.GetString(chunk, 0, n)
                    If c = vbLf Then
                        Dim reply As String = Answer(line.ToString().Trim())
                        line.Length = 0
                        If reply IsNot Nothing AndAlso Answering Then SendLine(reply)
                    Else
                        line.Append(c)
                    End If
                Next
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
        End Try
    End Sub

    Private Function Answer(ByVal command As String) As String
        SyncLock Records
            If command = "prx?n" Then Return "PRXx=" & Records.Count
            If command.StartsWith("prx!del") Then
                Dim index As Integer = CInt(command.Substring(7))
                If index < 1 OrElse index > Records.Count Then Return ".Nx"
                Records.RemoveAt(index - 1)
                Return ".Yx"
            End If
            If command.StartsWith("prx?") AndAlso command.Length > 5 Then
                Dim part As Integer = "xyz".IndexOf(command(command.Length - 1))
                Dim index As Integer
                If part < 0 OrElse Not Integer.TryParse(command.Substring(4, command.Length - 5), index) Then Return Nothing
                If index < 1 OrElse index > Records.Count Then Return ".Nx"
                Return "PRX" & index & "xyz"(part) & "=" & Records(index - 1)(part)
            End If
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>Sends one message line and the empty line after it, also unasked (e.g. "KEY!ON").</summary>
    Public Sub SendLine(ByVal text As String)
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(text & vbLf & vbLf)
        _master.Write(bytes, 0, bytes.Length)
        _master.Flush()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _closed = True
        ' A byte from the program's end wakes the listener, which then sees it is closed.
        _slave.WriteByte(10)
        _slave.Flush()
        _slave.Dispose()
        _master.Dispose()
    End Sub

    Public Shared Sub Main(ByVal args() As String)
        Dim records As New List(Of String())
        For Each line As String In File.ReadAllLines(args(0))
            If line.Trim() <> "" Then records.Add(line.Split("|"c))
        Next
        Using tester As New Tester(args(1), records)
            Console.WriteLine("Tester on " & args(1) & " with " & records.Count & " records; Enter ends it.")
            Console.ReadLine()
        End Using
    End Sub

End Class
