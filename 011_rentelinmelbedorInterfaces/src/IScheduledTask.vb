''' <summary>
''' Run returns an integer, runs silently unless told otherwise, and raises progress and debug
''' message events.
''' </summary>
Public Interface IScheduledTask
    Function Run(Optional ByVal silent As Boolean = True) As Integer
    Event ProgressStateChanged(ByVal ProgressValue As Integer, ByVal ProgressCaption As String)
    Event DebugMessage(ByVal Message As String)
End Interface
