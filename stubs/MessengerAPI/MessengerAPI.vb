' Stand-in for the Windows Messenger COM API (the MessengerAPI interop) that part 019 calls: only its
' members. Like the one running messenger behind every COM object, the sign-in and the contact list
' are shared by all MessengerClass objects. Tests change them with SignIn, SignOut and SetStatus; a run
' names a state file in MESSENGERAPI_STATE (first line the own sign-in name, empty when signed out, then
' one "name=status" line per contact, status as in MISTATUS without its prefix), read again when it
' changes. Each instant message window opened is recorded in MessagesOpened and printed.

Public Enum MISTATUS
    MISTATUS_UNKNOWN
    MISTATUS_OFFLINE
    MISTATUS_ONLINE
    MISTATUS_INVISIBLE
    MISTATUS_BUSY
    MISTATUS_BE_RIGHT_BACK
    MISTATUS_IDLE
    MISTATUS_AWAY
    MISTATUS_ON_THE_PHONE
    MISTATUS_OUT_TO_LUNCH
    MISTATUS_LOCAL_FINDING_SERVER
    MISTATUS_LOCAL_CONNECTING_TO_SERVER
    MISTATUS_LOCAL_SYNCHRONIZING_WITH_SERVER
    MISTATUS_LOCAL_DISCONNECTING_FROM_SERVER
End Enum

Public Interface IMessengerContact
    ReadOnly Property SigninName() As String
    ReadOnly Property Status() As MISTATUS
End Interface

Public Interface Messenger
    Event OnContactStatusChange(ByVal pMContact As Object, ByVal mStatus As MISTATUS)
    Event OnSignin(ByVal hr As Integer)
    Event OnSignout()
    Function GetContact(ByVal bstrSigninName As String, ByVal bstrServiceId As String) As Object
    Sub InstantMessage(ByVal vContact As Object)
    ReadOnly Property MySigninName() As String
End Interface

Public Class MessengerContact
    Implements IMessengerContact
    Private ReadOnly _name As String
    Friend _status As MISTATUS

    Friend Sub New(ByVal name As String)
        _name = name
    End Sub

    Public ReadOnly Property SigninName() As String Implements IMessengerContact.SigninName
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Status() As MISTATUS Implements IMessengerContact.Status
        Get
            Return _status
        End Get
    End Property
End Class

Public Class MessengerClass
    Implements Messenger

    Private Shared ReadOnly All As New List(Of MessengerClass)
    Private Shared ReadOnly Contacts As New Dictionary(Of String, MessengerContact)(StringComparer.OrdinalIgnoreCase)
    Private Shared _signinName As String
    Public Shared ReadOnly MessagesOpened As New List(Of String)
    Private Shared ReadOnly StateFile As String = Environment.GetEnvironmentVariable("MESSENGERAPI_STATE")
    Private Shared _stateRead As Date
    Private Shared _watch As Threading.Timer

    Public Event OnContactStatusChange(ByVal pMContact As Object, ByVal mStatus As MISTATUS) Implements Messenger.OnContactStatusChange
    Public Event OnSignin(ByVal hr As Integer) Implements Messenger.OnSignin
    Public Event OnSignout() Implements Messenger.OnSignout

    Public Sub New()
        SyncLock All
            All.Add(Me)
            If StateFile <> "" AndAlso _watch Is Nothing Then
                ReadState()
                _watch = New Threading.Timer(Sub() ReadState(), Nothing, 300, 300)
            End If
        End SyncLock
    End Sub

    Public Function GetContact(ByVal bstrSigninName As String, ByVal bstrServiceId As String) As Object Implements Messenger.GetContact
        SyncLock All
            If Not Contacts.ContainsKey(bstrSigninName) Then Throw New ArgumentException("No such contact: " & bstrSigninName)
            Return Contacts(bstrSigninName)
        End SyncLock
    End Function

    Public Sub InstantMessage(ByVal vContact As Object) Implements Messenger.InstantMessage
        Dim name As String = CType(vContact, IMessengerContact).SigninName
        SyncLock All
            MessagesOpened.Add(name)
        End SyncLock
        Console.WriteLine("[Messenger] instant message window opened for " & name)
    End Sub

    ''' <summary>Throws when signed out, as the COM server does.</summary>
    Public ReadOnly Property MySigninName() As String Implements Messenger.MySigninName
        Get
            If _signinName Is Nothing Then Throw New InvalidOperationException("Not signed in")
            Return _signinName
        End Get
    End Property

    Public Shared Sub SignIn(ByVal name As String)
        _signinName = name
        For Each m In Snapshot()
            m.RaiseOnSignin(0)
        Next
    End Sub

    Public Shared Sub SignOut()
        _signinName = Nothing
        For Each m In Snapshot()
            m.RaiseOnSignout()
        Next
    End Sub

    ''' <summary>Adds the contact when new; a changed status goes to every messenger's OnContactStatusChange.</summary>
    Public Shared Sub SetStatus(ByVal name As String, ByVal status As MISTATUS)
        Dim contact As MessengerContact = Nothing
        SyncLock All
            If Not Contacts.TryGetValue(name, contact) Then
                contact = New MessengerContact(name)
                Contacts.Add(name, contact)
            ElseIf contact._status = status Then
                Return
            End If
            contact._status = status
        End SyncLock
        For Each m In Snapshot()
            m.RaiseOnContactStatusChange(contact, status)
        Next
    End Sub

    Private Shared Function Snapshot() As MessengerClass()
        SyncLock All
            Return All.ToArray()
        End SyncLock
    End Function

    Private Sub RaiseOnSignin(ByVal hr As Integer)
        RaiseEvent OnSignin(hr)
    End Sub

    Private Sub RaiseOnSignout()
        RaiseEvent OnSignout()
    End Sub

    Private Sub RaiseOnContactStatusChange(ByVal contact As Object, ByVal status As MISTATUS)
        RaiseEvent OnContactStatusChange(contact, status)
    End Sub

    ''' <summary>A file that cannot be read yet (being written) is read again on the next tick.</summary>
    Private Shared Sub ReadState()
        Try
            Dim changed As Date = IO.File.GetLastWriteTimeUtc(StateFile)
            If Not IO.File.Exists(StateFile) OrElse changed = _stateRead Then Return
            Dim lines() As String = IO.File.ReadAllLines(StateFile)
            _stateRead = changed
            For Each line In lines.Skip(1)
                Dim parts() As String = line.Split("="c)
                If parts.Length = 2 Then SetStatus(parts(0).Trim(), CType([Enum].Parse(GetType(MISTATUS), "MISTATUS_" & parts(1).Trim(), True), MISTATUS))
            Next
            Dim own As String = If(lines.Length > 0, lines(0).Trim(), "")
            If own = "" AndAlso _signinName IsNot Nothing Then
                SignOut()
            ElseIf own <> "" AndAlso own <> _signinName Then
                SignIn(own)
            End If
        Catch ex As Exception
            Console.Error.WriteLine("[Messenger] " & StateFile & ": " & ex.Message)
        End Try
    End Sub
End Class
