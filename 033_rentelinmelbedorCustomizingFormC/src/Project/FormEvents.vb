' Declares the project form callbacks, where the tab callbacks take no arguments. FormControl
' links to this namespace's FormControl interface.
Option Explicit On 
Option Strict On

Namespace Project

    Public Interface FormEvents

        'Tab
        Sub TabSelected()
        Sub TabDeSelected()

        Sub Open()
        Sub Save()

        Sub Close()

        Property FormControl() As FormControl

    End Interface 'FormEvents

End Namespace 'rentelin.melbedor.Customizing.FormCustomizing.Project
