' Declares the COM interface that returns a task property page for a chosen TASKPAGE kind, with a
' flag for persisting changes.
Imports System.Runtime.InteropServices

Namespace COMDefs
	<ComImport()> _
	<InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
	<Guid("4086658a-cbbb-11cf-b604-00c04fd8d565")> _
	Interface IProvideTaskPage
		Function GetPage(<[In]()> ByVal tpType As TASKPAGE, _
		<[In]()> ByVal fPersistChanges As Integer) As Integer
	End Interface
End Namespace
