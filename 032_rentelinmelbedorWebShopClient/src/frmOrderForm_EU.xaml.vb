' Builds a two-page order entry form and turns what the user entered into a ShopOrderMessage. The
' constructor fills the stock, manager and country lists from the shared source database, applies
' the given font and localized captions, and sets starting dates. btnNext and btnBack switch
' between the ProjectData and CustomerData panels, set blnLastSite and raise SiteChanged, so a
' host can read IsLastSite after each switch. The host then calls GetShopOrderMessage, which runs
' CheckInput first. Several date and time handlers keep the end moment after the start by
' combining each picker's date with its time text.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports rentelin.melbedor.WebShop.Database


Partial Public Class frmOrderForm_EU
    Inherits UserControl

    ''' <summary>
    ''' Raised on each page switch and at the end of the constructor, always with Nothing as the
    ''' event arguments; handlers find the current page through IsLastSite.
    ''' </summary>
    Public Event SiteChanged(ByVal sender As Object, ByVal e As EventArgs)
    
    ''' <summary>
    ''' True only while the CustomerData panel is showing; btnNext sets it and btnBack clears it.
    ''' </summary>
    Private blnLastSite As Boolean = False

    ''' <summary>
    ''' The font name passed in is applied to the input fields, labels and combos one by one. Any
    ''' control not listed here keeps the font set in its markup.
    ''' </summary>
    Public Sub New(ByVal strFontFamily As String)

        Dim sourcedb As SourceDB
        Dim locText As New LocalizationText
        Dim fontFam As FontFamily

        InitializeComponent()

        sourcedb = Page.GetSourceDB()
        fontFam = New FontFamily(strFontFamily)
        ' When services are switched off, only the label and the delivery and setup boxes are
        ' hidden; the full-service box is left as it is.
        If sourcedb.Settings.ShowService = False Then
            Me.labService.Visibility = Visibility.Collapsed
            Me.cboDeleiery.Visibility = Windows.Visibility.Collapsed
            Me.cboSetup.Visibility = Windows.Visibility.Collapsed
        End If

        ' With one stock or none, the selector is hidden but still filled, and its first entry is
        ' still selected. GetShopOrderMessage therefore still sends that stock's id.
        If sourcedb.Stocks.Count <= 1 Then
            Me.lblStock.Visibility = Visibility.Collapsed
            Me.cboStock.Visibility = Visibility.Collapsed
        End If

        For Each stock As rentelin.melbedor.WebShop.Database.Stock In sourcedb.Stocks
            Me.cboStock.Items.Add(stock)
        Next

        If Me.cboStock.Items.Count > 0 Then
            Me.cboStock.SelectedIndex = 0
        End If


        ' Clear drops any items from the markup before the users are added. With no users the
        ' selector is hidden, and GetShopOrderMessage then sends 0 as the manager id.
        If sourcedb.ejUsers.Count > 0 Then
            Me.cboManager.Items.Clear()
            For Each user As rentelin.melbedor.WebShop.Database.ejUser In sourcedb.ejUsers
                Me.cboManager.Items.Add(user)
            Next
            Me.cboManager.SelectedIndex = 0
        Else
            Me.lblManager.Visibility = Visibility.Collapsed
            Me.cboManager.Visibility = Visibility.Collapsed
        End If

        Me.txtCity.FontFamily = fontFam
        Me.txtCompany.FontFamily = fontFam
        Me.txtCustomerCode.FontFamily = fontFam
        Me.txtFirstname.FontFamily = fontFam
        Me.txtLastname.FontFamily = fontFam
        Me.txtMail.FontFamily = fontFam
        Me.txtPhoneNumber.FontFamily = fontFam
        Me.txtProjectDescription.FontFamily = fontFam
        Me.txtStreet.FontFamily = fontFam
        Me.txtZipCode.FontFamily = fontFam
        Me.txtEndDate.FontFamily = fontFam
        Me.txtStartDate.FontFamily = fontFam

        Me.labCompany.FontFamily = fontFam
        Me.labCompany.Text = locText.GetTextValue(LanguageConstant.Order_Customer_CompanyName)
        Me.labCustomerCode.FontFamily = fontFam
        Me.labCustomerCode.Text = locText.GetTextValue(LanguageConstant.Order_CustomerNumber)
        Me.labFirstname.FontFamily = fontFam
        Me.labFirstname.Text = locText.GetTextValue(LanguageConstant.Order_Customer_FirstName)
        Me.labLastname.FontFamily = fontFam
        Me.labLastname.Text = locText.GetTextValue(LanguageConstant.Order_Customer_LastName)
        Me.labMail.FontFamily = fontFam
        Me.labMail.Text = locText.GetTextValue(LanguageConstant.Order_Customer_Mail)
        Me.labPeriod.FontFamily = fontFam
        Me.labPeriod.Text = locText.GetTextValue(LanguageConstant.Order_Period)
        Me.labPhone.FontFamily = fontFam
        Me.labPhone.Text = locText.GetTextValue(LanguageConstant.Order_Customer_Phone)
        Me.labProjectName.FontFamily = fontFam
        Me.labProjectName.Text = locText.GetTextValue(LanguageConstant.Order_ProjectName)
        Me.labStreet.FontFamily = fontFam
        Me.labStreet.Text = locText.GetTextValue(LanguageConstant.Order_Customer_Street)
        Me.labZipCodeCity.FontFamily = fontFam
        Me.labZipCodeCity.Text = locText.GetTextValue(LanguageConstant.Order_Customer_Zip) + ", " + locText.GetTextValue(LanguageConstant.Order_Customer_City)
        Me.labCountry.FontFamily = fontFam
        Me.labCountry.Text = locText.GetTextValue(LanguageConstant.Order_Customer_Country)
        Me.cboCounty.FontFamily = fontFam
        Me.txtComment.FontFamily = fontFam

        Me.cboEndDate.FontFamily = fontFam
        Me.cboStartDate.FontFamily = fontFam
        Me.lblStock.Text = locText.GetTextValue(LanguageConstant.Order_Stock)
        Me.lblStock.FontFamily = fontFam
        Me.cboStock.FontFamily = fontFam
        ' This caption is a fixed string rather than a value from LocalizationText.
        Me.lblManager.Text = "Bearbeiter"
        Me.lblManager.FontFamily = fontFam
        Me.cboManager.FontFamily = fontFam

        Me.labComment.FontFamily = fontFam
        Me.labComment.Text = locText.GetTextValue(LanguageConstant.Order_Comment)

        Me.labService.FontFamily = fontFam
        Me.labService.Text = locText.GetTextValue(LanguageConstant.Order_Service)
        Me.cboDeleiery.FontFamily = fontFam
        Me.cboDeleiery.Content = locText.GetTextValue(LanguageConstant.Order_Service_Delivery)
        Me.cboSetup.FontFamily = fontFam
        Me.cboSetup.Content = locText.GetTextValue(LanguageConstant.Order_Service_Setup)
        Me.cboFullService.FontFamily = fontFam
        Me.cboFullService.Content = locText.GetTextValue(LanguageConstant.Order_Service_FullService)
        Me.btnNext.Content = locText.GetTextValue(LanguageConstant.Order_Next)
        Me.btnBack.Content = locText.GetTextValue(LanguageConstant.Order_Back)


        ' The first country is selected before the free-text entry is appended, so the free-text
        ' entry is never the default choice.
        For Each contr As rentelin.melbedor.WebShop.Database.Country In sourcedb.Countrys
            Me.cboCounty.Items.Add(contr)
        Next

        If Me.cboCounty.Items.Count > 0 Then
            Me.cboCounty.SelectedIndex = 0
        End If
        
        ' The entry with id -1 marks free country text. Selecting it makes
        ' cboCounty_SelectionChanged swap the combo for txtCountryFree. GetShopOrderMessage reads
        ' the typed text whenever the country id is negative.
        If sourcedb.Settings.EnableFreeCountryText Then
            Dim countryConst As New Country("Other Country ...", -1)
            Me.cboCounty.Items.Add(countryConst)
        End If

        ' Both pickers open InitialLegDays after today. For example, with 3 days and today the
        ' 10th, both show and select the 13th. Assigning SelectedDate here already runs the
        ' SelectedDateChanged handlers below. Those handlers can move the end date one day on when
        ' the time texts do not place the end after the start.
        Me.cboStartDate.DisplayDateStart = (Today.AddDays(sourcedb.Settings.InitialLegDays))
        Me.cboEndDate.DisplayDateStart = Me.cboStartDate.DisplayDateStart
        Me.cboStartDate.SelectedDate = Me.cboStartDate.DisplayDateStart
        Me.cboEndDate.SelectedDate = Me.cboStartDate.DisplayDateStart
        Me.txtCountryFree.FontFamily = fontFam
        Me.cboManager.FontFamily = fontFam
        Me.chkAGBAccept.Content = locText.GetTextValue(LanguageConstant.Order_AGBAccept)
        Me.chkAGBAccept.FontFamily = fontFam
        Me.chkAGBAccept.IsChecked = False
        ' The terms box is shown only when accepting the terms is mandatory, and it always starts
        ' unchecked.
        If rentelin.melbedor.WebShop.Database.MandatoryFields.IsMandatoryField(MandatoryFields.MandatoryField.AGBAccept) Then
            Me.chkAGBAccept.Visibility = Visibility.Visible
        Else
            Me.chkAGBAccept.Visibility = Visibility.Collapsed
        End If


        ' Next stays disabled until txtProjectDescription_TextChanged sees a project name that is
        ' not blank.
        Me.btnNext.IsEnabled = False

        RaiseEvent SiteChanged(Me, Nothing)
    End Sub

    Public Function IsLastSite() As Boolean
        Return (blnLastSite)
    End Function

    ''' <summary>
    ''' Returns Nothing when CheckInput fails; the failing fields are then already marked for the
    ''' user. Otherwise it copies every field into a new message.
    ''' </summary>
    Public Function GetShopOrderMessage() As ShopOrderMessage
        If Me.CheckInput() = False Then
            Return (Nothing)
        End If

        Dim orderMsg As New ShopOrderMessage

        orderMsg.City = Me.txtCity.Text
        orderMsg.Phone = Me.txtPhoneNumber.Text
        orderMsg.CustomerCode = Me.txtCustomerCode.Text
        orderMsg.Email = Me.txtMail.Text
        orderMsg.FirstName = Me.txtFirstname.Text
        orderMsg.LastName = Me.txtLastname.Text
        orderMsg.Line1 = Me.txtStreet.Text
        orderMsg.Name1 = Me.txtCompany.Text
        orderMsg.ProjectName = Me.txtProjectDescription.Text

        orderMsg.Service_Delivery = Me.cboDeleiery.IsChecked
        orderMsg.Service_Setup = Me.cboSetup.IsChecked
        orderMsg.Service_FullService = Me.cboFullService.IsChecked
        orderMsg.Comment = Me.txtComment.Text

        ' If a picker has no date, its variable keeps DateTime.MinValue.
        Dim sDate, eDate As DateTime
        If Me.cboStartDate.SelectedDate Is Nothing = False Then
            sDate = Me.cboStartDate.SelectedDate
        End If
        If Me.cboEndDate.SelectedDate Is Nothing = False Then
            eDate = Me.cboEndDate.SelectedDate
        End If

        ' Each picker's date is joined with its time text and parsed with the current culture. For
        ' example, 12 March 2024 and "14:30" give "2024/3/12 14:30". The end is parsed first. If
        ' that parse fails, neither value changes. If only the start parse fails, the end keeps
        ' its time and the start stays at midnight of its date.
        Try
            eDate = DateTime.Parse(eDate.Year & "/" & eDate.Month & "/" & eDate.Day & " " & Me.txtEndDate.Text)
            sDate = DateTime.Parse(sDate.Year & "/" & sDate.Month & "/" & sDate.Day & " " & Me.txtStartDate.Text)
        Catch ex As Exception

        End Try

        orderMsg.StartDate = sDate
        orderMsg.EndDate = eDate

        orderMsg.Zip = Me.txtZipCode.Text

        ' A country must be selected here; the constructor selects the first one whenever the list
        ' is not empty.
        orderMsg.IdCountry = DirectCast(Me.cboCounty.SelectedItem, Country).IdCountry
        ' Without a selected stock, IdStock keeps the message's default value.
        If Not Me.cboStock.SelectedItem Is Nothing Then
            orderMsg.IdStock = DirectCast(Me.cboStock.SelectedItem, rentelin.melbedor.WebShop.Database.Stock).IdStock
        End If

        If Me.cboManager.Items.Count > 0 AndAlso Not Me.cboManager.SelectedItem Is Nothing Then
            orderMsg.IdUserManager = DirectCast(Me.cboManager.SelectedItem, rentelin.melbedor.WebShop.Database.ejUser).IdUser
        Else
            orderMsg.IdUserManager = 0
        End If

        ' A negative id can only come from the free-text entry added in the constructor.
        If orderMsg.IdCountry < 0 Then
            orderMsg.CountryCaption = Me.txtCountryFree.Text
        Else
            orderMsg.CountryCaption = DirectCast(Me.cboCounty.SelectedItem, Country).Caption
        End If

        Return (orderMsg)
    End Function

    ''' <summary>
    ''' Checks every mandatory field instead of stopping at the first failure, so all problems are
    ''' marked at once. Whitespace-only text counts as empty because it is trimmed. Text fields get
    ''' a light red background, which their GotFocus handlers reset to white.
    ''' </summary>
    Private Function CheckInput() As Boolean
        Dim inputOK As Boolean = True

        If MandatoryFields.IsMandatoryField(MandatoryFields.MandatoryField.CustomerCode) = True AndAlso String.IsNullOrEmpty(Trim(Me.txtCustomerCode.Text)) Then
            Me.txtCustomerCode.Background = New SolidColorBrush(Color.FromArgb(255, 255, 128, 128))
            inputOK = False
        End If

        If MandatoryFields.IsMandatoryField(MandatoryFields.MandatoryField.Name1) = True AndAlso String.IsNullOrEmpty(Trim(Me.txtCompany.Text)) Then
            Me.txtCompany.Background = New SolidColorBrush(Color.FromArgb(255, 255, 128, 128))
            inputOK = False
        End If

        If MandatoryFields.IsMandatoryField(MandatoryFields.MandatoryField.LastName) = True AndAlso String.IsNullOrEmpty(Trim(Me.txtLastname.Text)) Then
            Me.txtLastname.Background = New SolidColorBrush(Color.FromArgb(255, 255, 128, 128))
            inputOK = False
        End If

        If MandatoryFields.IsMandatoryField(MandatoryFields.MandatoryField.FirstName) = True AndAlso String.IsNullOrEmpty(Trim(Me.txtFirstname.Text)) Then
            Me.txtFirstname.Background = New SolidColorBrush(Color.FromArgb(255, 255, 128, 128))
            inputOK = False
        End If

        If MandatoryFields.IsMandatoryField(MandatoryFields.MandatoryField.Street) = True AndAlso String.IsNullOrEmpty(Trim(Me.txtStreet.Text)) Then
            Me.txtStreet.Background = New SolidColorBrush(Color.FromArgb(255, 255, 128, 128))
            inputOK = False
        End If

        If MandatoryFields.IsMandatoryField(MandatoryFields.MandatoryField.Zip) = True AndAlso String.IsNullOrEmpty(Trim(Me.txtZipCode.Text)) Then
            Me.txtZipCode.Background = New SolidColorBrush(Color.FromArgb(255, 255, 128, 128))
            inputOK = False
        End If

        If MandatoryFields.IsMandatoryField(MandatoryFields.MandatoryField.City) = True AndAlso String.IsNullOrEmpty(Trim(Me.txtCity.Text)) Then
            Me.txtCity.Background = New SolidColorBrush(Color.FromArgb(255, 255, 128, 128))
            inputOK = False
        End If

        MandatoryFields.IsMandatoryField(MandatoryFields.MandatoryField.Country)

        If MandatoryFields.IsMandatoryField(MandatoryFields.MandatoryField.Phone) = True AndAlso String.IsNullOrEmpty(Trim(Me.txtPhoneNumber.Text)) Then
            Me.txtPhoneNumber.Background = New SolidColorBrush(Color.FromArgb(255, 255, 128, 128))
            inputOK = False
        End If

        If MandatoryFields.IsMandatoryField(MandatoryFields.MandatoryField.Mail) = True Then
            If String.IsNullOrEmpty(Trim(Me.txtMail.Text)) Then
                Me.txtMail.Background = New SolidColorBrush(Color.FromArgb(255, 255, 128, 128))
                inputOK = False
            Else
                Dim indexOf_At, indexOf_Point As Integer
                indexOf_At = Me.txtMail.Text.IndexOf("@")
                If indexOf_At > 0 Then
                    indexOf_Point = Me.txtMail.Text.Substring(indexOf_At).IndexOf(".")
                    If indexOf_Point < 0 Then
                        Me.txtMail.Background = New SolidColorBrush(Color.FromArgb(255, 255, 128, 128))
                        Me.txtMail.SelectAll()
                        inputOK = False
                    End If
                Else
                    Me.txtMail.Background = New SolidColorBrush(Color.FromArgb(255, 255, 128, 128))
                    Me.txtMail.SelectAll()
                    inputOK = False
                End If
            End If
        End If

        ' An unaccepted terms box turns its text red; chkAGBAccept_Checked turns it black again.
        If MandatoryFields.IsMandatoryField(MandatoryFields.MandatoryField.AGBAccept) = True Then
            If Not Me.chkAGBAccept.IsChecked Then
                Me.chkAGBAccept.Foreground = New SolidColorBrush(Color.FromArgb(255, 255, 0, 0))
                inputOK = False
            End If
        End If

        Return (inputOK)
    End Function

    ''' <summary>
    ''' Moves to the customer page. GetShopOrderMessage is meant to be called once IsLastSite
    ''' reports True.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnNext.Click
        Me.ProjectData.Visibility = Windows.Visibility.Collapsed
        Me.CustomerData.Visibility = Windows.Visibility.Visible
        blnLastSite = True


        RaiseEvent SiteChanged(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Returns to the project page without clearing anything that was entered.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnBack.Click
        Me.CustomerData.Visibility = Windows.Visibility.Collapsed
        Me.ProjectData.Visibility = Windows.Visibility.Visible
        blnLastSite = False

        RaiseEvent SiteChanged(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Full service implies delivery and setup, so both are forced on and locked.
    ''' </summary>
    Private Sub cboFullService_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cboFullService.Checked
        Me.cboDeleiery.IsChecked = True : Me.cboDeleiery.IsEnabled = False
        Me.cboSetup.IsChecked = True : Me.cboSetup.IsEnabled = False
    End Sub

    ''' <summary>
    ''' Unchecking full service clears delivery and setup even if they were ticked before full
    ''' service was chosen, then unlocks them.
    ''' </summary>
    Private Sub cboFullService_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cboFullService.Unchecked
        Me.cboDeleiery.IsChecked = False : Me.cboDeleiery.IsEnabled = True
        Me.cboSetup.IsChecked = False : Me.cboSetup.IsEnabled = True
    End Sub

    ''' <summary>
    ''' The end picker cannot show days before the new start date. If either date is missing or a
    ''' time text does not parse, nothing else changes. If the end is not after the start, the end
    ''' moves to the day after the start's date. For example, start 12th 10:00 and end 12th 09:00
    ''' give an end on the 13th. That new date fires cboEndDate_SelectedDateChanged. The check there
    ''' then passes, because any time on the next day lies after the start.
    ''' </summary>
    Private Sub cboStartDate_SelectedDateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cboStartDate.SelectedDateChanged
        Me.cboEndDate.DisplayDateStart = Me.cboStartDate.SelectedDate

        If Not Me.cboStartDate.SelectedDate.HasValue OrElse Not Me.cboEndDate.SelectedDate.HasValue Then
            Return
        End If

		Dim sDate, eDate As DateTime

		Try
			sDate = DateTime.Parse(Me.cboStartDate.SelectedDate.Value.Year & "/" & Me.cboStartDate.SelectedDate.Value.Month & "/" & Me.cboStartDate.SelectedDate.Value.Day & " " & Me.txtStartDate.Text)
			eDate = DateTime.Parse(Me.cboEndDate.SelectedDate.Value.Year & "/" & Me.cboEndDate.SelectedDate.Value.Month & "/" & Me.cboEndDate.SelectedDate.Value.Day & " " & Me.txtEndDate.Text)
		Catch ex As Exception
			Return
		End Try

		If sDate >= eDate Then
			Me.cboEndDate.SelectedDate = sDate.Date.AddDays(1)
		End If
    End Sub

	''' <summary>
	''' Applies the same ordering rule as the start handler when the end date changes, but leaves
	''' DisplayDateStart alone.
	''' </summary>
	Private Sub cboEndDate_SelectedDateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cboEndDate.SelectedDateChanged
        If Not Me.cboStartDate.SelectedDate.HasValue OrElse Not Me.cboEndDate.SelectedDate.HasValue Then
            Return
        End If

		Dim sDate, eDate As DateTime

		Try
			sDate = DateTime.Parse(Me.cboStartDate.SelectedDate.Value.Year & "/" & Me.cboStartDate.SelectedDate.Value.Month & "/" & Me.cboStartDate.SelectedDate.Value.Day & " " & Me.txtStartDate.Text)
			eDate = DateTime.Parse(Me.cboEndDate.SelectedDate.Value.Year & "/" & Me.cboEndDate.SelectedDate.Value.Month & "/" & Me.cboEndDate.SelectedDate.Value.Day & " " & Me.txtEndDate.Text)
		Catch ex As Exception
			Return
		End Try

		If sDate >= eDate Then
			Me.cboEndDate.SelectedDate = sDate.Date.AddDays(1)
		End If
	End Sub

	''' <summary>
	''' An empty time becomes "00:00", with no ordering check until the next change. A time that
	''' fails to parse is selected and focused again for correction. A missing picker date raises an
	''' error inside the Try and takes the same path. Otherwise the end date moves to the next day
	''' when the end is not after the start.
	''' </summary>
	Private Sub txtEndDate_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtEndDate.LostFocus
		If String.IsNullOrEmpty(Me.txtEndDate.Text) Then
			Me.txtEndDate.Text = "00:00"
			Return 
		End If
		Dim sDate, eDate As DateTime

		Try
			sDate = DateTime.Parse(Me.cboStartDate.SelectedDate.Value.Year & "/" & Me.cboStartDate.SelectedDate.Value.Month & "/" & Me.cboStartDate.SelectedDate.Value.Day & " " & Me.txtStartDate.Text)
			eDate = DateTime.Parse(Me.cboEndDate.SelectedDate.Value.Year & "/" & Me.cboEndDate.SelectedDate.Value.Month & "/" & Me.cboEndDate.SelectedDate.Value.Day & " " & Me.txtEndDate.Text)
		Catch ex As Exception
			Me.txtEndDate.SelectAll() : Me.txtEndDate.Focus()
			Return
		End Try
		

		If sDate >= eDate Then
			Me.cboEndDate.SelectedDate = sDate.Date.AddDays(1)
		End If
	End Sub

	''' <summary>
	''' Works like txtEndDate_LostFocus but returns the user to the start time box. Moving the end
	''' date by a day leaves both time texts unchanged.
	''' </summary>
	Private Sub txtStartDate_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtStartDate.LostFocus
		If String.IsNullOrEmpty(Me.txtStartDate.Text) Then
			Me.txtStartDate.Text = "00:00"
			Return
		End If
		Dim sDate, eDate As DateTime

		Try
			sDate = DateTime.Parse(Me.cboStartDate.SelectedDate.Value.Year & "/" & Me.cboStartDate.SelectedDate.Value.Month & "/" & Me.cboStartDate.SelectedDate.Value.Day & " " & Me.txtStartDate.Text)
			eDate = DateTime.Parse(Me.cboEndDate.SelectedDate.Value.Year & "/" & Me.cboEndDate.SelectedDate.Value.Month & "/" & Me.cboEndDate.SelectedDate.Value.Day & " " & Me.txtEndDate.Text)
		Catch ex As Exception
			Me.txtStartDate.SelectAll() : Me.txtStartDate.Focus()
			Return
		End Try

		If sDate >= eDate Then
			Me.cboEndDate.SelectedDate = sDate.Date.AddDays(1)
		End If
	End Sub

    ''' <summary>
    ''' The project name is the only condition for leaving the first page.
    ''' </summary>
    Private Sub txtProjectDescription_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtProjectDescription.TextChanged
        Me.btnNext.IsEnabled = Not String.IsNullOrEmpty(Trim(Me.txtProjectDescription.Text))
    End Sub

    ''' <summary>
    ''' SelectedIndex is checked first, because SelectedItem is Nothing when nothing is selected.
    ''' Only the negative-id entry swaps in the free-text box.
    ''' </summary>
    Private Sub cboCounty_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cboCounty.SelectionChanged
        If Me.cboCounty.SelectedIndex >= 0 Then
            If DirectCast(Me.cboCounty.SelectedItem, Country).IdCountry < 0 Then
                Me.cboCounty.Visibility = Windows.Visibility.Collapsed
                Me.txtCountryFree.Visibility = Windows.Visibility.Visible
                Me.txtCountryFree.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blank free text brings the combo back with the first country selected. Non-blank text keeps
    ''' the free-text entry selected, so the typed country is what gets sent.
    ''' </summary>
    Private Sub txtCountryFree_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtCountryFree.LostFocus
        If String.IsNullOrEmpty(Trim(Me.txtCountryFree.Text)) Then
            Me.cboCounty.Visibility = Windows.Visibility.Visible
            Me.txtCountryFree.Visibility = Windows.Visibility.Collapsed
            Me.cboCounty.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Resets the marking from CheckInput to white when the user returns to the field; the handlers
    ''' below do the same for their own fields.
    ''' </summary>
    Private Sub txtCity_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtCity.GotFocus
        Me.txtCity.Background = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
    End Sub

    Private Sub txtCompany_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtCompany.GotFocus
        Me.txtCompany.Background = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
    End Sub

    Private Sub txtCustomerCode_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtCustomerCode.GotFocus
        Me.txtCustomerCode.Background = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
    End Sub

    Private Sub txtFirstname_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtFirstname.GotFocus
        Me.txtFirstname.Background = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
    End Sub

    Private Sub txtLastname_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtLastname.GotFocus
        Me.txtLastname.Background = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
    End Sub

    Private Sub txtMail_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtMail.GotFocus
        Me.txtMail.Background = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
    End Sub

    Private Sub txtPhoneNumber_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtPhoneNumber.GotFocus
        Me.txtPhoneNumber.Background = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
    End Sub

    Private Sub txtStreet_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtStreet.GotFocus
        Me.txtStreet.Background = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
    End Sub

    Private Sub txtZipCode_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtZipCode.GotFocus
        Me.txtZipCode.Background = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255))
    End Sub

    ''' <summary>
    ''' Restores the black text after CheckInput turned it red for a missing acceptance.
    ''' </summary>
    Private Sub chkAGBAccept_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles chkAGBAccept.Checked
        Me.chkAGBAccept.Foreground = New SolidColorBrush(Color.FromArgb(255, 0, 0, 0))
    End Sub
End Class
