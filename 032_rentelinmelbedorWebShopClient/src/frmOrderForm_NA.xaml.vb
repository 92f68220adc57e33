' A two-step order form that collects project and customer details and turns them into a
' ShopOrderMessage. The constructor loads the stock and country lists from the shared source
' database, applies the given font and localized texts, and hides the service and stock controls
' when settings or data make them unnecessary. The Next and Back buttons swap the ProjectData and
' CustomerData panels, record which one is showing, and raise SiteChanged. A host can then call
' IsLastSite to learn the current step and GetShopOrderMessage to read every field at once.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports rentelin.melbedor.WebShop.Database
Partial Public Class frmOrderForm_NA
    Inherits UserControl
#Region "Properties + Members"
    ''' <summary>
    ''' Raised after each step change with no event data, so handlers must call IsLastSite to find
    ''' the current step.
    ''' </summary>
    Public Event SiteChanged(sender As Object, e As EventArgs)
    ''' <summary>
    ''' True only while the CustomerData panel is showing after Next. It starts False, and Back
    ''' resets it.
    ''' </summary>
    Private blnLastSite As Boolean = False
#End Region
#Region "Constructor"
    Public Sub New(strFontFamily As String)
        InitializeComponent()

        Dim SourceDB As SourceDB
        Dim objLangText As New LocalizationText
        Dim font As FontFamily
        SourceDB = Page.GetSourceDB()
        font = New FontFamily(strFontFamily)

        ' The service checkboxes are only hidden, not cleared, so GetShopOrderMessage still reads
        ' whatever state they hold.
        If SourceDB.Settings.ShowService = False Then
            labService.Visibility = System.Windows.Visibility.Collapsed
            cboDeleiery.Visibility = System.Windows.Visibility.Collapsed
            cboSetup.Visibility = System.Windows.Visibility.Collapsed
        End If

        ' With zero or one stock there is nothing to choose, so the selector is hidden. A single
        ' stock is still added and selected below, so its IdStock is still sent with the order.
        If SourceDB.Stocks.Count <= 1 Then
            lblStock.Visibility = Windows.Visibility.Collapsed
            cboStock.Visibility = Windows.Visibility.Collapsed
        End If

        For Each Stock As Stock In SourceDB.Stocks
            cboStock.Items.Add(Stock)
        Next
        ' Preselecting the first entry lets GetShopOrderMessage read a stock without the user
        ' touching the hidden or visible list.
        If cboStock.Items.Count > 0 Then
            cboStock.SelectedIndex = 0
        End If

        txtCity.FontFamily = font
        txtCompany.FontFamily = font
        txtCustomerCode.FontFamily = font
        txtFirstname.FontFamily = font
        txtLastname.FontFamily = font
        txtMail.FontFamily = font
        txtPhoneNumber.FontFamily = font
        txtProjectDescription.FontFamily = font
        txtState.FontFamily = font
        txtStreet.FontFamily = font
        txtZip.FontFamily = font


        labPhone.FontFamily = font

        lblCityStateZip.FontFamily = font
        ' The combined label joins the three localized texts with a comma and a space, matching
        ' the three inputs it sits over.
        lblCityStateZip.Text = objLangText.GetTextValue(LanguageConstant.City) + ", " + objLangText.GetTextValue(LanguageConstant.State) + ", " + objLangText.GetTextValue(LanguageConstant.Zip)

        lblCompany.FontFamily = font
        lblCompany.Text = objLangText.GetTextValue(LanguageConstant.COMPANY)

        lblCustomerCode.FontFamily = font
        lblCustomerCode.Text = objLangText.GetTextValue(LanguageConstant.SupportCustomerCode)

        lblFirstname.FontFamily = font
        lblFirstname.Text = objLangText.GetTextValue(LanguageConstant.Firstname)

        lblLastname.FontFamily = font
        lblLastname.Text = objLangText.GetTextValue(LanguageConstant.Lastname)

        lblMail.FontFamily = font
        lblMail.Text = objLangText.GetTextValue(LanguageConstant.Mail)

        lblPeriod.FontFamily = font
        lblPeriod.Text = objLangText.GetTextValue(LanguageConstant.Period)

        lblProjectDescription.FontFamily = font
        lblProjectDescription.Text = objLangText.GetTextValue(LanguageConstant.ProjectDescription)

        lblStreet.FontFamily = font
        lblStreet.Text = objLangText.GetTextValue(LanguageConstant.Street)

        labCountry.FontFamily = font
        labCountry.Text = objLangText.GetTextValue(LanguageConstant.Country)
        cboCounty.FontFamily = font
        txtComment.FontFamily = font

        cboEndDate.FontFamily = font
        cboStartDate.FontFamily = font


        lblStock.Text = objLangText.GetTextValue(LanguageConstant.Stock)
        lblStock.FontFamily = font

        cboStock.FontFamily = font

        labComment.FontFamily = font
        labComment.Text = objLangText.GetTextValue(LanguageConstant.Comment)

        labService.FontFamily = font
        labService.Text = objLangText.GetTextValue(LanguageConstant.Service)

        cboDeleiery.FontFamily = font
        cboDeleiery.Content = objLangText.GetTextValue(LanguageConstant.WORD_Delivery)

        cboSetup.FontFamily = font
        cboSetup.Content = objLangText.GetTextValue(LanguageConstant.WORD_Setup)

        btnNext.Content = objLangText.GetTextValue(LanguageConstant.CTRL_NextStep)
        btnBack.Content = objLangText.GetTextValue(LanguageConstant.CTRL_BackStep)


        ' Country objects go into the list directly, so GetShopOrderMessage can cast SelectedItem
        ' back to Country.
        For Each ctry As Country In SourceDB.Countrys
            cboCounty.Items.Add(ctry)
        Next

        ' Selecting the first country by default keeps the cast in GetShopOrderMessage from
        ' meeting Nothing whenever at least one country exists.
        If cboCounty.Items.Count > 0 Then
            cboCounty.SelectedIndex = 0
        End If

        RaiseEvent SiteChanged(Me, Nothing)
    End Sub
