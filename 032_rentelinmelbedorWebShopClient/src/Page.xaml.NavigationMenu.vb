' Builds and drives the shop's navigation side of the page: a search-filtered category,
' subcategory and item menu, item selection, and the top Shop, Cart and Order tabs. RefreshMenue
' rebuilds the whole menu from esDB.GetSearchResult. Typing in the search box does not rebuild at
' once; it restarts oNavigationBuildDispatcher, and BuildNavigation rebuilds and stops it.
' OnItemClick loads the chosen item into the detail panel. Shared Boolean flags (blnItemState,
' blnCartState, blnOrderState, blnMatrixState, blnSplashState, blnNavigationState) record which
' panel is shown, so each Hide method starts its fade-out only once and the hover colours follow
' the active section.
Imports System.ServiceModel
Imports rentelin.melbedor.WebShop.Database
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Threading
Imports System.Windows.Resources
Imports System.Windows.Browser
Imports System.Windows.Markup
Imports System.Windows.Media.Animation


Partial Public Class Page
   Inherits UserControl

   ''' <summary>
   ''' Clears NavigationRoot and rebuilds it from the search results for the current search box
   ''' text. Each category adds a button and a StackPanel to NavigationRoot. Each subcategory adds a
   ''' button and a StackPanel inside its category panel, and each item adds a button inside its
   ''' subcategory panel. A new group starts only when an item's category or subcategory id differs
   ''' from the previous item's, so results must arrive with same-group items next to each other; a
   ''' group that reappears later gets a second header. An empty result leaves the menu empty.
   ''' </summary>
   Private Sub RefreshMenue(Optional ByVal Update As Boolean = False)

     ' Any call with Update set to True returns without touching the menu, so only the default
     ' call rebuilds it.
     If Update = True Then Exit Sub

     Dim CategoryVisualizer_Category As ContentHolder_Category
     Dim CategoryVisualizer_SubCategory As ContentHoolder_SubCategory

     Dim Category As Database.Category = Nothing
     Dim Category_Button As Button
     Dim SubCategory As Database.SubCategory = Nothing
     Category_Button = Nothing
     Dim SubCategory_Button As Button = Nothing
     Dim Category_StackPanel As StackPanel = Nothing
     Dim SubCategory_StackPanel As StackPanel = Nothing

     NavigationRoot.Children.Clear()

     For Each Item As Database.Item In esDB.GetSearchResult(txtSearchBox.Text)

       ' On the first item, Category and SubCategory are taken from it. The id checks further down
       ' then match, so the first item does not open a duplicate group.
       If SubCategory Is Nothing Then
         SubCategory = Item.Parent
       End If

       If Category Is Nothing Then
         Category = SubCategory.Parent
       End If

       '##################################
       '#  CATEGORY
       '##################################
       If Category_Button Is Nothing Then
         Category_Button = New Button()
         CategoryVisualizer_Category = New ContentHolder_Category(Category.Caption, oCategoryNavigation.ForeColor, oCategoryNavigation.ForeColorh, oFontStream, strFontFamily, oCategoryNavigation.MarginLeft, oCategoryNavigation.FontSize, oCategoryNavigation.FontStyle, oCategoryNavigationActive.ForeColor)
         Category_Button.Content = CategoryVisualizer_Category
         Category_Button.Tag = Category
         Category_Button.Template = oCategoryNavigation.GetControlTemplateElement
         AddHandler Category_Button.Click, AddressOf OnClick
         NavigationRoot.Children.Add(Category_Button)

         '### CategoryChildren
         Category_StackPanel = New StackPanel()
         Category_StackPanel.Tag = Category.IdCategory
         ' NavIsSetOpenStatus decides whether this panel starts expanded (auto height via NaN,
         ' fully opaque, visible) or collapsed (zero height, transparent, collapsed). The panel's
         ' Tag keeps the same id that was passed to it.
         If NavIsSetOpenStatus(Category.IdCategory) = True Then
           Category_StackPanel.Height = Double.NaN
           Category_StackPanel.Opacity = 1
           Category_StackPanel.Visibility = Windows.Visibility.Visible
         Else
           Category_StackPanel.Height = 0
           Category_StackPanel.Opacity = 0
           Category_StackPanel.Visibility = Windows.Visibility.Collapsed
         End If
         If Not Category_StackPanel Is Nothing Then NavigationRoot.Children.Add(Category_StackPanel)
       End If

       '##################################
       '#  SUBCATEGORY
       '##################################
       If SubCategory_Button Is Nothing Then
         SubCategory_Button = New Button()
         CategoryVisualizer_SubCategory = New ContentHoolder_SubCategory(SubCategory.Caption, oSubCategoryNavigation.ForeColor, oSubCategoryNavigation.ForeColorh, oFontStream, strFontFamily, oSubCategoryNavigation.MarginLeft, oSubCategoryNavigation.FontSize, oSubCategoryNavigation.FontStyle, oSubCategoryNavigationActive.ForeColor)
         SubCategory_Button.Content = CategoryVisualizer_SubCategory
         SubCategory_Button.Tag = SubCategory
         SubCategory_Button.Template = oSubCategoryNavigation.GetControlTemplateElement
         AddHandler SubCategory_Button.Click, AddressOf OnClick
         Category_StackPanel.Children.Add(SubCategory_Button)

         '### SubCategoryChildren
         SubCategory_StackPanel = New StackPanel()
         SubCategory_StackPanel.Tag = SubCategory.IdSubCategory
         If NavIsSetOpenStatus(SubCategory.IdSubCategory) = True Then
           SubCategory_StackPanel.Height = Double.NaN
           SubCategory_StackPanel.Opacity = 1
           SubCategory_StackPanel.Visibility = Windows.Visibility.Visible
         Else
           SubCategory_StackPanel.Height = 0
           SubCategory_StackPanel.Opacity = 0
           SubCategory_StackPanel.Visibility = Windows.Visibility.Collapsed
         End If
         If Not SubCategory_StackPanel Is Nothing Then Category_StackPanel.Children.Add(SubCategory_StackPanel)
       End If

       ' A change of category id starts a new category button and panel, and later subcategories
       ' of this item go into that new panel.
       If Category.IdCategory <> Item.Parent.Parent.IdCategory Then
         Category_Button = New Button()
         Category = Item.Parent.Parent
         CategoryVisualizer_Category = New ContentHolder_Category(Category.Caption, oCategoryNavigation.ForeColor, oCategoryNavigation.ForeColorh, oFontStream, strFontFamily, oCategoryNavigation.MarginLeft, oCategoryNavigation.FontSize, oCategoryNavigation.FontStyle, oCategoryNavigationActive.ForeColor)
         Category_Button.Content = CategoryVisualizer_Category
         Category_Button.Tag = Category
         Category_Button.Template = oCategoryNavigation.GetControlTemplateElement
         AddHandler Category_Button.Click, AddressOf OnClick
         NavigationRoot.Children.Add(Category_Button)

         '### CategoryChildren
         Category_StackPanel = New StackPanel()
         Category_StackPanel.Tag = Category.IdCategory
         If NavIsSetOpenStatus(Category.IdCategory) = True Then
           Category_StackPanel.Height = Double.NaN
           Category_StackPanel.Opacity = 1
           Category_StackPanel.Visibility = Windows.Visibility.Visible
         Else
           Category_StackPanel.Height = 0
           Category_StackPanel.Opacity = 0
           Category_StackPanel.Visibility = Windows.Visibility.Collapsed
         End If
         If Not Category_StackPanel Is Nothing Then NavigationRoot.Children.Add(Category_StackPanel)
       End If

       ' The subcategory is compared by id only. When it changes, its button and panel are
       ' appended to whichever Category_StackPanel is current, which may be the one just created
       ' above.
       If SubCategory.IdSubCategory <> Item.Parent.IdSubCategory Then
         SubCategory_Button = New Button()
         SubCategory = Item.Parent
         CategoryVisualizer_SubCategory = New ContentHoolder_SubCategory(SubCategory.Caption, oSubCategoryNavigation.ForeColor, oSubCategoryNavigation.ForeColorh, oFontStream, strFontFamily, oSubCategoryNavigation.MarginLeft, oSubCategoryNavigation.FontSize, oSubCategoryNavigation.FontStyle, oSubCategoryNavigationActive.ForeColor)
         SubCategory_Button.Content = CategoryVisualizer_SubCategory
         SubCategory_Button.Tag = SubCategory
         SubCategory_Button.Template = oSubCategoryNavigation.GetControlTemplateElement
         AddHandler SubCategory_Button.Click, AddressOf OnClick
         Category_StackPanel.Children.Add(SubCategory_Button)

         '### SubCategoryChildren
         SubCategory_StackPanel = New StackPanel()
         SubCategory_StackPanel.Tag = SubCategory.IdSubCategory
         If NavIsSetOpenStatus(SubCategory.IdSubCategory) = True Then
           SubCategory_StackPanel.Height = Double.NaN
           SubCategory_StackPanel.Opacity = 1
           SubCategory_StackPanel.Visibility = Windows.Visibility.Visible
         Else
           SubCategory_StackPanel.Height = 0
           SubCategory_StackPanel.Opacity = 0
           SubCategory_StackPanel.Visibility = Windows.Visibility.Collapsed
         End If
         If Not SubCategory_StackPanel Is Nothing Then Category_StackPanel.Children.Add(SubCategory_StackPanel)

       End If

       '### ITEMS
       Dim Items_Button As New Button()
       ' Each item button carries its Item in Tag, and OnItemClick reads it from there. The
       ' no-picture text comes from the language table.
       Dim CategoryVisualizer_Item As New ContentHolder_Item(Item, oItemNavigation.ForeColor, oItemNavigation.ItemBorderColor, oItemNavigation.ForeColor, esDB.Settings.ShowNavigationImage, oFontStream, strFontFamily, oText.GetTextValue(Database.LanguageConstant.Nav_NoPicture), oItemNavigation.MarginLeft, oItemNavigation.FontSize, oItemNavigation.FontStyle, oItemNavigationActive.ForeColor)
       Items_Button.Content = CategoryVisualizer_Item
       Items_Button.Tag = Item
       Items_Button.Template = oItemNavigation.GetControlTemplateElement
       AddHandler Items_Button.Click, AddressOf OnItemClick
       SubCategory_StackPanel.Children.Add(Items_Button)

       '### Update Count Subcategory//ItemCounts
       With TryCast(TryCast(Category_StackPanel.Children.Item(Category_StackPanel.Children.Count - 2), Button).Content, ContentHoolder_SubCategory).txtCount
         If esDB.Settings.ShowCategoryItemCount = True Then
           .Tag += 1
           .Text = "(" & .Tag & ")"
         Else
           .Text = ""
         End If
       End With

       '### Update Count Category
       With TryCast(TryCast(NavigationRoot.Children.Item(NavigationRoot.Children.Count - 2), Button).Content, ContentHolder_Category).txtCount
         If esDB.Settings.ShowCategoryItemCount = True Then
           .Tag += 1
           .Text = "(" & .Tag & ")"
         Else
           .Text = ""
         End If
       End With

     Next

   End Sub

   ''' <summary>
   ''' Shows the clicked item in the detail panel and marks its navigation button as active. Cart,
   ''' order and matrix views are faded out first. A call with e as Nothing, or a sender whose Tag
   ''' is not an Item, skips the highlight change but still loads the item from sender.Tag.
   ''' </summary>
   Private Sub OnItemClick(ByVal sender As Object, ByVal e As RoutedEventArgs)

     CartHide()
     OrderHide()
     MatrixHide()

     If sender.Tag.GetType().Name = "Item" And Not e Is Nothing Then

       ' Only one item button is highlighted at a time. The previous one gets the normal template
       ' and colour back before the sender is recorded in oLastActiveItemButton.
       If Not oLastActiveItemButton Is Nothing Then
         TryCast(oLastActiveItemButton, Button).Template = oItemNavigation.GetControlTemplateElement()
         TryCast(TryCast(oLastActiveItemButton, Button).Content, ContentHolder_Item).SetNormalColor()
       End If
       oLastActiveItemButton = DirectCast(sender, FrameworkElement)
       TryCast(sender, Button).Template = oItemNavigationActive.GetControlTemplateElement()
       TryCast(TryCast(sender, Button).Content, ContentHolder_Item).SetSelectedColor()

     End If

     PushItemEventBackJS(DisplayFormatType.Navigation_Item)

     CartActive.Visibility = Windows.Visibility.Collapsed
     OrderActive.Visibility = Windows.Visibility.Collapsed
     ShopActive.Visibility = Windows.Visibility.Visible

     ' The add-to-cart and datasheet controls exist in both detail designs, so both sets are
     ' enabled. Their Tags receive the item, and the quantity boxes are reset to "-".
     ItemToCart.IsEnabled = True
     txtQunatityToCart.IsEnabled = True
     txtQunatityToCart.Text = "-"
     ItemToCart1.IsEnabled = True
     txtQunatityToCart1.IsEnabled = True
     txtQunatityToCart1.Text = "-"
     DataseetLoad.IsEnabled = True
     DataseetLoad1.IsEnabled = True
     DataseetLoad.Tag = sender.tag
     DataseetLoad1.Tag = sender.tag

     ' Caption, description and price are kept in fields as well as shown. In the fade-out branch
     ' below they are the only place the new values are stored.
     txtItemTitle = (TryCast(sender.tag, Item)).Caption
     txtItemDescription = (TryCast(sender.tag, Item)).Description
     dblItemPrice = (TryCast(sender.tag, Item)).SingleItemPrice

     oItem = TryCast(sender.tag, Item)

     ItemToCart.Tag = sender.tag
     ItemToCart1.Tag = sender.tag

     ' If the detail panel is already shown, only its fade-out for the current design starts here;
     ' the panel texts and picture are not written in this branch. Otherwise the texts, the
     ' picture and a fade-in are applied immediately.
     If blnItemState = True Then
       blnItemState = False
       Select Case intItemDisplay
         Case ItemDescriptionDesignSelect.Normal
           ItemFadeOUT.Begin()
         Case ItemDescriptionDesignSelect.BigImage
           ItemFadeOUT1.Begin()
       End Select
     Else
       ItemTitle.Text = txtItemTitle
       ItemTitle1.Text = txtItemTitle
       ItemLongDescription.Text = txtItemDescription
       ItemLongDescription1.Text = txtItemDescription

       ' Format "C" renders the price as currency in the current culture, for both designs.
       ItemPriceDesc.Text = dblItemPrice.ToString("C")
       ItemPriceDesc1.Text = dblItemPrice.ToString("C")

       blnItemState = True
       
       Select Case intItemDisplay
         Case ItemDescriptionDesignSelect.Normal
        
           SetPictureByItem(oItem, imgItemLarge, txtNoPicture)
            
           ItemFadeIN.Begin()
         Case ItemDescriptionDesignSelect.BigImage
           SetPictureByItem(oItem, imgItemLarge1, txtNoPicture1)
           ItemFadeIN1.Begin()
       End Select

     End If

   End Sub

   Private Sub txtSearchBox_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles txtSearchBox.MouseLeftButtonUp

     PushItemEventBackJS(DisplayFormatType.Navigation_Searchbox)

   End Sub

   ''' <summary>
   ''' Each keystroke stops and restarts the build timer, so the menu is rebuilt only after typing
   ''' has paused for the timer's interval, not on every character.
   ''' </summary>
   Private Sub txtSearchbox_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtSearchBox.TextChanged

     oNavigationBuildDispatcher.Stop()
     oNavigationBuildDispatcher.Start()

   End Sub

   ''' <summary>
   ''' Rebuilds the menu from the current search text, then stops the timer so no further rebuild
   ''' runs until the text changes again.
   ''' </summary>
   Private Sub BuildNavigation()

     RefreshMenue()

     oNavigationBuildDispatcher.Stop()

   End Sub

   Private Sub btnNavSlide_MouseLeftButtonUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles btnNavSlide.MouseLeftButtonUp

     PushItemEventBackJS(DisplayFormatType.Navigation_Show)

     FadeNavigation()

   End Sub

   Private Sub btnNavSlideArrow_MouseLeftButtonUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles btnNavSlideArrow.MouseLeftButtonUp

     PushItemEventBackJS(DisplayFormatType.Navigation_Show)

     FadeNavigation()

   End Sub

   ''' <summary>
   ''' Toggles the navigation panel. When blnNavigationState is True it slides the panel out;
   ''' otherwise it fades it in. The flag is flipped before the storyboard starts, so it always
   ''' holds the state being moved to.
   ''' </summary>
   Private Sub FadeNavigation()

     If blnNavigationState = True Then

       blnNavigationState = False
       NavigationSlideOut.Begin()

     Else
       blnNavigationState = True
       NavigationFadeIn.Begin()

     End If

   End Sub

   ''' <summary>
   ''' On load the menu is built with an empty or initial search text. FadeNavigation toggles the
   ''' panel from its starting state, and the splash fades in with its flag set, so SplashHide can
   ''' later fade it out.
   ''' </summary>
   Private Sub Page_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

     RefreshMenue()

     FadeNavigation()
     blnSplashState = True
     SplashFadeIN.Begin()

   End Sub

   ''' <summary>
   ''' The flag guard ensures the fade-out starts only if the splash is shown, and at most once.
   ''' </summary>
   Private Sub SplashHide()

     If blnSplashState = True Then
       blnSplashState = False
       SplashFadeOUT.Begin()
     End If

   End Sub

   ''' <summary>
   ''' Fades out whichever detail design is active and disables that design's cart and datasheet
   ''' buttons. The other design's buttons are left as they are.
   ''' </summary>
   Private Sub ItemHide()

     If blnItemState = True Then
       blnItemState = False
       Select Case intItemDisplay
         Case ItemDescriptionDesignSelect.Normal
           ItemFadeOUT.Begin()
           ItemToCart.IsEnabled = False
           DataseetLoad.IsEnabled = False
         Case ItemDescriptionDesignSelect.BigImage
           ItemToCart1.IsEnabled = False
           DataseetLoad1.IsEnabled = False

           ItemFadeOUT1.Begin()
       End Select
     End If

   End Sub

   Private Sub MatrixHide()

     If blnMatrixState = True Then
       blnMatrixState = False
       MatrixFadeOut.Begin()
     End If

   End Sub

   Private Sub CartHide()

     If blnCartState = True Then

       blnCartState = False
       CartBasketFOUT.Begin()

     End If

   End Sub

   Private Sub OrderHide()

     If blnOrderState = True Then

       blnOrderState = False
       OrderFOUT.Begin()

     End If

   End Sub

   ''' <summary>
   ''' Hovering a top tab always shows the hover colour. On leave, the colour depends on the section
   ''' flag: the selected colour if that section is open, the plain colour otherwise. Shop follows
   ''' blnNavigationState, Cart follows blnCartState and Order follows blnOrderState.
   ''' </summary>
   Private Sub ShopActiveMO_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles ShopActiveMOC.MouseEnter

     ShopActiveFIN.Begin()
     Me.FindName("ShopText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColorh, False))

   End Sub

   Private Sub ShopActiveMO_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles ShopActiveMOC.MouseLeave

     ShopActiveFOUT.Begin()
     If blnNavigationState = False Then
       Me.FindName("ShopText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColor, False))
     Else
       Me.FindName("ShopText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColorSelected, False))
     End If

   End Sub

   Private Sub CartActiveMO_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles CartActiveMOC.MouseEnter

     CartActiveFIN.Begin()
     Me.FindName("CartText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColorh, False))

   End Sub

   Private Sub CartActiveMO_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles CartActiveMOC.MouseLeave

     CartActiveFOUT.Begin()
     If blnCartState = False Then
       Me.FindName("CartText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColor, False))
     Else
       Me.FindName("CartText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColorSelected, False))
     End If

   End Sub

   Private Sub OrderActiveMO_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles OrderActiveMOC.MouseEnter

     OrderActiveFIN.Begin()
     Me.FindName("OrderText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColorh, False))

   End Sub

   Private Sub OrderActiveMO_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles OrderActiveMOC.MouseLeave

     OrderAcitveFOUT.Begin()
     If blnOrderState = False Then
       Me.FindName("OrderText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColor, False))
     Else
       Me.FindName("OrderText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColorSelected, False))
     End If

   End Sub


   ''' <summary>
   ''' Switches to the shop view. While blnInAnimation is True, clicks are ignored; this handler
   ''' sets it and does not clear it. The splash, cart, order and matrix views are hidden first.
   ''' </summary>
   Private Sub ShopActiveMO_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ShopActiveMOC.MouseLeftButtonUp

     If Not blnInAnimation Then

       blnInAnimation = True
       SplashHide()
       CartHide()
       OrderHide()
       MatrixHide()

       ' The detail panel is brought back only if it is hidden and an item was loaded earlier,
       ' which OnItemClick marks by setting an add-to-cart button's Tag.
       If blnItemState = False And (Not ItemToCart.Tag Is Nothing Or Not ItemToCart1.Tag Is Nothing) Then

         Select Case intItemDisplay
           Case ItemDescriptionDesignSelect.Normal
             ItemDescription.Visibility = Windows.Visibility.Visible
             ItemFadeIN.Begin()
           Case ItemDescriptionDesignSelect.BigImage
             ItemDescription1.Visibility = Windows.Visibility.Visible
             ItemFadeIN1.Begin()
         End Select

         blnItemState = True
       End If

       PushItemEventBackJS(DisplayFormatType.Navigation_Shop)

       ItemToCart.IsEnabled = True
       txtQunatityToCart.IsEnabled = True
       ItemToCart1.IsEnabled = True
       txtQunatityToCart1.IsEnabled = True
       DataseetLoad.IsEnabled = True
       DataseetLoad1.IsEnabled = True

       ' Only the Shop tab text gets the selected colour; Cart and Order go back to the plain
       ' colour.
       Me.FindName("ShopText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColorSelected, False))
       Me.FindName("CartText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColor, False))
       Me.FindName("OrderText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColor, False))

       CartActive.Visibility = Windows.Visibility.Collapsed
       OrderActive.Visibility = Windows.Visibility.Collapsed


       ' Opens the navigation panel only if it is closed. Calling FadeNavigation here would slide
       ' an open panel shut.
       If blnNavigationState = False Then
         blnNavigationState = True
         NavigationFadeIn.Begin()
       End If

       ShopActive.Visibility = Windows.Visibility.Visible

     End If

   End Sub

 End Class
