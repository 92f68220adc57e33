' Holds the state and startup of the shop page control. A data source and a price-display flag are
' shared by every Page instance and read through two shared accessors. Per page, the class keeps
' navigation templates built from control template XAML, references to the last active buttons and
' panels, state flags, timers, order and mail fields, service clients and the XAML-bound
' storyboards and elements. The constructor loads the XAML and runs the setup routines. It then
' picks one of two item-description layouts, disables the cart and datasheet controls in both, and
' hides the cart basket and order form.
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Windows.Media
Imports System.Windows
Imports System.Windows.Media.Animation
Imports System
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Net.Browser
Imports System.Net
Imports rentelin.melbedor.WebShop.Client.globalfunctions
Imports rentelin.melbedor.WebShop.Database
Imports rentelin.melbedor.WebShop.Client.ejShop_ws

Partial Public Class Page
    Inherits UserControl


#Region "Enums"
    ''' <summary>
    ''' Chooses which of the two item-description grids the constructor shows, ItemDescription or
    ''' ItemDescription1.
    ''' </summary>
    Enum ItemDescriptionDesignSelect

        ''' <summary>
        ''' Shows the ItemDescription grid and collapses ItemDescription1.
        ''' </summary>
        Normal = 0
        ''' <summary>
        ''' Shows the ItemDescription1 grid and collapses ItemDescription; this is the default held
        ''' in intItemDisplay.
        ''' </summary>
        BigImage = 1

    End Enum
#End Region


    ''' <summary>
    ''' Shared, so every Page instance and any caller of GetSourceDB work on this one SourceDB
    ''' object.
    ''' </summary>
    Private Shared esDB As New WebShop.Database.SourceDB

    '********** Mothernode structure
    ' Node 1
    ' |__Node 1.1    <---- Subnode1.1
    ' |     \
    ' |      \
    ' |       Node 1.1.1  <--- Item 1
    ' |         \ 
    ' |          --------- <-- Item 2
    ' | 
    ' |__Node 1.2   <-------- Subnode 1.2
    '        \         
    '         \
    '          Node 1.2.1   <------- Item 3 
    '************************************

#Region " Variable Declaration "

    ' Base varibles wich supports All functions
    ' Because this Client works with clickevent messaging in xaml

    ' var which saves all values for return destinations for locationised
    ' xaml shopping client
    Private oText As WebShop.Database.LocalizationText = New WebShop.Database.LocalizationText

    ' Var which saves for sure Type of return objects
    Private oActiveButton As FrameworkElement 'Top And SubCategory nav buttons
    ''' <summary>
    ''' This field starts as Nothing, so code that reads it must allow for there being no earlier
    ''' selection.
    ''' </summary>
    Private oLastActiveButton As FrameworkElement = Nothing 'Top And SubCategory nav buttons
    ''' <summary>
    ''' Kept next to oLastActiveButton as a second reference for the same top and category level.
    ''' </summary>
    Private oLastActiveButton_temporary As FrameworkElement = Nothing 'Top And SubCategory nav buttons

    ''' <summary>
    ''' Same pairing as above, one level down for subcategory buttons; both fields start as Nothing.
    ''' </summary>
    Private oLastSubActiveButton As FrameworkElement = Nothing 'Top And SubCategory nav buttons
    Private oLastSubActiveButton_temporary As FrameworkElement = Nothing 'Top And SubCategory nav buttons

    ''' <summary>
    ''' Starts as Nothing until an item button has been made active.
    ''' </summary>
    Private oLastActiveItemButton As FrameworkElement = Nothing 'Nav Items
    Private oActiveMatrix As FrameworkElement = Nothing 'Nav item matrix
    Private oItem As Database.Item

    ''' <summary>
    ''' Six separate flags, all False at start, record which panel (navigation, splash, item, cart,
    ''' order, matrix) is in which state.
    ''' </summary>
    Private blnNavigationState As Boolean = False
    Private blnSplashState As Boolean = False
    Private blnItemState As Boolean = False
    Private blnCartState As Boolean = False
    Private blnOrderState As Boolean = False
    Private blnMatrixState As Boolean = False

    ' the searchbox timer 
    ' fires if the user writes something into the searchbox
    ' this prevents lagging of the nav
    Private intSearchboxTimeSpanSec As Integer = 1

    Private blnInAnimation = False
    ''' <summary>
    ''' Each NavigationTemplate below gets its own instance even where two share the same template
    ''' XAML, as the top and category templates do here.
    ''' </summary>
    Private oTopNavigation As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.NavigationCategory))
    Private oCategoryNavigation As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.NavigationCategory))
    Private oSubCategoryNavigation As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.NavigationSubCategory))

    ''' <summary>
    ''' Separate templates for the active look of category and subcategory buttons, so a selected
    ''' button can be built from different XAML than an idle one.
    ''' </summary>
    Private oCategoryNavigationActive As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.NavigationCategoryActive))
    Private oSubCategoryNavigationActive As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.NavigationSubCategoryActive))

    Private oItemNavigation As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.NvaigationItem))
    Private oItemNavigationActive As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.NvaigationItemActive))
    ''' <summary>
    ''' The item description buttons and the order basket buttons both come from the CMDButton
    ''' template but are kept as two instances.
    ''' </summary>
    Private oItemDescButtons As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.CMDButton))
    Private oOrderBasketButtons As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.CMDButton))
    Private oMatrixItemTemplate As NavigationTemplate = New NavigationTemplate(String.Empty)
    Private oTextBoxTemplate As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.TextBox))
    Private oItemDescCartButtons As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.CartButton))
    Private oNavScrollStyle As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.NavStyleScrollViewer))
    Private oNavScrollStyle2 As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.NavSytleScrollViewer2))
    Private oNavScrollTemplate As NavigationTemplate = New NavigationTemplate(globalfunctions.GetControlTemplateXAML(Templates.NavTemplateScrollViewer3))

    ''' <summary>
    ''' A single collection per page for the navigation points that are open.
    ''' </summary>
    Private colOpenNavPoints As New Collection

    ''' <summary>
    ''' Returns the shared esDB instance rather than a copy of the reference per page.
    ''' </summary>
    Public Shared Function GetSourceDB() As Database.SourceDB

        Return esDB

    End Function
    ''' <summary>
    ''' Read-only access to the shared price flag, which starts False, so prices count as hidden
    ''' until the flag is set.
    ''' </summary>
    Public Shared Function GetShowPricesFlag() As Boolean

        Return blnShowPrices

    End Function
    Private Shared blnShowPrices As Boolean = False
    ''' <summary>
    ''' Shared display formats, one object for all Page instances.
    ''' </summary>
    Private Shared oDisplayFormats As New WebShop.Database.DisplayFormats

    ' Declare Item display
    Private intItemDisplay As ItemDescriptionDesignSelect = ItemDescriptionDesignSelect.BigImage

    ''' <summary>
    ''' The panel and subpanel currently open; both start as Nothing.
    ''' </summary>
    Private oOpenPannel As FrameworkElement = Nothing
    Private oOpenSubPannel As FrameworkElement = Nothing

    ''' <summary>
    ''' Three dispatcher timers, for showing, hiding and building the navigation, declared here and
    ''' left to the Init routines called from the constructor.
    ''' </summary>
    Private oNavigationDispatcher As Threading.DispatcherTimer
    Private oNavigationHideDispatcher As Threading.DispatcherTimer
    Private oNavigationBuildDispatcher As Threading.DispatcherTimer

    Private blnCloseProcess As Boolean = False
    Private blnCloseProcess2 As Boolean = False
    ''' <summary>
    ''' Title, description and price of the item being handled, kept as plain values beside oItem.
    ''' </summary>
    Private txtItemTitle As String
    Private txtItemDescription As String
    Private dblItemPrice As Double

#If SILVERLIGHT Then
    ''' <summary>
    ''' Cuts the host source URI at its last slash. For a URI ending in "/ClientBin/app.xap" this
    ''' keeps everything before "/app.xap", with no trailing slash.
    ''' </summary>
    Private strWebShopFolder As String = Application.Current.Host.Source.AbsoluteUri.Substring(0, Application.Current.Host.Source.AbsoluteUri.LastIndexOf("/"))
#Else
    ''' <summary>
    ''' Outside a Silverlight build the field is only declared, so it stays Nothing until it is
    ''' assigned.
    ''' </summary>
    Private strWebShopFolder As String
#End If

    Private strMailBudy As String
    Private strSubject As String

    ''' <summary>
    ''' Order message and notification address used when an order is sent.
    ''' </summary>
    Private oShopOrderMessage As WebShop.Database.ShopOrderMessage
    Private notificationmail As String

    ''' <summary>
    ''' Shared, so one font stream serves every Page instance.
    ''' </summary>
    Private Shared oFontStream As System.IO.Stream

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to the SOAP client's completion events.
    ''' </summary>
    Public WithEvents melbedorService As melbedorOfflineHostIntegrationSoapClient

    ''' <summary>
    ''' A WebClient declared WithEvents in the same way, so its events can be handled through
    ''' Handles clauses.
    ''' </summary>
    Public WithEvents melbedorPHPService As WebClient

