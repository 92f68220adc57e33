' Declares the application-level callbacks for start, close, user login and menu clicks. The
' ApplicationControl property links each implementation to the ApplicationControl interface
' declared beside it.
Option Explicit On 
Option Strict On

Imports rentelin.melbedor.Customizing.FormCustomizing
Namespace Global.rentelin.melbedor.Customizing.Application

    Public Interface Events


#Region "Events"
        Sub Start()
        Sub Close()
        Sub UserLoggedIn(ByVal IdUser As Integer)
        Sub MenuClick(ByVal Name As String, ByVal Menu As Object)
#End Region

        Property ApplicationControl() As ApplicationControl

    End Interface 'Events

End Namespace 'rentelin.melbedor.Customizing.Application
