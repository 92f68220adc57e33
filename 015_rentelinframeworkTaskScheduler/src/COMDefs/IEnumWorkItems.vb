' Enumerates scheduled work item names over COM; TaskCollection.Refresh reads one name per Next
' call.
Imports System
Imports System.Runtime.InteropServices

Namespace COMDefs
	<ComImport()> _
	<InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
	<Guid("148BD528-A2AB-11CE-B11F-00AA00530503")> _
	Interface IEnumWorkItems
		''' <summary>
		''' PreserveSig hands back the raw HRESULT, so a nonzero end-of-list code ends the loop
		''' instead of throwing.
		''' </summary>
		<PreserveSig()> _
		Function [Next](<[In]()> ByVal celt As Integer, _
		   <Out()> ByRef rgpwszNames As IntPtr, <Out()> Optional ByRef Fetched As Integer = 0) As Integer
		Sub Skip(<[In]()> ByVal celt As Integer)
		Sub Reset()
		Function Clone() As <MarshalAs(UnmanagedType.Interface)> IEnumWorkItems
	End Interface
End Namespace
