' Builds a two-page order form (project data, then customer data) and turns its inputs into a
' ShopOrderMessage. The constructor hides controls the shop settings or stock list make pointless,
' fills the stock and country pickers, and applies one caller-chosen font and localized captions.
' Next and Back swap the two panels, update the last-page flag, and raise SiteChanged so a host
' can read IsLastSite and react. The host calls GetShopOrderMessage to collect every field at
' once, whichever page is showing.
Imports System.Windows.Controls
Imports rentelin.melbedor.WebShop.Database

Partial Public Class frmOrderForm_UK

    Public Sub New(ByVal strFontFamily As String)
        InitializeComponent()
        Dim locText As New LocalizationText
        Dim db As SourceDB = Page.GetSourceDB
        ' One FontFamily is built from the caller's name and shared by every text control below,
        ' so a single argument restyles the whole form.
        Dim fontfamily As New Windows.Media.FontFamily(strFontFamily)
        ' When the service option is off, the delivery and setup check boxes are only hidden.
        ' GetShopOrderMessage still reads their IsChecked state.
        If Not db.Settings.ShowService Then
            labService.Visibility = Windows.Visibility.Collapsed
            cboDeleiery.Visibility = Windows.Visibility.Collapsed
            cboSetup.Visibility = Windows.Visibility.Collapsed
        End If
        ' With exactly one stock the picker is hidden but still filled and preselected below, so
        ' that stock's id is still sent without the user seeing a choice.
        If db.Stocks.Count <= 1 Then
            lblStock.Visibility = Windows.Visibility.Collapsed
            cboStock.Visibility = Windows.Visibility.Collapsed
        End If
        For Each s In db.Stocks
            cboStock.Items.Add(s)
        Next
        ' Preselecting the first entry keeps SelectedItem set, so GetShopOrderMessage sends that
        ' stock's IdStock.
        If cboStock.Items.Count > 0 Then
            cboStock.SelectedIndex = 0
        End If

        txtZipCode.FontFamily = fontfamily
        txtAddress_2.FontFamily = fontfamily
        txtCity.FontFamily = fontfamily
        txtCompany.FontFamily = fontfamily
        txtCounty.FontFamily = fontfamily
        txtCustomerCode.FontFamily = fontfamily
        txtFirstname.FontFamily = fontfamily
        txtLastname.FontFamily = fontfamily
        txtMail.FontFamily = fontfamily
        txtPhoneNumber.FontFamily = fontfamily
        txtProjectDescription.FontFamily = fontfamily
        txtStreet.FontFamily = fontfamily

        lblAdressSecond.FontFamily = fontfamily
        lblAdressSecond.Text = locText.GetTextValue(LanguageConstant.LblAdressSecond)
        lblCity.FontFamily = fontfamily
        lblCity.Text = locText.GetTextValue(LanguageConstant.LblCity)
        lblCompany.FontFamily = fontfamily
        lblCompany.Text = locText.GetTextValue(LanguageConstant.LblCompany)
        lblCountry.FontFamily = fontfamily
        lblCountry.Text = locText.GetTextValue(LanguageConstant.LblCountry)
        lblZipCode.FontFamily = fontfamily
        lblZipCode.Text = locText.GetTextValue(LanguageConstant.LblZipCode)
        lblCustomercode.FontFamily = fontfamily
        lblCustomercode.Text = locText.GetTextValue(LanguageConstant.LblCustomercode)
        lblFirstname.FontFamily = fontfamily
        lblFirstname.Text = locText.GetTextValue(LanguageConstant.LblFirstname)
        lblLastname.FontFamily = fontfamily
        lblLastname.Text = locText.GetTextValue(LanguageConstant.LblLastname)
        lblMail.FontFamily = fontfamily
        lblMail.Text = locText.GetTextValue(LanguageConstant.LblMail)
        lblPeriod.FontFamily = fontfamily
        lblPeriod.Text = locText.GetTextValue(LanguageConstant.LblPeriod)
        lblPhone.FontFamily = fontfamily
        lblPhone.Text = locText.GetTextValue(LanguageConstant.LblPhone)
        lblStreet.FontFamily = fontfamily
        lblStreet.Text = locText.GetTextValue(LanguageConstant.LblStreet)
        lblCountry.Text = locText.GetTextValue(LanguageConstant.LblCountry)
        cboCounty.FontFamily = fontfamily
        txtComment.FontFamily = fontfamily
        cboStartDate.FontFamily = fontfamily
        cboEndDate.FontFamily = fontfamily
        lblStock.Text = locText.GetTextValue(LanguageConstant.LblPickUpStock)
        lblStock.FontFamily = fontfamily
        cboStock.FontFamily = fontfamily
        labComment.FontFamily = fontfamily
        labComment.Text = locText.GetTextValue(LanguageConstant.LblComment)
        labService.FontFamily = fontfamily
        labService.Text = locText.GetTextValue(LanguageConstant.LblService)
        cboDeleiery.FontFamily = fontfamily
        cboDeleiery.Content = locText.GetTextValue(LanguageConstant.LblServiceDelivery)
        cboSetup.FontFamily = fontfamily
        cboSetup.Content = locText.GetTextValue(LanguageConstant.LblServiceSetup)
        btnNext.Content = locText.GetTextValue(LanguageConstant.BtnNext)
        btnBack.Content = locText.GetTextValue(LanguageConstant.BtnBack)

        ' Countries are loaded and the first one is preselected because GetShopOrderMessage casts
        ' SelectedItem to Country without a null check.
        For Each c In db.Countrys
            cboCounty.Items.Add(c)
        Next
        If cboCounty.Items.Count > 0 Then
            cboCounty.SelectedIndex = 0
        End If

        RaiseEvent SiteChanged(Me, Nothing)
    End Sub

    Public Event SiteChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Tracks whether the customer-data page is showing. Next sets it and Back clears it, each just
    ''' before raising SiteChanged.
    ''' </summary>
    Private blnLastSite As Boolean = False

    ''' <summary>
    ''' A SiteChanged handler can call this to tell which page is now visible.
    ''' </summary>
    Public Function IsLastSite() As Boolean
        Return blnLastSite
    End Function

    ''' <summary>
    ''' Copies the current control values into a new message on each call, so the result reflects
    ''' both pages even if the second page was never opened.
    ''' </summary>
    Public Function GetShopOrderMessage() As ShopOrderMessage
        Dim m As New ShopOrderMessage
        m.Name1 = txtCompany.Text
        m.Line1 = txtStreet.Text
        m.Line2 = txtAddress_2.Text
        m.State = txtCounty.Text
        m.City = txtCity.Text
        m.CustomerCode = txtCustomerCode.Text
        m.Phone = txtPhoneNumber.Text
        m.Email = txtMail.Text
        m.FirstName = txtFirstname.Text
        m.LastName = txtLastname.Text
        m.ProjectName = txtProjectDescription.Text
        m.Service_Delivery = cboDeleiery.IsChecked
        m.Service_Setup = cboSetup.IsChecked
        m.Comment = txtComment.Text
        ' SelectedDate is nullable. A date is copied only when the user picked one; otherwise the
        ' message's date keeps whatever value ShopOrderMessage gives it.
        If cboStartDate.SelectedDate.HasValue Then
            m.StartDate = cboStartDate.SelectedDate
        End If
        If cboEndDate.SelectedDate.HasValue Then
            m.EndDate = cboEndDate.SelectedDate
        End If
        m.Zip = txtZipCode.Text
        ' With no countries, SelectedItem is Nothing and reading the id throws. Without a stock
        ' IdStock stays 0.
        m.IdCountry = CType(cboCounty.SelectedItem, Country).IdCountry
        If cboStock.SelectedItem IsNot Nothing Then
            m.IdStock = CType(cboStock.SelectedItem, Stock).IdStock
        End If

        Return m
    End Function

    ''' <summary>
    ''' The flag is set before the event is raised, so a handler calling IsLastSite already sees
    ''' True.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnNext.Click
        ProjectData.Visibility = Windows.Visibility.Collapsed
        CustomerData.Visibility = Windows.Visibility.Visible
        blnLastSite = True
        RaiseEvent SiteChanged(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Mirrors btnNext_Click: it restores the project page and clears the flag before notifying
    ''' listeners.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnBack.Click
        CustomerData.Visibility = Windows.Visibility.Collapsed
        ProjectData.Visibility = Windows.Visibility.Visible
        blnLastSite = False
        RaiseEvent SiteChanged(Me, Nothing)
    End Sub
End Class
