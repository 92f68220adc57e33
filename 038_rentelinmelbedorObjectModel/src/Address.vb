''' <summary>
''' An address of the main application's object model.
''' </summary>
Public Class Address
End Class
