''' <summary>
''' Callback contract through which Phone gets popup text and hands clicked caller numbers on.
''' </summary>
Public Interface IIncomingCallHandler
    Function GetMessage(ByVal number As String) As String
    Property Phone() As Phone
    Sub Process(ByVal number As String)
    Sub ShowCallLog()
End Interface
