' Configures the shop page from the database settings and runs its animated category and
' subcategory navigation. InitDLLSesttings applies settings, localized texts and a single font,
' then ends in SetFontFamilys, which clears the cart box and rebuilds the address-specific order
' form with that font. OnClick on a navigation button toggles the button's open state and swaps
' its template. It then starts a 5 ms timer whose ticks call NavigationAnimation, which grows or
' shrinks the button's child panel by a tenth per tick. A second timer collapses the previously
' opened panel when a different button is clicked. The clicks and both timers share the
' active-button fields, the _temporary fields set when a panel finishes opening, and two ByRef
' closing flags.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Threading
Imports System.Windows.Browser

Imports System.ComponentModel
Imports System.ServiceModel
Imports System.Windows.Browser.HtmlPage
Imports System.Windows.Resources
Imports System.Windows.Shapes.Path
Imports System.Windows.Controls.Primitives
Imports rentelin.melbedor.WebShop.Client.WebShopServiceReference
Imports rentelin.melbedor.WebShop.Database


Partial Public Class Page
    Inherits UserControl

    ''' <summary>
    ''' Toggles a navigation id in colOpenNavPoints, keyed by the id's string form: a first call
    ''' adds it, a second removes it, so an even number of clicks leaves the id closed.
    ''' </summary>
    Private Sub NavSetOpenStatus(ByVal intID As Integer)
        If colOpenNavPoints.Contains(CStr(intID)) = False Then
            colOpenNavPoints.Add(intID, CStr(intID))
        Else
            colOpenNavPoints.Remove(CStr(intID))
        End If
    End Sub

    ''' <summary>
    ''' Reports whether the id is currently in the open set, using the same string key that
    ''' NavSetOpenStatus writes.
    ''' </summary>
    Private Function NavIsSetOpenStatus(ByVal intID As Integer) As Boolean
        If colOpenNavPoints.Contains(CStr(intID)) = False Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Applies shop settings to the page. It must run before anything uses strFontFamily, because
    ''' it sets that field and then calls SetFontFamilys, which builds the order form with it.
    ''' </summary>
    Private Sub InitDLLSesttings()
        ' Only the exact settings string "BigImage" selects the big-image item layout; any other
        ' value, including an empty one, falls back to Normal.
        If esDB.Settings.ItemDescriptionViewType = "BigImage" Then
            intItemDisplay = ItemDescriptionDesignSelect.BigImage
        Else
            intItemDisplay = ItemDescriptionDesignSelect.Normal
        End If
        blnShowPrices = esDB.Settings.ShowItemPrices
        strFontFamily = "Comic Sans MS"
        imgShopSplash.Fill = GetImageSourceFromUri("/Images/company.png", Nothing)

        ' The same flag hides or shows both item price blocks and the basket total with its
        ' caption, so prices are never shown in one view and hidden in another.
        If blnShowPrices Then
            cItemDescPrice.Visibility = Windows.Visibility.Visible
            cItemDescPrice1.Visibility = Windows.Visibility.Visible
            txtPriceTotal.Visibility = Windows.Visibility.Visible
            txtPriceTotalCaption.Visibility = Windows.Visibility.Visible
        Else
            cItemDescPrice.Visibility = Windows.Visibility.Collapsed
            cItemDescPrice1.Visibility = Windows.Visibility.Collapsed
            txtPriceTotal.Visibility = Windows.Visibility.Collapsed
            txtPriceTotalCaption.Visibility = Windows.Visibility.Collapsed
        End If

        ' These VAT labels are only ever collapsed here. When the setting is on, they keep
        ' whatever visibility they already have.
        If esDB.Settings.ShowVatString = False Then
            lblItemVat.Visibility = Windows.Visibility.Collapsed
            lblItemVat2.Visibility = Windows.Visibility.Collapsed
            lblBasketVat.Visibility = Windows.Visibility.Collapsed
        End If

        lblSearch.Text = oText.GetTextValue(LanguageConstant.Search)
        ' The cart caption starts with a count of zero, e.g. "Cart (0)" in the chosen language.
        CartText.Text = oText.GetTextValue(LanguageConstant.Cart) & " (0)"
        OrderText.Text = oText.GetTextValue(LanguageConstant.Order)
        ItemToCart.Content = oText.GetTextValue(LanguageConstant.AddToCart)
        DataseetLoad.Content = oText.GetTextValue(LanguageConstant.Datasheet)
        ItemToCart1.Content = oText.GetTextValue(LanguageConstant.AddToCart)
        DataseetLoad1.Content = oText.GetTextValue(LanguageConstant.Datasheet)
        btnOrderNow.Content = oText.GetTextValue(LanguageConstant.OrderNow)
        lblItems.Text = oText.GetTextValue(LanguageConstant.Items)
        lblCartTitle.Text = oText.GetTextValue(LanguageConstant.Cart)
        btnSendOrder.Content = oText.GetTextValue(LanguageConstant.Order)
        lblOrderTitle.Text = oText.GetTextValue(LanguageConstant.Order)
        txtPriceTotalCaption.Text = " - " & oText.GetTextValue(LanguageConstant.TotalPrice)
        lblConditionsLink.Text = esDB.Settings.TermsAndConditionsText
        txtThanksOrder.Text = oText.GetTextValue(LanguageConstant.ThanksForOrder)
        txtThanksOrder_Caption.Text = oText.GetTextValue(LanguageConstant.ThanksForOrderCaption)
        cmdBackToShop.Content = oText.GetTextValue(LanguageConstant.BackToShop)
        txtNoPicture.Text = oText.GetTextValue(LanguageConstant.NoImageAvailable)
        txtNoPicture1.Text = oText.GetTextValue(LanguageConstant.NoImageAvailable)
        lblItemVat.Text = oText.GetTextValue(LanguageConstant.VatIncluded)
        lblItemVat2.Text = oText.GetTextValue(LanguageConstant.VatIncluded)
        lblBasketVat.Text = oText.GetTextValue(LanguageConstant.VatIncluded)
        lblPriceText.Text = oText.GetTextValue(LanguageConstant.Price)
        lblPriceText1.Text = oText.GetTextValue(LanguageConstant.Price)
        ' Clears any earlier order-send error message.
        lblFaildOrderSend.Text = ""
        lblFaildOrderSend.FontSize = 12
        ' Called last because it depends on strFontFamily, set above, and because it also rebuilds
        ' the order form.
        SetFontFamilys()
    End Sub

    ''' <summary>
    ''' Replaces the order form with a new one that matches the shop's address format and wires its
    ''' SiteChanged event. This way the send button appears only when the form is on its last page.
    ''' </summary>
    Private Sub SetNewOrderForm()
        chOrderForm.Children.Clear()
        Dim oOrderForm As UIElement
        ' EU, NA and UK each get their own form class. Any other format value falls back to the EU
        ' form in the final branch.
        If esDB.Settings.AddressFormat = AddressFormat.EU Then
            oOrderForm = New frmOrderForm_EU(strFontFamily)
            AddHandler CType(oOrderForm, frmOrderForm_EU).SiteChanged, AddressOf SetOrderButtonStatus
            chOrderForm.Children.Add(oOrderForm)
        ElseIf esDB.Settings.AddressFormat = AddressFormat.NA Then
            oOrderForm = New frmOrderForm_NA(strFontFamily)
            AddHandler CType(oOrderForm, frmOrderForm_NA).SiteChanged, AddressOf SetOrderButtonStatus
            chOrderForm.Children.Add(oOrderForm)
        ElseIf esDB.Settings.AddressFormat = AddressFormat.UK Then
            oOrderForm = New frmOrderForm_UK(strFontFamily)
            AddHandler CType(oOrderForm, frmOrderForm_UK).SiteChanged, AddressOf SetOrderButtonStatus
            chOrderForm.Children.Add(oOrderForm)
        Else
            oOrderForm = New frmOrderForm_EU(strFontFamily)
            AddHandler CType(oOrderForm, frmOrderForm_EU).SiteChanged, AddressOf SetOrderButtonStatus
            chOrderForm.Children.Add(oOrderForm)
        End If
        ' A new form starts on its first page, so the send button stays hidden until
        ' SetOrderButtonStatus sees the last page.
        btnSendOrder.Visibility = Windows.Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Handles SiteChanged from whichever order form is in chOrderForm.
    ''' </summary>
    Private Sub SetOrderButtonStatus(ByVal sender As Object, ByVal e As EventArgs)
        If chOrderForm.Children(0) Is Nothing = False Then
            ' Reads IsLastSite through a late-bound call on the first child, so this one handler
            ' works for all three form classes without a cast to each.
            If CObj(chOrderForm.Children(0)).IsLastSite Then
                btnSendOrder.Visibility = Windows.Visibility.Visible
            Else
                btnSendOrder.Visibility = Windows.Visibility.Collapsed
            End If
        Else
            btnSendOrder.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Sets strFontFamily on every text-bearing control. It then clears the cart box and rebuilds
    ''' the order form, since those elements take the font only when they are created.
    ''' </summary>
    Private Sub SetFontFamilys()
        Dim oFontFamily As New Media.FontFamily(strFontFamily)
        lblSearch.FontFamily = oFontFamily
        lblCartTitle.FontFamily = oFontFamily
        lblFaildOrderSend.FontFamily = oFontFamily
        lblItems.FontFamily = oFontFamily
        lblOrderTitle.FontFamily = oFontFamily
        txtSearchBox.FontFamily = oFontFamily
        txtItemCount.FontFamily = oFontFamily
        txtPriceTotal.FontFamily = oFontFamily
        txtPriceTotalCaption.FontFamily = oFontFamily
        txtThanksOrder.FontFamily = oFontFamily
        txtThanksOrder_Caption.FontFamily = oFontFamily
        cmdBackToShop.FontFamily = oFontFamily
        btnOrderNow.FontFamily = oFontFamily
        btnSendOrder.FontFamily = oFontFamily
        ItemToCart.FontFamily = oFontFamily
        ItemTitle.FontFamily = oFontFamily
        ItemLongDescription.FontFamily = oFontFamily
        DataseetLoad.FontFamily = oFontFamily
        ItemTitle.FontFamily = oFontFamily
        lblPriceText.FontFamily = oFontFamily
        lblPriceText1.FontFamily = oFontFamily
        ItemPriceDesc.FontFamily = oFontFamily
        ShopText.FontFamily = oFontFamily
        CartText.FontFamily = oFontFamily
        OrderText.FontFamily = oFontFamily
        lblItemVat.FontFamily = oFontFamily
        lblItemVat2.FontFamily = oFontFamily
        lblBasketVat.FontFamily = oFontFamily
        txtQunatityToCart.FontFamily = oFontFamily
        txtQunatityToCart1.FontFamily = oFontFamily
        CartBox.Children.Clear()
        SetNewOrderForm()
    End Sub

#Region "Navigation"
    'Click Events
    Private Sub OnClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' A click is recorded and handled only while the show timer is stopped, so clicks during a
        ' running animation are ignored.
        If oNavigationDispatcher.IsEnabled = False Then oActiveButton = CType(sender, FrameworkElement)


        If oNavigationDispatcher.IsEnabled = False Then
            ' The button's kind is taken from the runtime type name of its Tag: a Category tag
            ' marks a top-level button, and anything else is treated as a SubCategory.
            If TryCast(sender, Button).Tag.GetType.Name = "Category" Then
                PushItemEventBackJS(Database.DisplayFormatType.ShopCategory)

                ' Flips this category's entry in the open set before the animation runs.
                NavSetOpenStatus(TryCast(TryCast(sender, Button).Tag, Category).IdCategory)
                'Set Icon Active Visual State
                TryCast(sender, Button).Template = oCategoryNavigationActive.GetControlTemplateElement
                TryCast(TryCast(sender, Button).Content, ContentHolder_Category).SetSelectedColor()

                'Red out the selected Button 2.
                oLastActiveButton = oLastActiveButton_temporary
                ' oLastActiveButton is taken from the _temporary field, which NavigationAnimation
                ' fills only when a category panel has fully opened. That previous button is reset
                ' to its normal template and color.
                If oLastActiveButton Is Nothing = False Then
                    'Set Icon Normal Visual State
                    TryCast(oLastActiveButton, Button).Template = oCategoryNavigation.GetControlTemplateElement

                    TryCast((TryCast(oLastActiveButton, Button)).Content, ContentHolder_Category).SetNormalColor()
                End If

                ' If a different category was open before, the hide timer collapses its panel.
                ' Clicking the same one again clears the memory instead, and the show timer,
                ' seeing full opacity, closes that panel.
                If (GetButtonCategorysID(oLastActiveButton) <> GetButtonCategorysID(oActiveButton)) Then
                    oNavigationHideDispatcher.Start()
                Else
                    oLastActiveButton_temporary = Nothing
                    oLastActiveButton = Nothing
                End If

            Else
                ' Subcategory branch; it mirrors the category branch but uses the subcategory
                ' templates, content holder and last-active fields.
                PushItemEventBackJS(Database.DisplayFormatType.Sub_Category)
                NavSetOpenStatus(TryCast(TryCast(sender, Button).Tag, SubCategory).IdSubCategory)
                'Set Icon Active Visual State
                TryCast(sender, Button).Template = oSubCategoryNavigationActive.GetControlTemplateElement
                TryCast(TryCast(sender, Button).Content, ContentHoolder_SubCategory).SetSelectedColor()

                'Red out the selected Button 2.
                oLastSubActiveButton = oLastSubActiveButton_temporary
                If oLastSubActiveButton Is Nothing = False Then
                    'Set Icon Normal Visual State
                    TryCast(oLastSubActiveButton, Button).Template = oSubCategoryNavigation.GetControlTemplateElement
                    TryCast((TryCast(oLastSubActiveButton, Button)).Content, ContentHoolder_SubCategory).SetNormalColor()
                End If

                ' Same rule as for categories: a different previously opened subcategory is closed
                ' by the hide timer, and a repeated click just forgets it.
                If (GetButtonCategorysID(oLastSubActiveButton) <> GetButtonCategorysID(oActiveButton)) Then
                    oNavigationHideDispatcher.Start()
                Else
                    oLastSubActiveButton_temporary = Nothing
                    oLastSubActiveButton = Nothing
                End If
                ' Subcategory clicks also fill the item matrix. The clicked button is kept in
                ' oActiveMatrix.
                Matrix_FillMatrixBySubCategory(TryCast(TryCast(sender, Button).Tag, SubCategory))
                'Save last active matrix
                oActiveMatrix = CType(sender, Button)
            End If

            oActiveButton = CType(sender, FrameworkElement)

            oNavigationDispatcher.Start()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the item grid for a subcategory. Nothing happens when the matrix setting is off or
    ''' when oRefresh is True.
    ''' </summary>
    Private Sub Matrix_FillMatrixBySubCategory(ByVal oSubCategory As SubCategory, Optional ByVal oRefresh As Boolean = False)
        If esDB.Settings.ShowItemMatrix = True AndAlso oRefresh = False Then
            Dim intOffset As Integer = 50
            Dim intRowCounter As Integer = 1
            Dim oAddMatrix As MatrixItem
            ItemMatixWrapPanel.Children.Clear()
            CartHide()
            OrderHide()
            ItemHide()
            ' The matrix is made visible and faded in only on its first fill. Later fills just
            ' replace the tiles.
            If blnMatrixState = False Then
                ItemMatrix.Visibility = Windows.Visibility.Visible
                blnMatrixState = True
                MatrixFadeIn.Begin()
            End If

            For Each oItem As Item In oSubCategory.Items
                ' Each tile gets an increasing offset of 50 times its position, e.g. 50, 100 and
                ' 150 for the first three items.
                oAddMatrix = New MatrixItem(oItem, intOffset * (intRowCounter), oFontStream, strFontFamily, oMatrixItemTemplate, oText.GetTextValue(LanguageConstant.NoImageAvailable))
                oAddMatrix.Tag = oItem
                ' The item is stored in Tag, so the click handler can pass the tile straight to
                ' OnItemClick as the sender.
                AddHandler oAddMatrix.MouseLeftButtonUp, AddressOf Me.MatrixItem_Click
                ItemMatixWrapPanel.Children.Add(oAddMatrix)
                intRowCounter += 1
            Next
        End If

    End Sub
    Private Sub MatrixItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        OnItemClick(sender, Nothing)
    End Sub

    'Init Dispatchers for Navigation Opening/Closing suing "animations"
    Private Sub InitNavigationDispatcher()
        ' Two separate timers let a show animation and a hide animation run at the same time. At 5
        ' ms per tick, a full open or close takes about ten ticks.
        oNavigationDispatcher = New Threading.DispatcherTimer
        oNavigationHideDispatcher = New Threading.DispatcherTimer
        oNavigationDispatcher.Interval = TimeSpan.FromMilliseconds(5)
        oNavigationHideDispatcher.Interval = TimeSpan.FromMilliseconds(5)

        AddHandler oNavigationDispatcher.Tick, AddressOf oNavigationDispatcher_Tick
        AddHandler oNavigationHideDispatcher.Tick, AddressOf oNavigationHideDispatcher_Tick
    End Sub

    Private Sub oNavigationDispatcher_Tick(ByVal sender As Object, ByVal e As EventArgs)
        NavigationAnimationShow()
    End Sub

    Private Sub oNavigationHideDispatcher_Tick(ByVal sender As Object, ByVal e As EventArgs)
        NavigationAnimationHide()
    End Sub

    'Show Navigation
    Private Sub NavigationAnimationShow()
        'Show
        NavigationAnimation(oActiveButton, False, blnCloseProcess)
    End Sub

    ''' <summary>
    ''' Collapses the previously opened panel, but only when both ids are non-zero and differ from
    ''' each other.
    ''' </summary>
    Private Sub NavigationAnimationHide()
        If TypeOf oActiveButton Is Button Then


            If TryCast(oActiveButton, Button).Tag.GetType.Name = "Category" Then
                'Check if current selected subcategory is part of the category -> then do not close
                Dim idCategory As Integer = GetButtonCategorysID(oLastActiveButton)
                Dim idCurrent As Integer = GetButtonCategorysID(oActiveButton)

                ' A zero id from GetButtonCategorysID means no previous button, so the hide tick
                ' does nothing and leaves its timer running.
                If oLastActiveButton Is Nothing = False And idCategory <> 0 And idCurrent <> 0 Then
                    If idCategory <> idCurrent Then
                        NavigationAnimation(oLastActiveButton, True, blnCloseProcess2)
                    End If

                End If


            Else
                'Check if current selected subcategory is part of the category -> then do not close
                Dim idCategory As Integer = GetButtonCategorysID(oLastSubActiveButton)
                Dim idCurrent As Integer = GetButtonCategorysID(oActiveButton)

                If oLastSubActiveButton Is Nothing = False And idCategory <> 0 And idCurrent <> 0 Then
                    If idCategory <> idCurrent Then
                        NavigationAnimation(oLastSubActiveButton, True, blnCloseProcess2)
                    End If
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the id stored in a navigation button's Tag: IdCategory for a Category, otherwise
    ''' IdSubCategory. Nothing gives 0, which callers treat as no button.
    ''' </summary>
    Private Function GetButtonCategorysID(ByVal oElement As FrameworkElement) As Integer
        GetButtonCategorysID = 0
        If oElement Is Nothing = False Then

            If TryCast(oElement, Button).Tag.GetType.Name = "Category" Then
                Return TryCast(TryCast(oElement, Button).Tag, Category).IdCategory
            Else
                Return TryCast(TryCast(oElement, Button).Tag, SubCategory).IdSubCategory
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Creates the timer that rebuilds the navigation. It ticks every intSearchboxTimeSpanSec
    ''' seconds and is left stopped, so something else must start it.
    ''' </summary>
    Private Sub InitNavigationBuildDispatcher()
        oNavigationBuildDispatcher = New Threading.DispatcherTimer
        oNavigationBuildDispatcher.Interval = TimeSpan.FromSeconds(intSearchboxTimeSpanSec)
        AddHandler oNavigationBuildDispatcher.Tick, AddressOf oNavigationBuildDispatcher_Tick
        oNavigationBuildDispatcher.Stop()
    End Sub

    Private Sub oNavigationBuildDispatcher_Tick(ByVal sender As Object, ByVal e As EventArgs)
        BuildNavigation()
    End Sub

    ''' <summary>
    ''' Performs one animation step on the child panel that belongs to oElement. blnCloseProc is
    ''' ByRef so a closing that has started continues on later ticks even after opacity drops below
    ''' 1. Show and hide pass different flags, so they do not disturb each other.
    ''' </summary>
    Private Sub NavigationAnimation(ByRef oElement As FrameworkElement, ByVal blnHide As Boolean, ByRef blnCloseProc As Boolean)
        Dim dblHeight As Double
        Dim dblActualHeight As Double

        ' The child panel is found among the button's siblings in its parent StackPanel, so a
        ' button without a parent is skipped.
        If CType(oElement, Button).Parent Is Nothing = False Then

            For Each oSibling As FrameworkElement In (CType(CType(oElement, Button).Parent, StackPanel)).Children
                SplashHide()
                ' Only StackPanel siblings can be child panels. The splash is hidden on every
                ' sibling checked.
                If oSibling.GetType.Name() = "StackPanel" Then
                    Dim checkID As Integer

                    If CType(oElement, Button).Tag.GetType.Name = "Category" Then
                        checkID = CType(CType(oElement, Button).Tag, Category).IdCategory
                    Else
                        checkID = CType(CType(oElement, Button).Tag, SubCategory).IdSubCategory
                    End If

                    ' A panel belongs to the button when its Tag equals the button's category or
                    ' subcategory id.
                    If oSibling.Tag = checkID Then
                        ' Closing runs when the panel is fully open or a close is already in
                        ' progress. Otherwise the branch below opens it.
                        If CType(oSibling, StackPanel).Opacity >= 1 Or blnCloseProc = True Then

                            'Decrease Opacity

                            For Each oSiblingChild As FrameworkElement In CType(oSibling, StackPanel).Children
                                If oSiblingChild.GetType.Name() = "Button" Then
                                    dblHeight = CType(oSiblingChild, Button).Height
                                    dblActualHeight = CType(oSiblingChild, Button).ActualHeight
                                    Exit For
                                End If
                            Next
                            If CType(oElement, Button).Tag.GetType.Name = "Category" Then
                                ' On the first close step the height is set to its full value, the
                                ' child count times one button's actual height. Category panels
                                ' use half of that. Each step then removes a tenth. Example: 4
                                ' children of 30 give 120 for a subcategory, and 12 less per tick.
                                If blnCloseProc = False Then CType(oSibling, StackPanel).Height = CType(oSibling, StackPanel).Children.Count * dblActualHeight / 2
                                CType(oSibling, StackPanel).Height -= CType(oSibling, StackPanel).Children.Count * dblActualHeight / 10 / 2
                                oOpenPannel = oSibling
                            Else
                                If blnCloseProc = False Then CType(oSibling, StackPanel).Height = CType(oSibling, StackPanel).Children.Count * dblActualHeight
                                CType(oSibling, StackPanel).Height -= CType(oSibling, StackPanel).Children.Count * dblActualHeight / 10
                                oOpenSubPannel = oSibling
                            End If

                            CType(oSibling, StackPanel).Opacity -= 0.1

                            ' The close ends when another 0.1 step would reach zero, about nine
                            ' ticks from full opacity. The panel is then zeroed, collapsed and its
                            ' timer stopped, and the flag is cleared so the next click opens it.
                            If CType(oSibling, StackPanel).Opacity - 0.1 <= 0 Then

                                CType(oSibling, StackPanel).Opacity = 0
                                CType(oSibling, StackPanel).Height = 0
                                CType(oSibling, StackPanel).Visibility = Windows.Visibility.Collapsed

                                blnCloseProc = False
                                If blnHide Then
                                    oNavigationHideDispatcher.Stop()
                                Else
                                    oNavigationDispatcher.Stop()
                                End If
                            Else
                                ' Marks the close as in progress, so the next tick takes this
                                ' branch again even though opacity is now below 1.
                                blnCloseProc = True
                            End If

                        ElseIf (CType(oSibling, StackPanel).Opacity < 1 And blnCloseProc = False) Then
                            ' Opening makes the panel visible and adds one tenth of the full
                            ' height and 0.1 opacity per tick. Category panels again use half the
                            ' height.
                            CType(oSibling, StackPanel).Visibility = Windows.Visibility.Visible
                            'Increase Opacity
                            For Each oSiblingChild As FrameworkElement In CType(oSibling, StackPanel).Children
                                If oSiblingChild.GetType.Name() = "Button" Then
                                    dblHeight = CType(oSiblingChild, Button).Height
                                    dblActualHeight = CType(oSiblingChild, Button).ActualHeight
                                    Exit For
                                End If
                            Next
                            If CType(oElement, Button).Tag.GetType.Name = "Category" Then
                                ' Example: 6 category children of 20 add 6 × 20 / 10 / 2 = 6 per
                                ' tick.
                                CType(oSibling, StackPanel).Height += CType(oSibling, StackPanel).Children.Count * dblActualHeight / 10 / 2
                                oOpenPannel = oSibling
                            Else
                                CType(oSibling, StackPanel).Height += CType(oSibling, StackPanel).Children.Count * dblActualHeight / 10
                                oOpenSubPannel = oSibling
                            End If

                            CType(oSibling, StackPanel).Opacity += 0.1


                            ' The open ends when another step would reach 1. Opacity is then
                            ' pinned to 1 and the height set to the first child button's Height
                            ' property.
                            If CType(oSibling, StackPanel).Opacity + 0.1 >= 1 Then

                                CType(oSibling, StackPanel).Opacity = 1
                                CType(oSibling, StackPanel).Height = dblHeight

                                ' Only a fully opened panel records its button in the _temporary
                                ' field. OnClick later moves that button into the last-active
                                ' field for closing.
                                If CType(oElement, Button).Tag.GetType.Name = "Category" Then
                                    oLastActiveButton_temporary = oElement
                                ElseIf CType(oElement, Button).Tag.GetType.Name = "SubCategory" Then
                                    oLastSubActiveButton_temporary = oElement
                                End If
                                If blnHide Then
                                    oNavigationHideDispatcher.Stop()
                                Else
                                    oNavigationDispatcher.Stop()
                                End If
                            End If

                        End If
                    End If
                End If
            Next

        End If
    End Sub


#End Region

End Class
