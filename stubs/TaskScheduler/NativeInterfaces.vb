' The Task Scheduler interfaces as the stand-in serves them: the IIDs and vtable order of the program's
' COMDefs, but each string result is a CoTaskMem pointer that the stand-in allocates and the caller frees
' (Mono's COM callable wrapper does not allocate LPWSTR results that way).

<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("148BD527-A2AB-11CE-B11F-00AA00530503")>
Friend Interface ISchedulingAgentServer
    Sub SetTargetComputer(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszComputer As String)
    Function GetTargetComputer() As IntPtr
    Function [Enum]() As IEnumWorkItems
    Function Activate(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszName As String, ByRef riid As Guid) As ITaskServer
    Sub Delete(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszName As String)
    Function NewWorkItem(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszTaskName As String, ByRef rclsid As Guid, ByRef riid As Guid) As ITaskServer
    Sub AddWorkItem(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszTaskName As String, ByVal pWorkItem As ITaskServer)
    Sub IsOfType(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszName As String, ByRef riid As Guid)
End Interface

<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("148BD524-A2AB-11CE-B11F-00AA00530503")>
Friend Interface ITaskServer
    Function CreateTrigger(ByRef piNewTrigger As Short) As ITaskTriggerServer
    Sub DeleteTrigger(ByVal iTrigger As Short)
    Function GetTriggerCount() As Short
    Function GetTrigger(ByVal iTrigger As Short) As ITaskTriggerServer
    Function GetTriggerString(ByVal iTrigger As Short) As IntPtr
    Sub GetRunTimes(ByRef pstBegin As SYSTEMTIME, ByRef pstEnd As SYSTEMTIME, ByRef pCount As Short, ByRef rgstTaskTimes As IntPtr)
    Function GetNextRunTime() As SYSTEMTIME
    Sub SetIdleWait(ByVal wIdleMinutes As Short, ByVal wDeadlineMinutes As Short)
    ''' <summary>
    ''' This returns a single WORD. The real IScheduledWorkItem::GetIdleWait gives two, the idle
    ''' minutes and the deadline minutes, so only one of them is filled in here.
    ''' </summary>
    Function GetIdleWait() As Short
    Sub Run()
    Sub Terminate()
    Sub EditWorkItem(ByVal hParent As IntPtr, ByVal dwReserved As Integer)
    Function GetMostRecentRunTime() As SYSTEMTIME
    Function GetStatus() As Integer
    Function GetExitCode() As Integer
    Sub SetComment(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszComment As String)
    Function GetComment() As IntPtr
    Sub SetCreator(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszCreator As String)
    Function GetCreator() As IntPtr
    Sub SetWorkItemData(ByVal cbData As Short, ByVal rgbData As IntPtr)
    Sub GetWorkItemData(ByRef pcbData As Short, ByRef prgbData As IntPtr)
    Sub SetErrorRetryCount(ByVal wRetryCount As Short)
    Function GetErrorRetryCount() As Short
    Sub SetErrorRetryInterval(ByVal wRetryInterval As Short)
    Function GetErrorRetryInterval() As Short
    Sub SetFlags(ByVal dwFlags As Integer)
    Function GetFlags() As Integer
    Sub SetAccountInformation(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszAccountName As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal pwszPassword As String)
    Function GetAccountInformation() As IntPtr
    Sub SetApplicationName(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszApplicationName As String)
    Function GetApplicationName() As IntPtr
    Sub SetParameters(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszParameters As String)
    Function GetParameters() As IntPtr
    Sub SetWorkingDirectory(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszWorkingDirectory As String)
    Function GetWorkingDirectory() As IntPtr
    Sub SetPriority(ByVal dwPriority As Integer)
    Function GetPriority() As Integer
    Sub SetTaskFlags(ByVal dwFlags As Integer)
    Function GetTaskFlags() As Integer
    Sub SetMaxRunTime(ByVal dwMaxRunTimeMS As Integer)
    Function GetMaxRunTime() As Integer
End Interface

<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("148BD52B-A2AB-11CE-B11F-00AA00530503")>
Friend Interface ITaskTriggerServer
    Sub SetTrigger(ByRef pTrigger As TASK_TRIGGER)
    Sub GetTrigger(ByRef pTrigger As TASK_TRIGGER)
    Function GetTriggerString() As IntPtr
End Interface

<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("0000010b-0000-0000-C000-000000000046")>
Friend Interface IPersistFileServer
    Sub GetClassID(ByRef pClassID As Guid)
    <PreserveSig> Function IsDirty() As Integer
    Sub Load(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszFileName As String, ByVal dwMode As Integer)
    Sub Save(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszFileName As String, <MarshalAs(UnmanagedType.Bool)> ByVal fRemember As Boolean)
    Sub SaveCompleted(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszFileName As String)
    Sub GetCurFile(ByRef ppszFileName As IntPtr)
End Interface
