' Compiles and runs a snippet of Visual Basic through the VSA engine. The constructor sets up the
' engine, a VSASite holding the global values, one code item named Module1, global items and
' references, then wraps the snippet in a function. That function's source is regenerated from a
' Script object. Compile caches success and turns the first collected compiler error into a
' ScriptException. Invoke compiles, starts the engine, finds the method on the Rentelin.Module1
' type and calls it as a shared method.
Imports System.Reflection
Imports Microsoft.VisualBasic.Vsa
Imports Microsoft.Vsa

Public Class ScriptEngine
    Implements IDisposable

    Dim Engine As New VsaEngine
    Dim Site As VSASite
    Dim Items As IVsaItems
    Dim CodeItem As IVsaCodeItem
    Dim SystemVsaReferenceItem As IVsaReferenceItem
    Dim TempVsaReferenceItem As IVsaReferenceItem
    Dim Moniker As String = "moniker://Rentelin.Framework.VSA"
    Dim ModuleName As String = "Module1"
    Dim [Namespace] As String = "Rentelin"
    Dim EngineName As String = "Rentelin"
    Dim _MethodName As String
    Dim blnCompiled As Boolean = False
    Dim oGlobals As Hashtable
    Dim _Script As New Script()

    ''' <summary>
    ''' AddReference must run before the Script assignment, because AddImport only edits the import
    ''' list and only the Script setter rebuilds SourceText. With includeSignature, methodName Main
    ''' and body Return 1, the module gets Public Function Main As Object, Return 1, End Function.
    ''' </summary>
    Public Sub New(ByVal script As String, ByVal globals As Hashtable, ByVal includeSignature As Boolean, Optional ByVal methodName As String = "Main", Optional ByVal optionStrict As Boolean = True)
        With Engine
            .RevokeCache()
            .RootMoniker = Moniker
            Site = New VSASite(globals)
            .Site = Site
            .InitNew()
            .RootNamespace = [Namespace]
            .Name = EngineName
            Items = .Items
            CodeItem = CType(.Items.CreateItem(ModuleName, VsaItemType.Code, VsaItemFlag.None), IVsaCodeItem)
            ' Declares each global before compiling so the script can use it by name; its value is
            ' fetched at run time through the site.
            SetGlobals(globals)
        End With

        oGlobals = globals

        AddReference("System", "System.dll")
        AddReference("System.Data", "System.Data.dll")

        _MethodName = methodName

        _Script.OptionStrict = False

        If includeSignature Then
            Me.Script = "Public Function " & _MethodName & " As Object" & vbCrLf
            Me.Script &= script & vbCrLf
            Me.Script &= "End Function" & vbCrLf
        Else
            Me.Script = script
        End If
    End Sub

    ''' <summary>
    ''' Each key is removed first, with failure ignored when absent, so repeated calls replace
    ''' items. The declared type is the value's runtime type name, e.g. 5 gives System.Int32, and a
    ''' Nothing value is declared as Object.
    ''' </summary>
    Public Sub SetGlobals(ByVal Globals As Hashtable)
        Dim de As DictionaryEntry
        Dim globalItem As IVsaGlobalItem

        For Each de In Globals
            Try
                Engine.Items.Remove(de.Key.ToString)
            Catch
            End Try
            globalItem = CType(Engine.Items.CreateItem(de.Key.ToString, VsaItemType.AppGlobal, VsaItemFlag.None), IVsaGlobalItem)
            If de.Value Is Nothing Then
                globalItem.TypeString = "Object"
            Else
                globalItem.TypeString = de.Value.GetType.ToString
            End If
        Next
    End Sub

    Public Property Script() As String
        Get
            Return _Script.Body
        End Get

        Set(ByVal Value As String)
            _Script.Body = Value
            CodeItem.SourceText = _Script.ToString
        End Set
    End Property

    Public Sub AddReference(ByVal name As String, ByVal assemblyName As String)
        Dim r As IVsaReferenceItem
        r = CType(Items.CreateItem(name, VsaItemType.Reference, VsaItemFlag.None), IVsaReferenceItem)
        r.AssemblyName = assemblyName
        AddImport(name)
    End Sub

    ''' <summary>
    ''' An engine that has already compiled returns True without recompiling. On failure the loop
    ''' throws on its first collected error, so only one error reaches the caller; False comes back
    ''' only when the site recorded none.
    ''' </summary>
    Public Function Compile() As Boolean
        If Engine.IsRunning = True Then Engine.Reset()
        If blnCompiled = True Then
            Return True
        End If
        If Not Engine.Compile() Then
            Dim vsaerror As IVsaError
            For Each vsaerror In Site.Errors
                Throw New ScriptException(vsaerror.Description, e_ScriptExceptionType.Compilation)
            Next
            Return False
        End If
        blnCompiled = True
        Return True
    End Function

    Public Function Run() As Object
        Return Invoke(_MethodName, Nothing)
    End Function

    ''' <summary>
    ''' Returns Nothing without calling anything when Compile returns False or the engine is still
    ''' running. The type lookup ignores case and throws if Rentelin.Module1 is missing, and a
    ''' Nothing target works because module members are shared.
    ''' </summary>
    Public Function Invoke(ByVal methodName As String, ByRef args As Object()) As Object
        If Compile() AndAlso Not Engine.IsRunning Then
            Engine.Run()
            Dim mi As MethodInfo
            Dim typeName As String = Engine.RootNamespace & "." & ModuleName
            Dim scriptType As Type = Engine.Assembly.GetType(typeName, True, True)
            mi = scriptType.GetMethod(methodName)
            If mi Is Nothing Then
                Throw New Exception("Method, '" & methodName & "', could not be found.")
            End If
            Return mi.Invoke(Nothing, args)
        Else
            Return Nothing
        End If
    End Function

    Public Sub AddImport(ByVal type As String)
        _Script.Imports.Add(type)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Engine.Close()
    End Sub

    ''' <summary>
    ''' Lists every global except one keyed connectionstring in any casing, then the full generated
    ''' source, in a fixed German message box.
    ''' </summary>
    Public Sub RaiseErrorMsg(ByVal ex As Exception)
        Dim message As String = "Ihr Benutzernummer Script in den Programmeinstellungen wurde deaktiviert."
        Dim caption As String = "Benutzernummer Script Fehler!"

        message &= System.Environment.NewLine
        message &= ex.Message
        message &= System.Environment.NewLine
        message &= "Parameter:"
        message &= System.Environment.NewLine
        For Each de As DictionaryEntry In oGlobals
            If Not de.Key.ToString.ToLower.Equals("connectionstring") Then
                If de.Value Is Nothing Then
                    message &= de.Key.ToString & " = Nothing"
                Else
                    message &= de.Key.ToString & " = " & de.Value.ToString
                End If
                message &= System.Environment.NewLine
            End If
        Next

        message &= "Script:"
        message &= System.Environment.NewLine
        message &= _Script.ToString
        System.Windows.Forms.MessageBox.Show(message, caption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
    End Sub
End Class
