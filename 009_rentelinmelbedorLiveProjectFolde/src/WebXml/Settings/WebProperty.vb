' Plain name and value pair for one web setting, held as public string fields.
Namespace WebXml.Settings
Public Class WebProperty
    Public Name As String
    Public Value As String
End Class
End Namespace
