' Sends text messages through a provider object created by name from an assembly, converting phone
' numbers to an international form first. A constructor creates the provider instance, and
' InitProps then fills in its login, password, path and sender number. SendMessage converts the
' recipient number and passes it with the text to the provider's Send, opening frmMessage when no
' text is given. Number conversion strips separator characters, takes a dialling prefix from the
' current culture, and removes a character outside 1-9 that directly follows that prefix. Both
' SendMessage overloads do nothing while the provider is Nothing.
Imports System.Environment
Imports System.Reflection
Imports System.Globalization
Public Class Application
    Private pActiveSMSProvider As SMSProvider

    Sub New(ByVal ProviderDll As IO.FileInfo, ByVal Provider As String, ByVal Login As String, ByVal Password As String, ByVal ExecPath As String, ByVal FromNumber As String)
        ' A missing file leaves the provider Nothing without calling InitProps, so no message box
        ' appears and later sends are skipped silently.
        If Not ProviderDll.Exists Then
            Exit Sub
        End If
        ' The type name is built from Provider and looked up ignoring case. If no such type
        ' exists, CreateInstance returns Nothing, which InitProps then reports.
        pActiveSMSProvider = CType(Assembly.LoadFrom(ProviderDll.FullName).CreateInstance("rentelin.melbedor.sms." + Provider + ".Provider", True), SMSProvider)
        InitProps(Login, Password, FromNumber, ExecPath)

    End Sub

    Sub New(ByVal ProviderDll As [Assembly], ByVal Provider As String, ByVal Login As String, ByVal Password As String, ByVal ExecPath As String, ByVal FromNumber As String)
        pActiveSMSProvider = CType(ProviderDll.CreateInstance("rentelin.melbedor.sms." + Provider + ".Provider", True), SMSProvider)
        InitProps(Login, Password, FromNumber, ExecPath)
    End Sub

    Sub InitProps(ByVal Login As String, ByVal Password As String, ByVal FromNumber As String, ByVal ExecPath As String)
        If pActiveSMSProvider Is Nothing Then
            Dim Caption As String = "Send Text Message "
            MessageBox.Show("The Text Message could not be sent. Please check your settings.", Caption, MessageBoxButtons.OK)
            Exit Sub
        End If
        pActiveSMSProvider.Login = Login
        pActiveSMSProvider.Password = Password
        pActiveSMSProvider.ExecPath = ExecPath
        ' The sender number goes through the same conversion as recipients, so input shorter than
        ' six characters becomes "".
        pActiveSMSProvider.FromNumber = GetInternationalPhone(FromNumber, GetCurrentCountryPrefix)
    End Sub

    Property ActiveSMSProvider() As SMSProvider
        Get
            Return pActiveSMSProvider
        End Get
        Set(ByVal Value As SMSProvider)
            pActiveSMSProvider = Value
        End Set
    End Property

    Sub SendMessage(ByVal Number As String, ByVal Message As String)
        If pActiveSMSProvider Is Nothing Then
            Exit Sub
        End If

        Dim strMessage As String = Message
        ' Nothing also compares equal to "" here, so a missing text makes the user type one. If
        ' the dialog closes without Send, the text stays empty and nothing is sent.
        If strMessage = "" Then
            strMessage = GetMessage()
            If strMessage = "" Then
                Exit Sub
            End If
        End If

        pActiveSMSProvider.Send(GetInternationalPhone(Number, GetCurrentCountryPrefix), strMessage)

    End Sub

    Function GetCurrentCountryPrefix() As String
        ' Only these three culture names get a prefix. Any other culture yields Nothing, which
        ' GetInternationalPhone takes as a signal to return the stripped digits unprefixed.
        Select Case System.Globalization.CultureInfo.CurrentCulture.Name.ToLower
            Case "de-de"
                Return "+49"
            Case "de-ch"
                Return "+41"
            Case "de-at"
                Return "+43"

        End Select

        Return Nothing
    End Function


    Sub SendMessage(ByVal Number As String)
        If pActiveSMSProvider Is Nothing Then
            Exit Sub
        End If

        Dim strMessage As String = GetMessage()
        If strMessage = "" Then
            Exit Sub
        End If

        pActiveSMSProvider.Send(GetInternationalPhone(Number, GetCurrentCountryPrefix), strMessage)

    End Sub


    Private Function GetMessage() As String
        Dim frmV As New frmMessage
        ' These limits must be set before ShowDialog, because the form's Load handler copies them
        ' into its controls.
        frmV.MessageLenMax = pActiveSMSProvider.MaxSize
        frmV.CharTable = pActiveSMSProvider.CharTable
        frmV.ShowDialog()

        ' Message is filled only when Send is pressed, so closing the dialog any other way returns
        ' Nothing.
        Dim strMessage As String = frmV.Message
        frmV.Dispose()
        Return strMessage
    End Function

    Private Sub Test()

    End Sub


    Private Function GetInternationalPhone(ByVal strNumber As String, ByVal strIntPrefix As String) As String
        ' The length check runs on the raw input, before separators are stripped. Example with
        ' prefix "+49": "0171 1234567" becomes "01711234567", which does not start with "+49", so
        ' it is prefixed to "+4901711234567", and GetCleanUpPrefix drops the 0 to give
        ' "+491711234567".
        If strNumber.Length < 6 Then
            Return ""
        End If
        Dim strNr As String = GetNumberWithoutSpecChar(strNumber)
        If strIntPrefix Is Nothing Then
            Return strNr
        End If

        ' Prefixes are treated as exactly three characters long, so index 3 is the first character
        ' after the prefix.
        If strNr.Substring(0, 3) = strIntPrefix Then
            Return GetCleanUpPrefix(strNr, strIntPrefix)
        Else
            strNr = strIntPrefix + strNr
            Return GetCleanUpPrefix(strNr, strIntPrefix)
        End If

    End Function

    Private Function GetCleanUpPrefix(ByVal strNr As String, ByVal strIntPrefix As String) As String
        ' A character other than 1-9 right after the prefix, such as the 0 in the example above,
        ' is dropped by keeping everything from index 4.
        If IsInternationalWithoutLeadingDigit(strNr) Then
            Return strNr
        Else
            'else remove digit
            Return strIntPrefix + strNr.Substring(4)
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the input has at least six characters and its stripped form starts
    ''' with "+" and has 1-9 at index 3.
    ''' </summary>
    Private Function IsInternationalPrefix(ByVal strNumber As String) As Boolean
        If strNumber.Length < 6 Then
            Return False
        End If
        Dim strNr As String = GetNumberWithoutSpecChar(strNumber)
        If strNr.Substring(0, 1) <> "+" Then
            Return False
        End If

        Return IsInternationalWithoutLeadingDigit(strNr)

    End Function

    Function GetNumberWithoutSpecChar(ByVal strNumber As String) As String
        ' Only these six characters are removed; a leading "+", letters and dots stay in the
        ' result.
        Return strNumber.Replace(" ", "").Replace("/", "").Replace("\", "").Replace("(", "").Replace(")", "").Replace("-", "")
    End Function


    Private Function IsInternationalWithoutLeadingDigit(ByVal strNr As String) As Boolean
        'only a digit
        If Not (Asc(strNr.Substring(3, 1)) >= Asc("1") And Asc(strNr.Substring(3, 1)) <= Asc("9")) Then
            Return False
        End If

        'no local prefix = only digit
        Return True
    End Function

End Class
