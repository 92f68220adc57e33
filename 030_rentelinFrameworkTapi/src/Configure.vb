''' <summary>
''' A settings dialog that copies a Phone's Settings into its controls, writes the edited values
''' back on OK, and then calls Phone.SetProvider with the chosen device id and provider. Use the
''' constructor that takes a Phone: it fills the provider combo from phone.Providers and selects the
''' stored entry, and both Load and OK rely on Phone being set. When blnOS5 is False, each combo
''' entry carries its device id in parentheses, such as "Line (3)", and OK splits that text back
''' apart. Cancel closes the dialog without writing anything.
''' </summary>
Public Class Configure

#Region "Declaration"
        Public Phone As Phone
#End Region

    Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Sub New(ByVal phone As Phone)

        Me.New()

        Me.Phone = phone

        cboProvider.DataSource = phone.Providers
        SetProvider(phone.Settings.Provider, phone.Settings.DeviceId)
        txtPrefix.Text = phone.Settings.Prefix
        txtDigitsInExtension.Text = CStr(phone.Settings.DigitsInExtension)
        txtDigitsToTruncate.Text = CStr(phone.Settings.DigitsToTruncate)
        txtInternationalDialPrefix.Text = phone.Settings.InternationalDialPrefix
        chkNoMSTapi.Checked = phone.Settings.blnNoMSTapiDll
        chkActivity.Checked = phone.Settings.blnAutoActivity
    End Sub

#Region "Sub/Function"

    ''' <summary>
    ''' Without blnOS5 the stored name is matched in the "name (id)" form, so provider "X" with
    ''' device 2 is looked up as "X (2)". If no item matches, the current selection is left
    ''' unchanged.
    ''' </summary>
    Private Sub SetProvider(ByVal strProvider As String, ByVal intDeviceId As Integer)
        If Me.Phone.blnOS5 = False Then
            strProvider = strProvider & " (" & intDeviceId & ")"
        End If
        For Each objProvider As Object In cboProvider.Items
            If objProvider.ToString.Equals(strProvider) Then
                cboProvider.SelectedItem = objProvider
            End If
        Next

    End Sub

#End Region
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Digit counts that are not numeric fall back to "0" so that the CInt calls below get text
        ' they can convert.
        If IsNumeric(txtDigitsInExtension.Text) = False Then
            txtDigitsInExtension.Text = "0"
        End If
        If IsNumeric(txtDigitsToTruncate.Text) = False Then
            txtDigitsToTruncate.Text = "0"
        End If

        With Me.Phone.Settings
            If Me.Phone.blnOS5 Then
                .Provider = cboProvider.SelectedItem.ToString
            Else
                .Provider = CStr(cboProvider.SelectedItem).Substring(0, cboProvider.SelectedItem.ToString.IndexOf(" ("))
                .DeviceId = CInt(cboProvider.SelectedItem.ToString.Substring(cboProvider.SelectedItem.ToString.IndexOf("(") + 1, cboProvider.SelectedItem.ToString.IndexOf(")") - (cboProvider.SelectedItem.ToString.IndexOf("(") + 1)))
            End If
            .Prefix = txtPrefix.Text
            .DigitsInExtension = CInt(txtDigitsInExtension.Text)
            .DigitsToTruncate = CInt(txtDigitsToTruncate.Text)
            .InternationalDialPrefix = txtInternationalDialPrefix.Text
            .blnNoMSTapiDll = chkNoMSTapi.Checked
            Me.Phone.Settings.blnAutoActivity = chkActivity.Checked
        End With
        ' In the blnOS5 branch, DeviceId is not changed, so the previous value is passed here.
        Me.Phone.SetProvider(Me.Phone.Settings.DeviceId, Me.Phone.Settings.Provider)

        Me.Close()

    End Sub

    Private Sub Configure_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The auto-activity checkbox is shown only when the activity module is enabled, but OK
        ' saves its value either way.
        Me.chkActivity.Visible = Me.Phone.Settings.blnEnabledModuleActivity


    End Sub

End Class
