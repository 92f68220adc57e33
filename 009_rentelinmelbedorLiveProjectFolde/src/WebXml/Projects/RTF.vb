Namespace WebXml.Projects
''' <summary>
''' Eight free custom text fields with one change stamp, attached to projects and jobs.
''' </summary>
Public Class RTF
    Public Custom1 As String
    Public Custom2 As String
    Public Custom3 As String
    Public Custom4 As String
    Public Custom5 As String
    Public Custom6 As String
    Public Custom7 As String
    Public Custom8 As String
    Public LastUpdateDate As DateTime
End Class
End Namespace
