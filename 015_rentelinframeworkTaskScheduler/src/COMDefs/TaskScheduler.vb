Imports System.Runtime.InteropServices

Namespace COMDefs
	''' <summary>
	''' The Task Scheduler 1.0 interfaces (mstask). Members stay in the native vtable order.
	''' </summary>
	<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("148BD527-A2AB-11CE-B11F-00AA00530503")> _
	Interface ISchedulingAgent
		''' <summary>
		''' Declared as IUnknown-based, so the slots follow right after QueryInterface, AddRef and
		''' Release. Adding, removing or reordering a member shifts every later slot and calls the
		''' wrong native method. Failing HRESULTs arrive as COMException.
		''' </summary>
		Sub SetTargetComputer(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszComputer As String)
		Function GetTargetComputer() As <MarshalAs(UnmanagedType.LPWStr)> String
		''' <summary>
		''' Brackets are needed because Enum is a Visual Basic keyword.
		''' </summary>
		Function [Enum]() As IEnumWorkItems
		''' <summary>
		''' The result is typed as ITask, so riid has to be the ITask interface id for the returned
		''' pointer to match this declaration.
		''' </summary>
		Function Activate(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszName As String, ByRef riid As Guid) As ITask
		Sub Delete(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszName As String)
		Function NewWorkItem(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszTaskName As String, ByRef rclsid As Guid, ByRef riid As Guid) As ITask
		Sub AddWorkItem(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszTaskName As String, ByVal pWorkItem As ITask)
		Sub IsOfType(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszName As String, ByRef riid As Guid)
	End Interface

	''' <summary>
	''' ITask with the members it inherits from IScheduledWorkItem first. The idle wait is read and
	''' written as the idle minutes alone.
	''' </summary>
	<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("148BD524-A2AB-11CE-B11F-00AA00530503")> _
	Interface ITask
		''' <summary>
		''' The new trigger's index comes back through piNewTrigger. GetTrigger and DeleteTrigger
		''' take that same index.
		''' </summary>
		Function CreateTrigger(ByRef piNewTrigger As Short) As ITaskTrigger
		Sub DeleteTrigger(ByVal iTrigger As Short)
		Function GetTriggerCount() As Short
		Function GetTrigger(ByVal iTrigger As Short) As ITaskTrigger
		Function GetTriggerString(ByVal iTrigger As Short) As <MarshalAs(UnmanagedType.LPWStr)> String
		''' <summary>
		''' rgstTaskTimes comes back as a raw pointer to pCount native SYSTEMTIME entries, which the
		''' caller reads with Marshal.
		''' </summary>
		Sub GetRunTimes(ByRef pstBegin As SYSTEMTIME, ByRef pstEnd As SYSTEMTIME, ByRef pCount As Short, ByRef rgstTaskTimes As IntPtr)
		Function GetNextRunTime() As SYSTEMTIME
		''' <summary>
		''' Declared with an optional deadline that defaults to 0, so callers can pass the idle
		''' minutes alone.
		''' </summary>
		Sub SetIdleWait(ByVal wIdleMinutes As Short, Optional ByVal wDeadlineMinutes As Short = 0)
		Function GetIdleWait() As Short
		Sub Run()
		Sub Terminate()
		''' <summary>
		''' hParent is the window handle the edit dialog is owned by.
		''' </summary>
		Sub EditWorkItem(ByVal hParent As IntPtr, ByVal dwReserved As Integer)
		Function GetMostRecentRunTime() As SYSTEMTIME
		Function GetStatus() As Integer
		Function GetExitCode() As Integer
		Sub SetComment(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszComment As String)
		Function GetComment() As <MarshalAs(UnmanagedType.LPWStr)> String
		Sub SetCreator(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszCreator As String)
		Function GetCreator() As <MarshalAs(UnmanagedType.LPWStr)> String
		''' <summary>
		''' The item data is passed as a byte count plus a pointer to unmanaged bytes. The caller
		''' owns that memory while the call runs.
		''' </summary>
		Sub SetWorkItemData(ByVal cbData As Short, ByVal rgbData As IntPtr)
		Sub GetWorkItemData(ByRef pcbData As Short, ByRef prgbData As IntPtr)
		Sub SetErrorRetryCount(ByVal wRetryCount As Short)
		Function GetErrorRetryCount() As Short
		Sub SetErrorRetryInterval(ByVal wRetryInterval As Short)
		Function GetErrorRetryInterval() As Short
		Sub SetFlags(ByVal dwFlags As Integer)
		Function GetFlags() As Integer
		Sub SetAccountInformation(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszAccountName As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal pwszPassword As String)
		Function GetAccountInformation() As <MarshalAs(UnmanagedType.LPWStr)> String
		Sub SetApplicationName(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszApplicationName As String)
		Function GetApplicationName() As <MarshalAs(UnmanagedType.LPWStr)> String
		Sub SetParameters(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszParameters As String)
		Function GetParameters() As <MarshalAs(UnmanagedType.LPWStr)> String
		Sub SetWorkingDirectory(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszWorkingDirectory As String)
		Function GetWorkingDirectory() As <MarshalAs(UnmanagedType.LPWStr)> String
		Sub SetPriority(ByVal dwPriority As Integer)
		Function GetPriority() As Integer
		Sub SetTaskFlags(ByVal dwFlags As Integer)
		Function GetTaskFlags() As Integer
		''' <summary>
		''' The maximum run time is given in milliseconds, not minutes like the idle and retry
		''' values.
		''' </summary>
		Sub SetMaxRunTime(ByVal dwMaxRunTimeMS As Integer)
		Function GetMaxRunTime() As Integer
	End Interface

	''' <summary>
	''' ITaskTrigger reads and writes one trigger as a whole TASK_TRIGGER structure, passed by
	''' reference so the native side gets its address.
	''' </summary>
	<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("148BD52B-A2AB-11CE-B11F-00AA00530503")> _
	Interface ITaskTrigger
		Sub SetTrigger(ByRef pTrigger As TASK_TRIGGER)
		Sub GetTrigger(ByRef pTrigger As TASK_TRIGGER)
		Function GetTriggerString() As <MarshalAs(UnmanagedType.LPWStr)> String
	End Interface

	''' <summary>
	''' The eight 16-bit fields in declaration order form the native layout, so the order must not
	''' change.
	''' </summary>
	Structure SYSTEMTIME
		Public wYear As Short
		Public wMonth As Short
		Public wDayOfWeek As Short
		Public wDay As Short
		Public wHour As Short
		Public wMinute As Short
		Public wSecond As Short
		Public wMilliseconds As Short
	End Structure

	Enum TASKPAGE
		TASK = 0
		SCHEDULE = 1
		SETTINGS = 2
	End Enum

	''' <summary>
	''' The default sequential layout maps Short to native WORD and Integer to DWORD. cbTriggerSize
	''' holds the structure's byte size, so a caller fills it, for example with Marshal.SizeOf,
	''' before SetTrigger.
	''' </summary>
	Structure TASK_TRIGGER
		Public cbTriggerSize As Short
		Public Reserved1 As Short
		Public wBeginYear As Short
		Public wBeginMonth As Short
		Public wBeginDay As Short
		Public wEndYear As Short
		Public wEndMonth As Short
		Public wEndDay As Short
		Public wStartHour As Short
		Public wStartMinute As Short
		Public MinutesDuration As Integer
		Public MinutesInterval As Integer
		Public rgFlags As Integer
		Public TriggerType As Integer
		''' <summary>
		''' The union sits where the native trigger-type data lies, between TriggerType and
		''' Reserved2, so its size decides the offsets of the last two fields.
		''' </summary>
		Public Type As TRIGGER_TYPE_UNION
		Public Reserved2 As Short
		Public wRandomMinutesInterval As Short
	End Structure

	''' <summary>
	''' The schedule of one trigger type; all four share the same bytes.
	''' </summary>
	<StructLayout(LayoutKind.Explicit)> _
	Structure TRIGGER_TYPE_UNION
		''' <summary>
		''' Writing one view overwrites the others. Only the view that matches TriggerType holds
		''' meaningful values.
		''' </summary>
		<FieldOffset(0)> Public Daily As DAILY
		<FieldOffset(0)> Public Weekly As WEEKLY
		<FieldOffset(0)> Public MonthlyDate As MONTHLYDATE
		<FieldOffset(0)> Public MonthlyDOW As MONTHLYDOW
	End Structure

	Structure WEEKLY
		Public WeeksInterval As Short
		''' <summary>
		''' This is a bit mask with one bit per weekday.
		''' </summary>
		Public rgfDaysOfTheWeek As Short
	End Structure

	Structure MONTHLYDATE
		''' <summary>
		''' This is a 32-bit mask with one bit per day of the month, and rgfMonths has one bit per
		''' month.
		''' </summary>
		Public rgfDays As Integer
		Public rgfMonths As Short
	End Structure

	Structure MONTHLYDOW
		''' <summary>
		''' This selects which week of the month, together with the weekday and month bit masks.
		''' </summary>
		Public wWhichWeek As Short
		Public rgfDaysOfTheWeek As Short
		Public rgfMonths As Short
	End Structure
End Namespace
