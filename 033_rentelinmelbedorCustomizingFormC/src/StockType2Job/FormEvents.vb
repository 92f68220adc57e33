' Declares the stock-type-to-job callbacks. MenuItemClicked receives a string key of the same type
' that AddMenuItem takes.
Option Explicit On 
Option Strict On

Namespace StockType2Job

    Public Interface FormEvents

        Sub MenuItemClicked(ByVal strKey As String)

        Sub Open()
        Sub Close()

        Property FormControl() As FormControl


    End Interface 'FormEvents

End Namespace 'rentelin.melbedor.Customizing.FormCustomizing.StockType2Job