#End Region
#Region "Functions"
    ''' <summary>
    ''' Builds a new message from the current control values each time it is called, whichever panel
    ''' is visible, and does no validation.
    ''' </summary>
    Public Function GetShopOrderMessage() As ShopOrderMessage
        Dim order As New Database.ShopOrderMessage
        order.Name1 = txtCompany.Text
        order.Line1 = txtStreet.Text
        order.City = txtCity.Text
        order.Phone = txtPhoneNumber.Text
        order.CustomerCode = txtCustomerCode.Text
        order.Email = txtMail.Text
        order.FirstName = txtFirstname.Text
        order.LastName = txtLastname.Text
        order.ProjectName = txtProjectDescription.Text
        order.Service_Delivery = cboDeleiery.IsChecked
        order.Service_Setup = cboSetup.IsChecked
        order.Comment = txtComment.Text
        ' An unpicked date leaves that order date at whatever default ShopOrderMessage gives it,
        ' rather than overwriting it.
        If cboStartDate.SelectedDate.HasValue Then
            order.StartDate = cboStartDate.SelectedDate
        End If

        If cboEndDate.SelectedDate.HasValue Then
            order.EndDate = cboEndDate.SelectedDate
        End If

        order.Zip = txtZip.Text
        order.State = txtState.Text
        ' Requires at least one country. An empty list leaves SelectedItem as Nothing, and
        ' reading the id then throws. Without a stock IdStock stays 0.
        order.IdCountry = DirectCast(cboCounty.SelectedItem, Country).IdCountry
        If cboStock.SelectedItem IsNot Nothing Then
            order.IdStock = DirectCast(cboStock.SelectedItem, Stock).IdStock
        End If
        Return order
    End Function
#End Region
#Region "EventHandler"
    ''' <summary>
    ''' Moves straight to the customer panel without checking the project inputs, then notifies
    ''' listeners.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As RoutedEventArgs) Handles btnNext.Click
        ProjectData.Visibility = Windows.Visibility.Collapsed
        CustomerData.Visibility = Windows.Visibility.Visible
        blnLastSite = True
        RaiseEvent SiteChanged(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Reports the step chosen by the most recent Next or Back click, so a host can tell whether
    ''' the form is ready to submit.
    ''' </summary>
    Public Function IsLastSite() As Boolean
        Return blnLastSite
    End Function
    ''' <summary>
    ''' Reverses btnNext_Click. It shows the project panel again and clears the last-step flag
    ''' before notifying listeners.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As RoutedEventArgs) Handles btnBack.Click
        CustomerData.Visibility = Windows.Visibility.Collapsed
        ProjectData.Visibility = Windows.Visibility.Visible
        blnLastSite = False
        RaiseEvent SiteChanged(Me, Nothing)
    End Sub
#End Region
End Class
