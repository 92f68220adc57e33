' Stand-in for a Task Scheduler 1.0 work item (the CTask COM class): one task, kept in memory and
' written to its .job file by IPersistFile.Save. Run starts the program with its parameters.
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' What a .job file holds. Triggers are the native TASK_TRIGGER bytes.
''' </summary>
Public Class JobFile
    Public ApplicationName As String = ""
    Public Parameters As String = ""
    Public WorkingDirectory As String = ""
    Public Comment As String = ""
    Public Creator As String = ""
    Public AccountName As String = ""
    Public Flags As Integer
    Public Priority As Integer = &H20 ' NORMAL_PRIORITY_CLASS
    Public MaxRunTime As Integer = 259200000 ' 72 hours
    Public IdleWait As Short = 10
    Public ErrorRetryCount As Short
    Public ErrorRetryInterval As Short
    Public LastRun As DateTime
    Public ExitCode As Integer
    Public ProcessId As Integer
    Public Triggers As New List(Of Byte())
End Class

<ComVisible(True), Guid("148BD520-A2AB-11CE-B11F-00AA00530503"), ClassInterface(ClassInterfaceType.None)>
Public Class WorkItem
    Implements ITaskServer, IPersistFileServer

    Private Shared ReadOnly Serializer As New XmlSerializer(GetType(JobFile))
    Private m_Path As String
    Friend m_Job As JobFile

    Public Sub New()
        Me.New(Nothing, New JobFile())
    End Sub

    Friend Sub New(ByVal path As String, ByVal job As JobFile)
        m_Path = path
        m_Job = job
    End Sub

    Friend Shared Function Load(ByVal path As String) As WorkItem
        Using s As New FileStream(path, FileMode.Open, FileAccess.Read)
            Return New WorkItem(path, CType(Serializer.Deserialize(s), JobFile))
        End Using
    End Function

    Friend Shared Function ToBytes(ByVal t As TASK_TRIGGER) As Byte()
        Dim size As Integer = Marshal.SizeOf(GetType(TASK_TRIGGER))
        Dim p As IntPtr = Marshal.AllocHGlobal(size)
        Try
            t.cbTriggerSize = CShort(size)
            Marshal.StructureToPtr(t, p, False)
            Dim bytes(size - 1) As Byte
            Marshal.Copy(p, bytes, 0, size)
            Return bytes
        Finally
            Marshal.FreeHGlobal(p)
        End Try
    End Function

    Friend Shared Function FromBytes(ByVal bytes() As Byte) As TASK_TRIGGER
        Dim p As IntPtr = Marshal.AllocHGlobal(bytes.Length)
        Try
            Marshal.Copy(bytes, 0, p, bytes.Length)
            Return CType(Marshal.PtrToStructure(p, GetType(TASK_TRIGGER)), TASK_TRIGGER)
        Finally
            Marshal.FreeHGlobal(p)
        End Try
    End Function

#Region "Triggers"
    Private Function CreateTrigger(ByRef piNewTrigger As Short) As ITaskTriggerServer Implements ITaskServer.CreateTrigger
        Dim t As New TASK_TRIGGER
        t.wBeginYear = CShort(Today.Year) : t.wBeginMonth = CShort(Today.Month) : t.wBeginDay = CShort(Today.Day)
        t.TriggerType = 0 ' TASK_TIME_TRIGGER_ONCE
        m_Job.Triggers.Add(ToBytes(t))
        piNewTrigger = CShort(m_Job.Triggers.Count - 1)
        Return CType(ComShim.ClassFactory.Wrap(New TaskTrigger(Me, piNewTrigger), GetType(ITaskTriggerServer)), ITaskTriggerServer)
    End Function

    Private Sub DeleteTrigger(ByVal iTrigger As Short) Implements ITaskServer.DeleteTrigger
        If iTrigger < 0 OrElse iTrigger >= m_Job.Triggers.Count Then Throw New COMException("Trigger not found.", &H80041309)
        m_Job.Triggers.RemoveAt(iTrigger)
    End Sub

    Private Function GetTriggerCount() As Short Implements ITaskServer.GetTriggerCount
        Return CShort(m_Job.Triggers.Count)
    End Function

    Private Function GetTrigger(ByVal iTrigger As Short) As ITaskTriggerServer Implements ITaskServer.GetTrigger
        If iTrigger < 0 OrElse iTrigger >= m_Job.Triggers.Count Then Throw New COMException("Trigger not found.", &H80041309)
        Return CType(ComShim.ClassFactory.Wrap(New TaskTrigger(Me, iTrigger), GetType(ITaskTriggerServer)), ITaskTriggerServer)
    End Function

    Private Function GetTriggerString(ByVal iTrigger As Short) As IntPtr Implements ITaskServer.GetTriggerString
        If iTrigger < 0 OrElse iTrigger >= m_Job.Triggers.Count Then Throw New COMException("Trigger not found.", &H80041309)
        Return Marshal.StringToCoTaskMemUni(New TaskTrigger(Me, iTrigger).Describe())
    End Function

    Private Sub GetRunTimes(ByRef pstBegin As SYSTEMTIME, ByRef pstEnd As SYSTEMTIME, ByRef pCount As Short, ByRef rgstTaskTimes As IntPtr) Implements ITaskServer.GetRunTimes
        ' Every call throws here, whereas the Task Scheduler 1.0 work item returns the run times
        ' that fall between the two bounds.
        Throw New NotSupportedException("GetRunTimes")
    End Sub

    Private Function GetNextRunTime() As SYSTEMTIME Implements ITaskServer.GetNextRunTime
        Dim nextRun As DateTime = DateTime.MaxValue
        If (m_Job.Flags And 4) = 0 Then ' not TASK_FLAG_DISABLED
            For Each bytes In m_Job.Triggers
                Dim candidate As DateTime = TaskTrigger.NextRun(FromBytes(bytes), DateTime.Now)
                If candidate < nextRun Then nextRun = candidate
            Next
        End If
        Return If(nextRun = DateTime.MaxValue, New SYSTEMTIME(), ToSystemTime(nextRun))
    End Function
#End Region

    Friend Shared Function ToSystemTime(ByVal d As DateTime) As SYSTEMTIME
        Return New SYSTEMTIME With {.wYear = CShort(d.Year), .wMonth = CShort(d.Month), .wDayOfWeek = CShort(d.DayOfWeek), .wDay = CShort(d.Day), .wHour = CShort(d.Hour), .wMinute = CShort(d.Minute), .wSecond = CShort(d.Second)}
    End Function

#Region "Running"
    Private Sub Run() Implements ITaskServer.Run
        If m_Job.ApplicationName = "" Then Throw New COMException("The task is not ready to run.", &H8004130A)
        ' The program starts at once, inside this process, with its default account and priority.
        ' Priority, MaxRunTime and AccountName are stored but never applied. The scheduler service
        ' instead runs the task under its account, at the set priority class, and ends it once the
        ' maximum run time has passed.
        Dim info As New ProcessStartInfo(m_Job.ApplicationName, m_Job.Parameters) With {.UseShellExecute = False}
        If m_Job.WorkingDirectory <> "" Then info.WorkingDirectory = m_Job.WorkingDirectory
        SyncLock Serializer
            Dim p As Process = Process.Start(info)
            m_Job.LastRun = DateTime.Now
            m_Job.ProcessId = p.Id
            Dim path As String = m_Path
            p.EnableRaisingEvents = True
            AddHandler p.Exited, Sub() RecordExit(path, p.ExitCode)
            Persist()
        End SyncLock
    End Sub

    Private Shared Sub RecordExit(ByVal path As String, ByVal exitCode As Integer)
        SyncLock Serializer
            If path Is Nothing OrElse Not File.Exists(path) Then Return
            Dim item As WorkItem = Load(path)
            item.m_Job.ExitCode = exitCode
            item.m_Job.ProcessId = 0
            item.Persist()
        End SyncLock
    End Sub

    Private Function RunningProcess() As Process
        If m_Job.ProcessId = 0 Then Return Nothing
        Try
            Dim p As Process = Process.GetProcessById(m_Job.ProcessId)
            Return If(p.HasExited, Nothing, p)
        Catch ex As ArgumentException
            Return Nothing
        End Try
    End Function

    Private Sub Terminate() Implements ITaskServer.Terminate
        Dim p As Process = RunningProcess()
        If p Is Nothing Then Throw New COMException("There is no running instance of the task.", &H8004130B)
        p.Kill()
        p.WaitForExit()
    End Sub

    Private Function GetStatus() As Integer Implements ITaskServer.GetStatus
        If RunningProcess() IsNot Nothing Then Return &H41301 ' SCHED_S_TASK_RUNNING
        If (m_Job.Flags And 4) <> 0 Then Return &H41302 ' SCHED_S_TASK_DISABLED
        If m_Job.Triggers.Count = 0 Then Return &H41307 ' SCHED_S_TASK_NO_VALID_TRIGGERS
        If m_Job.LastRun = DateTime.MinValue Then Return &H41303 ' SCHED_S_TASK_HAS_NOT_RUN
        Return &H41300 ' SCHED_S_TASK_READY
    End Function

    Private Function GetExitCode() As Integer Implements ITaskServer.GetExitCode
        Return m_Job.ExitCode
    End Function

    Private Function GetMostRecentRunTime() As SYSTEMTIME Implements ITaskServer.GetMostRecentRunTime
        Return If(m_Job.LastRun = DateTime.MinValue, New SYSTEMTIME(), ToSystemTime(m_Job.LastRun))
    End Function

    Private Sub EditWorkItem(ByVal hParent As IntPtr, ByVal dwReserved As Integer) Implements ITaskServer.EditWorkItem
        Throw New NotSupportedException("The task's property pages are part of the Windows shell.")
    End Sub
#End Region

#Region "Settings"
    Private Sub SetIdleWait(ByVal wIdleMinutes As Short, ByVal wDeadlineMinutes As Short) Implements ITaskServer.SetIdleWait
        ' The deadline argument is dropped here, whereas the real work item keeps both the idle
        ' and the deadline minutes and gives both back from GetIdleWait.
        m_Job.IdleWait = wIdleMinutes
    End Sub
    Private Function GetIdleWait() As Short Implements ITaskServer.GetIdleWait
        Return m_Job.IdleWait
    End Function
    Private Sub SetComment(ByVal pwszComment As String) Implements ITaskServer.SetComment
        m_Job.Comment = pwszComment
    End Sub
    Private Function GetComment() As IntPtr Implements ITaskServer.GetComment
        Return Marshal.StringToCoTaskMemUni(m_Job.Comment)
    End Function
    Private Sub SetCreator(ByVal pwszCreator As String) Implements ITaskServer.SetCreator
        m_Job.Creator = pwszCreator
    End Sub
    Private Function GetCreator() As IntPtr Implements ITaskServer.GetCreator
        Return Marshal.StringToCoTaskMemUni(m_Job.Creator)
    End Function
    Private Sub SetWorkItemData(ByVal cbData As Short, ByVal rgbData As IntPtr) Implements ITaskServer.SetWorkItemData
        ' Application data is refused here, and GetWorkItemData always reports none, whereas the
        ' real work item stores these bytes and returns them.
        Throw New NotSupportedException("SetWorkItemData")
    End Sub
    Private Sub GetWorkItemData(ByRef pcbData As Short, ByRef prgbData As IntPtr) Implements ITaskServer.GetWorkItemData
        pcbData = 0 : prgbData = IntPtr.Zero
    End Sub
    Private Sub SetErrorRetryCount(ByVal wRetryCount As Short) Implements ITaskServer.SetErrorRetryCount
        m_Job.ErrorRetryCount = wRetryCount
    End Sub
    Private Function GetErrorRetryCount() As Short Implements ITaskServer.GetErrorRetryCount
        Return m_Job.ErrorRetryCount
    End Function
    Private Sub SetErrorRetryInterval(ByVal wRetryInterval As Short) Implements ITaskServer.SetErrorRetryInterval
        m_Job.ErrorRetryInterval = wRetryInterval
    End Sub
    Private Function GetErrorRetryInterval() As Short Implements ITaskServer.GetErrorRetryInterval
        Return m_Job.ErrorRetryInterval
    End Function
    Private Sub SetFlags(ByVal dwFlags As Integer) Implements ITaskServer.SetFlags
        m_Job.Flags = dwFlags
    End Sub
    Private Function GetFlags() As Integer Implements ITaskServer.GetFlags
        Return m_Job.Flags
    End Function
    Private Sub SetAccountInformation(ByVal pwszAccountName As String, ByVal pwszPassword As String) Implements ITaskServer.SetAccountInformation
        ' The password is ignored here, whereas the real work item keeps it so the service can run
        ' the task under that account.
        m_Job.AccountName = pwszAccountName
    End Sub
    Private Function GetAccountInformation() As IntPtr Implements ITaskServer.GetAccountInformation
        If m_Job.AccountName = "" Then Throw New COMException("Account information is not set.", &H8004130F)
        Return Marshal.StringToCoTaskMemUni(m_Job.AccountName)
    End Function
    Private Sub SetApplicationName(ByVal pwszApplicationName As String) Implements ITaskServer.SetApplicationName
        m_Job.ApplicationName = pwszApplicationName
    End Sub
    Private Function GetApplicationName() As IntPtr Implements ITaskServer.GetApplicationName
        Return Marshal.StringToCoTaskMemUni(m_Job.ApplicationName)
    End Function
    Private Sub SetParameters(ByVal pwszParameters As String) Implements ITaskServer.SetParameters
        m_Job.Parameters = pwszParameters
    End Sub
    Private Function GetParameters() As IntPtr Implements ITaskServer.GetParameters
        Return Marshal.StringToCoTaskMemUni(m_Job.Parameters)
    End Function
    Private Sub SetWorkingDirectory(ByVal pwszWorkingDirectory As String) Implements ITaskServer.SetWorkingDirectory
        m_Job.WorkingDirectory = pwszWorkingDirectory
    End Sub
    Private Function GetWorkingDirectory() As IntPtr Implements ITaskServer.GetWorkingDirectory
        Return Marshal.StringToCoTaskMemUni(m_Job.WorkingDirectory)
    End Function
    Private Sub SetPriority(ByVal dwPriority As Integer) Implements ITaskServer.SetPriority
        m_Job.Priority = dwPriority
    End Sub
    Private Function GetPriority() As Integer Implements ITaskServer.GetPriority
        Return m_Job.Priority
    End Function
    Private Sub SetTaskFlags(ByVal dwFlags As Integer) Implements ITaskServer.SetTaskFlags
    End Sub
    Private Function GetTaskFlags() As Integer Implements ITaskServer.GetTaskFlags
        Return 0
    End Function
    Private Sub SetMaxRunTime(ByVal dwMaxRunTimeMS As Integer) Implements ITaskServer.SetMaxRunTime
        m_Job.MaxRunTime = dwMaxRunTimeMS
    End Sub
    Private Function GetMaxRunTime() As Integer Implements ITaskServer.GetMaxRunTime
        Return m_Job.MaxRunTime
    End Function
#End Region

#Region "IPersistFile"
    ''' <summary>
    ''' Writes a new file and renames it over the old one, so a program ending mid-write leaves the job whole.
    ''' </summary>
    Private Sub Persist()
        Dim temp As String = m_Path & ".tmp"
        Using s As New FileStream(temp, FileMode.Create, FileAccess.Write)
            ' The job is written as XML, whereas a real .job file has a binary layout, so Task
            ' Scheduler itself cannot read the files saved here.
            Serializer.Serialize(s, m_Job)
        End Using
        If File.Exists(m_Path) Then File.Replace(temp, m_Path, Nothing) Else File.Move(temp, m_Path)
    End Sub

    Private Sub GetClassID(ByRef pClassID As Guid) Implements IPersistFileServer.GetClassID
        pClassID = GetType(WorkItem).GUID
    End Sub
    Private Function IsDirty() As Integer Implements IPersistFileServer.IsDirty
        Return 0
    End Function
    Private Sub Load(ByVal pszFileName As String, ByVal dwMode As Integer) Implements IPersistFileServer.Load
        m_Job = Load(pszFileName).m_Job
        m_Path = pszFileName
    End Sub
    Private Sub Save(ByVal pszFileName As String, ByVal fRemember As Boolean) Implements IPersistFileServer.Save
        Dim current As String = m_Path
        If pszFileName IsNot Nothing Then m_Path = pszFileName
        Persist()
        If Not fRemember AndAlso current IsNot Nothing Then m_Path = current
    End Sub
    Private Sub SaveCompleted(ByVal pszFileName As String) Implements IPersistFileServer.SaveCompleted
    End Sub
    Private Sub GetCurFile(ByRef ppszFileName As IntPtr) Implements IPersistFileServer.GetCurFile
        ppszFileName = Marshal.StringToCoTaskMemUni(m_Path)
    End Sub
#End Region

End Class
