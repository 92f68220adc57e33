Namespace WebXml.Projects
''' <summary>
''' Describes one project file: its name, dates and per-address view ACLs.
''' </summary>
Public Class Attachment
    Public ACLs() As ACL
    Public IdShortCut As Integer
    Public Filename As String
    Public CreationDate As DateTime
    Public UpdateDate As DateTime

End Class
End Namespace
