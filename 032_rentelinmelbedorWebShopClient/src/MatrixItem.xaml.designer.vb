Partial Public Class MatrixItem
    Inherits System.Windows.Controls.UserControl

    Friend WithEvents ItemFadeIn As System.Windows.Media.Animation.Storyboard
    
    Friend WithEvents Load As System.Windows.Media.Animation.Storyboard
    
    Friend WithEvents LayoutRoot As System.Windows.Controls.Grid
    
    Friend WithEvents rcBackground As System.Windows.Shapes.Rectangle
    
    Friend WithEvents rcImgBackground As System.Windows.Shapes.Rectangle
    
    Friend WithEvents path As System.Windows.Shapes.Path
    
    Friend WithEvents lblImage As System.Windows.Shapes.Rectangle
    
    Friend WithEvents labNoImage As System.Windows.Controls.TextBlock
    
    Friend WithEvents lblItemHolder As System.Windows.Shapes.Rectangle
    
    Friend WithEvents labItemTitle As System.Windows.Controls.TextBlock
    
    Private _contentLoaded As Boolean
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        System.Windows.Application.LoadComponent(Me, New System.Uri("/rentelin.melbedor.WebShop.Client;component/MatrixItem.xaml", System.UriKind.Relative))
        Me.ItemFadeIn = CType(Me.FindName("ItemFadeIn"),System.Windows.Media.Animation.Storyboard)
        Me.Load = CType(Me.FindName("Load"),System.Windows.Media.Animation.Storyboard)
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),System.Windows.Controls.Grid)
        Me.rcBackground = CType(Me.FindName("rcBackground"),System.Windows.Shapes.Rectangle)
        Me.rcImgBackground = CType(Me.FindName("rcImgBackground"),System.Windows.Shapes.Rectangle)
        Me.path = CType(Me.FindName("path"),System.Windows.Shapes.Path)
        Me.lblImage = CType(Me.FindName("lblImage"),System.Windows.Shapes.Rectangle)
        Me.labNoImage = CType(Me.FindName("labNoImage"),System.Windows.Controls.TextBlock)
        Me.lblItemHolder = CType(Me.FindName("lblItemHolder"),System.Windows.Shapes.Rectangle)
        Me.labItemTitle = CType(Me.FindName("labItemTitle"),System.Windows.Controls.TextBlock)
    End Sub
End Class
