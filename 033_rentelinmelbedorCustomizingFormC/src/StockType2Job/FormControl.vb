' Declares the members of a stock-type-to-job form. It has no Save or tab members; instead it
' offers string-keyed menu items with an Object image and a list refresh.
Option Explicit On 
Option Strict On

Namespace StockType2Job

    Public Interface FormControl

        'Close
        Sub Close()

        Sub AddMenuItem(ByVal strKey As String, ByVal strDescription As String, ByVal Image As Object)

        Sub RefreshItemList()

        Property SelectedIdJob() As Integer
        Property Form() As System.Windows.Forms.Form

    End Interface 'FormControl

End Namespace 'rentelin.melbedor.Customizing.FormCustomizing.StockType2Job
