' Picks a concrete Messenger implementation from a MessengerProvider value and holds it, so
' callers work only against the Messenger interface through ActiveMessenger.
Option Strict On
Imports Microsoft.Win32.Registry
Imports Microsoft.Win32

Public Class Application

    Public pActiveMessenger As Messenger
    Public Sub New(ByVal Provider As MessengerProvider)
        ' Only WindowsMessengerAPI1 is matched, so any other provider value leaves
        ' pActiveMessenger as Nothing until ActiveMessenger is set.
        Select Case Provider
            Case MessengerProvider.WindowsMessengerAPI1
                pActiveMessenger = New MessengerAPI1
        End Select
    End Sub
    Public Sub New(ByVal Provider As MessengerProvider, ByVal strContact As String)
        Select Case Provider
            Case MessengerProvider.WindowsMessengerAPI1
                pActiveMessenger = New MessengerAPI1(strContact)
        End Select
    End Sub

    Public Property ActiveMessenger() As Messenger
        Get
            Return pActiveMessenger
        End Get
        Set(ByVal Value As Messenger)
            pActiveMessenger = Value
        End Set
    End Property

    Public Enum MessengerProvider
        WindowsMessengerAPI1 = 0
    End Enum
End Class
