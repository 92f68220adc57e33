' Declares the settings form callbacks, where the tab callbacks receive a string name. The
' FormControl property links each implementation to this namespace's FormControl interface.
Option Explicit On 
Option Strict On

Namespace Settings

    Public Interface FormEvents

        'Tab
        Sub TabSelected(ByVal strName As String)
        Sub TabDeSelected(ByVal strName As String)

        Sub Open()
        Sub Save()

        Sub Close()

        Property FormControl() As FormControl


    End Interface 'FormEvents

End Namespace 'rentelin.melbedor.Customizing.FormCustomizing.Settings
