Option Strict On
Option Explicit On

Imports System
Imports System.Windows
Imports System.Windows.Ink
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes
Imports System.Windows.Controls


Partial Public Class CartItem
    Inherits System.Windows.Controls.UserControl
    
    Friend WithEvents LayoutRoot As System.Windows.Controls.Grid
    
    Friend WithEvents btnDelete As System.Windows.Controls.Button
    
    Friend WithEvents ItemCount As System.Windows.Controls.TextBox
    
    Friend WithEvents btnUp As System.Windows.Controls.Button
    
    Friend WithEvents btnDown As System.Windows.Controls.Button
    
    Friend WithEvents rItemTitle As System.Windows.Shapes.Rectangle
    
    Friend WithEvents ItemTitle As System.Windows.Controls.TextBlock
    
    Friend WithEvents rItemPrice As System.Windows.Shapes.Rectangle
    
    Friend WithEvents ItemPrice As System.Windows.Controls.TextBlock
    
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
        System.Windows.Application.LoadComponent(Me,New System.Uri("/rentelin.melbedor.WebShop.Client;component/CartItem.xaml", System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),System.Windows.Controls.Grid)
        Me.btnDelete = CType(Me.FindName("btnDelete"),System.Windows.Controls.Button)
        Me.ItemCount = CType(Me.FindName("ItemCount"),System.Windows.Controls.TextBox)
        Me.btnUp = CType(Me.FindName("btnUp"),System.Windows.Controls.Button)
        Me.btnDown = CType(Me.FindName("btnDown"),System.Windows.Controls.Button)
        Me.rItemTitle = CType(Me.FindName("rItemTitle"),System.Windows.Shapes.Rectangle)
        Me.ItemTitle = CType(Me.FindName("ItemTitle"),System.Windows.Controls.TextBlock)
        Me.rItemPrice = CType(Me.FindName("rItemPrice"),System.Windows.Shapes.Rectangle)
        Me.ItemPrice = CType(Me.FindName("ItemPrice"),System.Windows.Controls.TextBlock)
    End Sub
End Class
