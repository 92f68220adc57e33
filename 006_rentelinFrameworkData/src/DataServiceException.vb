''' <summary>A failure of DataService, with the provider's exception as InnerException.</summary>
<Serializable()> _
Public Class DataServiceException
    Inherits ApplicationException

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class
