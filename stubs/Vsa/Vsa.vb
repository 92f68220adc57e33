' Stand-in for Visual Studio for Applications as part 016 calls it: the Microsoft.Vsa interfaces and
' Microsoft.VisualBasic.Vsa.VsaEngine, only those members. Compiling is handed on to Roslyn
' (Microsoft.CodeAnalysis.VisualBasic). Each AppGlobal item becomes a Public field of a module in the root
' namespace, so the code items name it directly; Run fills it from the site's GetGlobalInstance.
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic
Imports Microsoft.Vsa

Namespace Microsoft.Vsa

    Public Enum VsaItemType
        Reference
        AppGlobal
        Code
    End Enum

    Public Enum VsaItemFlag
        None
    End Enum

    Public Interface IVsaItem
    End Interface

    Public Interface IVsaCodeItem
        Inherits IVsaItem
        Property SourceText() As String
    End Interface

    Public Interface IVsaReferenceItem
        Inherits IVsaItem
        Property AssemblyName() As String
    End Interface

    Public Interface IVsaGlobalItem
        Inherits IVsaItem
        Property TypeString() As String
    End Interface

    Public Interface IVsaItems
        Function CreateItem(ByVal name As String, ByVal itemType As VsaItemType, ByVal itemFlag As VsaItemFlag) As IVsaItem
        Sub Remove(ByVal name As String)
    End Interface

    Public Interface IVsaError
        ReadOnly Property Description() As String
    End Interface

    Public Interface IVsaSite
        Sub GetCompiledState(ByRef pe() As Byte, ByRef debugInfo() As Byte)
        Function GetEventSourceInstance(ByVal itemName As String, ByVal eventSourceName As String) As Object
        Function GetGlobalInstance(ByVal name As String) As Object
        Sub Notify(ByVal notify As String, ByVal info As Object)
        ''' <summary>Returns True to be told of the next error too.</summary>
        Function OnCompilerError(ByVal [error] As IVsaError) As Boolean
    End Interface

End Namespace

Namespace Microsoft.VisualBasic.Vsa

    Friend Class VsaItem
        Implements IVsaCodeItem, IVsaReferenceItem, IVsaGlobalItem
        Public ReadOnly Name As String
        Public ReadOnly ItemType As VsaItemType
        Public Property SourceText() As String Implements IVsaCodeItem.SourceText
        Public Property AssemblyName() As String Implements IVsaReferenceItem.AssemblyName
        Public Property TypeString() As String Implements IVsaGlobalItem.TypeString

        Public Sub New(ByVal name As String, ByVal itemType As VsaItemType)
            Me.Name = name
            Me.ItemType = itemType
        End Sub
    End Class

    Friend Class VsaItems
        Implements IVsaItems
        Public ReadOnly All As New Dictionary(Of String, VsaItem)(StringComparer.OrdinalIgnoreCase)

        Public Function CreateItem(ByVal name As String, ByVal itemType As VsaItemType, ByVal itemFlag As VsaItemFlag) As IVsaItem Implements IVsaItems.CreateItem
            ' A name already in use throws ArgumentException here, whereas the real engine reports
            ' it by throwing a VsaException.
            If All.ContainsKey(name) Then Throw New ArgumentException("Item name in use: " & name)
            Dim item As New VsaItem(name, itemType)
            All.Add(name, item)
            Return item
        End Function

        Public Sub Remove(ByVal name As String) Implements IVsaItems.Remove
            If Not All.Remove(name) Then Throw New ArgumentException("No such item: " & name)
        End Sub

        Public Function OfType(ByVal itemType As VsaItemType) As IEnumerable(Of VsaItem)
            Return All.Values.Where(Function(i) i.ItemType = itemType)
        End Function
    End Class

    Friend Class VsaError
        Implements IVsaError
        Private ReadOnly _description As String

        Public Sub New(ByVal description As String)
            _description = description
        End Sub

        Public ReadOnly Property Description() As String Implements IVsaError.Description
            Get
                Return _description
            End Get
        End Property
    End Class

    Public Class VsaEngine
        Private Const GlobalsModule As String = "VsaGlobals"
        Private _items As VsaItems
        Private _image() As Byte
        Private _assembly As System.Reflection.Assembly

        Public Property RootMoniker() As String
        Public Property Site() As IVsaSite
        Public Property RootNamespace() As String
        Public Property Name() As String

        ''' <summary>This engine keeps no compiled state under the moniker, so there is nothing to revoke.</summary>
        Public Sub RevokeCache()
        End Sub

        Public Sub InitNew()
            If RootMoniker Is Nothing OrElse Site Is Nothing Then Throw New InvalidOperationException("RootMoniker and Site must be set before InitNew.")
            _items = New VsaItems()
        End Sub

        Public ReadOnly Property Items() As IVsaItems
            Get
                If _items Is Nothing Then Throw New InvalidOperationException("InitNew has not been called.")
                Return _items
            End Get
        End Property

        Public ReadOnly Property IsRunning() As Boolean
            Get
                Return _assembly IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property Assembly() As System.Reflection.Assembly
            Get
                Return _assembly
            End Get
        End Property

        ''' <summary>Compiles every code item; on failure each error goes to Site.OnCompilerError and False is returned.</summary>
        Public Function Compile() As Boolean
            If IsRunning Then Throw New InvalidOperationException("The engine is running.")
            Dim globals As String = "Public Module " & GlobalsModule & vbLf
            For Each g In _items.OfType(VsaItemType.AppGlobal)
                globals &= "Public [" & g.Name & "] As " & If(g.TypeString, "Object") & vbLf
            Next
            Dim trees As New List(Of SyntaxTree) From {VisualBasicSyntaxTree.ParseText(globals & "End Module")}
            For Each c In _items.OfType(VsaItemType.Code)
                trees.Add(VisualBasicSyntaxTree.ParseText(If(c.SourceText, ""), path:=c.Name))
            Next
            Dim references As New List(Of MetadataReference) From {
                MetadataReference.CreateFromFile(GetType(Object).Assembly.Location),
                MetadataReference.CreateFromFile(GetType(Microsoft.VisualBasic.Constants).Assembly.Location)}
            For Each r In _items.OfType(VsaItemType.Reference)
                references.Add(MetadataReference.CreateFromFile(System.IO.Path.Combine(System.Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory(), r.AssemblyName)))
            Next
            Dim compilation = VisualBasicCompilation.Create(Name, trees, references,
                New VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary, rootNamespace:=If(RootNamespace, "")))
            Using image As New System.IO.MemoryStream()
                Dim result = compilation.Emit(image)
                _image = If(result.Success, image.ToArray(), Nothing)
                For Each d In result.Diagnostics.Where(Function(x) x.Severity = DiagnosticSeverity.Error)
                    If Not Site.OnCompilerError(New VsaError(d.GetMessage())) Then Exit For
                Next
                Return result.Success
            End Using
        End Function

        ''' <summary>Loads the compiled assembly and fills each global from Site.GetGlobalInstance.</summary>
        Public Sub Run()
            If _image Is Nothing Then Throw New InvalidOperationException("The engine has not compiled.")
            Dim loaded = System.Reflection.Assembly.Load(_image)
            Dim globalsType = loaded.GetType(If(RootNamespace = "", "", RootNamespace & ".") & GlobalsModule, True)
            For Each g In _items.OfType(VsaItemType.AppGlobal)
                globalsType.GetField(g.Name).SetValue(Nothing, Site.GetGlobalInstance(g.Name))
            Next
            _assembly = loaded
        End Sub

        Public Sub Reset()
            _assembly = Nothing
        End Sub

        Public Sub Close()
            Reset()
            _image = Nothing
            _items = Nothing
        End Sub
    End Class

End Namespace
