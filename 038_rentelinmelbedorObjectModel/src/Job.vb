''' <summary>
''' A job of the main application's object model.
''' </summary>
Public Class Job
End Class
