Namespace WebXml.Projects.Jobs
''' <summary>
''' Models a job inside a project file as XmlSerializer reads it. It holds header fields, optional
''' RTF custom fields, and resource function allocations that each nest individual resource
''' allocations. It also holds an item list nested Group, Category, Subcategory, Item, plus tasks
''' and appointments. Most collections come with a parallel ACL array. Three update stamps record
''' changes to header, resources and items separately.
''' </summary>
Public Class Job
    Public ACLs() As ACL
    Public IdJob As Integer
    Public Number As String
    Public CustomNumber As String
    Public Caption As String
    Public StartDate As DateTime
    Public EndDate As DateTime
    Public State As String
    Public IdJobState As Integer
    Public Venue As String
    Public Manager As String
    Public ACLsRTF() As ACL
    Public RTF As RTF
    Public ACLsRessourceFunctionAllocations() As ACL
    ''' <summary>
    ''' No Job array matches this ACL list; the allocations themselves sit inside each
    ''' ResourceFunctionAllocation.
    ''' </summary>
    Public ACLsRessourceAllocations() As ACL
    Public ResourceFunctionAllocations() As ResourceFunctionAllocation
    Public ACLsGroups() As ACL
    Public Groups() As Group
    Public ACLsTasks() As ACL
    Public Tasks() As Task
    Public ACLsJobAppointments() As ACL
    Public JobAppointments() As JobAppointment
    Public LastUpdateDateHeader As DateTime
    Public LastUpdateDateResources As DateTime
    Public LastUpdateDateItems As DateTime

End Class

Public Class ResourceFunctionAllocation
    Public IdResourceFunctionAllocation As Integer
    Public Quantity As Integer
    Public StartDate As DateTime
    Public EndDate As DateTime
    Public ResourceFunction As String
    Public ResourceAllocations() As ResourceAllocation
    Public LastUpdateDate As DateTime

End Class

Public Class ResourceAllocation
    Public IdResourceAllocation As Integer
    Public IdAddress As Integer
    Public IdVehicle As Integer
    Public Quantity As Integer
    Public Caption As String
    Public IdResourceAllocationState As Integer
    Public State As String
    Public Displayname As String
    Public LastUpdateDate As DateTime

End Class

Public Class Group
    ''' <summary>
    ''' The lower-case field name makes XmlSerializer expect a lower-case caption element here,
    ''' unlike the other classes.
    ''' </summary>
    Public caption As String
    Public Categories() As Category

End Class

Public Class Category
    Public Caption As String
    Public Subcategories() As Subcategory

End Class

Public Class Subcategory
    Public Caption As String
    Public Items() As Item

End Class

Public Class Item
    Public Caption As String
    Public Quantity As Integer

End Class

Public Class Task
    Public IdTask As Integer
    Public TaskType As String
    Public Caption As String
    Public ToDoDate As DateTime
    Public CompleteDate As DateTime
    Public Finalized As Boolean
    ''' <summary>
    ''' The assignee is given both as an address id and as text.
    ''' </summary>
    Public IdAddress As Integer
    Public AssignedUser As String
    Public LastUpdateDate As DateTime

End Class

Public Class JobAppointment
    Public IdJobAppointment As Integer
    Public Caption As String
    Public StartDate As DateTime
    Public EndDate As DateTime
    Public JobAppointmentType As String
    Public LastUpdateDate As DateTime

End Class
End Namespace
