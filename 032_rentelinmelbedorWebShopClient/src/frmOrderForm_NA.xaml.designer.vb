Imports System
Imports System.Windows
Imports System.Windows.Controls


Partial Public Class frmOrderForm_NA
    Inherits System.Windows.Controls.UserControl
    
    Friend WithEvents LayoutRoot As System.Windows.Controls.Grid
    
    Friend WithEvents ProjectData As System.Windows.Controls.Grid
    
    Friend WithEvents lblProjectDescription As System.Windows.Controls.TextBlock
    
    Friend WithEvents txtProjectDescription As System.Windows.Controls.TextBox
    
    Friend WithEvents lblPeriod As System.Windows.Controls.TextBlock
    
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
    
    Friend WithEvents CustomerData As System.Windows.Controls.Grid
    
    Friend WithEvents lblCompany As System.Windows.Controls.TextBlock
    
    Friend WithEvents lblFirstname As System.Windows.Controls.TextBlock
    
    Friend WithEvents lblLastname As System.Windows.Controls.TextBlock
    
    Friend WithEvents lblStreet As System.Windows.Controls.TextBlock
    
    Friend WithEvents lblCityStateZip As System.Windows.Controls.TextBlock
    
    Friend WithEvents lblMail As System.Windows.Controls.TextBlock
    
    Friend WithEvents lblCustomerCode As System.Windows.Controls.TextBlock
    
    Friend WithEvents txtCompany As System.Windows.Controls.TextBox
    
    Friend WithEvents txtCity As System.Windows.Controls.TextBox
    
    Friend WithEvents txtFirstname As System.Windows.Controls.TextBox
    
    Friend WithEvents txtStreet As System.Windows.Controls.TextBox
    
    Friend WithEvents txtLastname As System.Windows.Controls.TextBox
    
    Friend WithEvents txtMail As System.Windows.Controls.TextBox
    
    Friend WithEvents txtCustomerCode As System.Windows.Controls.TextBox
    
    Friend WithEvents txtZip As System.Windows.Controls.TextBox
    
    Friend WithEvents txtState As System.Windows.Controls.TextBox
    
    Friend WithEvents labPhone As System.Windows.Controls.TextBlock
    
    Friend WithEvents txtPhoneNumber As System.Windows.Controls.TextBox
    
    Friend WithEvents labCountry As System.Windows.Controls.TextBlock
    
    Friend WithEvents cboCounty As System.Windows.Controls.ComboBox
    
    Friend WithEvents btnBack As System.Windows.Controls.Button
    
    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        System.Windows.Application.LoadComponent(Me,New System.Uri("/rentelin.melbedor.WebShop.Client;component/frmOrderForm_NA.xaml", System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),System.Windows.Controls.Grid)
        Me.ProjectData = CType(Me.FindName("ProjectData"),System.Windows.Controls.Grid)
        Me.lblProjectDescription = CType(Me.FindName("lblProjectDescription"),System.Windows.Controls.TextBlock)
        Me.txtProjectDescription = CType(Me.FindName("txtProjectDescription"),System.Windows.Controls.TextBox)
        Me.lblPeriod = CType(Me.FindName("lblPeriod"),System.Windows.Controls.TextBlock)
        Me.cboStartDate = CType(Me.FindName("cboStartDate"),System.Windows.Controls.DatePicker)
        Me.cboEndDate = CType(Me.FindName("cboEndDate"),System.Windows.Controls.DatePicker)
        Me.txtComment = CType(Me.FindName("txtComment"),System.Windows.Controls.TextBox)
        Me.labComment = CType(Me.FindName("labComment"),System.Windows.Controls.TextBlock)
        Me.labService = CType(Me.FindName("labService"),System.Windows.Controls.TextBlock)
        Me.cboDeleiery = CType(Me.FindName("cboDeleiery"),System.Windows.Controls.CheckBox)
        Me.cboSetup = CType(Me.FindName("cboSetup"),System.Windows.Controls.CheckBox)
        Me.btnNext = CType(Me.FindName("btnNext"),System.Windows.Controls.Button)
        Me.lblStock = CType(Me.FindName("lblStock"),System.Windows.Controls.TextBlock)
        Me.cboStock = CType(Me.FindName("cboStock"),System.Windows.Controls.ComboBox)
        Me.CustomerData = CType(Me.FindName("CustomerData"),System.Windows.Controls.Grid)
        Me.lblCompany = CType(Me.FindName("lblCompany"),System.Windows.Controls.TextBlock)
        Me.lblFirstname = CType(Me.FindName("lblFirstname"),System.Windows.Controls.TextBlock)
        Me.lblLastname = CType(Me.FindName("lblLastname"),System.Windows.Controls.TextBlock)
        Me.lblStreet = CType(Me.FindName("lblStreet"),System.Windows.Controls.TextBlock)
        Me.lblCityStateZip = CType(Me.FindName("lblCityStateZip"),System.Windows.Controls.TextBlock)
        Me.lblMail = CType(Me.FindName("lblMail"),System.Windows.Controls.TextBlock)
        Me.lblCustomerCode = CType(Me.FindName("lblCustomerCode"),System.Windows.Controls.TextBlock)
        Me.txtCompany = CType(Me.FindName("txtCompany"),System.Windows.Controls.TextBox)
        Me.txtCity = CType(Me.FindName("txtCity"),System.Windows.Controls.TextBox)
        Me.txtFirstname = CType(Me.FindName("txtFirstname"),System.Windows.Controls.TextBox)
        Me.txtStreet = CType(Me.FindName("txtStreet"),System.Windows.Controls.TextBox)
        Me.txtLastname = CType(Me.FindName("txtLastname"),System.Windows.Controls.TextBox)
        Me.txtMail = CType(Me.FindName("txtMail"),System.Windows.Controls.TextBox)
        Me.txtCustomerCode = CType(Me.FindName("txtCustomerCode"),System.Windows.Controls.TextBox)
        Me.txtZip = CType(Me.FindName("txtZip"),System.Windows.Controls.TextBox)
        Me.txtState = CType(Me.FindName("txtState"),System.Windows.Controls.TextBox)
        Me.labPhone = CType(Me.FindName("labPhone"),System.Windows.Controls.TextBlock)
        Me.txtPhoneNumber = CType(Me.FindName("txtPhoneNumber"),System.Windows.Controls.TextBox)
        Me.labCountry = CType(Me.FindName("labCountry"),System.Windows.Controls.TextBlock)
        Me.cboCounty = CType(Me.FindName("cboCounty"),System.Windows.Controls.ComboBox)
        Me.btnBack = CType(Me.FindName("btnBack"),System.Windows.Controls.Button)
    End Sub
End Class
