''' <summary>
''' Dialog for writing and checking a script whose text box holds only the function body. Each Test
''' or OK press builds a new ScriptEngine from that text, the stored globals and the function name.
''' Test compiles and runs the body and shows its return value, while OK only compiles. Both store
''' the outcome in Compiles and show the engine's error box on failure. The Download button only
''' raises DownloadScript, so the handler does that work.
''' </summary>
Public Class ScriptEditor
    Inherits System.Windows.Forms.Form

    Dim _Globals As Hashtable
    Dim _FunctionName As String
    Dim objScriptEngine As ScriptEngine
    Private _Compiles As Boolean

    Public Event DownloadScript(ByVal sender As Object, ByVal e As DownLoadScriptEventArgs)

    ''' <summary>
    ''' The public constructor chains here, so the designer controls exist before Script and
    ''' DownloadEnabled touch them.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal globals As Hashtable, ByVal functionName As String, ByVal downloadEnabled As Boolean)
        Me.New()
        Me._Globals = globals
        Me._FunctionName = functionName
        Me.DownloadEnabled = downloadEnabled
        ' Built from whatever text the designer left in txtScript; both buttons replace this
        ' engine before using it.
        objScriptEngine = New ScriptEngine(Script, _Globals, True, functionName, False)
    End Sub

    Public ReadOnly Property Compiles() As Boolean
        Get
            Return _Compiles
        End Get
    End Property

    ''' <summary>
    ''' Affects only the engine held now; the next Test or OK press builds a fresh engine from the
    ''' stored _Globals again.
    ''' </summary>
    Public Sub SetGlobals(ByVal globals As Hashtable)
        objScriptEngine.SetGlobals(globals)
    End Sub


    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        Try
            objScriptEngine = New ScriptEngine(Script, _Globals, True, _FunctionName, False)
            ' Errors thrown inside the script come out of MethodInfo.Invoke wrapped in
            ' TargetInvocationException, hence the second Catch; other exception types are not
            ' caught here.
            Dim o As Object = objScriptEngine.Run()
            Dim str As String = ""
            If Not o Is Nothing Then
                str = o.ToString()
            End If
            MsgBox("The value returned by the script was '" & str & "'.", MsgBoxStyle.Information, "Result of Script Execution")
            _Compiles = True
        Catch ex As ScriptException
            _Compiles = False
            objScriptEngine.RaiseErrorMsg(ex)
        Catch ex As Reflection.TargetInvocationException
            _Compiles = False
            objScriptEngine.RaiseErrorMsg(ex)
        End Try
    End Sub

    Private Sub ScriptEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim key As String
        Dim code As String
        Dim val As Object
        Dim info As String

        For Each key In _Globals.Keys
            code = Strings.Left(key, 3)
            ' Hides keys whose first three characters are lng or str (case-sensitive) and the
            ' exact key ConnectionString; e.g. strUser is skipped, while Count holding 5 shows as
            ' Count = 5.
            If Not (code = "lng") And Not (code = "str") And Not key = "ConnectionString" Then
                val = _Globals(key)
                If val Is Nothing Then
                    info = "Nothing"
                Else
                    info = val.ToString
                End If
                lbGlobals.Items.Add(key & " = " & info)
            End If
        Next

    End Sub

    Public Property Script() As String
        Get
            Return txtScript.Text
        End Get

        Set(ByVal Value As String)
            txtScript.Text = Value
        End Set

    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            objScriptEngine = New ScriptEngine(Script, _Globals, True, _FunctionName, False)
            objScriptEngine.Compile()
            _Compiles = True
        Catch ex As ScriptException
            objScriptEngine.RaiseErrorMsg(ex)
            _Compiles = False
        Catch ex As Reflection.TargetInvocationException
            _Compiles = False
            objScriptEngine.RaiseErrorMsg(ex)
        End Try
    End Sub

    Private Sub btnDownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDownload.Click
        RaiseEvent DownloadScript(Me, New DownLoadScriptEventArgs)
    End Sub

    Public Property DownloadEnabled() As Boolean
        Get
            Return btnDownload.Visible
        End Get

        Set(ByVal Value As Boolean)
            btnDownload.Visible = Value
        End Set

    End Property

End Class

Public Class DownLoadScriptEventArgs
    Inherits EventArgs
End Class
