' Stand-in for the Windows Task Scheduler 1.0 service (the CTaskScheduler COM class, mstask), which
' Mono on Linux lacks. Reached through stubs/ComShim: Type.GetTypeFromCLSID + Activator.CreateInstance
' of its CLSID make this class. It keeps each task as "<name>.job" (XML) in the folder named by the
' environment variable TASKSCHEDULER_FOLDER (else "Tasks" under the local application data).
' It serves the interfaces of NativeInterfaces.vb; interface results go out through
' ComShim.ClassFactory.Wrap, as a COM server's would.
Imports System.IO

<ComVisible(True), Guid("148BD52A-A2AB-11CE-B11F-00AA00530503"), ClassInterface(ClassInterfaceType.None)>
Public Class SchedulingAgent
    Implements ISchedulingAgentServer

    Private m_TargetComputer As String = "\\" & Environment.MachineName

    Friend Shared ReadOnly Property Folder As String
        Get
            Dim f As String = Environment.GetEnvironmentVariable("TASKSCHEDULER_FOLDER")
            If String.IsNullOrEmpty(f) Then f = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Tasks")
            Directory.CreateDirectory(f)
            Return f
        End Get
    End Property

    Friend Shared Function JobPath(ByVal name As String) As String
        If name.EndsWith(".job", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(0, name.Length - 4)
        Return Path.Combine(Folder, name & ".job")
    End Function

    Private Sub SetTargetComputer(ByVal pwszComputer As String) Implements ISchedulingAgentServer.SetTargetComputer
        Dim name As String = If(pwszComputer, "").TrimStart("\"c)
        ' Any name other than this machine's is rejected with the network-path error, where the
        ' real Task Scheduler can target a remote computer.
        If name <> "" AndAlso Not name.Equals(Environment.MachineName, StringComparison.OrdinalIgnoreCase) Then
            Throw New COMException("The network path was not found.", &H80070035)
        End If
        m_TargetComputer = "\\" & Environment.MachineName
    End Sub

    Private Function GetTargetComputer() As IntPtr Implements ISchedulingAgentServer.GetTargetComputer
        Return Marshal.StringToCoTaskMemUni(m_TargetComputer)
    End Function

    Private Function [Enum]() As IEnumWorkItems Implements ISchedulingAgentServer.Enum
        Dim names = Directory.GetFiles(Folder, "*.job").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n).ToArray()
        Return CType(ComShim.ClassFactory.Wrap(New WorkItemEnumerator(names, 0), GetType(IEnumWorkItems)), IEnumWorkItems)
    End Function

    Private Function Activate(ByVal pwszName As String, ByRef riid As Guid) As ITaskServer Implements ISchedulingAgentServer.Activate
        If Not File.Exists(JobPath(pwszName)) Then Throw New COMException("The system cannot find the file specified.", &H80070002)
        Return CType(ComShim.ClassFactory.Wrap(WorkItem.Load(JobPath(pwszName)), GetType(ITaskServer)), ITaskServer)
    End Function

    Private Sub Delete(ByVal pwszName As String) Implements ISchedulingAgentServer.Delete
        If Not File.Exists(JobPath(pwszName)) Then Throw New COMException("The system cannot find the file specified.", &H80070002)
        File.Delete(JobPath(pwszName))
    End Sub

    Private Function NewWorkItem(ByVal pwszTaskName As String, ByRef rclsid As Guid, ByRef riid As Guid) As ITaskServer Implements ISchedulingAgentServer.NewWorkItem
        ' rclsid and riid are not checked here; the real service creates only CTask work items and
        ' fails for other class or interface ids.
        If File.Exists(JobPath(pwszTaskName)) Then Throw New COMException("The file exists.", &H80070050)
        Return CType(ComShim.ClassFactory.Wrap(New WorkItem(JobPath(pwszTaskName), New JobFile()), GetType(ITaskServer)), ITaskServer)
    End Function

    Private Sub AddWorkItem(ByVal pwszTaskName As String, ByVal pWorkItem As ITaskServer) Implements ISchedulingAgentServer.AddWorkItem
        CType(pWorkItem, IPersistFileServer).Save(JobPath(pwszTaskName), True)
    End Sub

    ''' <summary>
    ''' riid is ignored, and an existing job passes as any type. The real IsOfType answers S_FALSE
    ''' for an object that is not of the asked type, which this Sub cannot return.
    ''' </summary>
    Private Sub IsOfType(ByVal pwszName As String, ByRef riid As Guid) Implements ISchedulingAgentServer.IsOfType
        If Not File.Exists(JobPath(pwszName)) Then Throw New COMException("The system cannot find the file specified.", &H80070002)
    End Sub

End Class

''' <summary>
''' Hands out the task names one at a time, each as a CoTaskMem array of one CoTaskMem string, which the
''' caller frees.
''' </summary>
<ComVisible(True), ClassInterface(ClassInterfaceType.None)>
Public Class WorkItemEnumerator
    Implements IEnumWorkItems

    Private ReadOnly m_Names() As String
    Private m_Position As Integer

    Friend Sub New(ByVal names() As String, ByVal position As Integer)
        m_Names = names
        m_Position = position
    End Sub

    Private Function [Next](ByVal celt As Integer, ByRef rgpwszNames As IntPtr, Optional ByRef Fetched As Integer = 0) As Integer Implements IEnumWorkItems.Next
        Dim count As Integer = Math.Min(celt, m_Names.Length - m_Position)
        Fetched = count
        rgpwszNames = IntPtr.Zero
        If count <= 0 Then Return 1 ' S_FALSE
        rgpwszNames = Marshal.AllocCoTaskMem(IntPtr.Size * count)
        For i As Integer = 0 To count - 1
            Marshal.WriteIntPtr(rgpwszNames, i * IntPtr.Size, Marshal.StringToCoTaskMemUni(m_Names(m_Position + i)))
        Next
        m_Position += count
        Return If(count = celt, 0, 1)
    End Function

    Private Sub Skip(ByVal celt As Integer) Implements IEnumWorkItems.Skip
        ' The position may run past the end without any signal; the real IEnumWorkItems::Skip
        ' reports S_FALSE when fewer items remain than asked.
        m_Position += celt
    End Sub

    Private Sub Reset() Implements IEnumWorkItems.Reset
        m_Position = 0
    End Sub

    Private Function Clone() As IEnumWorkItems Implements IEnumWorkItems.Clone
        Return CType(ComShim.ClassFactory.Wrap(New WorkItemEnumerator(m_Names, m_Position), GetType(IEnumWorkItems)), IEnumWorkItems)
    End Function
End Class
