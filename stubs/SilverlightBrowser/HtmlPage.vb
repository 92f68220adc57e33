' Stand-in for Silverlight's System.Windows.Browser (the bridge to the browser page that hosts the
' plug-in): only the members part 032 calls. There is no browser page here: registered objects are
' kept by name, script calls are written to the trace, and popups open with the desktop's handler.
Namespace System.Windows.Browser

    Public NotInheritable Class HtmlPage
        Public Shared ReadOnly ScriptableObjects As New Dictionary(Of String, Object)
        Public Shared ReadOnly Window As New HtmlWindow

        Private Sub New()
        End Sub

        Public Shared Sub RegisterScriptableObject(ByVal scriptKey As String, ByVal instance As Object)
            ScriptableObjects(scriptKey) = instance
        End Sub

        Public Shared Function PopupWindow(ByVal navigateToUri As Uri, ByVal target As String, ByVal options As HtmlPopupWindowOptions) As HtmlWindow
            Diagnostics.Process.Start(navigateToUri.OriginalString)
            Return Nothing
        End Function
    End Class

    Public Class HtmlWindow
        Public Function Eval(ByVal code As String) As Object
            Diagnostics.Trace.WriteLine(code, "HtmlWindow.Eval")
            Return Nothing
        End Function

        Public Function Invoke(ByVal name As String, ParamArray args As Object()) As Object
            Diagnostics.Trace.WriteLine(name & "(" & String.Join(", ", args) & ")", "HtmlWindow.Invoke")
            Return Nothing
        End Function
    End Class

    Public Class HtmlPopupWindowOptions
        Public Property Resizeable As Boolean
    End Class

    <AttributeUsage(AttributeTargets.Method Or AttributeTargets.Property Or AttributeTargets.Event)>
    Public NotInheritable Class ScriptableMemberAttribute
        Inherits Attribute
    End Class

End Namespace

Namespace System.Windows

    Public Class ApplicationUnhandledExceptionEventArgs
        Inherits EventArgs
        Public Property ExceptionObject As Exception
        Public Property Handled As Boolean
    End Class

End Namespace
