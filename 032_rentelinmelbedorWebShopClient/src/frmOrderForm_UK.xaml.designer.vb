Option Strict Off
Option Explicit On


Partial Public Class frmOrderForm_UK
    Inherits Global.System.Windows.Controls.UserControl

    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid

    Friend WithEvents ProjectData As Global.System.Windows.Controls.Grid

    Friend WithEvents lblProjectDescription As Global.System.Windows.Controls.TextBlock

    Friend WithEvents txtProjectDescription As Global.System.Windows.Controls.TextBox

    Friend WithEvents lblPeriod As Global.System.Windows.Controls.TextBlock

    Friend WithEvents cboStartDate As Global.System.Windows.Controls.DatePicker

    Friend WithEvents cboEndDate As Global.System.Windows.Controls.DatePicker

    Friend WithEvents btnNext As Global.System.Windows.Controls.Button

    Friend WithEvents txtComment As Global.System.Windows.Controls.TextBox

    Friend WithEvents labComment As Global.System.Windows.Controls.TextBlock

    Friend WithEvents labService As Global.System.Windows.Controls.TextBlock

    Friend WithEvents cboDeleiery As Global.System.Windows.Controls.CheckBox

    Friend WithEvents cboSetup As Global.System.Windows.Controls.CheckBox

    Friend WithEvents btnNext_Copy As Global.System.Windows.Controls.Button

    Friend WithEvents lblStock As Global.System.Windows.Controls.TextBlock

    Friend WithEvents cboStock As Global.System.Windows.Controls.ComboBox

    Friend WithEvents CustomerData As Global.System.Windows.Controls.Grid

    Friend WithEvents lblCompany As Global.System.Windows.Controls.TextBlock

    Friend WithEvents lblFirstname As Global.System.Windows.Controls.TextBlock

    Friend WithEvents lblLastname As Global.System.Windows.Controls.TextBlock

    Friend WithEvents lblStreet As Global.System.Windows.Controls.TextBlock

    Friend WithEvents lblCountry As Global.System.Windows.Controls.TextBlock

    Friend WithEvents lblMail As Global.System.Windows.Controls.TextBlock

    Friend WithEvents lblCustomercode As Global.System.Windows.Controls.TextBlock

    Friend WithEvents txtCompany As Global.System.Windows.Controls.TextBox

    Friend WithEvents txtCounty As Global.System.Windows.Controls.TextBox

    Friend WithEvents txtFirstname As Global.System.Windows.Controls.TextBox

    Friend WithEvents txtStreet As Global.System.Windows.Controls.TextBox

    Friend WithEvents txtLastname As Global.System.Windows.Controls.TextBox

    Friend WithEvents txtMail As Global.System.Windows.Controls.TextBox

    Friend WithEvents txtCustomerCode As Global.System.Windows.Controls.TextBox

    Friend WithEvents txtZipCode As Global.System.Windows.Controls.TextBox

    Friend WithEvents lblAdressSecond As Global.System.Windows.Controls.TextBlock

    Friend WithEvents txtAddress_2 As Global.System.Windows.Controls.TextBox

    Friend WithEvents txtCity As Global.System.Windows.Controls.TextBox

    Friend WithEvents lblCity As Global.System.Windows.Controls.TextBlock

    Friend WithEvents lblPhone As Global.System.Windows.Controls.TextBlock

    Friend WithEvents txtPhoneNumber As Global.System.Windows.Controls.TextBox

    Friend WithEvents lblZipCode As Global.System.Windows.Controls.TextBlock

    Friend WithEvents labCountry As Global.System.Windows.Controls.TextBlock

    Friend WithEvents cboCounty As Global.System.Windows.Controls.ComboBox

    Friend WithEvents btnBack As Global.System.Windows.Controls.Button

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Global.System.Windows.Application.LoadComponent(Me, New System.Uri("/rentelin.melbedor.WebShop.Client;component/frmOrderForm_UK.xaml", System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), Global.System.Windows.Controls.Grid)
        Me.ProjectData = CType(Me.FindName("ProjectData"), Global.System.Windows.Controls.Grid)
        Me.lblProjectDescription = CType(Me.FindName("lblProjectDescription"), Global.System.Windows.Controls.TextBlock)
        Me.txtProjectDescription = CType(Me.FindName("txtProjectDescription"), Global.System.Windows.Controls.TextBox)
        Me.lblPeriod = CType(Me.FindName("lblPeriod"), Global.System.Windows.Controls.TextBlock)
        Me.cboStartDate = CType(Me.FindName("cboStartDate"), Global.System.Windows.Controls.DatePicker)
        Me.cboEndDate = CType(Me.FindName("cboEndDate"), Global.System.Windows.Controls.DatePicker)
        Me.btnNext = CType(Me.FindName("btnNext"), Global.System.Windows.Controls.Button)
        Me.txtComment = CType(Me.FindName("txtComment"), Global.System.Windows.Controls.TextBox)
        Me.labComment = CType(Me.FindName("labComment"), Global.System.Windows.Controls.TextBlock)
        Me.labService = CType(Me.FindName("labService"), Global.System.Windows.Controls.TextBlock)
        Me.cboDeleiery = CType(Me.FindName("cboDeleiery"), Global.System.Windows.Controls.CheckBox)
        Me.cboSetup = CType(Me.FindName("cboSetup"), Global.System.Windows.Controls.CheckBox)
        Me.btnNext_Copy = CType(Me.FindName("btnNext_Copy"), Global.System.Windows.Controls.Button)
        Me.lblStock = CType(Me.FindName("lblStock"), Global.System.Windows.Controls.TextBlock)
        Me.cboStock = CType(Me.FindName("cboStock"), Global.System.Windows.Controls.ComboBox)
        Me.CustomerData = CType(Me.FindName("CustomerData"), Global.System.Windows.Controls.Grid)
        Me.lblCompany = CType(Me.FindName("lblCompany"), Global.System.Windows.Controls.TextBlock)
        Me.lblFirstname = CType(Me.FindName("lblFirstname"), Global.System.Windows.Controls.TextBlock)
        Me.lblLastname = CType(Me.FindName("lblLastname"), Global.System.Windows.Controls.TextBlock)
        Me.lblStreet = CType(Me.FindName("lblStreet"), Global.System.Windows.Controls.TextBlock)
        Me.lblCountry = CType(Me.FindName("lblCountry"), Global.System.Windows.Controls.TextBlock)
        Me.lblMail = CType(Me.FindName("lblMail"), Global.System.Windows.Controls.TextBlock)
        Me.lblCustomercode = CType(Me.FindName("lblCustomercode"), Global.System.Windows.Controls.TextBlock)
        Me.txtCompany = CType(Me.FindName("txtCompany"), Global.System.Windows.Controls.TextBox)
        Me.txtCounty = CType(Me.FindName("txtCounty"), Global.System.Windows.Controls.TextBox)
        Me.txtFirstname = CType(Me.FindName("txtFirstname"), Global.System.Windows.Controls.TextBox)
        Me.txtStreet = CType(Me.FindName("txtStreet"), Global.System.Windows.Controls.TextBox)
        Me.txtLastname = CType(Me.FindName("txtLastname"), Global.System.Windows.Controls.TextBox)
        Me.txtMail = CType(Me.FindName("txtMail"), Global.System.Windows.Controls.TextBox)
        Me.txtCustomerCode = CType(Me.FindName("txtCustomerCode"), Global.System.Windows.Controls.TextBox)
        Me.txtZipCode = CType(Me.FindName("txtZipCode"), Global.System.Windows.Controls.TextBox)
        Me.lblAdressSecond = CType(Me.FindName("lblAdressSecond"), Global.System.Windows.Controls.TextBlock)
        Me.txtAddress_2 = CType(Me.FindName("txtAddress_2"), Global.System.Windows.Controls.TextBox)
        Me.txtCity = CType(Me.FindName("txtCity"), Global.System.Windows.Controls.TextBox)
        Me.lblCity = CType(Me.FindName("lblCity"), Global.System.Windows.Controls.TextBlock)
        Me.lblPhone = CType(Me.FindName("lblPhone"), Global.System.Windows.Controls.TextBlock)
        Me.txtPhoneNumber = CType(Me.FindName("txtPhoneNumber"), Global.System.Windows.Controls.TextBox)
        Me.lblZipCode = CType(Me.FindName("lblZipCode"), Global.System.Windows.Controls.TextBlock)
        Me.labCountry = CType(Me.FindName("labCountry"), Global.System.Windows.Controls.TextBlock)
        Me.cboCounty = CType(Me.FindName("cboCounty"), Global.System.Windows.Controls.ComboBox)
        Me.btnBack = CType(Me.FindName("btnBack"), Global.System.Windows.Controls.Button)
    End Sub

    Private _contentLoaded As Boolean
End Class
