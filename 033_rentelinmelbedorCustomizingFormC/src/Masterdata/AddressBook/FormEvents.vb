' Declares the address book form callbacks. It has no Save member, and it adds SelectedIdChanged,
' which receives the new integer id. FormControl links to this namespace's FormControl interface.
Option Explicit On 
Option Strict On

Namespace Masterdata.AddressBook

    Public Interface FormEvents

        'Tab
        Sub TabSelected()
        Sub TabDeSelected()
        Sub SelectedIdChanged(ByVal id As Integer)

        Sub Open()

        Sub Close()

        Property FormControl() As FormControl


    End Interface 'FormEvents

End Namespace 'rentelin.melbedor.Customizing.FormCustomizing.Masterdata.AddressBook
