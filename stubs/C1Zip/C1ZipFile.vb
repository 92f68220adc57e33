' Stand-in for ComponentOne's C1Zip (C1.C1Zip): only the members that part 036 calls, handing the
' archive work on to System.IO.Compression. Like the original, each Add is written to the file at once.
Imports System.IO
Imports System.IO.Compression

Public Class C1ZipFile
    Private _fileName As String

    ''' <summary>Opens an archive; a file that does not exist yet becomes an empty archive.</summary>
    Public Sub Open(ByVal fileName As String)
        If Not File.Exists(fileName) Then
            ZipFile.Open(fileName, ZipArchiveMode.Create).Dispose()
        End If
        _fileName = fileName
    End Sub

    Public ReadOnly Property Entries() As C1ZipEntryCollection
        Get
            Return New C1ZipEntryCollection(_fileName)
        End Get
    End Property

    ''' <summary>Breaks the connection to the archive; the file itself is closed after each call.</summary>
    Public Sub Close()
        _fileName = Nothing
    End Sub
End Class

Public Class C1ZipEntry
    Private _fileName As String

    Friend Sub New(ByVal fileName As String)
        _fileName = fileName
    End Sub

    Public ReadOnly Property FileName() As String
        Get
            Return _fileName
        End Get
    End Property
End Class

Public Class C1ZipEntryCollection
    Implements IEnumerable(Of C1ZipEntry)

    Private _zipFile As String

    Friend Sub New(ByVal zipFile As String)
        _zipFile = zipFile
    End Sub

    Public Sub Add(ByVal fileName As String, ByVal entryName As String)
        Using archive As ZipArchive = ZipFile.Open(_zipFile, ZipArchiveMode.Update)
            Dim old As ZipArchiveEntry = archive.GetEntry(entryName)
            If old IsNot Nothing Then old.Delete()
            archive.CreateEntryFromFile(fileName, entryName)
        End Using
    End Sub

    Public Sub Extract(ByVal entryName As String, ByVal destFileName As String)
        Using archive As ZipArchive = ZipFile.OpenRead(_zipFile)
            Dim entry As ZipArchiveEntry = archive.GetEntry(entryName)
            If entry Is Nothing Then Throw New ArgumentException("Entry not found: " & entryName)
            Directory.CreateDirectory(Path.GetDirectoryName(destFileName))
            entry.ExtractToFile(destFileName, True)
        End Using
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of C1ZipEntry) Implements IEnumerable(Of C1ZipEntry).GetEnumerator
        Dim list As New List(Of C1ZipEntry)
        Using archive As ZipArchive = ZipFile.OpenRead(_zipFile)
            For Each e As ZipArchiveEntry In archive.Entries
                list.Add(New C1ZipEntry(e.FullName))
            Next
        End Using
        Return list.GetEnumerator()
    End Function

    Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class
