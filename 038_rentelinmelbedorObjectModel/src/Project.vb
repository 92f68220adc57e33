''' <summary>
''' A project of the main application's object model.
''' </summary>
Public Class Project
End Class
