' Declares the address form callbacks, where the tab callbacks take no arguments. The FormControl
' property links each implementation to this namespace's FormControl interface.
Option Explicit On 
Option Strict On

Namespace Masterdata.Address

    Public Interface FormEvents

        'Tab
        Sub TabSelected()
        Sub TabDeSelected()

        'Form
        Sub Open()
        Sub Save()
        Sub Close()

        Property FormControl() As FormControl

    End Interface 'FormEvents

End Namespace 'rentelin.melbedor.Customizing.FormCustomizing.Masterdata.Address