#End Region

#Region " Layout Elements "

    ''' <summary>
    ''' Storyboards and elements declared WithEvents so Handles clauses can bind their events;
    ''' InitializeComponent fills them from the XAML.
    ''' </summary>
    Friend WithEvents NavigationFadeIn As Storyboard
    Friend WithEvents NavigationSlideOut As Storyboard
    Friend WithEvents ShopActiveFIN As Storyboard
    Friend WithEvents ShopActiveFOUT As Storyboard
    Friend WithEvents CartActiveFIN As Storyboard
    Friend WithEvents CartActiveFOUT As Storyboard
    Friend WithEvents OrderActiveFIN As Storyboard
    Friend WithEvents OrderAcitveFOUT As Storyboard
    Friend WithEvents SplashFadeIN As Storyboard
    Friend WithEvents SplashFadeOUT As Storyboard
    Friend WithEvents CartBasketFIN As Storyboard
    Friend WithEvents CartBasketFOUT As Storyboard
    Friend WithEvents OrderFOUT As Storyboard
    Friend WithEvents OrderFIN As Storyboard
    Friend WithEvents ItemFadeIN As Storyboard
    Friend WithEvents ItemFadeOUT As Storyboard
    Friend WithEvents ThankBox_FI As Storyboard
    Friend WithEvents ThankBox_FOUT As Storyboard
    Friend WithEvents BlinkFailMessage As Storyboard
    Friend WithEvents NavigationScrollBarVertical As System.Windows.Style
    Friend WithEvents MatrixStrechOut As Storyboard
    Friend WithEvents MatrixFadeOut As Storyboard
    Friend WithEvents MatrixFadeIn As Storyboard
    Friend WithEvents ItemFadeIN1 As Storyboard
    Friend WithEvents ItemFadeOUT1 As Storyboard
    Friend WithEvents LayoutRoot As Grid
    Friend WithEvents ItemDescription As Grid
    Friend WithEvents canvas As Grid
    Friend WithEvents rcItemDescriptionTitleBG As Rectangle
    Friend WithEvents ItemTitle As TextBlock
    Friend WithEvents canvas1 As Grid
    Friend WithEvents rcItemDescriptionLongBG As Rectangle
    Friend WithEvents ItemLongDescription As TextBlock
    Friend WithEvents canvas2 As System.Windows.Controls.Canvas
    Friend WithEvents rcItemDescriptionImage As Rectangle
    Friend WithEvents imgItemLarge As Rectangle
    Friend WithEvents txtNoPicture As TextBlock
    Friend WithEvents canvas3 As System.Windows.Controls.Canvas
    Friend WithEvents ItemToCart As Button
    Friend WithEvents DataseetLoad As Button
    Friend WithEvents cItemDescPrice As System.Windows.Controls.Canvas
    Friend WithEvents rcItemDescriptionPriceBox As Rectangle
    Friend WithEvents lblPriceText As TextBlock
    Friend WithEvents ItemPriceDesc As TextBlock
    Friend WithEvents lblItemVat As TextBlock
    Friend WithEvents OrderActiveMOC As System.Windows.Controls.Canvas
    Friend WithEvents OrderActiveMO As Rectangle
    Friend WithEvents OrderText As TextBlock
    Friend WithEvents Navigation As Grid
    Friend WithEvents NavShade As Rectangle
    Friend WithEvents rcSearchBackground As Rectangle
    Friend WithEvents btnNavSlide As Rectangle
    Friend WithEvents btnNavSlideArrow As System.Windows.Shapes.Path
    Friend WithEvents txtSearchBox As TextBox
    Friend WithEvents svNav As ScrollViewer
    Friend WithEvents NavigationRoot As StackPanel
    Friend WithEvents lblSearch As TextBlock
    Friend WithEvents OrderSend As Grid
    Friend WithEvents rcThanksOrderBackground As Rectangle
    Friend WithEvents rcThanksOrderBackgroundCaption As Rectangle
    Friend WithEvents txtThanksOrder As TextBlock
    Friend WithEvents txtThanksOrder_Caption As TextBlock
    Friend WithEvents cmdBackToShop As Button

