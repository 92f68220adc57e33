Option Explicit On
Option Strict On
Option Infer Off


Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Shapes
Imports System.Windows.Media.Animation
Imports System.Windows.Threading
Imports System.ComponentModel

Partial Public Class Page
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' This is set before LoadComponent, so a second call to InitializeComponent returns at once
    ''' and never loads the XAML twice.
    ''' </summary>
    Private _contentLoaded As Boolean

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        System.Windows.Application.LoadComponent(Me, New System.Uri("/rentelin.melbedor.WebShop.Client;component/Page.xaml", System.UriKind.Relative))
        Me.NavigationFadeIn = CType(Me.FindName("NavigationFadeIn"), System.Windows.Media.Animation.Storyboard)
        Me.NavigationSlideOut = CType(Me.FindName("NavigationSlideOut"), System.Windows.Media.Animation.Storyboard)
        Me.ShopActiveFIN = CType(Me.FindName("ShopActiveFIN"), System.Windows.Media.Animation.Storyboard)
        Me.ShopActiveFOUT = CType(Me.FindName("ShopActiveFOUT"), System.Windows.Media.Animation.Storyboard)
        Me.CartActiveFIN = CType(Me.FindName("CartActiveFIN"), System.Windows.Media.Animation.Storyboard)
        Me.CartActiveFOUT = CType(Me.FindName("CartActiveFOUT"), System.Windows.Media.Animation.Storyboard)
        Me.OrderActiveFIN = CType(Me.FindName("OrderActiveFIN"), System.Windows.Media.Animation.Storyboard)
        Me.OrderAcitveFOUT = CType(Me.FindName("OrderAcitveFOUT"), System.Windows.Media.Animation.Storyboard)
        Me.SplashFadeIN = CType(Me.FindName("SplashFadeIN"), System.Windows.Media.Animation.Storyboard)
        Me.SplashFadeOUT = CType(Me.FindName("SplashFadeOUT"), System.Windows.Media.Animation.Storyboard)
        Me.CartBasketFIN = CType(Me.FindName("CartBasketFIN"), System.Windows.Media.Animation.Storyboard)
        Me.CartBasketFOUT = CType(Me.FindName("CartBasketFOUT"), System.Windows.Media.Animation.Storyboard)
        Me.OrderFOUT = CType(Me.FindName("OrderFOUT"), System.Windows.Media.Animation.Storyboard)
        Me.OrderFIN = CType(Me.FindName("OrderFIN"), System.Windows.Media.Animation.Storyboard)
        Me.ItemFadeIN = CType(Me.FindName("ItemFadeIN"), System.Windows.Media.Animation.Storyboard)
        Me.ItemFadeOUT = CType(Me.FindName("ItemFadeOUT"), System.Windows.Media.Animation.Storyboard)
        Me.ThankBox_FI = CType(Me.FindName("ThankBox_FI"), System.Windows.Media.Animation.Storyboard)
        Me.ThankBox_FOUT = CType(Me.FindName("ThankBox_FOUT"), System.Windows.Media.Animation.Storyboard)
        Me.BlinkFailMessage = CType(Me.FindName("BlinkFailMessage"), System.Windows.Media.Animation.Storyboard)
        Me.NavigationScrollBarVertical = CType(Me.FindName("NavigationScrollBarVertical"), System.Windows.Style)
        Me.MatrixStrechOut = CType(Me.FindName("MatrixStrechOut"), System.Windows.Media.Animation.Storyboard)
        Me.MatrixFadeOut = CType(Me.FindName("MatrixFadeOut"), System.Windows.Media.Animation.Storyboard)
        Me.MatrixFadeIn = CType(Me.FindName("MatrixFadeIn"), System.Windows.Media.Animation.Storyboard)
        Me.ItemFadeIN1 = CType(Me.FindName("ItemFadeIN1"), System.Windows.Media.Animation.Storyboard)
        Me.ItemFadeOUT1 = CType(Me.FindName("ItemFadeOUT1"), System.Windows.Media.Animation.Storyboard)
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), System.Windows.Controls.Grid)
        Me.ItemDescription = CType(Me.FindName("ItemDescription"), System.Windows.Controls.Grid)
        Me.canvas = CType(Me.FindName("canvas"), System.Windows.Controls.Grid)
        Me.rcItemDescriptionTitleBG = CType(Me.FindName("rcItemDescriptionTitleBG"), System.Windows.Shapes.Rectangle)
        Me.ItemTitle = CType(Me.FindName("ItemTitle"), System.Windows.Controls.TextBlock)
        Me.canvas1 = CType(Me.FindName("canvas1"), System.Windows.Controls.Grid)
        Me.rcItemDescriptionLongBG = CType(Me.FindName("rcItemDescriptionLongBG"), System.Windows.Shapes.Rectangle)
        Me.ItemLongDescription = CType(Me.FindName("ItemLongDescription"), System.Windows.Controls.TextBlock)
        Me.canvas2 = CType(Me.FindName("canvas2"), System.Windows.Controls.Canvas)
        Me.rcItemDescriptionImage = CType(Me.FindName("rcItemDescriptionImage"), System.Windows.Shapes.Rectangle)
        Me.imgItemLarge = CType(Me.FindName("imgItemLarge"), System.Windows.Shapes.Rectangle)
        Me.txtNoPicture = CType(Me.FindName("txtNoPicture"), System.Windows.Controls.TextBlock)
        Me.canvas3 = CType(Me.FindName("canvas3"), System.Windows.Controls.Canvas)
        Me.ItemToCart = CType(Me.FindName("ItemToCart"), System.Windows.Controls.Button)
        Me.DataseetLoad = CType(Me.FindName("DataseetLoad"), System.Windows.Controls.Button)
        Me.cItemDescPrice = CType(Me.FindName("cItemDescPrice"), System.Windows.Controls.Canvas)
        Me.rcItemDescriptionPriceBox = CType(Me.FindName("rcItemDescriptionPriceBox"), System.Windows.Shapes.Rectangle)
        Me.lblPriceText = CType(Me.FindName("lblPriceText"), System.Windows.Controls.TextBlock)
        Me.ItemPriceDesc = CType(Me.FindName("ItemPriceDesc"), System.Windows.Controls.TextBlock)
        Me.lblItemVat = CType(Me.FindName("lblItemVat"), System.Windows.Controls.TextBlock)
        Me.txtQunatityToCart = CType(Me.FindName("txtQunatityToCart"), System.Windows.Controls.TextBox)
        Me.ItemDescription1 = CType(Me.FindName("ItemDescription1"), System.Windows.Controls.Grid)
        Me.canvas4 = CType(Me.FindName("canvas4"), System.Windows.Controls.Grid)
        Me.rcItemDescriptionTitleBG1 = CType(Me.FindName("rcItemDescriptionTitleBG1"), System.Windows.Shapes.Rectangle)
        Me.ItemTitle1 = CType(Me.FindName("ItemTitle1"), System.Windows.Controls.TextBlock)
        Me.canvas5 = CType(Me.FindName("canvas5"), System.Windows.Controls.Grid)
        Me.rcItemDescriptionLongBG1 = CType(Me.FindName("rcItemDescriptionLongBG1"), System.Windows.Shapes.Rectangle)
        Me.ItemLongDescription1 = CType(Me.FindName("ItemLongDescription1"), System.Windows.Controls.TextBlock)
        Me.canvas6 = CType(Me.FindName("canvas6"), System.Windows.Controls.Grid)
        Me.rcItemDescriptionImage1 = CType(Me.FindName("rcItemDescriptionImage1"), System.Windows.Shapes.Rectangle)
        Me.imgItemLarge1 = CType(Me.FindName("imgItemLarge1"), System.Windows.Shapes.Rectangle)
        Me.txtNoPicture1 = CType(Me.FindName("txtNoPicture1"), System.Windows.Controls.TextBlock)
        Me.canvas7 = CType(Me.FindName("canvas7"), System.Windows.Controls.Grid)
        Me.txtQunatityToCart1 = CType(Me.FindName("txtQunatityToCart1"), System.Windows.Controls.TextBox)
        Me.ItemToCart1 = CType(Me.FindName("ItemToCart1"), System.Windows.Controls.Button)
        Me.DataseetLoad1 = CType(Me.FindName("DataseetLoad1"), System.Windows.Controls.Button)
        Me.cItemDescPrice1 = CType(Me.FindName("cItemDescPrice1"), System.Windows.Controls.Canvas)
        Me.rcItemDescriptionPriceBox1 = CType(Me.FindName("rcItemDescriptionPriceBox1"), System.Windows.Shapes.Rectangle)
        Me.lblPriceText1 = CType(Me.FindName("lblPriceText1"), System.Windows.Controls.TextBlock)
        Me.ItemPriceDesc1 = CType(Me.FindName("ItemPriceDesc1"), System.Windows.Controls.TextBlock)
        Me.lblItemVat2 = CType(Me.FindName("lblItemVat2"), System.Windows.Controls.TextBlock)
        Me.ItemMatrix = CType(Me.FindName("ItemMatrix"), System.Windows.Controls.Grid)
        Me.ItemMatrixScrollViewer = CType(Me.FindName("ItemMatrixScrollViewer"), System.Windows.Controls.ScrollViewer)
        Me.ItemMatixWrapPanel = CType(Me.FindName("ItemMatixWrapPanel"), System.Windows.Controls.WrapPanel)
        Me.ShopSplash = CType(Me.FindName("ShopSplash"), System.Windows.Controls.Grid)
        Me.image = CType(Me.FindName("image"), System.Windows.Controls.Image)
        Me.imgShopSplash = CType(Me.FindName("imgShopSplash"), System.Windows.Shapes.Rectangle)
        Me.CartBasket = CType(Me.FindName("CartBasket"), System.Windows.Controls.Grid)
        Me.rcCartBackground = CType(Me.FindName("rcCartBackground"), System.Windows.Shapes.Rectangle)
        Me.rcCartHeader = CType(Me.FindName("rcCartHeader"), System.Windows.Shapes.Rectangle)
        Me.rcCartFooter = CType(Me.FindName("rcCartFooter"), System.Windows.Shapes.Rectangle)
        Me.lblCartTitle = CType(Me.FindName("lblCartTitle"), System.Windows.Controls.TextBlock)
        Me.btnOrderNow = CType(Me.FindName("btnOrderNow"), System.Windows.Controls.Button)
        Me.CartBox = CType(Me.FindName("CartBox"), System.Windows.Controls.StackPanel)
        Me.lblItems = CType(Me.FindName("lblItems"), System.Windows.Controls.TextBlock)
        Me.txtItemCount = CType(Me.FindName("txtItemCount"), System.Windows.Controls.TextBlock)
        Me.txtPriceTotalCaption = CType(Me.FindName("txtPriceTotalCaption"), System.Windows.Controls.TextBlock)
        Me.txtPriceTotal = CType(Me.FindName("txtPriceTotal"), System.Windows.Controls.TextBlock)
        Me.lblBasketVat = CType(Me.FindName("lblBasketVat"), System.Windows.Controls.TextBlock)
        Me.OrderForm = CType(Me.FindName("OrderForm"), System.Windows.Controls.Grid)
        Me.rcOrderBackground = CType(Me.FindName("rcOrderBackground"), System.Windows.Shapes.Rectangle)
        Me.rcOderHeader = CType(Me.FindName("rcOderHeader"), System.Windows.Shapes.Rectangle)
        Me.rcOrderFooter = CType(Me.FindName("rcOrderFooter"), System.Windows.Shapes.Rectangle)
        Me.lblOrderTitle = CType(Me.FindName("lblOrderTitle"), System.Windows.Controls.TextBlock)
        Me.btnSendOrder = CType(Me.FindName("btnSendOrder"), System.Windows.Controls.Button)
        Me.chOrderForm = CType(Me.FindName("chOrderForm"), System.Windows.Controls.Grid)
        Me.lblFaildOrderSend = CType(Me.FindName("lblFaildOrderSend"), System.Windows.Controls.TextBlock)
        Me.lblConditionsLink = CType(Me.FindName("lblConditionsLink"), System.Windows.Controls.TextBlock)
        Me.ShopNavigation = CType(Me.FindName("ShopNavigation"), System.Windows.Controls.Canvas)
        Me.rcTopNavBG = CType(Me.FindName("rcTopNavBG"), System.Windows.Shapes.Rectangle)
        Me.ShopActive = CType(Me.FindName("ShopActive"), System.Windows.Shapes.Rectangle)
        Me.CartActive = CType(Me.FindName("CartActive"), System.Windows.Shapes.Rectangle)
        Me.OrderActive = CType(Me.FindName("OrderActive"), System.Windows.Shapes.Rectangle)
        Me.ShopActiveMOC = CType(Me.FindName("ShopActiveMOC"), System.Windows.Controls.Canvas)
        Me.ShopActiveMO = CType(Me.FindName("ShopActiveMO"), System.Windows.Shapes.Rectangle)
        Me.ShopText = CType(Me.FindName("ShopText"), System.Windows.Controls.TextBlock)
        Me.CartActiveMOC = CType(Me.FindName("CartActiveMOC"), System.Windows.Controls.Canvas)
        Me.CartActiveMO = CType(Me.FindName("CartActiveMO"), System.Windows.Shapes.Rectangle)
        Me.CartText = CType(Me.FindName("CartText"), System.Windows.Controls.TextBlock)
        Me.OrderActiveMOC = CType(Me.FindName("OrderActiveMOC"), System.Windows.Controls.Canvas)
        Me.OrderActiveMO = CType(Me.FindName("OrderActiveMO"), System.Windows.Shapes.Rectangle)
        Me.OrderText = CType(Me.FindName("OrderText"), System.Windows.Controls.TextBlock)
        Me.Navigation = CType(Me.FindName("Navigation"), System.Windows.Controls.Grid)
        Me.NavShade = CType(Me.FindName("NavShade"), System.Windows.Shapes.Rectangle)
        Me.rcSearchBackground = CType(Me.FindName("rcSearchBackground"), System.Windows.Shapes.Rectangle)
        Me.btnNavSlide = CType(Me.FindName("btnNavSlide"), System.Windows.Shapes.Rectangle)
        Me.btnNavSlideArrow = CType(Me.FindName("btnNavSlideArrow"), System.Windows.Shapes.Path)
        Me.txtSearchBox = CType(Me.FindName("txtSearchBox"), System.Windows.Controls.TextBox)
        Me.svNav = CType(Me.FindName("svNav"), System.Windows.Controls.ScrollViewer)
        Me.NavigationRoot = CType(Me.FindName("NavigationRoot"), System.Windows.Controls.StackPanel)
        Me.lblSearch = CType(Me.FindName("lblSearch"), System.Windows.Controls.TextBlock)
        Me.OrderSend = CType(Me.FindName("OrderSend"), System.Windows.Controls.Grid)
        Me.rcThanksOrderBackground = CType(Me.FindName("rcThanksOrderBackground"), System.Windows.Shapes.Rectangle)
        Me.rcThanksOrderBackgroundCaption = CType(Me.FindName("rcThanksOrderBackgroundCaption"), System.Windows.Shapes.Rectangle)
        Me.txtThanksOrder = CType(Me.FindName("txtThanksOrder"), System.Windows.Controls.TextBlock)
        Me.txtThanksOrder_Caption = CType(Me.FindName("txtThanksOrder_Caption"), System.Windows.Controls.TextBlock)
        Me.cmdBackToShop = CType(Me.FindName("cmdBackToShop"), System.Windows.Controls.Button)
    End Sub

    ''' <summary>
    ''' Normal is 0, which is the value a field of this type holds before anything is assigned to
    ''' it.
    ''' </summary>
    Public Enum ItemDescriptionDesignSelect
        Normal = 0
        BigImage = 1
    End Enum

End Class
