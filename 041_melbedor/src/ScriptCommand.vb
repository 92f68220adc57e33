''' <summary>
''' melbedor script &lt;script&gt; [name=value ...]: runs the user's script (the body of the function Main, as in the
''' main application's numbering scripts) with the globals given (an Integer where the value is one, else a
''' String) and prints the value it returns. melbedor script --edit ...: opens the script editor on it and prints
''' whether it compiles.
''' </summary>
Module ScriptCommand

    Function Run(ByVal args() As String) As Integer
        Dim edit As Boolean = args.Length > 0 AndAlso args(0) = "--edit"
        If edit Then args = args.Skip(1).ToArray()
        Dim globals As New Hashtable
        For Each arg In args.Skip(1)
            Dim number As Integer, value As String = arg.Substring(arg.IndexOf("="c) + 1)
            globals(arg.Substring(0, arg.IndexOf("="c))) = If(Integer.TryParse(value, number), CObj(number), value)
        Next
        If edit Then
            Dim editor As New rentelin.Framework.VSA.ScriptEditor(globals, "Main", False)
            editor.Script = args(0)
            editor.ShowDialog()
            Console.WriteLine("Compiles: " & editor.Compiles)
            Return If(editor.Compiles, 0, 1)
        End If
        Try
            Using engine As New rentelin.Framework.VSA.ScriptEngine(args(0), globals, True)
                Console.WriteLine(engine.Run())
            End Using
        Catch ex As rentelin.Framework.VSA.ScriptException
            Console.WriteLine(ex.Type.ToString() & ": " & ex.Message)
            Return 1
        End Try
        Return 0
    End Function

End Module
