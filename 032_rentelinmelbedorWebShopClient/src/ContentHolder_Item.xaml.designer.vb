Imports System
Imports System.Windows
Imports System.Windows.Controls


Partial Public Class ContentHolder_Item
    Inherits System.Windows.Controls.UserControl
    
    Friend WithEvents LayoutRoot As System.Windows.Controls.Grid
    
    Friend WithEvents txtCaption As System.Windows.Controls.TextBlock
    
    Friend WithEvents imgItem As System.Windows.Shapes.Rectangle
    
    Friend WithEvents txtNoPicture As System.Windows.Controls.TextBlock
    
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
        System.Windows.Application.LoadComponent(Me,New System.Uri("/rentelin.melbedor.WebShop.Client;component/ContentHolder_Item.xaml", System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),System.Windows.Controls.Grid)
        Me.txtCaption = CType(Me.FindName("txtCaption"),System.Windows.Controls.TextBlock)
        Me.imgItem = CType(Me.FindName("imgItem"),System.Windows.Shapes.Rectangle)
        Me.txtNoPicture = CType(Me.FindName("txtNoPicture"),System.Windows.Controls.TextBlock)
    End Sub
End Class
