''' <summary>
''' Host callbacks for the VSA engine. GetGlobalInstance hands the engine global values by name from
''' the Hashtable given to the constructor. OnCompilerError appends each compiler error to Errors,
''' which ScriptEngine.Compile reads after a failed compile. The remaining callbacks do nothing.
''' </summary>
Public Class VSASite
    Implements Microsoft.Vsa.IVsaSite

    Public Globals As New Collections.Hashtable
    Public Errors As New ArrayList

    Public Sub New(ByVal globals As Hashtable)
        Me.Globals = globals
    End Sub

    Public Sub GetCompiledState(ByRef pe() As Byte, ByRef debugInfo() As Byte) Implements Microsoft.Vsa.IVsaSite.GetCompiledState

    End Sub

    Public Function GetEventSourceInstance(ByVal itemName As String, ByVal eventSourceName As String) As Object Implements Microsoft.Vsa.IVsaSite.GetEventSourceInstance
        Return Nothing
    End Function

    Public Function GetGlobalInstance(ByVal name As String) As Object Implements Microsoft.Vsa.IVsaSite.GetGlobalInstance
        ' A name absent from the table yields Nothing.
        Return Globals(name)
    End Function

    Public Sub Notify(ByVal notify As String, ByVal info As Object) Implements Microsoft.Vsa.IVsaSite.Notify

    End Sub

    Public Function OnCompilerError(ByVal [error] As Microsoft.Vsa.IVsaError) As Boolean Implements Microsoft.Vsa.IVsaSite.OnCompilerError
        Errors.Add([error])
    End Function
End Class
