' Declares the members through which callers drive a resource plan form. Unlike the other
' FormControl interfaces here, AddTab returns a String. TabVisibleChange shows or hides a tab that
' is identified by a string key.
Option Explicit On 
Option Strict On

Namespace Resourceplan

    Public Interface FormControl

        'Save Item
        Sub Save()

        'Close
        Sub Close()

        'Tabs
        Function AddTab(ByVal strName As String, ByVal strDescription As String, ByVal oContent As System.Windows.Forms.UserControl) As String
        Sub TabVisibleChange(ByVal strKey As String, ByVal blnVisible As Boolean)

        Function AllowSaveContent() As Boolean

        Property SelectedId() As Integer
        Property Form() As System.Windows.Forms.Form

    End Interface 'FormControl

End Namespace 'rentelin.melbedor.Customizing.FormCustomizing.Resourceplan