#End Region

#Region " Constructor "

    ''' <summary>
    ''' InitializeComponent has to run first, because every named element touched below stays
    ''' Nothing until the XAML is loaded.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        ' The setup routines run in this order: navigation timers, build timer, settings, colors.
        InitNavigationDispatcher()
        InitNavigationBuildDispatcher()
        InitDLLSesttings()
        InitShopColors()

        ShopActive.Visibility = Visibility.Visible

        ' There is no Case Else, so a value other than Normal or BigImage would leave both grids
        ' as the XAML declares them.
        Select Case intItemDisplay
            Case ItemDescriptionDesignSelect.Normal
                ItemDescription1.Visibility = Visibility.Collapsed
                ItemDescription.Visibility = Visibility.Visible
            Case ItemDescriptionDesignSelect.BigImage
                ItemDescription.Visibility = Visibility.Collapsed
                ItemDescription1.Visibility = Visibility.Visible
        End Select

        ' The cart button, quantity box and datasheet button start disabled in both layouts, so
        ' none of them can act before an item makes them usable.
        ItemToCart.IsEnabled = False
        txtQunatityToCart.IsEnabled = False
        ItemToCart1.IsEnabled = False
        txtQunatityToCart1.IsEnabled = False
        DataseetLoad.IsEnabled = False
        DataseetLoad1.IsEnabled = False

        ' Cart basket and order form start collapsed, so the first thing visible is the shop view
        ' made visible above.
        CartBasket.Visibility = Visibility.Collapsed
        OrderForm.Visibility = Visibility.Collapsed

    End Sub

#End Region

#Region " General Function "
    ''' <summary>
    ''' Control template field, declared with no initial value.
    ''' </summary>
    Private _ButtonTameplate As ControlTemplate

#End Region

#Region " For Saving Coperate Entrylevel "

    ''' <summary>
    ''' Shared and initialised to an empty string, so one font family setting applies to every Page
    ''' instance.
    ''' </summary>
    Private Shared strFontFamily As String = ""

#End Region

End Class
