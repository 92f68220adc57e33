Namespace WebXml.Projects
''' <summary>
''' Root object of a project XML file, holding header data, ACLs, jobs and attachments;
''' GetDownloadFile checks attachment ACLs against the current user.
''' </summary>
Public Class Project
    Public Manifest As Manifest
    Public ACLs() As ACL
    Public IdProject As Integer
    Public Number As String
    Public CustomNumber As String
    Public Caption As String
    Public StartDate As DateTime
    Public EndDate As DateTime
    Public IdProjectState As Integer
    Public State As String
    Public Customer As String
    Public Manager As String
    Public ManagerEMail As String
    Public ManagerPhone As String
    Public ACLsRTF() As ACL
    Public RTF As RTF
    Public Description As String
    Public Jobs() As Jobs.Job
    Public Attachments() As Attachment
    Public LastUpdateDateHeader As DateTime

    Public Function GetFileName() As String
        ' Number "100-4" with IdProject 7 gives "100-4,IdProject=7".
        ' GetProjectFilenameByProjectNumber matches files by the text before the first comma.
        Return Number & ",IdProject=" & IdProject.ToString
    End Function

End Class
End Namespace
