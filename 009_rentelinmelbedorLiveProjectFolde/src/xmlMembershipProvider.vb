Imports System.Web
Imports System.Web.Security

''' <summary>
''' Membership provider of the portal: checks the login files in App_Data\Logins through the
''' MemberSessionManager and keeps the manager in the session for the pages.
''' </summary>
Public Class xmlMembershipProvider
    Inherits MembershipProvider

    ''' <summary>
    ''' The login check happens in WebpartCompactFramework.MemberSessionManager; this method only
    ''' turns the manager's IsLoggedIn into the provider's answer. The password is handed over
    ''' exactly as typed, with no hashing here, which is why PasswordFormat reports Clear.
    ''' </summary>
    Public Overrides Function ValidateUser(ByVal username As String, ByVal password As String) As Boolean
        Dim oManager As New WebpartCompactFramework.MemberSessionManager(username, password)
        ' Only a successful login writes to the session. A failed attempt leaves in place whatever
        ' manager an earlier login stored under the same key. This needs HttpContext.Current with
        ' session state, so calling ValidateUser outside a request fails at this point.
        If oManager.IsLoggedIn Then
            ' The key string "MemberSessionManager" is the only link to the code that reads the
            ' manager back, so both sides must spell it the same way.
            HttpContext.Current.Session("MemberSessionManager") = oManager
        End If
        ' Returns the same flag that decided the session write, so a True answer goes with a
        ' manager stored in the session.
        Return oManager.IsLoggedIn
    End Function

    ' -----------------------------------------------
    ' Not Supported Functionality
    Public Overrides Property ApplicationName() As String
        Get
            ' Both the getter and the setter throw, so any configuration or caller that reads or
            ' assigns ApplicationName gets NotSupportedException.
            Throw New NotSupportedException
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException
        End Set
    End Property

    ''' <summary>
    ''' Every method below that manages accounts throws NotSupportedException. Users exist only as
    ''' login files and cannot be created, changed, deleted, unlocked, searched, counted or listed
    ''' through this provider.
    ''' </summary>
    Public Overrides Function ChangePassword(ByVal username As String, ByVal oldPassword As String, ByVal newPassword As String) As Boolean
        Throw New NotSupportedException
    End Function

    Public Overrides Function ChangePasswordQuestionAndAnswer(ByVal username As String, ByVal password As String, ByVal newPasswordQuestion As String, ByVal newPasswordAnswer As String) As Boolean
        Throw New NotSupportedException
    End Function

    Public Overrides Function CreateUser(ByVal username As String, ByVal password As String, ByVal email As String, ByVal passwordQuestion As String, ByVal passwordAnswer As String, ByVal isApproved As Boolean, ByVal providerUserKey As Object, ByRef status As MembershipCreateStatus) As MembershipUser
        Throw New NotSupportedException
    End Function

    Public Overrides Function DeleteUser(ByVal username As String, ByVal deleteAllRelatedData As Boolean) As Boolean
        Throw New NotSupportedException
    End Function

    ''' <summary>
    ''' EnablePasswordReset, EnablePasswordRetrieval, RequiresQuestionAndAnswer and
    ''' RequiresUniqueEmail return False instead of throwing, so a control that only asks whether a
    ''' feature exists can still render. The matching methods, such as ResetPassword and
    ''' GetPassword, still throw.
    ''' </summary>
    Public Overrides ReadOnly Property EnablePasswordReset() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property EnablePasswordRetrieval() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Function FindUsersByEmail(ByVal emailToMatch As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
        Throw New NotSupportedException
    End Function

    Public Overrides Function FindUsersByName(ByVal usernameToMatch As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
        Throw New NotSupportedException
    End Function

    Public Overrides Function GetAllUsers(ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
        Throw New NotSupportedException
    End Function

    Public Overrides Function GetNumberOfUsersOnline() As Integer
        Throw New NotSupportedException
    End Function

    Public Overrides Function GetPassword(ByVal username As String, ByVal answer As String) As String
        Throw New NotSupportedException
    End Function

    Public Overloads Overrides Function GetUser(ByVal username As String, ByVal userIsOnline As Boolean) As MembershipUser
        Throw New NotSupportedException
    End Function

    Public Overloads Overrides Function GetUser(ByVal providerUserKey As Object, ByVal userIsOnline As Boolean) As MembershipUser
        Throw New NotSupportedException
    End Function

    Public Overrides Function GetUserNameByEmail(ByVal email As String) As String
        Throw New NotSupportedException
    End Function

    ''' <summary>
    ''' The password policy values (attempt limit, attempt window, minimum length, non-alphanumeric
    ''' count and strength expression) all throw, so a control or validator that reads them fails
    ''' rather than getting a default.
    ''' </summary>
    Public Overrides ReadOnly Property MaxInvalidPasswordAttempts() As Integer
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Overrides ReadOnly Property MinRequiredNonAlphanumericCharacters() As Integer
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Overrides ReadOnly Property MinRequiredPasswordLength() As Integer
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Overrides ReadOnly Property PasswordAttemptWindow() As Integer
        Get
            Throw New NotSupportedException
        End Get
    End Property

    ''' <summary>
    ''' Clear matches what ValidateUser does: the password goes to the manager unchanged.
    ''' </summary>
    Public Overrides ReadOnly Property PasswordFormat() As MembershipPasswordFormat
        Get
            Return MembershipPasswordFormat.Clear
        End Get
    End Property

    Public Overrides ReadOnly Property PasswordStrengthRegularExpression() As String
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Overrides ReadOnly Property RequiresQuestionAndAnswer() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property RequiresUniqueEmail() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Function ResetPassword(ByVal username As String, ByVal answer As String) As String
        Throw New NotSupportedException
    End Function

    Public Overrides Function UnlockUser(ByVal userName As String) As Boolean
        Throw New NotSupportedException
    End Function

    Public Overrides Sub UpdateUser(ByVal user As MembershipUser)
        Throw New NotSupportedException
    End Sub
    ' Not Supported Functionality
    ' ---------------------------------

End Class
