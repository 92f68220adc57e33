' Stands in for the Word and Excel programs as hosts of a COM add-in: it finds the add-ins that
' are registered for the host (HKLM\Software\Microsoft\Office\<Word|Excel>\Addins\<ProgId>,
' LoadBehavior 3) as Office does, creates each by its ProgId (HKCR\<ProgId>\CLSID,
' HKCR\CLSID\{..}\InprocServer32 Class/CodeBase, as regasm /codebase writes them), calls
' OnConnection and OnStartupComplete, shows their toolbars in a window over a real document or
' workbook (HostApplication), and calls OnBeginShutdown and OnDisconnection when it closes.
'   OfficeHost.exe Word|Excel [file]               starts the host (a new document/workbook, or the file)
'   OfficeHost.exe /register Word|Excel <add-in.dll>  registers the add-in's [ProgId] classes for the host
Imports Microsoft.Win32

Public Module Program

    Public Sub Main(ByVal args() As String)
        If args.Length >= 3 AndAlso args(0) = "/register" Then
            Register(args(1), args(2))
            Exit Sub
        End If
        System.Windows.Forms.Application.EnableVisualStyles()
        Dim app As New HostApplication("Microsoft " & args(0))
        If args.Length > 1 Then app.OpenFile(args(1)) Else app.NewFile()
        app.LoadAddIns()
        System.Windows.Forms.Application.Run(New HostWindow(app))
        app.Shutdown()
    End Sub

    ''' <summary>Writes what regasm /codebase and an add-in's setup write for each [ProgId] class of the DLL.</summary>
    Public Sub Register(ByVal strHost As String, ByVal strDll As String)
        Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(IO.Path.GetFullPath(strDll))
        For Each t As Type In asm.GetExportedTypes()
            Dim oProgId As Object() = t.GetCustomAttributes(GetType(Runtime.InteropServices.ProgIdAttribute), False)
            Dim oGuid As Object() = t.GetCustomAttributes(GetType(Runtime.InteropServices.GuidAttribute), False)
            If oProgId.Length = 0 OrElse oGuid.Length = 0 Then Continue For
            Dim strProgId As String = CType(oProgId(0), Runtime.InteropServices.ProgIdAttribute).Value
            Dim strClsid As String = "{" & CType(oGuid(0), Runtime.InteropServices.GuidAttribute).Value.ToUpperInvariant() & "}"
            Registry.ClassesRoot.CreateSubKey(strProgId & "\CLSID").SetValue("", strClsid)
            Dim oServer As RegistryKey = Registry.ClassesRoot.CreateSubKey("CLSID\" & strClsid & "\InprocServer32")
            oServer.SetValue("Class", t.FullName)
            oServer.SetValue("CodeBase", New Uri(asm.Location).AbsoluteUri)
            Dim oAddIn As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Microsoft\Office\" & strHost & "\Addins\" & strProgId)
            oAddIn.SetValue("LoadBehavior", 3, RegistryValueKind.DWord)
            oAddIn.SetValue("FriendlyName", strProgId)
        Next
    End Sub

End Module

''' <summary>What the host hands an add-in as AddInInst.</summary>
Public Class COMAddIn
    Public ReadOnly Property ProgId As String
    Public Property [Object] As Object
    Public Property Connect As Boolean = True

    Public Sub New(ByVal strProgId As String)
        ProgId = strProgId
    End Sub
End Class
