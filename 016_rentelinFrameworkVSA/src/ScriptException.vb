''' <summary>
''' Compilation and Runtime tag a ScriptException's Type so callers can tell failure stages apart;
''' the constructors are Friend, so only this assembly creates one.
''' </summary>
Public Enum e_ScriptExceptionType
    Compilation
    Runtime
End Enum

Public Class ScriptException
    Inherits ApplicationException

    Public Type As e_ScriptExceptionType

    Friend Sub New(ByVal message As String, ByVal type As e_ScriptExceptionType)
        Me.New(message, type, Nothing)
    End Sub

    Friend Sub New(ByVal message As String, ByVal type As e_ScriptExceptionType, ByVal innerException As Exception)
        MyBase.New(message, innerException)
        Me.Type = type
    End Sub

End Class
