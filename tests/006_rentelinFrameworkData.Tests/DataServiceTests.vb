Imports System.IO
Imports System.Xml
Imports Xunit

' DataService keeps its settings in shared fields, so all of its tests stay in this one class (run one
' after another). Each starts on a fresh database file made from the schema.
Public Class DataServiceTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, which is what runs this setup before every test;
    ''' Schema.sql is read from the current directory, not from the assembly folder.
    ''' </summary>
    Public Sub New()
        DataService.ConnectionSettings = New ConnectionSettings("localhost", Path.GetTempFileName(), "", "", 0)
        DataService.ExecuteNonQuery(File.ReadAllText("Schema.sql"))
    End Sub

    <Fact>
    Public Sub TextQuery_WritesAndReadsRows()
        ' ExecuteNonQuery returns the affected row count, 2 for the two-row insert; neither row
        ' sets Firstname.
        Assert.Equal(2, DataService.ExecuteNonQuery("INSERT INTO Address (IdAddress, Company, Surname) VALUES (7, 'Acme', 'Smith'), (8, 'Zeta', 'Jones')"))
        ' DESC puts the later company name first, the NULL Firstname becomes '-', and TOP 1 leaves
        ' a single row, so the second Read is False.
        Using reader = DataService.ExecuteReader("SELECT TOP 1 Company + ' ' + ISNULL(Firstname, '-') AS Name FROM dbo.Address ORDER BY Company DESC")
            Assert.True(reader.Read())
            Assert.Equal("Zeta -", reader("Name"))
            Assert.False(reader.Read())
        End Using
        ' The count is compared as a Long, so the scalar is expected to come back as a 64-bit
        ' integer.
        Assert.Equal(2L, DataService.ExecuteScalar("SELECT COUNT(*) FROM Address"))
        Assert.Equal("Smith", DataService.ExecuteDataSet("SELECT Surname FROM Address WHERE IdAddress = 7").Tables(0).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub StoredProcedure_TakesValuesByPosition_RestDBNull_ODBCVer3()
        ' Procedures live as rows of the StoredProcedures table: name, parameter list and body.
        DataService.ExecuteNonQuery("INSERT INTO StoredProcedures VALUES ('EchoArgs', '@A INT, @B NVARCHAR(10), @ODBCVer INT', 'SELECT @A AS A, @B AS B, @ODBCVer AS V')")

        ' The one value 5 fills @A by position; @B gets no value and comes back DBNull, while
        ' @ODBCVer is set to 3 without the caller passing it.
        Dim row As DataRow = DataService.ExecuteDataSet("EchoArgs", 5).Tables(0).Rows(0)

        Assert.Equal(5L, row("A"))
        Assert.Equal(DBNull.Value, row("B"))
        Assert.Equal(3L, row("V"))
        ' Four values are more than the three declared parameters, which raises
        ' DataServiceException.
        Assert.Throws(Of DataServiceException)(Function() DataService.GetParameters("EchoArgs", 1, 2, 3, 4))
    End Sub

    <Fact>
    Public Sub StoredProcedure_OfTheSchema_BuildsItsStatementFromTheCallersSql()
        DataService.ExecuteNonQuery("INSERT INTO Address (IdAddress, Company) VALUES (1, 'Acme'), (2, 'Beta'), (3, 'Acme 2')")

        ' The schema's guimdAddress splices the caller's TOP, filter and ORDER BY fragments into
        ' its statement: the LIKE keeps addresses 1 and 3, DESC puts address 3 ahead of address 1,
        ' and TOP 1 keeps only address 3.
        Dim table As DataTable = DataService.ExecuteDataSet("guimdAddress", " TOP 1 ", " AND (Address.Company LIKE 'Acme%') ", " ORDER BY Address.Company DESC ", 1, 1).Tables(0)

        Assert.Equal(1, table.Rows.Count)
        Assert.Equal("Acme 2", table.Rows(0)("Company"))
    End Sub

    <Fact>
    Public Sub ConnectionSettings_LoadChangeSaveAndLoadBack()
        ' The settings file is expected beside the DataService assembly.
        Dim file As String = Path.Combine(Path.GetDirectoryName(GetType(DataService).Assembly.Location), "ConnectionSettings.xml")
        IO.File.WriteAllText(file, "<configuration><Data.ConnectionSettings><XmlSerializerSection><ConnectionSettings>" & _
            "<Server>localhost</Server><Database>first.db</Database><User>sa</User><EncryptedPassword></EncryptedPassword>" & _
            "</ConnectionSettings></XmlSerializerSection></Data.ConnectionSettings></configuration>")
        ' Clearing the settings makes the next access load them from the file just written.
        DataService.ConnectionSettings = Nothing
        Assert.Contains("initial catalog=first.db", DataService.ConnectionString())

        DataService.ConnectionSettings.Database = "second.db"
        DataService.ConnectionSettings.Password = "geheim"
        Assert.Contains("password=geheim;initial catalog=second.db", DataService.ConnectionString())
        ' Save writes back to the same file with the password encrypted, so the raw element
        ' differs from the plain text while a new ConnectionSettings read from the file returns it
        ' decrypted.
        DataService.ConnectionSettings.Save()

        Dim saved As New XmlDocument
        saved.Load(file)
        Assert.NotEqual("geheim", saved.SelectSingleNode("//EncryptedPassword").InnerText)
        Dim loaded As New ConnectionSettings(file)
        Assert.Equal("second.db", loaded.Database)
        Assert.Equal("geheim", loaded.Password)
    End Sub

    <Fact>
    Public Sub BadStatementOrUnknownProcedure_RaiseDataServiceException()
        ' Syntax errors, unknown tables and unknown procedure names all surface as
        ' DataServiceException; a name followed by values is taken as a procedure call.
        Assert.Throws(Of DataServiceException)(Function() DataService.ExecuteReader("SELEKT 1"))
        Assert.Throws(Of DataServiceException)(Function() DataService.ExecuteNonQuery("UPDATE NoSuchTable SET x = 1"))
        Assert.Throws(Of DataServiceException)(Function() DataService.ExecuteDataSet("NoSuchProcedure", 1))
    End Sub
End Class
