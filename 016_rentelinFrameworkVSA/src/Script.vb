''' <summary>
''' Builds a complete Visual Basic source unit: an Option Strict line, one Imports line per entry in
''' Imports, then Body wrapped in Module Module1 … End Module, for ScriptEngine to compile.
''' </summary>
Public Class Script
    Public [Imports] As New ArrayList
    Public Body As String
    Public OptionStrict As Boolean = True

    Public Overrides Function ToString() As String
        Dim str As String = "Option Strict "

        If OptionStrict Then
            str &= "On"
        Else
            str &= "Off"
        End If

        str &= vbCrLf

        Dim import As String

        For Each import In [Imports]
            str &= "Imports " & import & System.Environment.NewLine
        Next

        str &= "Module Module1" & System.Environment.NewLine
        str &= Body & System.Environment.NewLine
        str &= "End Module"

        Return str
    End Function
End Class
