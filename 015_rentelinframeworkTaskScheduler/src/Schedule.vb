Imports rentelin.framework.TaskScheduler.COMDefs
Imports System
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.Threading
Imports System.Security.Permissions
Imports System.Windows.Forms

'''--------------------------------------------------------------------------------
''' <summary>
''' Represents a Task Scheduler task.
''' <para>
''' Once instance of this class represents one task file in the scheduled tasks 
''' folder. (C:\Windows\Tasks *.job).  To get the properties of all files in the
''' Tasks folder, see to the TaskCollection class.
''' </para>
''' </summary>
'''--------------------------------------------------------------------------------
Public NotInheritable Class Task : Inherits MarshalByRefObject : Implements IDisposable

	''' <summary>
	''' Owned COM task object. Dispose releases it, and after that every member that uses it
	''' fails.
	''' </summary>
	Private m_ITaskObj As ITask
	Private m_Name As String
	''' <summary>
	''' Raised by Save before the file is written, so each live Trigger can push its buffered
	''' fields into the COM object first.
	''' </summary>
	Friend Delegate Sub SaveChangesEventHandler()
	Friend Event SaveChanges As SaveChangesEventHandler
#Region "Properties"

	''' <summary>
	''' The values equal the status codes that GetStatus returns, so State can cast them without
	''' any mapping.
	''' </summary>
	Public Enum Status As Integer
		Ready = &H41300
		Running = &H41301
		Disabled = &H41302
		HasNotRun = &H41303
		NoMoreRuns = &H41304
		NotScheduled = &H41305
		Terminated = &H41306
		NoValidTriggers = &H41307
		EventTrigger = &H41308
	End Enum

	''' <summary>
	''' These are bit masks that combine with Or, e.g. Hidden Or Disabled = &amp;H204.
	''' </summary>
	<Flags()> _
	Public Enum TaskFlags
		''' <summary>When set, if there is at least one interactive user, this flag will cause Task Manager to run the task immediately in a new 
		''' console window using the credentials of the interactive user at the top of the user list in Task Manager. If this parameter is not set 
		''' and at least one user is logged on, Task Manager attempts to run the task in the existing console window using the credentials of the 
		''' interactive user at the top of the user list in Task Manager.</summary>
		Interactive = 1
		''' <summary>When set, indicates that the Task manager will delete the task when the task completes.</summary>
		DeleteWhenDone = 2
		''' <summary>When set, the scheduled work item is disabled.</summary>
		Disabled = 4
		''' <summary>When set, the system will start the scheduled work item only if it has been idle for a specific amount of time. The length of this 
		''' required time is set through the ITask::SetIdleWait method. If the system has not yet become idle when the scheduled work item is slated to 
		''' start, the Task Manager checks the work item every minute and starts the work item if and when the system becomes idle. Therefore, there may 
		''' be a lag between the work item's start time and its actual launch.</summary>
		StartOnlyIfIdle = &H10
		''' <summary>When set, Task Manager terminates the scheduled work item if the system resumes operation in full-power mode (a user resumes work 
		''' on his computer). Any repetition trigger is terminated for this day, but a repetition trigger is enabled for the next day. Task Manager only 
		''' checks for this flag after the EndTime parameter passes.</summary>
		KillOnIdleEnd = &H20
		''' <summary>When set, the scheduled work item will not start if its host computer is operating on battery power, such as an uninterruptible power 
		''' source (UPS) or a portable, laptop computer.</summary>
		DontStartIfOnBatteries = &H40
		''' <summary>When set, Task Manager terminates the work item if the host computer switches to battery power. This behavior also affects repeating triggers. 
		''' If the work item is scheduled to repeat after the end of the repetition interval, the work item will start when power is resumed. If the work item is 
		''' scheduled to start after the end of the repetition interval, the work item will not start.</summary>
		KillIfGoingOnBatteries = &H80
		''' <summary>When set, the work item will not start unless the system has a connection to the outside world; that is, the work item will not start if a Remote 
		''' Access Service (RAS) connection is active.</summary>
		RunOnlyIfDocked = &H100
		''' <summary>When set, the work item will be visible only if the Show hidden task check box in the Scheduled Task Properties page is checked. If this flag 
		''' is not set, the work item is visible.</summary>
		Hidden = &H200
		''' <summary>When set, the work item to start only if a connection is available. Many times, connections are brought up on demand, but this flag alerts the Task 
		''' Manager that the work item requires an Internet connection to execute. </summary>
		RunIfConnectedToInternet = &H400
		''' <summary>When set and all other conditions for starting the task are met, this flag causes a suspended work item that has exceeded the grace 
		''' period to restart. Task Manager ignores this option if no workstations are suspended.</summary>
		RestartOnIdleResume = &H800
	End Enum

	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Gets or sets the name of the application that the task runs.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property ApplicationName() As String
		Get
			Return m_ITaskObj.GetApplicationName()
		End Get
		Set(ByVal Value As String)
			m_ITaskObj.SetApplicationName(Value)
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Gets or sets the command line parameters (or operating system action) of the task.
	''' <para>Task Scheduler searches for and invokes the application specified by 
	''' ApplicationName, and passes the arguments provided by this parameter on the 
	''' command line. If both the CommandLine property and the ApplicationName property 
	''' are blank, Task Scheduler loads the task and performs the operating system 
	''' actions appropriate for the scheduled time. If the specified application is 
	''' not found and its parent folder is represented in the PATH environment, any 
	''' alternate application found with the same name via the PATH may be invoked.
	'''</para>
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property CommandLine() As String
		Get
			Return m_ITaskObj.GetParameters()
		End Get
		Set(ByVal Value As String)
			m_ITaskObj.SetParameters(Value)
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Gets or sets the string comment for the task.
	''' </summary>
	''' <remarks>This method also allows you to programatically set the creator.
	''' Note that the comment and the creator are stored as strings in the .job file. If 
	''' the strings contain non-Latin characters, they must be entered as Unicode 
	''' characters.
	''' </remarks>
	'''--------------------------------------------------------------------------------
	Public Property Comment() As String
		Get
			Return m_ITaskObj.GetComment
		End Get
		Set(ByVal Value As String)
			m_ITaskObj.SetComment(Value)
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Gets and sets the creator name of the task
	''' <para>Task Scheduler and the Task Scheduler snapin use the creator when displaying 
	''' the task in the UI. The creator can change the task, but normal users cannot.
	''' </para>
	''' </summary>
	''' <remarks>Note that the creator name is stored as strings in the .job file.
	''' If the strings contain non-Latin characters, they must be entered as Unicode 
	''' characters.</remarks> 
	'''--------------------------------------------------------------------------------
	Public Property Creator() As String
		Get
			Return m_ITaskObj.GetCreator
		End Get
		Set(ByVal Value As String)
			m_ITaskObj.SetCreator(Value)
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Gets or sets the number of times to retry a task if it fails to successfully complete.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property ErrorRetryCount() As Short
		Get
			Return m_ITaskObj.GetErrorRetryCount
		End Get
		Set(ByVal Value As Short)
			m_ITaskObj.SetErrorRetryCount(Value)
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Gets or sets the time for the Task Scheduler to wait between retries in case the task fails to run.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property ErrorRetryInterval() As Short
		Get
			Return m_ITaskObj.GetErrorRetryInterval
		End Get
		Set(ByVal Value As Short)
			m_ITaskObj.SetErrorRetryInterval(Value)
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Gets the exit code that the last run of the task returned. 
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public ReadOnly Property ExitCode() As Integer
		Get
			Return m_ITaskObj.GetExitCode()
		End Get
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>Flags</name>
	''' <summary>
	''' Returns the flags that are used to alter the execution of a task.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property Flags() As TaskFlags
		Get
			Return m_ITaskObj.GetFlags
		End Get
		Set(ByVal Value As TaskFlags)
			' This replaces all flags at once. To change one flag, read Flags, apply Or or And
			' Not, and assign the result back.
			m_ITaskObj.SetFlags(Value)
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Gets or sets the amount of time the Task Scheduler will wait before running a 
	''' scheduled, but suspended task.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property IdleWait() As Short
		Get
			Return m_ITaskObj.GetIdleWait
		End Get
		Set(ByVal Value As Short)
			' The wait is given in minutes.
			m_ITaskObj.SetIdleWait(Value)
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Gets or sets the maximum amount of time that is allowed to any one run of the
	''' current task.
	''' When the maximum running time is exceeded, the Task Scheduler immediately 
	''' terminates the task.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property MaxRunTime() As Integer
		Get
			Return m_ITaskObj.GetMaxRunTime()
		End Get
		Set(ByVal Value As Integer)
			' The scheduler measures this in milliseconds.
			m_ITaskObj.SetMaxRunTime(Value)
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Gets or sets the task's priority thread level.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property Priority() As Integer
		Get
			Return m_ITaskObj.GetPriority()
		End Get
		Set(ByVal Value As Integer)
			m_ITaskObj.SetPriority(Value)
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>TaskState</name>
	''' <summary>
	''' returns the current status of the task.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public ReadOnly Property State() As Status
		Get
			Return m_ITaskObj.GetStatus
		End Get
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>WorkingDirectory</name>
	''' <summary>
	''' Gets or sets the working path.
	''' </summary>
	''' <remarks>specifies the directory in which the application specified by the 
	''' ApplicationName property is invoked. If the WorkingDirectory property is 
	''' blank, the Task Scheduler invokes the application in the task's parent directory 
	''' by default.</remarks>
	'''--------------------------------------------------------------------------------
	Public Property WorkingDirectory() As String
		Get
			Return m_ITaskObj.GetWorkingDirectory
		End Get
		Set(ByVal Value As String)
			m_ITaskObj.SetWorkingDirectory(Value)
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>Trigger</name>
	''' <summary>
	''' Gets the collection of triggers that define when the task schedules.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public ReadOnly Property Triggers() As TriggerCollection
		Get
			'We don't maintain a collection of triggers object on the Task class.  Instead when this property is called,
			'we'll retrieve the current trigger count and build the trigger collection on the fly.  This adds a little overhead
			'to this call, but alows us to access the triggers while lowering the overhead on the Task class
			Return New TriggerCollection(Me)
		End Get
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>LastRuntime</name>
	''' <summary>
	''' returns the last runtime of the task
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public ReadOnly Property LastRunTime() As DateTime
		Get
			Dim dblDateTime As Double
			Dim st As SYSTEMTIME

			st = m_ITaskObj.GetMostRecentRunTime

			' The result is an OLE Automation date. The whole part counts days and the
			' fraction is the time of day, so x.25 is 06:00 and x.5 is noon.
			API.SystemTimeToVariantTime(st, dblDateTime)

			Return Date.FromOADate(dblDateTime)

		End Get
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>NextRunTime</name>
	''' <summary>
	''' Returns the next scheduled runtime for this task
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public ReadOnly Property NextRunTime() As DateTime
		Get
			Dim dblDateTime As Double
			Dim st As SYSTEMTIME

			st = m_ITaskObj.GetNextRunTime

			API.SystemTimeToVariantTime(st, dblDateTime)

			Return Date.FromOADate(dblDateTime)

		End Get
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>FileName</name>
	''' <summary>
	''' The name of the file  that represents this task
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public ReadOnly Property FileName() As String
		Get
			Dim strFileName As String = ""
			' This is the same COM object seen through another interface, so the cast performs
			' a QueryInterface.
			Dim ptrObj As IPersistFile = m_ITaskObj
			' Returns the full path of the .job file the task was loaded from or last saved
			' to.
			ptrObj.GetCurFile(strFileName)
			Return strFileName
		End Get
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>Name</name>
	''' <summary>
	''' The name of the Scheduled task
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public ReadOnly Property Name() As String
		Get
			Return m_Name
		End Get
	End Property

#End Region

	''' <summary>
	''' The Task takes ownership of the COM object, and Dispose releases it.
	''' </summary>
	Friend Sub New(ByVal name As String, ByVal task As ITask)
		m_Name = name
		m_ITaskObj = task
	End Sub

#Region "Methods"
	Public Sub Save()
		Dim ptrObj As IPersistFile
		ptrObj = m_ITaskObj
		' This must run before the write. Triggers keep their edits in a local copy until
		' Update sends them, so raising the event afterwards would save stale trigger
		' settings.
		RaiseEvent SaveChanges()
		' Nothing writes back to the current file, and False keeps that file as the current
		' one.
		ptrObj.Save(Nothing, False)
	End Sub

	Public Sub Save(ByVal filename As String)
		Dim ptrObj As IPersistFile
		ptrObj = m_ITaskObj
		RaiseEvent SaveChanges()
		' True makes filename the current file, so later calls to Save() write there.
		ptrObj.Save(filename, True)
	End Sub

	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Sets the name and password of the account under which the scheduled work item is to run.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Sub SetAccountInfo(ByVal accountName As String, ByVal password As String)
		m_ITaskObj.SetAccountInformation(accountName, password)
	End Sub


	'''--------------------------------------------------------------------------------
	''' <summary>
	'''     Gets the name of the account associated with the task. 
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Function GetAccountInfo() As String
		Return m_ITaskObj.GetAccountInformation
	End Function

	'''--------------------------------------------------------------------------------
	''' <name>Run</name>
	''' <summary>
	''' Loads and runs a task.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Sub Run()
		m_ITaskObj.Run()
	End Sub


	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Stops the execution of the task
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Sub Terminate()
		m_ITaskObj.Terminate()
	End Sub


	'''--------------------------------------------------------------------------------
	''' <name>ShowProperties</name>
	''' <overloads>Two overloads are provided.</overloads>
	''' <summary>
	''' Shows the Properties dialog box for the specified task.
	''' </summary>
	''' <remarks><para>If the task's parent window handle is specified, the operating 
	''' system disables and modalizes the specified service window, ensuring that the 
	''' user cannot inadvertantly exit the service window with the displayed property 
	''' pages. If the parent window is not specified, the system creates and displays 
	''' the new property page windows in the taskbar. The user can therefore
	''' inadvertantly remove the property pages from the taskbar without releasing them. 
	''' Therefore, it is recommended that you enter a parent window.</para></remarks>
	'''--------------------------------------------------------------------------------
	Public Sub ShowProperties()
		' A zero handle means the dialog has no owner window. The second argument is reserved
		' and is passed as 0.
		m_ITaskObj.EditWorkItem(New IntPtr(0), 0)
	End Sub

	Public Sub ShowProperties(ByVal parentWindow As IWin32Window)
		' parentWindow must not be Nothing, because its handle is read here.
		m_ITaskObj.EditWorkItem(parentWindow.Handle, 0)
	End Sub


#End Region

#Region "IDisposable"
	Public Sub Dispose() Implements IDisposable.Dispose
		If m_ITaskObj IsNot Nothing Then
			' Drops this wrapper's reference to the COM task. The field is cleared so that a
			' second Dispose does nothing.
			Marshal.ReleaseComObject(m_ITaskObj)
			m_ITaskObj = Nothing
			GC.SuppressFinalize(Me)
		End If
	End Sub
#End Region

	''' <summary>
	''' Lets TriggerCollection reach the COM task to create, delete and read triggers.
	''' </summary>
	Friend ReadOnly Property ITaskObj() As ITask
		Get
			Return m_ITaskObj
		End Get
	End Property
End Class

'''--------------------------------------------------------------------------------
''' <summary>
''' A collection of tasks in the TaskManager.
''' </summary>
''' <example>
''' The following example uses the indentity of the active user to
''' retrieve all the scheduled tasks available to the active user. A list box is 
''' filled with the tasks returned, and another tasks is selected
''' and runs the task immediately.
''' <code>
'''  Partial Public Class TaskManager
'''  Private myTaskManager As New rentelin.framework.TaskScheduler.TaskCollection
'''   
'''   Private sub LoadTasks()
'''   ListBox1.Items.Clear()
'''   	For Each strTaskName As String in myTaskManager
'''  			ListBox1.Items.Add(strTaskName)
'''  		Next
'''  	End Sub
'''  
'''  	Private Sub btnRunNotepad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRunNotepad.Click
'''  		Dim FirstTask As rentelin.framework.TaskScheduler.Task
'''  		FirstTask = myTaskManager.Item("TestTask")
'''  		FirstTask.Run()
'''  	End Sub
'''  End Class
''' </code>
''' </example>
'''--------------------------------------------------------------------------------
Public NotInheritable Class TaskCollection : Inherits ReadOnlyCollectionBase : Implements IDisposable
	''' <summary>
	''' Holds task names only. Each Item call loads a new Task, which the caller should dispose.
	''' </summary>
	Private m_SchedulingAgent As ISchedulingAgent
	Shared CLSID_Task As Guid
	Shared IID_ITask As Guid

	Public Sub New()
		CreateSAInstance()
		Refresh()
	End Sub

	Public Sub New(ByVal targetComputer As String)
		CreateSAInstance()
		' Set before Refresh so the first listing comes from the target computer.
		m_SchedulingAgent.SetTargetComputer(targetComputer)
		Refresh()
	End Sub

	'''--------------------------------------------------------------------------------
	''' <name>TargetComputer</name>
	''' <summary>
	''' Gets or sets the name of the computer in the Task Manager remote connection.
	''' </summary>
	''' <remarks>When changing the target computer, the TasksCollection class instance
	''' is automatically refreshed.</remarks>
	'''--------------------------------------------------------------------------------
	Public Property TargetComputer() As String
		Get
			Return m_SchedulingAgent.GetTargetComputer
		End Get
		Set(ByVal Value As String)
			' Refresh follows so the names list matches the new computer.
			m_SchedulingAgent.SetTargetComputer(Value)
			Refresh()
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <overloads>
	''' Three overloads are provided.  The first overload simply creates the job file,
	''' the second version would be useful in a service application or component, as 
	''' it allows the creator information to be configured in the job file.  The third
	''' overload allows a programatic way of saving the minimum information; the name
	''' of the task to run and the arguments to be passed to the task.  However you 
	''' still must set many other informations such as the trigger (scheduled time),
	''' and account information under which the task will run.
	''' </overloads>
	'''--------------------------------------------------------------------------------
	Public Overloads Function Add(ByVal name As String) As Task
		Dim retval As ITask
		Dim ptrObj As IPersistFile
		' Creates the work item in memory only. The Save that follows writes the .job file so
		' the task can be listed and activated.
		retval = m_SchedulingAgent.NewWorkItem(name, CLSID_Task, IID_ITask)
		ptrObj = retval
		ptrObj.Save(Nothing, True)
		' Rebuilds the names list so the new task appears in it.
		Refresh()
		Return New Task(name, retval)
	End Function

	Public Overloads Function Add(ByVal name As String, ByVal creatorName As String) As Task
		Dim retval As Task
		' Add(name) has already saved the file, so the creator change stays in memory until
		' the returned Task is saved.
		retval = Add(name)
		retval.Creator = creatorName
		Return retval
	End Function

	Public Overloads Function Add(ByVal name As String, ByVal exeName As String, ByVal commandLine As String) As Task
		Dim retval As Task
		' Likewise, the program and arguments are persisted only by a later Save on the
		' returned Task.
		retval = Add(name)
		With retval
			.ApplicationName = exeName
			.CommandLine = commandLine
		End With
		Return retval
	End Function

	'''--------------------------------------------------------------------------------
	''' <name>Item</name>
	''' <overloads>Two Styles of this property are provided; one takes a Name of the
	''' task, the second takes a 32 bit integer that is the index in the collection
	''' in which to return. These overloads implement <see cref="System.Collections.CollectionBase.Item"></see>	
	''' </overloads>
	'''--------------------------------------------------------------------------------
	<ComVisible(False)> _
	Public Overloads ReadOnly Property Item(ByVal name As String) As Task
		Get
			' Loads the job fresh on every call. Edits made on one returned Task are not seen
			' by another until they are saved and the task is reloaded.
			Return New Task(name, m_SchedulingAgent.Activate(name, IID_ITask))
		End Get
	End Property

	Public Overloads ReadOnly Property Item(ByVal index As Integer) As Task
		Get
			' index refers to the names list as of the last Refresh, not to the live folder.
			Dim name As String = CType(InnerList(index), String)
			Return New Task(name, m_SchedulingAgent.Activate(name, IID_ITask))
		End Get
	End Property

	''' <summary>
	''' Returns only the name without loading the task, so enumerating names stays cheap.
	''' </summary>
	Default ReadOnly Property ItemName(ByVal index As Integer) As String
		Get
			Return CType(InnerList(index), String)
		End Get
	End Property

	Private Sub CreateSAInstance()
		Dim CLSID_SchedulingAgent As Guid
		CLSID_SchedulingAgent = New Guid("{148BD52A-A2AB-11CE-B11F-00AA00530503}")
		Dim tp As Type = Type.GetTypeFromCLSID(CLSID_SchedulingAgent)
		' Throws if the scheduler COM class is not registered on this machine.
		m_SchedulingAgent = CType(Activator.CreateInstance(tp), ISchedulingAgent)
	End Sub

	'''--------------------------------------------------------------------------------
	''' <summary>
	''' Refreshes the list of tasks.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Sub Refresh()
		' The list is cleared first. If enumeration throws midway, the list holds only the
		' names read so far.
		InnerList.Clear()
		Dim lpgpwszNames As IntPtr
		' Create an enumerating object and an enumerator object.
		Dim EWIs As IEnumWorkItems
		EWIs = m_SchedulingAgent.Enum
		Dim strTaskName As String
		' Enumerate the work items. Each time the
		' method is called, one scheduled work item
		' is returned.
		Try
			' Next is PreserveSig. A return of 0 means one name came back; S_FALSE at the end,
			' or any error code, ends the loop.
			While EWIs.Next(1, lpgpwszNames) = 0

				' The enumerator allocated both the array and the string, and StrFromPtrPtr
				' frees both.
				strTaskName = StrFromPtrPtr(lpgpwszNames)
				InnerList.Add(strTaskName)

			End While
		Finally
			' Released in Finally so an exception does not leave the enumerator alive.
			Marshal.ReleaseComObject(EWIs)
		End Try
	End Sub


	''' <summary>
	''' pointer addresses an array holding one string pointer. Both blocks come from the COM
	''' task allocator and the caller must free them, the string first, because the array holds
	''' the only reference to it.
	''' </summary>
	Private Function StrFromPtrPtr(ByVal pointer As IntPtr) As String
		Dim ptr As IntPtr = Marshal.ReadIntPtr(pointer, 0)
		Dim work As String = Marshal.PtrToStringUni(ptr)
		Marshal.FreeCoTaskMem(ptr)
		Marshal.FreeCoTaskMem(pointer)
		Return work
	End Function


	'''--------------------------------------------------------------------------------
	''' <name>Remove</name>
	''' <summary>
	''' Deletes a scheduled work item and removes it from the collection. 
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Overloads Sub Remove(ByVal index As Integer)
		' The file is deleted before the list is touched, so a failed Delete leaves the list
		' unchanged.
		m_SchedulingAgent.Delete(CType(InnerList(index), String))
		InnerList.RemoveAt(index)
	End Sub

	Public Overloads Sub Remove(ByVal name As String)
		m_SchedulingAgent.Delete(name)
		' Removes the first matching name. A name that is not in the list is ignored here.
		InnerList.Remove(name)
	End Sub

#Region "IDisposable"
	Public Sub Dispose() Implements IDisposable.Dispose
		If m_SchedulingAgent IsNot Nothing Then
			' The field is cleared so that repeated Dispose calls are harmless.
			Marshal.ReleaseComObject(m_SchedulingAgent)
			m_SchedulingAgent = Nothing
			GC.SuppressFinalize(Me)
		End If
	End Sub
#End Region

End Class

''' <summary>
''' Property setters change only a local TASK_TRIGGER copy. Update, or Save on the parent task,
''' sends the changes to the COM trigger.
''' </summary>
Public NotInheritable Class Trigger : Inherits MarshalByRefObject : Implements IDisposable
	''' <summary>
	''' Declared WithEvents so Update runs on the task's SaveChanges event. Clearing the field
	''' in Dispose unhooks that handler.
	''' </summary>
	Private WithEvents m_Task As Task
	Private m_ITaskTriggerObj As ITaskTrigger
	Private m_Trigger As TASK_TRIGGER
	Private m_Index As Short
#Region "Enums"
	''' <summary>
	''' Order matters here: member values 0 to 7 must equal the native trigger type codes stored
	''' in TriggerType.
	''' </summary>
	Public Enum Types
		Once
		Daily
		Weekly
		MonthlyDate
		MonthlyDOW
		OnIdle
		SystemStart
		LogOn
	End Enum

	''' <summary>
	''' These are bit masks, e.g. Monday Or Wednesday Or Friday = 42.
	''' </summary>
	<Flags()> _
	Public Enum Days As Short
		Sunday = 1
		Monday = 2
		Tuesday = 4
		Wednesday = 8
		Thursday = 16
		Friday = 32
		Saturday = 64
	End Enum

	''' <summary>
	''' These are bit masks; all twelve months together give 4095.
	''' </summary>
	<Flags()> _
	Public Enum Months As Short
		January = 1
		February = 2
		March = 4
		April = 8
		May = 16
		June = 32
		July = 64
		August = 128
		September = 256
		October = 512
		November = 1024
		December = 2048
	End Enum

	''' <summary>
	''' Not flags: a trigger holds exactly one of these week values.
	''' </summary>
	Public Enum Weeks As Short
		First = &H1
		Second = &H2
		Third = &H3
		Fourth = &H4
		Last = &H5
	End Enum

	''' <summary>
	''' HasEndDate must be set for the end date fields to take effect.
	''' </summary>
	<Flags()> _
	Public Enum TriggerFlags
		HasEndDate = 1
		KillAtDurationEnd = 2
		TriggerDisabled = 4
	End Enum
#End Region

	Friend Sub New(ByVal Trigger As ITaskTrigger, ByVal ParentTask As Task, ByVal Index As Short)
		m_ITaskTriggerObj = Trigger
		m_Task = ParentTask
		m_Index = Index
		' The size must be filled in before GetTrigger, which uses it to know which structure
		' it receives.
		m_Trigger.cbTriggerSize = CType(Marshal.SizeOf(m_Trigger), Short)
		m_ITaskTriggerObj.GetTrigger(m_Trigger)

	End Sub

#Region "Properties"
	Public ReadOnly Property Index() As Short
		Get
			Return m_Index
		End Get
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>DailyInterval</name>
	''' <summary>
	''' Sets/gets the interval for a daily trigger
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property DaysInterval() As Short
		Get
			' Type-specific properties check TriggerType, so set TriggerType first when
			' changing what kind of trigger this is.
			If m_Trigger.TriggerType <> Types.Daily Then
				Throw New InvalidTriggerOperationException
			End If
			Return m_Trigger.Type.Daily.DaysInterval
		End Get
		Set(ByVal Value As Short)
			If m_Trigger.TriggerType <> Types.Daily Then
				Throw New InvalidTriggerOperationException
			End If
			m_Trigger.Type.Daily.DaysInterval = Value
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>Day</name>
	''' <summary>
	''' Sets/gets the value that identifies the days of the month of a month-based trigger.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property Day() As Short
		Get
			If m_Trigger.TriggerType <> Types.MonthlyDate Then
				Throw New InvalidTriggerOperationException
			End If
			Return m_Trigger.Type.MonthlyDate.rgfDays
		End Get
		Set(ByVal Value As Short)
			If m_Trigger.TriggerType <> Types.MonthlyDate Then
				Throw New InvalidTriggerOperationException
			End If
			m_Trigger.Type.MonthlyDate.rgfDays = Value
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>Month</name>
	''' <summary>
	''' Sets/gets the flag value that identifies the months in the scheduling of a 
	''' monthly trigger.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property Month() As Months
		Get
			' Each monthly type keeps its months in a different field, so the getter branches
			' on TriggerType.
			Select Case m_Trigger.TriggerType
				Case Types.MonthlyDate
					Return m_Trigger.Type.MonthlyDate.rgfMonths
				Case Types.MonthlyDOW
					Return m_Trigger.Type.MonthlyDOW.rgfMonths
				Case Else
					Throw New InvalidTriggerOperationException
			End Select
		End Get
		Set(ByVal value As Months)
			Select Case m_Trigger.TriggerType
				Case Types.MonthlyDate
					m_Trigger.Type.MonthlyDate.rgfMonths = value
					Exit Property
				Case Types.MonthlyDOW
					m_Trigger.Type.MonthlyDOW.rgfMonths = value
					Exit Property
				Case Else
					Throw New InvalidTriggerOperationException
			End Select
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>DayOfTheWeek</name>
	''' <summary>
	''' Sets/gets the flag value that identifies the day of the week of the Weekly 
	''' or MonthlyDOW trigger calendarscheduling item.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property DayOfTheWeek() As Days
		Get
			Select Case m_Trigger.TriggerType
				Case Types.Weekly
					Return m_Trigger.Type.MonthlyDOW.rgfDaysOfTheWeek
				Case Types.MonthlyDOW
					Return m_Trigger.Type.Weekly.rgfDaysOfTheWeek
				Case Else
					Throw New InvalidTriggerOperationException
			End Select
		End Get
		Set(ByVal value As Days)
			Select Case m_Trigger.TriggerType
				Case Types.Weekly
					m_Trigger.Type.Weekly.rgfDaysOfTheWeek = value
					Exit Property
				Case Types.MonthlyDOW
					m_Trigger.Type.MonthlyDOW.rgfDaysOfTheWeek = value
					Exit Property
				Case Else
					Throw New InvalidTriggerOperationException
			End Select
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>Week</name>
	''' <summary>
	''' Sets/gets a value that identifies the week numbers in the calendar scheduling
	''' of a month-based of day-of-the-week trigger.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property Week() As Weeks
		Get
			If m_Trigger.TriggerType <> Types.MonthlyDOW Then
				Throw New InvalidTriggerOperationException
			End If
			Return m_Trigger.Type.MonthlyDOW.wWhichWeek
		End Get
		Set(ByVal value As Weeks)
			If m_Trigger.TriggerType <> Types.MonthlyDOW Then
				Throw New InvalidTriggerOperationException
			End If
			m_Trigger.Type.MonthlyDOW.wWhichWeek = value
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>WeeksInterval</name>
	''' <summary>
	''' Sets/ges the interval for a weekly trigger in weeks. 
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property WeeksInterval() As Short
		Get
			If m_Trigger.TriggerType <> Types.Weekly Then
				Throw New InvalidTriggerOperationException
			End If
			Return m_Trigger.Type.Weekly.WeeksInterval
		End Get
		Set(ByVal Value As Short)
			If m_Trigger.TriggerType <> Types.Weekly Then
				Throw New InvalidTriggerOperationException
			End If
			m_Trigger.Type.Weekly.WeeksInterval = Value
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>Text</name>
	''' <summary>
	''' Returnss the trigger as an english expression.
	''' </summary>
	''' <remarks>For example, "At 1:41 PM every 14 days effective 1/4/2004".</remarks>
	'''--------------------------------------------------------------------------------
	Public ReadOnly Property Text() As String
		Get
			Return m_ITaskTriggerObj.GetTriggerString
		End Get
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>TriggerType</name>
	''' <summary>
	''' The trigger's type.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property TriggerType() As Types
		Get
			Return m_Trigger.TriggerType
		End Get
		Set(ByVal Value As Types)
			' Changes only the type code. Set the new type's schedule fields afterwards,
			' before saving.
			m_Trigger.TriggerType = Value
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>DurationInterval</name>
	''' <summary>
	''' Sets/gets the time period (in minutes) for which the task runs after the trigger event time.
	''' <para>A duration less than or equal to one minute is treated as infinite. 
	''' This means that once the Task Scheduler starts the task, the task runs until 
	''' completion.
	''' </para>
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property Duration() As Integer
		Get
			Return m_Trigger.MinutesDuration
		End Get
		Set(ByVal Value As Integer)
			m_Trigger.MinutesDuration = Value
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>Interval</name>
	''' <summary>
	''' Sets/gets the runtime interval in minutes between multiple repetitions of a task.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property Interval() As Integer
		Get
			' For example, Interval 30 with Duration 120 repeats the task every half hour for
			' two hours after each start.
			Return m_Trigger.MinutesInterval
		End Get
		Set(ByVal Value As Integer)
			m_Trigger.MinutesInterval = Value
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>Flags</name>
	''' <summary>
	''' Sets/gets the trigger's flags
	''' </summary>
	''' <remarks>Note that the return value can be a combination of any of these flags
	''' as well as zero.</remarks>
	'''--------------------------------------------------------------------------------
	Public Property Flags() As TriggerFlags
		Get
			' The value can be any combination of TriggerFlags, or zero.
			Return m_Trigger.rgFlags
		End Get
		Set(ByVal Value As TriggerFlags)
			m_Trigger.rgFlags = Value
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>BeginDay</name>
	''' <summary>
	''' Sets/gets the date on which the trigger activates.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property BeginDay() As Date
		Get
			' If any stored year, month or day is zero, the Date constructor throws
			' ArgumentOutOfRangeException.
			Return New Date(m_Trigger.wBeginYear, m_Trigger.wBeginMonth, m_Trigger.wBeginDay)
		End Get
		Set(ByVal value As Date)

			' Only the date part is stored; the time part of value is dropped.
			m_Trigger.wBeginDay = CType(value.Day, Short)
			m_Trigger.wBeginMonth = CType(value.Month, Short)
			m_Trigger.wBeginYear = CType(value.Year, Short)

		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>EndDay</name>
	''' <summary>
	''' Sets/gets the end date of the trigger.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property EndDay() As Date
		Get
			' If any stored field is zero, the Date constructor throws
			' ArgumentOutOfRangeException.
			Return New Date(m_Trigger.wEndYear, m_Trigger.wEndMonth, m_Trigger.wEndDay)
		End Get
		Set(ByVal value As Date)
			' Only the date part is stored. HasEndDate in Flags decides whether the scheduler
			' uses it.
			m_Trigger.wEndDay = CType(value.Day, Short)
			m_Trigger.wEndMonth = CType(value.Month, Short)
			m_Trigger.wEndYear = CType(value.Year, Short)
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>RandomInterval</name>
	''' <summary>
	''' Sets/gets the amount of time past the start time the trigger can run
	''' </summary>
	''' <remarks>The task will run the first time the trigger occurs after the 
	''' RandomInterval value has expired.</remarks>
	'''--------------------------------------------------------------------------------
	Public Property RandomInterval() As Short
		Get
			' The interval is given in minutes.
			Return m_Trigger.wRandomMinutesInterval
		End Get
		Set(ByVal Value As Short)
			m_Trigger.wRandomMinutesInterval = Value
		End Set
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>StartTime</name>
	''' <summary>
	''' Sets/gets the time of day that the trigger activates.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Property StartTime() As Date
		Get
			' The date part is always the minimum Date. Seconds are not stored, so setting
			' 14:35:50 reads back as 14:35:00.
			Return New Date(1, 1, 1, m_Trigger.wStartHour, m_Trigger.wStartMinute, 0)
		End Get
		Set(ByVal value As Date)
			m_Trigger.wStartHour = CType(value.Hour, Short)
			m_Trigger.wStartMinute = CType(value.Minute, Short)
		End Set
	End Property

#End Region

#Region "Methods"
	Public Sub Refresh()
		' Discards unsaved local edits by reloading the COM trigger's settings.
		m_ITaskTriggerObj.GetTrigger(m_Trigger)
	End Sub

	''' <summary>
	''' Runs on the parent task's SaveChanges. The read-back makes the local copy match what the
	''' scheduler accepted.
	''' </summary>
	Public Sub Update() Handles m_Task.SaveChanges
		m_ITaskTriggerObj.SetTrigger(m_Trigger)
		m_ITaskTriggerObj.GetTrigger(m_Trigger)
	End Sub
#End Region

#Region "IDisposable"
	Public Sub Dispose() Implements IDisposable.Dispose
		If m_ITaskTriggerObj IsNot Nothing Then
			Marshal.ReleaseComObject(m_ITaskTriggerObj)
			m_ITaskTriggerObj = Nothing
			' Clearing the WithEvents field also removes the SaveChanges handler.
			m_Task = Nothing
			GC.SuppressFinalize(Me)
		End If
	End Sub
#End Region
End Class


''' <summary>
''' Built fresh on each call to Task.Triggers. It holds Trigger objects indexed from 0 to count
''' - 1.
''' </summary>
Public NotInheritable Class TriggerCollection : Inherits ReadOnlyCollectionBase : Implements IDisposable
	Private m_Task As Task


	Friend Sub New(ByVal parentTask As Task)
		m_Task = parentTask
		Refresh()
	End Sub

	Default Public ReadOnly Property Item(ByVal index As Integer) As Trigger
		Get
			Return CType(InnerList(index), Trigger)
		End Get
	End Property


	'''--------------------------------------------------------------------------------
	''' <name>Add</name>
	''' <summary>
	''' Creates a new trigger.
	''' </summary>
	''' <remarks><para>The new trigger is created so that it begins to run the 
	''' associated task immediately. This may cause problems if the task executable 
	''' is not configured yet. To avoid problems, immediately set the trigger values 
	''' to the required settings.</para></remarks>
	'''--------------------------------------------------------------------------------
	Public Function Add() As Trigger
		Dim retval As ITaskTrigger
		Dim piNewTrigger As Short
		' CreateTrigger returns the new trigger's index through piNewTrigger.
		retval = m_Task.ITaskObj.CreateTrigger(piNewTrigger)
		' Refresh adds its own Trigger for the new index. The returned instance is a separate
		' object, and both write to the COM trigger on Save.
		Refresh()
		Return New Trigger(retval, m_Task, piNewTrigger)
	End Function


	'''--------------------------------------------------------------------------------
	''' <name>Remove</name>
	''' <summary>
	''' Deletes a trigger.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Sub Remove(ByVal index As Short)
		' Refresh renumbers the triggers from 0, so Trigger objects obtained earlier may carry
		' old indices.
		m_Task.ITaskObj.DeleteTrigger(index)
		Refresh()
	End Sub


	'''--------------------------------------------------------------------------------
	''' <name>Refresh</name>
	''' <summary>
	''' Updates the collection's contents.
	''' </summary>
	'''--------------------------------------------------------------------------------
	Public Sub Refresh()
		For Each oldTrigger As Trigger In InnerList
			oldTrigger.Dispose()
		Next
		InnerList.Clear()
		Dim idx As Short
		Dim tempTaskObj As ITask = m_Task.ITaskObj
		Dim count As Short
		count = tempTaskObj.GetTriggerCount

		' When count is 0 the loop does nothing and the collection stays empty.
		For idx = 0 To count - 1
			' Each new Trigger hooks the task's SaveChanges event; Trigger.Dispose removes
			' that hook.
			InnerList.Add(New Trigger(tempTaskObj.GetTrigger(idx), m_Task, idx))
		Next
	End Sub

#Region "IDisposable"
	Public Sub Dispose() Implements IDisposable.Dispose
		' Disposes each Trigger object, then empties the list.
		If InnerList.Count > 0 Then
			For Each oldTrigger As Trigger In InnerList
				oldTrigger.Dispose()
			Next
			InnerList.Clear()
		End If
		GC.SuppressFinalize(Me)
	End Sub
#End Region
End Class
