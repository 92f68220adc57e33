Imports System.Windows.Forms
Imports rentelin.Framework.VSA
Imports Xunit

' The jobs of "melbedor script" (016 on the VSA stand-in).
Public Class ScriptTests

    ''' <summary>
    ''' Redirects Console.Out to a StringWriter while the command runs and returns what it printed,
    ''' without the trailing newline. The Finally puts the previous writer back even when Run
    ''' throws, so later tests still write to the real console.
    ''' </summary>
    Private Shared Function RunScript(ByVal ParamArray args() As String) As String
        Dim output As New IO.StringWriter()
        Dim previous = Console.Out
        Console.SetOut(output)
        Try
            melbedor.ScriptCommand.Run(args)
        Finally
            Console.SetOut(previous)
        End Try
        Return output.ToString().TrimEnd()
    End Function

    <Fact>
    Public Sub Run_ScriptUsingGlobals_ReturnsItsValue()
        ' Globals are passed as "name=value" arguments. With strPrefix "A-" and intNumber 5, the
        ' script returns "A-" & CStr(5 + 1), which is "A-6".
        Assert.Equal("A-6", RunScript("Return strPrefix & CStr(intNumber + 1)", "strPrefix=A-", "intNumber=5"))
    End Sub

    <Fact>
    Public Sub Run_ScriptNotCompiling_EndsInCompilationException()
        ' The source ends after "+", so it cannot compile, and Run throws ScriptException. The
        ' engine is given an empty Hashtable of globals.
        Dim ex = Assert.Throws(Of ScriptException)(Sub() Call New ScriptEngine("Return intNumber +", New Hashtable, True).Run())

        Assert.Equal(e_ScriptExceptionType.Compilation, ex.Type)
        ' The command does not throw on the same source. It prints the exception type and message
        ' as "Type: message", so the text must match the message caught above.
        Assert.Equal("Compilation: " & ex.Message, RunScript("Return intNumber +"))
    End Sub

    <Fact>
    Public Sub Edit_TestShowsResult_OkSetsCompiles()
        Dim shown As String = Nothing
        ' Each idle turn does one step. If the result box is open, its private msgbox_text field
        ' is read and the box is closed. Otherwise, on the editor, Test is clicked until a result
        ' has been captured, then OK. The result box is checked first because the editor remains
        ' open behind it.
        Dim onIdle As EventHandler = Sub()
                                         Dim editor = Application.OpenForms.OfType(Of ScriptEditor)().FirstOrDefault()
                                         Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = "Result of Script Execution")
                                         If box IsNot Nothing Then
                                             shown = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                             box.Close()
                                         ElseIf editor IsNot Nothing AndAlso shown Is Nothing Then
                                             editor.btnTest.PerformClick()
                                         ElseIf editor IsNot Nothing Then
                                             editor.btnOK.PerformClick()
                                         End If
                                     End Sub
        AddHandler Application.Idle, onIdle
        Dim output As String
        Try
            ' "--edit" opens the editor and returns only after OK closes it; the command then
            ' prints whether the script compiles. The handler is removed in Finally so it cannot
            ' act in later tests.
            output = RunScript("--edit", "Return intNumber * 2", "intNumber=21")
        Finally
            RemoveHandler Application.Idle, onIdle
        End Try

        ' intNumber 21 times 2 gives 42, which the result box reports.
        Assert.Equal("The value returned by the script was '42'.", shown)
        Assert.Equal("Compiles: True", output)
    End Sub

End Class
