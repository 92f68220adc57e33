Namespace WebXml
Namespace Logins
''' <summary>
''' Gives the shape XmlSerializer expects in a user's login file: a Login root with a Manifest, the
''' user's Address with credentials and display name, and arrays of summary records for accessible
''' and own projects, jobs, tasks and resource assignments. Field names and nesting map directly to
''' XML element names, so renaming a field changes the file format that can be read.
''' MemberSessionManager compares Address.Loginname and Address.Password with the typed credentials.
''' </summary>
Public Class Login
    Public Manifest As Manifest
    Public Address As Address
    Public AccessableProjects() As Project
    Public MyProjects() As Project
    Public MyJobs() As Job
    Public MyTasks() As Task
    Public MyResourceAssignments() As ResourceAssignment

    ''' <summary>
    ''' Gibt den Dateinamen des aktuellen User zurück
    ''' </summary>
    ''' <returns>Filename als String</returns>
    ''' <remarks></remarks>
    Public Function GetFileName() As String
        ' For Loginname "user1" and IdAddress 42 this yields "user1,IdAddress=42".
        ' GetCurrentUserIdAddress parses the number back out of a file name in this form. Throws
        ' if Address is Nothing.
        Return Me.Address.Loginname & ",IdAddress=" & Me.Address.IdAddress.ToString
    End Function
End Class
End Namespace
Namespace Logins
Public Class Address
    Public IdAddress As Integer
    Public Password As String
    Public Loginname As String
    Public Displayname As String

End Class
End Namespace
End Namespace

Namespace WebXml
Namespace Logins
Public Class Project
    Public IdProject As Integer
    Public Number As String
    Public CustomNumber As String
    Public Caption As String
    Public StartDate As DateTime
    Public EndDate As DateTime
    Public IdProjectState As Integer
    Public State As String
    Public LastUpdateDate As DateTime

End Class
End Namespace
End Namespace

Namespace WebXml
Namespace Logins
Public Class Job
    Public IdJob As Integer
    Public Number As String
    Public ProjectNumber As String
    Public CustomNumber As String
    Public Caption As String
    Public StartDate As DateTime
    Public EndDate As DateTime
    Public IdJobState As Integer
    Public State As String
    Public LastUpdateDate As DateTime

End Class
End Namespace
End Namespace

Namespace WebXml
Namespace Logins
Public Class Task
    Public IdTask As Integer
    Public Caption As String
    Public ToDoDate As DateTime
    Public CompleteDate As DateTime
    Public Finalized As Boolean
    Public LastUpdateDate As DateTime

End Class
End Namespace
End Namespace

Namespace WebXml
Namespace Logins
Public Class ResourceAssignment
    Public ProjectNumber As String
    Public IdResourceAssignment As Integer
    Public IdJob As Integer
    Public Job As String
    Public Venue As String
    Public StartDate As DateTime
    Public EndDate As DateTime
    Public ResourceFunction As String
    Public LastUpdateDate As DateTime
End Class
End Namespace
End Namespace
