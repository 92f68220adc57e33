' Part of the SqlHelper stand-in (SQL Server on SQLite): adapts the T-SQL that the callers send to
' what SQLite understands. String literals are left untouched.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Friend NotInheritable Class TSql

    Private Sub New()
    End Sub

    Private Const Opts As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    Friend Shared Function Translate(ByVal con As SqliteConnection, ByVal sql As String) As String
        ' Literals become placeholders \x01n\x02 while the statement is rewritten.
        Dim literals As New List(Of String)
        sql = Regex.Replace(sql, "(?:(?<!\w)N)?('(?:[^']|'')*')", Function(m As Match)
                                                           literals.Add(m.Groups(1).Value)
                                                           Return ChrW(1) & (literals.Count - 1) & ChrW(2)
                                                       End Function)

        ' A date written 'M/D/YYYY' (as SQL Server reads it) becomes SQLite's 'YYYY-MM-DD 00:00:00'.
        For i As Integer = 0 To literals.Count - 1
            literals(i) = Regex.Replace(literals(i), "^'(\d{1,2})/(\d{1,2})/(\d{4})'$", Function(d As Match) String.Format("'{0}-{1:00}-{2:00} 00:00:00'", d.Groups(3).Value, CInt(d.Groups(1).Value), CInt(d.Groups(2).Value)))
        Next

        sql = InlineFunctions(con, sql)
        sql = Regex.Replace(sql, "(\[dbo\]|\bdbo)\s*\.\s*", "", Opts)
        sql = Regex.Replace(sql, "\bISNULL\s*\(", "IFNULL(", Opts)
        sql = Regex.Replace(sql, "\bGETDATE\s*\(\s*\)", "datetime('now', 'localtime')", Opts)
        sql = ReplaceCalls(sql, "DATEDIFF", Function(args As List(Of String))
                                                If args.Count <> 3 OrElse Not Regex.IsMatch(args(0), "^\s*(d|dd|day)\s*$", Opts) Then Return Nothing
                                                Return "CAST(julianday(date(" & args(2) & ")) - julianday(date(" & args(1) & ")) AS INTEGER)"
                                            End Function)
        sql = MoveTop(sql)
        sql = NestJoins(sql)
        ' UPDATE T SET T.col = ... : SQLite takes no table name before a column being set.
        Dim upd As Match = Regex.Match(sql, "\bUPDATE\s+(\[?\w+\]?)\s+SET\b", Opts)
        If upd.Success Then
            sql = Regex.Replace(sql, "(\bSET\s+|,\s*)" & Regex.Escape(upd.Groups(1).Value) & "\.(?=\[?\w+\]?\s*=)", "$1", Opts)
        End If
        ' + next to a string literal or a CAST to a character type joins strings.
        sql = Regex.Replace(sql, "(" & ChrW(2) & "|AS\s+N?VARCHAR\s*\(\s*\d+\s*\)\s*\))\s*\+", "$1 ||", Opts)
        sql = Regex.Replace(sql, "\+(\s*(" & ChrW(1) & "|CAST\s*\([^()]*AS\s+N?VARCHAR))", "||$1", Opts)

        Return Regex.Replace(sql, ChrW(1) & "(\d+)" & ChrW(2), Function(m As Match) literals(CInt(m.Groups(1).Value)))
    End Function

    ''' <summary>dbo.Name(args) of a function in StoredProcedures becomes its body with the arguments in place.</summary>
    Private Shared Function InlineFunctions(ByVal con As SqliteConnection, ByVal sql As String) As String
        For Each m As Match In Regex.Matches(sql, "\bdbo\.(\w+)\s*\(", Opts)
            Dim routine As DataRow
            Try
                routine = SqlHelper.GetProcedure(con, m.Groups(1).Value)
            Catch ex As SqliteException
                Continue For
            End Try
            Dim names() As String = CStr(routine("Parameters")).Split(","c)
            sql = ReplaceCalls(sql, "dbo." & m.Groups(1).Value, Function(args As List(Of String))
                                                                      Dim body As String = CStr(routine("Body"))
                                                                      For i As Integer = 0 To Math.Min(args.Count, names.Length) - 1
                                                                          body = Regex.Replace(body, Regex.Escape(names(i).Trim().Split(" "c)(0)) & "\b", "(" & args(i).Replace("$", "$$") & ")", Opts)
                                                                      Next
                                                                      Return "(" & body & ")"
                                                                  End Function)
        Next
        Return sql
    End Function

    ''' <summary>Replaces each call name(arg, ...) (balanced parentheses) by what rewrite makes of its arguments; Nothing keeps it.</summary>
    Private Shared Function ReplaceCalls(ByVal sql As String, ByVal name As String, ByVal rewrite As Func(Of List(Of String), String)) As String
        Dim start As Integer = 0
        Do
            Dim m As Match = New Regex("(?<![\w.])" & Regex.Escape(name) & "\s*\(", Opts).Match(sql, start)
            If Not m.Success Then Return sql
            Dim open As Integer = m.Index + m.Length
            Dim args As New List(Of String)
            Dim depth As Integer = 0, argStart As Integer = open, i As Integer = open
            Do While i < sql.Length
                Dim c As Char = sql(i)
                If c = "("c Then
                    depth += 1
                ElseIf c = ")"c AndAlso depth = 0 Then
                    Exit Do
                ElseIf c = ")"c Then
                    depth -= 1
                ElseIf c = ","c AndAlso depth = 0 Then
                    args.Add(sql.Substring(argStart, i - argStart))
                    argStart = i + 1
                End If
                i += 1
            Loop
            If i >= sql.Length Then Return sql
            args.Add(sql.Substring(argStart, i - argStart))
            Dim replacement As String = rewrite(args)
            If replacement Is Nothing Then
                start = open
            Else
                sql = sql.Substring(0, m.Index) & replacement & sql.Substring(i + 1)
                start = m.Index + replacement.Length
            End If
        Loop
    End Function

    ''' <summary>
    ''' T-SQL's nested joins "A JOIN B JOIN C ON c1 ON c2" become "A JOIN (B JOIN C ON c1) ON c2",
    ''' in each FROM clause (inner ones first) that holds an ON straight after another ON's condition.
    ''' </summary>
    Private Shared Function NestJoins(ByVal sql As String) As String
        Dim froms As MatchCollection = Regex.Matches(sql, "\bFROM\b", Opts)
        For f As Integer = froms.Count - 1 To 0 Step -1
            Dim start As Integer = froms(f).Index + 4
            Dim i As Integer = SpanEnd(sql, start, ClauseAfterFrom)
            Dim tokens As New List(Of String)
            For Each t As Match In Regex.Matches(sql.Substring(start, i - start), "\((?>[^()]+|\((?<d>)|\)(?<-d>))*(?(d)(?!))\)|[^\s()]+")
                tokens.Add(t.Value)
            Next
            Dim nested As Boolean = False, afterOn As Boolean = False
            For Each t As String In tokens
                If IsJoinWord(t) Then afterOn = False
                If t.ToUpper() = "ON" Then
                    If afterOn Then nested = True
                    afterOn = True
                End If
            Next
            If nested Then
                Dim pos As Integer = 0
                sql = sql.Substring(0, start) & " " & JoinSource(tokens, pos, False) & " " & sql.Substring(i)
            End If
        Next
        Return sql
    End Function

    Private Shared ReadOnly ClauseAfterFrom As New Regex("\G(?<![\w.])(WHERE|GROUP|ORDER|HAVING|UNION|LIMIT)\b", Opts)

    ''' <summary>
    ''' Where the span that starts at start ends, at its own parenthesis depth: before the closing
    ''' parenthesis of what holds it, a ";", or a match of stopAt (when given).
    ''' </summary>
    Private Shared Function SpanEnd(ByVal sql As String, ByVal start As Integer, ByVal stopAt As Regex) As Integer
        Dim depth As Integer = 0, i As Integer = start
        Do While i < sql.Length
            If sql(i) = "("c Then depth += 1
            If sql(i) = ")"c Then
                If depth = 0 Then Exit Do
                depth -= 1
            End If
            If depth = 0 AndAlso (sql(i) = ";"c OrElse (stopAt IsNot Nothing AndAlso stopAt.IsMatch(sql, i))) Then Exit Do
            i += 1
        Loop
        Return i
    End Function

    Private Shared Function IsJoinWord(ByVal token As String) As Boolean
        Return Regex.IsMatch(token, "^(INNER|LEFT|RIGHT|FULL|CROSS|OUTER|JOIN)$", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>A table (or derived table) and the joins that follow it; a right-hand side that holds joins of its own gets parentheses.</summary>
    Private Shared Function JoinSource(ByVal tokens As List(Of String), ByRef pos As Integer, ByVal wrap As Boolean) As String
        Dim parts As New List(Of String)
        Do While pos < tokens.Count AndAlso Not IsJoinWord(tokens(pos)) AndAlso tokens(pos).ToUpper() <> "ON"
            parts.Add(tokens(pos)) : pos += 1
        Loop
        Dim joined As Boolean = False
        Do While pos < tokens.Count AndAlso IsJoinWord(tokens(pos))
            Do While pos < tokens.Count AndAlso IsJoinWord(tokens(pos))
                parts.Add(tokens(pos)) : pos += 1
            Loop
            parts.Add(JoinSource(tokens, pos, True))
            If pos < tokens.Count AndAlso tokens(pos).ToUpper() = "ON" Then
                Do
                    parts.Add(tokens(pos)) : pos += 1
                Loop While pos < tokens.Count AndAlso Not IsJoinWord(tokens(pos)) AndAlso tokens(pos).ToUpper() <> "ON"
            End If
            joined = True
        Loop
        Return If(wrap AndAlso joined, "(" & String.Join(" ", parts) & ")", String.Join(" ", parts))
    End Function

    ''' <summary>SELECT [DISTINCT] TOP n ... becomes SELECT [DISTINCT] ... LIMIT n at the end of that SELECT.</summary>
    Private Shared Function MoveTop(ByVal sql As String) As String
        Do
            Dim m As Match = Regex.Match(sql, "\bSELECT(\s+DISTINCT)?\s+TOP\s*\(?\s*(\d+)\s*\)?(\s+PERCENT)?", Opts)
            If Not m.Success Then Return sql
            Dim limit As String = If(m.Groups(3).Success, "", " LIMIT " & m.Groups(2).Value)
            Dim i As Integer = SpanEnd(sql, m.Index + m.Length, Nothing)
            sql = sql.Substring(0, m.Index) & "SELECT" & m.Groups(1).Value & " " & sql.Substring(m.Index + m.Length, i - m.Index - m.Length).TrimEnd() & limit & " " & sql.Substring(i)
        Loop
    End Function
End Class
