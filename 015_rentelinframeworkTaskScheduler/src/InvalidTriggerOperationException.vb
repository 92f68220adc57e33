' Thrown by Trigger properties that apply only to some trigger types when the current TriggerType
' does not match.
Imports System.Runtime.Serialization
<Serializable()> _
Public NotInheritable Class InvalidTriggerOperationException
	Inherits InvalidOperationException
	Sub New()
		MyBase.New("Invalid operation for the current trigger type.")
	End Sub
	Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub
	Sub New(ByVal message As String, ByVal innerException As Exception)
		MyBase.New(message, innerException)
	End Sub
	''' <summary>
	''' Rebuilds the exception during deserialization, which Serializable exceptions require.
	''' </summary>
	Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		MyBase.New(info, context)
	End Sub
End Class
