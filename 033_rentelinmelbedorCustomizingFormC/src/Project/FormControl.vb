' Declares the members through which callers drive a project form and add UserControl-based tabs
' to it. Both properties are read-write, since neither is marked ReadOnly.
Option Explicit On 
Option Strict On

Namespace Project

    Public Interface FormControl

        'Save Item
        Sub Save()

        'Close
        Sub Close()

        'Tabs
        Sub AddTab(ByVal strName As String, ByVal strDescription As String, ByVal oContent As System.Windows.Forms.UserControl)

        Function AllowSaveContent() As Boolean

        Property SelectedId() As Integer
        Property Form() As System.Windows.Forms.Form

    End Interface 'FormControl

End Namespace 'rentelin.melbedor.Customizing.FormCustomizing.Project
