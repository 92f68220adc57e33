' Declares the resource plan form callbacks, where the tab callbacks receive a string name. It
' adds CheckResourceAssignment, which returns a Boolean for an allocation id and takes a blnSilent
' flag. It also adds SelIdChanged, which receives both an object id and a table id.
Option Explicit On 
Option Strict On

Namespace Resourceplan

    Public Interface FormEvents

        'Tab
        Sub TabSelected(ByVal strName As String)
        Sub TabDeSelected(ByVal strName As String)

        Sub Open()
        Sub Save()

        Sub Close()

        Property FormControl() As FormControl

        Function CheckResourceAssignment(ByVal idResourceAllocation As Integer, ByVal blnSilent As Boolean) As Boolean

        Sub SelIdChanged(idObject As Integer, idTable As Integer)

    End Interface 'FormEvents

End Namespace 'rentelin.melbedor.Customizing.FormCustomizing.Resourceplan
