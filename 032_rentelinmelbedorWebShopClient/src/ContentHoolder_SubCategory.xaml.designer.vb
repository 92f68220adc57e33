Imports System
Imports System.Windows
Imports System.Windows.Controls


Partial Public Class ContentHoolder_SubCategory
    Inherits System.Windows.Controls.UserControl
    
    Friend WithEvents LayoutRoot As System.Windows.Controls.Grid
    
    Friend WithEvents txtCaption As System.Windows.Controls.TextBlock
    
    Friend WithEvents txtCount As System.Windows.Controls.TextBlock
    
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
        System.Windows.Application.LoadComponent(Me,New System.Uri("/rentelin.melbedor.WebShop.Client;component/ContentHoolder_SubCategory.xaml", System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),System.Windows.Controls.Grid)
        Me.txtCaption = CType(Me.FindName("txtCaption"),System.Windows.Controls.TextBlock)
        Me.txtCount = CType(Me.FindName("txtCount"),System.Windows.Controls.TextBlock)
    End Sub
End Class
