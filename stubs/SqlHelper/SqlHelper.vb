' Stand-in for the Data Access Application Block's SqlHelper and SqlHelperParameterCache (over SQL
' Server, which can't be had here): only the members that rentelin.Framework.Data calls, with the
' ArrayList parameter lists it uses. The statements run on SQLite through Mono.Data.Sqlite, in the
' file that the connection string names as "initial catalog" (a relative path is taken from the
' program's folder). TSql adapts the T-SQL the callers send. Stored procedures (and scalar
' functions such as dbo.GetVatFactor) live in the database's StoredProcedures table
' (Name, Parameters, Body), see the schema file of 006.
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public NotInheritable Class SqlHelper

    Private Sub New()
    End Sub

    Public Shared Function ExecuteDataset(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String, Optional ByVal parameters As ArrayList = Nothing) As DataSet
        Using cmd As SqliteCommand = PrepareCommand(connectionString, commandType, commandText, parameters)
            Dim ds As New DataSet
            Try
                Using da As New SqliteDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            Finally
                cmd.Connection.Dispose()
            End Try
            Return ds
        End Using
    End Function

    ''' <summary>The reader closes its connection when it is closed.</summary>
    Public Shared Function ExecuteReader(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String, Optional ByVal parameters As ArrayList = Nothing) As IDataReader
        Dim cmd As SqliteCommand = PrepareCommand(connectionString, commandType, commandText, parameters)
        Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            cmd.Connection.Dispose()
            Throw
        End Try
    End Function

    Public Shared Function ExecuteNonQuery(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String, Optional ByVal parameters As ArrayList = Nothing) As Integer
        Using cmd As SqliteCommand = PrepareCommand(connectionString, commandType, commandText, parameters)
            Try
                Return cmd.ExecuteNonQuery()
            Finally
                cmd.Connection.Dispose()
            End Try
        End Using
    End Function

    Public Shared Function ExecuteScalar(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String, Optional ByVal parameters As ArrayList = Nothing) As Object
        Using cmd As SqliteCommand = PrepareCommand(connectionString, commandType, commandText, parameters)
            Try
                Return cmd.ExecuteScalar()
            Finally
                cmd.Connection.Dispose()
            End Try
        End Using
    End Function

    ''' <summary>Opens the SQLite file named by the SQL Server connection string.</summary>
    Friend Shared Function OpenConnection(ByVal connectionString As String) As SqliteConnection
        Dim builder As New DbConnectionStringBuilder
        builder.ConnectionString = connectionString
        Dim file As String = CStr(builder("initial catalog"))
        If Not Path.IsPathRooted(file) Then file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file)
        ' WAL: as on SQL Server, a reader still open does not block another connection's writes.
        Dim con As New SqliteConnection("Data Source=" & file & ";Journal Mode=WAL")
        con.Open()
        Return con
    End Function

    ''' <summary>
    ''' A stored procedure's body runs with its parameters bound by name; a body "EXEC(expression)"
    ''' builds its statement from the parameters first, as T-SQL's dynamic SQL does.
    ''' </summary>
    Private Shared Function PrepareCommand(ByVal connectionString As String, ByVal commandType As CommandType, ByVal commandText As String, ByVal parameters As ArrayList) As SqliteCommand
        Dim con As SqliteConnection = OpenConnection(connectionString)
        Try
            Dim cmd As SqliteCommand = con.CreateCommand()
            If parameters IsNot Nothing Then
                For Each p As IDataParameter In parameters
                    cmd.Parameters.Add(New SqliteParameter(p.ParameterName, p.Value))
                Next
            End If
            Dim sql As String = commandText
            If commandType = CommandType.StoredProcedure Then
                sql = CStr(GetProcedure(con, commandText)("Body"))
                Dim m As Match = Regex.Match(sql, "^\s*EXEC\s*\((.*)\)\s*;?\s*$", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
                If m.Success Then
                    cmd.CommandText = "SELECT " & TSql.Translate(con, m.Groups(1).Value)
                    sql = CStr(cmd.ExecuteScalar())
                End If
            End If
            cmd.CommandText = TSql.Translate(con, sql)
            Return cmd
        Catch
            con.Dispose()
            Throw
        End Try
    End Function

    ''' <summary>The row of StoredProcedures for a name ("dbo." and brackets ignored).</summary>
    Friend Shared Function GetProcedure(ByVal con As SqliteConnection, ByVal name As String) As DataRow
        name = Regex.Replace(name, "^(\[?dbo\]?\.)|[\[\]]", "", RegexOptions.IgnoreCase)
        Dim table As New DataTable
        Using cmd As SqliteCommand = con.CreateCommand()
            cmd.CommandText = "SELECT Name, Parameters, Body FROM StoredProcedures WHERE Name = @Name COLLATE NOCASE"
            cmd.Parameters.Add(New SqliteParameter("@Name", name))
            Using da As New SqliteDataAdapter(cmd)
                da.Fill(table)
            End Using
        End Using
        If table.Rows.Count = 0 Then Throw New SqliteException("Could not find stored procedure '" & name & "'.")
        Return table.Rows(0)
    End Function
End Class

Public NotInheritable Class SqlHelperParameterCache

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The parameters of a stored procedure, discovered from its Parameters column
    ''' ("@Name TYPE, ..."), as a new list of IDataParameter on each call.
    ''' </summary>
    Public Shared Function GetSpParameterSet(ByVal connectionString As String, ByVal spName As String, ByVal includeReturnValueParameter As Boolean) As ArrayList
        Dim list As New ArrayList
        Using con As SqliteConnection = SqlHelper.OpenConnection(connectionString)
            Dim declared As String = CStr(SqlHelper.GetProcedure(con, spName)("Parameters"))
            For Each part As String In declared.Split(","c)
                If part.Trim() <> "" Then list.Add(New SqliteParameter(part.Trim().Split(" "c)(0)))
            Next
        End Using
        Return list
    End Function
End Class
