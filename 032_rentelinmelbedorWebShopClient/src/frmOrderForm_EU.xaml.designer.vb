Partial Public Class frmOrderForm_EU
    Inherits System.Windows.Controls.UserControl

    Friend WithEvents LayoutRoot As System.Windows.Controls.Grid
    Friend WithEvents ProjectData As System.Windows.Controls.Grid
    Friend WithEvents labProjectName As System.Windows.Controls.TextBlock
    Friend WithEvents txtProjectDescription As System.Windows.Controls.TextBox
    Friend WithEvents labPeriod As System.Windows.Controls.TextBlock
    Friend WithEvents cboStartDate As System.Windows.Controls.DatePicker
    Friend WithEvents cboEndDate As System.Windows.Controls.DatePicker
    Friend WithEvents txtComment As System.Windows.Controls.TextBox
    Friend WithEvents labComment As System.Windows.Controls.TextBlock
    Friend WithEvents labService As System.Windows.Controls.TextBlock
    Friend WithEvents cboDeleiery As System.Windows.Controls.CheckBox
    Friend WithEvents cboSetup As System.Windows.Controls.CheckBox
    Friend WithEvents btnNext As System.Windows.Controls.Button
    Friend WithEvents lblStock As System.Windows.Controls.TextBlock
    Friend WithEvents cboStock As System.Windows.Controls.ComboBox
    Friend WithEvents txtStartDate As System.Windows.Controls.TextBox
    Friend WithEvents txtEndDate As System.Windows.Controls.TextBox
    Friend WithEvents cboFullService As System.Windows.Controls.CheckBox
    Friend WithEvents cboManager As System.Windows.Controls.ComboBox
    Friend WithEvents lblManager As System.Windows.Controls.TextBlock
    Friend WithEvents CustomerData As System.Windows.Controls.Grid
    Friend WithEvents labCompany As System.Windows.Controls.TextBlock
    Friend WithEvents labFirstname As System.Windows.Controls.TextBlock
    Friend WithEvents labLastname As System.Windows.Controls.TextBlock
    Friend WithEvents labStreet As System.Windows.Controls.TextBlock
    Friend WithEvents labZipCodeCity As System.Windows.Controls.TextBlock
    Friend WithEvents labMail As System.Windows.Controls.TextBlock
    Friend WithEvents labCustomerCode As System.Windows.Controls.TextBlock
    Friend WithEvents txtCompany As System.Windows.Controls.TextBox
    Friend WithEvents txtZipCode As System.Windows.Controls.TextBox
    Friend WithEvents txtFirstname As System.Windows.Controls.TextBox
    Friend WithEvents txtStreet As System.Windows.Controls.TextBox
    Friend WithEvents txtLastname As System.Windows.Controls.TextBox
    Friend WithEvents txtMail As System.Windows.Controls.TextBox
    Friend WithEvents txtCustomerCode As System.Windows.Controls.TextBox
    Friend WithEvents txtCity As System.Windows.Controls.TextBox
    Friend WithEvents labPhone As System.Windows.Controls.TextBlock
    Friend WithEvents txtPhoneNumber As System.Windows.Controls.TextBox
    Friend WithEvents labCountry As System.Windows.Controls.TextBlock
    Friend WithEvents cboCounty As System.Windows.Controls.ComboBox
    Friend WithEvents btnBack As System.Windows.Controls.Button
    Friend WithEvents txtCountryFree As System.Windows.Controls.TextBox
    Friend WithEvents chkAGBAccept As System.Windows.Controls.CheckBox

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        System.Windows.Application.LoadComponent(Me, New System.Uri("/rentelin.melbedor.WebShop.Client;component/frmOrderForm_EU.xaml", System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), System.Windows.Controls.Grid)
        Me.ProjectData = CType(Me.FindName("ProjectData"), System.Windows.Controls.Grid)
        Me.labProjectName = CType(Me.FindName("labProjectName"), System.Windows.Controls.TextBlock)
        Me.txtProjectDescription = CType(Me.FindName("txtProjectDescription"), System.Windows.Controls.TextBox)
        Me.labPeriod = CType(Me.FindName("labPeriod"), System.Windows.Controls.TextBlock)
        Me.cboStartDate = CType(Me.FindName("cboStartDate"), System.Windows.Controls.DatePicker)
        Me.cboEndDate = CType(Me.FindName("cboEndDate"), System.Windows.Controls.DatePicker)
        Me.txtComment = CType(Me.FindName("txtComment"), System.Windows.Controls.TextBox)
        Me.labComment = CType(Me.FindName("labComment"), System.Windows.Controls.TextBlock)
        Me.labService = CType(Me.FindName("labService"), System.Windows.Controls.TextBlock)
        Me.cboDeleiery = CType(Me.FindName("cboDeleiery"), System.Windows.Controls.CheckBox)
        Me.cboSetup = CType(Me.FindName("cboSetup"), System.Windows.Controls.CheckBox)
        Me.btnNext = CType(Me.FindName("btnNext"), System.Windows.Controls.Button)
        Me.lblStock = CType(Me.FindName("lblStock"), System.Windows.Controls.TextBlock)
        Me.cboStock = CType(Me.FindName("cboStock"), System.Windows.Controls.ComboBox)
        Me.txtStartDate = CType(Me.FindName("txtStartDate"), System.Windows.Controls.TextBox)
        Me.txtEndDate = CType(Me.FindName("txtEndDate"), System.Windows.Controls.TextBox)
        Me.cboFullService = CType(Me.FindName("cboFullService"), System.Windows.Controls.CheckBox)
        Me.cboManager = CType(Me.FindName("cboManager"), System.Windows.Controls.ComboBox)
        Me.lblManager = CType(Me.FindName("lblManager"), System.Windows.Controls.TextBlock)
        Me.CustomerData = CType(Me.FindName("CustomerData"), System.Windows.Controls.Grid)
        Me.labCompany = CType(Me.FindName("labCompany"), System.Windows.Controls.TextBlock)
        Me.labFirstname = CType(Me.FindName("labFirstname"), System.Windows.Controls.TextBlock)
        Me.labLastname = CType(Me.FindName("labLastname"), System.Windows.Controls.TextBlock)
        Me.labStreet = CType(Me.FindName("labStreet"), System.Windows.Controls.TextBlock)
        Me.labZipCodeCity = CType(Me.FindName("labZipCodeCity"), System.Windows.Controls.TextBlock)
        Me.labMail = CType(Me.FindName("labMail"), System.Windows.Controls.TextBlock)
        Me.labCustomerCode = CType(Me.FindName("labCustomerCode"), System.Windows.Controls.TextBlock)
        Me.txtCompany = CType(Me.FindName("txtCompany"), System.Windows.Controls.TextBox)
        Me.txtZipCode = CType(Me.FindName("txtZipCode"), System.Windows.Controls.TextBox)
        Me.txtFirstname = CType(Me.FindName("txtFirstname"), System.Windows.Controls.TextBox)
        Me.txtStreet = CType(Me.FindName("txtStreet"), System.Windows.Controls.TextBox)
        Me.txtLastname = CType(Me.FindName("txtLastname"), System.Windows.Controls.TextBox)
        Me.txtMail = CType(Me.FindName("txtMail"), System.Windows.Controls.TextBox)
        Me.txtCustomerCode = CType(Me.FindName("txtCustomerCode"), System.Windows.Controls.TextBox)
        Me.txtCity = CType(Me.FindName("txtCity"), System.Windows.Controls.TextBox)
        Me.labPhone = CType(Me.FindName("labPhone"), System.Windows.Controls.TextBlock)
        Me.txtPhoneNumber = CType(Me.FindName("txtPhoneNumber"), System.Windows.Controls.TextBox)
        Me.labCountry = CType(Me.FindName("labCountry"), System.Windows.Controls.TextBlock)
        Me.cboCounty = CType(Me.FindName("cboCounty"), System.Windows.Controls.ComboBox)
        Me.btnBack = CType(Me.FindName("btnBack"), System.Windows.Controls.Button)
        Me.txtCountryFree = CType(Me.FindName("txtCountryFree"), System.Windows.Controls.TextBox)
        Me.chkAGBAccept = CType(Me.FindName("chkAGBAccept"), System.Windows.Controls.CheckBox)
    End Sub
End Class
