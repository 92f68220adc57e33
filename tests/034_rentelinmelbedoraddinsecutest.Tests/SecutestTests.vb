Imports System.Data.Odbc
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports rentelin.melbedor.addin.secutest
Imports SecutestTester
Imports Xunit

' Runs in a folder of its own: the tester's line is "COM9" there, and the fixed Access path of Module1.Main
' names an SQLite file there, read through the Access ODBC driver stand-in (stubs/AccessOdbc).
Public Class SecutestTests
    Implements IDisposable

    ''' <summary>
    ''' Walks five levels up from the test output folder to the stubs folder, which holds the ODBC
    ''' driver configuration and schema.sql.
    ''' </summary>
    Private Shared ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs"))
    Private ReadOnly _tester As Tester

    ''' <summary>
    ''' Builds the three lines that the tester returns for memory entry i: an X line of six fields
    ''' with barcode "A-i" and the given bits, and Y and Z lines each with 24 fields "0.0" to
    ''' "0.23", so a field's position can be read off its value.
    ''' </summary>
    Private Shared Function Record(ByVal i As Integer, ByVal bits As String) As String()
        Dim fields As String = String.Join(";", Enumerable.Range(0, 24).Select(Function(k) "0." & k))
        Return {i & ":Geraet " & i & ";" & bits & ";A-" & i & ";0701;05.03.24;10:00", i & ":Y;" & fields, i & ":Z;" & fields}
    End Function

    Public Sub New()
        ' Every test gets a fresh, empty working directory, so files written by Module1.Main in
        ' one test do not carry over to the next.
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' ODBCSYSINI tells unixODBC where its driver configuration is, here the Access ODBC folder
        ' under stubs.
        Environment.SetEnvironmentVariable("ODBCSYSINI", Path.Combine(Stubs, "AccessOdbc", "bin"))
        ' The tester answers on COM9 and holds three memory entries, whose bit strings decide the
        ' evaluation, Schutzklasse and Schalterstellung checked below.
        _tester = New Tester("COM9", {Record(1, "4001000000005A0000000000000020"), Record(2, "400100810000300000000000000040"), Record(3, "4001000000005A0000000000000080")})
    End Sub

    ''' <summary>
    ''' xUnit creates a new instance for each test, so each tester built in the constructor is
    ''' released here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _tester.Dispose()
    End Sub

    <Fact>
    Public Sub Session_ReadsCountAndRecordsWithFlags()
        ' Session(9) opens COM9 and reads the count during construction, so TestCount is already 3
        ' before any results are fetched.
        Using s As New Session(9)
            Dim received As Integer
            AddHandler s.TestResultReceived, Sub(sender, e) received += 1
            Assert.Equal(3, s.TestCount)

            ' Fetches the entries in index order and raises TestResultReceived once per entry.
            s.GetTestResults()

            Dim results = s.TestResults.Cast(Of TestResult)().ToList()
            Assert.Equal({1, 2, 3}, results.Select(Function(r) r.Index))
            Assert.Equal(3, received)
            ' Entry 2's Y field "0.4" and Z field "0.23" show that IsolationswiederstandMW is the
            ' fifth Y field and Property25 is the 24th Z field.
            Assert.Equal("A-2", results(1)(e_XProperties.Barcode))
            Assert.Equal("0.4", results(1).YProperty(e_YProperties.IsolationswiederstandMW))
            Assert.Equal("0.23", results(1).ZProperty(e_ZProperties.Property25))
            ' These flags come only from the bit strings given to Record: entry 1 passes, entry 2
            ' fails with Schutzleiterwiderstand set, and the three entries give SKI, SKII and
            ' SKIII.
            Assert.Equal(e_BewertungDerDurchgeführtenMessungen.Bestanden, results(0).BitMask.BewertungDerDurchgeführtenMessungen)
            Assert.Equal(e_BewertungDerDurchgeführtenMessungen.GesamtePrüfungNichtBestanden Or e_BewertungDerDurchgeführtenMessungen.Schutzleiterwiderstand, results(1).BitMask.BewertungDerDurchgeführtenMessungen)
            Assert.Equal(New e_Schutzklasse() {e_Schutzklasse.SKI, e_Schutzklasse.SKII, e_Schutzklasse.SKIII}, results.Select(Function(r) r.BitMask.Schutzklasse).ToArray())
            Assert.Equal(e_Schalterstellung.VDE0702, results(0).BitMask.Schalterstellung)
            Assert.Equal(e_Schalterstellung.VDE0701T240, results(1).BitMask.Schalterstellung)
        End Using
    End Sub

    <Fact>
    Public Sub Session_DeletesOneEntryThenAll()
        Using s As New Session(9)
            ' Deleting entry 2 on the device leaves entries 1 and 3 with their original indices
            ' rather than renumbering them.
            s.DeleteMemoryEntry(2)
            s.GetTestResults()
            Assert.Equal({1, 3}, s.TestResults.Cast(Of TestResult)().Select(Function(r) r.Index))

            ' Clearing the memory empties both the session's list and the tester's records, and a
            ' fresh count read from the device is then 0.
            s.DeleteMemoryEntries()

            Assert.Empty(s.TestResults)
            Assert.Empty(_tester.Records)
            Assert.Equal(0, s.GetTestCount())
        End Using
    End Sub

    <Fact>
    Public Sub Session_WaitsForTheDeviceAndFailsWithoutPort()
        ' No tester listens on COM8, so opening fails with an IOException.
        Assert.ThrowsAny(Of IOException)(Function() New Session(8))

        ' With Answering False the tester stays silent, so the constructor, which waits for the
        ' count, runs on a background thread that the test can abandon.
        _tester.Answering = False
        Dim s As Session = Nothing
        Dim opening As New Thread(Sub() s = New Session(9))
        opening.IsBackground = True
        opening.Start()
        ' SendCommand waits up to the port's ReadTimeout (3 s) for a reply; whatever arrives first is taken as the count.
        Assert.False(opening.Join(1500))
        ' Any line is taken as the reply, and "KEY!ON" carries no number, so the count is 0.
        _tester.SendLine("KEY!ON")
        Assert.True(opening.Join(5000))
        Assert.Equal(0, s.TestCount)
        s.Dispose()

        Dim failure As Exception = Nothing
        ' The tester is still silent and this time no line is sent, so waiting for the count ends
        ' in a TimeoutException inside the constructor.
        opening = New Thread(Sub()
                                 Try
                                     s = New Session(9)
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                             End Sub)
        opening.IsBackground = True
        opening.Start()
        Assert.True(opening.Join(5000))
        Assert.IsType(Of TimeoutException)(failure)
    End Sub

    <Fact>
    Public Sub Main_ReadsTestsFromAccessDatabase()
        ' Opens the same fixed Access path that Module1.Main reads, so the rows inserted here are
        ' what Main finds.
        Using db As New OdbcConnection("Driver={Microsoft Access Driver (*.mdb)};DBQ=C:\Program Files\Seaward\PATSLite\Demo database.mdb")
            db.Open()
            ' Only the CREATE statements of schema.sql are run; the other pieces that splitting on
            ' ";" yields, blanks included, are skipped.
            For Each statement In File.ReadAllText(Path.Combine(Stubs, "AccessOdbc", "schema.sql")).Split(";"c).Where(Function(t) t.Contains("CREATE"))
                Call New OdbcCommand(statement, db).ExecuteNonQuery()
            Next
            ' Each row is a statement followed by its positional values: asset 1 has test 10,
            ' which passed, and test 11, which failed, and each test has two records.
            Dim rows As Object()() = {
                New Object() {"INSERT INTO Assets VALUES (?, ?, ?)", 1, "A-100", "Bohrmaschine"},
                New Object() {"INSERT INTO [Asset Tests] VALUES (?, ?, ?, ?, ?, ?)", 10, 1, "2024-03-05 10:11:00", "Meier", " ok", 1},
                New Object() {"INSERT INTO [Asset Tests] VALUES (?, ?, ?, ?, ?, ?)", 11, 1, "2024-04-02 09:00:00", "Meier", " Kabel", 0},
                New Object() {"INSERT INTO [Asset Test Records] VALUES (?, ?, ?, ?, ?)", 10, "Earth", "0.12", "Ohm", 1},
                New Object() {"INSERT INTO [Asset Test Records] VALUES (?, ?, ?, ?, ?)", 11, "Visual", "", "", 0},
                New Object() {"INSERT INTO [Asset Test Records] VALUES (?, ?, ?, ?, ?)", 10, "Load", "2.3", "kVA", 1},
                New Object() {"INSERT INTO [Asset Test Records] VALUES (?, ?, ?, ?, ?)", 11, "Earth", "1.50", "Ohm", 0}}
            For Each row In rows
                Dim cmd As New OdbcCommand(CStr(row(0)), db)
                For Each value In row.Skip(1)
                    ' ODBC binds "?" markers by position, so the parameter names are left empty.
                    cmd.Parameters.AddWithValue("", value)
                Next
                cmd.ExecuteNonQuery()
            Next
        End Using

        Module1.Main()

        ' Tests come back in id order. The description joins the asset description with the test's
        ' note, whose leading space separates the words, and the earth and load values are taken
        ' from the records named Earth and Load.
        Dim tests = Module1.oTests.Cast(Of clsTest)().ToList()
        Assert.Equal({10, 11}, tests.Select(Function(t) t.intId))
        Assert.Equal({True, False}, tests.Select(Function(t) t.blnPass))
        Assert.Equal(New Date(2024, 4, 2, 9, 0, 0), tests(1).datDate)
        Assert.Equal({"A-100", "Bohrmaschine ok", "Meier"}, {tests(0).strNumber, tests(0).strDescription, tests(0).strUser})
        Assert.Equal({"0.12", "2.3"}, {tests(0).strEarth, tests(0).strLoad})
        Assert.True(tests(0).blnEarthPass)
        ' Test 11 failed its Visual and Earth records, so both flags are False.
        Assert.Equal({False, False}, {tests(1).blnVisualCheckPass, tests(1).blnEarthPass})
    End Sub

    <Fact>
    Public Sub ScannText_SplitsAndNamesOhm()
        ' Chr(234) directly after a value is replaced by " Ohm", the text is split on ";", and
        ' values without that character pass unchanged.
        Dim parts = Main.ScannText("0.12" & Chr(234) & ";>19.9;x", ";")
        Assert.Equal({"0.12 Ohm", ">19.9", "x"}, parts.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub MessageBuilder_ClassifiesAndRejects()
        ' The builder gets Nothing, so only Body and GetMessage are exercised, with no device
        ' behind them.
        Dim b As New MessageBuilder(Nothing)
        Dim kinds As New List(Of e_MessageType)
        ' The message type is chosen from the body's start and shape: ".N" gives no result, ".Y" a
        ' deleted entry, "PRX" a new test, and "PRX" with "=" a count.
        For Each body In {".Nx", "KEY!OFF", "PRX", ".Yx", "PRXx=4"}
            b.Body = body
            kinds.Add(b.GetMessage().Type)
        Next
        Assert.Equal(New e_MessageType() {e_MessageType.NoTestResult, e_MessageType.KeyOff, e_MessageType.NewTest, e_MessageType.MemoryEntryDeleted, e_MessageType.TestCount}, kinds.ToArray())
        b.Body = "R=1:a;b;c"
        ' A body starting with "R=" is rejected with ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() b.GetMessage())
        Dim x As New Message("1:a;b;c;d;e;f", e_MessageType.XTestResult)
        ' The Y message carries index 2 and one field while X and Z carry index 1, and the
        ' TestResult constructor rejects this combination with ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() New TestResult(x, New Message("2:y", e_MessageType.YTestResult), New Message("1:z", e_MessageType.ZTestResult)))
    End Sub

End Class
