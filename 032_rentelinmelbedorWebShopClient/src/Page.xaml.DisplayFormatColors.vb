' Applies one stored display-format setting to the shop page at a time.
' SetElementColorByDisplayFormatType maps a DisplayFormatType to the XAML elements or style-holder
' objects it governs and writes the string value into them. Direct visuals change on the spot,
' either by editing a stop of an existing gradient brush or by assigning a new SolidColorBrush.
' Navigation, matrix and button styles are instead stored on shared style objects such as
' oTopNavigation, oCategoryNavigation, oMatrixItemTemplate and oOrderBasketButtons, and reach the
' screen when the code rebuilds control templates, calls RefreshMenue or refills the active
' matrix. The one string parameter carries colors as well as sizes, radii, margins, font styles
' and the font family, and is converted implicitly to whatever type the receiving property has.
Imports System.Windows
Imports System.Windows.Browser.HtmlPage
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports rentelin.melbedor.WebShop.Client.globalfunctions
Imports rentelin.melbedor.WebShop.Database

Partial Public Class Page
    Inherits System.Windows.Controls.UserControl

#Region "-----> Set Color by DiplayFormat"
    ''' <summary>
    ''' Writes strHTMLColorHex into every target tied to oDFT and returns True whenever it finishes;
    ''' an exception from a missing element, a short gradient or an unconvertible value ends the
    ''' call instead. Member access on the Object returned by FindName is late-bound, so each named
    ''' element must exist and have the members used, or the call fails at run time. LoadAll is
    ''' never read here; it is only passed on to RefreshMenue and Matrix_FillMatrixBySubCategory, so
    ''' the same flag reaches every rebuild a case triggers.
    ''' </summary>
    Function SetElementColorByDisplayFormatType(ByVal oDFT As DisplayFormatType, ByVal strHTMLColorHex As String, Optional LoadAll As Boolean = False) As Boolean

        ' There is no Case Else, so a type that matches no case falls straight through to Return
        ' True with the page unchanged, exactly like the cases whose bodies are empty.
        Select Case oDFT
            Case Database.DisplayFormatType.TopNavigationBGColor1
                ' The numbering of the three top-bar colors runs opposite to the stop order:
                ' Color1 goes to stop 2, Color2 to stop 1 and Color3 to stop 0. The rcTopNavBG
                ' fill must be a gradient brush with at least three stops. Its stop is edited in
                ' place, so every element sharing that brush instance changes as well.
                Me.FindName("rcTopNavBG").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.TopNavigationBGColor2
                Me.FindName("rcTopNavBG").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.TopNavigationBGColor3
                Me.FindName("rcTopNavBG").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.TopNavigationAct1
                ' The same stop index is written into the Shop, Cart and Order active-tab
                ' rectangles, so the three tabs stay identical; Act1 targets stop 2, Act2 stop 1
                ' and Act3 stop 0.
                Me.FindName("ShopActive").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("CartActive").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("OrderActive").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.TopNavigationAct2
                Me.FindName("ShopActive").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("CartActive").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("OrderActive").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.TopNavigationAct3
                Me.FindName("ShopActive").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("CartActive").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("OrderActive").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.TopNavigationSchriftfarbe
                ' Only the selected-state color is recorded from this setting. The three tab
                ' labels are then repainted from oTopNavigation.ForeColor, the standard color, so
                ' after this call they still show the standard color and not the value just passed
                ' in.
                oTopNavigation.ForeColorSelected = strHTMLColorHex
                Me.FindName("ShopText").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(oTopNavigation.ForeColor))
                Me.FindName("CartText").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(oTopNavigation.ForeColor))
                Me.FindName("OrderText").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(oTopNavigation.ForeColor))
            Case Database.DisplayFormatType.TopNavigationSchriftfarbeStandard
                ' ForeColor has to be stored before the labels are painted, because the three
                ' brushes below read it back from oTopNavigation. Swapping the order would paint
                ' the previous color.
                oTopNavigation.ForeColor = strHTMLColorHex
                Me.FindName("ShopText").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(oTopNavigation.ForeColor))
                Me.FindName("CartText").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(oTopNavigation.ForeColor))
                Me.FindName("OrderText").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(oTopNavigation.ForeColor))
            Case Database.DisplayFormatType.TopNavigationMOAct1
                ' The mouse-over rectangles get the same treatment as the active ones, one brush
                ' stop per rectangle, each edited in place.
                Me.FindName("ShopActiveMO").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("CartActiveMO").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("OrderActiveMO").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.TopNavigationMOAct2
                Me.FindName("ShopActiveMO").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("CartActiveMO").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("OrderActiveMO").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.TopNavigationMOAct3
                Me.FindName("ShopActiveMO").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("CartActiveMO").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("OrderActiveMO").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.TopNavigationSchriftfarbeH
                ' The hover text color is only stored on oTopNavigation; nothing on screen is
                ' repainted in this case.
                oTopNavigation.ForeColorh = strHTMLColorHex
            Case Database.DisplayFormatType.LayoutRootBGColor1
                ' LayoutRoot's Background must be a gradient brush; Color1 edits stop 0 and Color2
                ' edits stop 1 of that existing brush.
                Me.FindName("LayoutRoot").Background.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.LayoutRootBGColor2
                Me.FindName("LayoutRoot").Background.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.AnimationBGColor
                ' Both stops of the NavShade fill come from one setting. Stop 0 receives the plain
                ' conversion of the hex value.
                Me.FindName("NavShade").fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                ' Stop 1 receives the same hex converted with the extra True argument of
                ' ConvertHexColorToARGB, so the two stops can differ even though they come from a
                ' single setting.
                Me.FindName("NavShade").fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex, True)

                'CartBackground
            Case Database.DisplayFormatType.CartBackgroundColor1
                ' The price box exists twice, as rcItemDescriptionPriceBox and
                ' rcItemDescriptionPriceBox1. Every cart-background case updates both copies
                ' together so the two item description views stay alike; Color1 goes to stop 1.
                Me.FindName("rcItemDescriptionPriceBox").fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcItemDescriptionPriceBox1").fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

                'Buttonvorlagen Warenkorb

                oItemDescButtons.Color1 = strHTMLColorHex
                ' The same Color1 is stored on both button style objects before any template is
                ' fetched, so the add-to-cart and datasheet buttons below are rebuilt with
                ' matching colors. Setting the property alone changes nothing on screen here; the
                ' template must be reassigned.
                oItemDescCartButtons.Color1 = strHTMLColorHex

                'Update Item-Add To Cart Button
                Me.FindName("ItemToCart").Template = oItemDescCartButtons.GetControlTemplateElement()
                'Update Item-Hyperlink Datasheet
                Me.FindName("DataseetLoad").Template = oItemDescButtons.GetControlTemplateElement()

                'Update Item-Add To Cart Button
                Me.FindName("ItemToCart1").Template = oItemDescCartButtons.GetControlTemplateElement()
                'Update Item-Hyperlink Datasheet
                Me.FindName("DataseetLoad1").Template = oItemDescButtons.GetControlTemplateElement()

                'Update txt 
                oTextBoxTemplate.Color1 = strHTMLColorHex
                ' oTextBoxTemplate.Color1 is set just above, before its template is fetched, so
                ' both quantity boxes pick up the new color. Moving the assignment below these two
                ' lines would apply the old color.
                txtQunatityToCart.Template = oTextBoxTemplate.GetControlTemplateElement()
                txtQunatityToCart1.Template = oTextBoxTemplate.GetControlTemplateElement()

            ' Color2 is written to stop 0 of both price boxes, the reverse of Color1's stop 1.
            Case Database.DisplayFormatType.CartBackgroundColor2
                Me.FindName("rcItemDescriptionPriceBox").fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcItemDescriptionPriceBox1").fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

                'Buttonvorlagen Warenkorb
                oItemDescButtons.Color2 = strHTMLColorHex
                ' As with Color1, both button style objects are updated before the four buttons
                ' get new templates, and the quantity-box template follows the same set-then-fetch
                ' order.
                oItemDescCartButtons.Color2 = strHTMLColorHex

                'Update Item-Add To Cart Button
                Me.FindName("ItemToCart").Template = oItemDescCartButtons.GetControlTemplateElement()
                'Update Item-Hyperlink Datasheet
                Me.FindName("DataseetLoad").Template = oItemDescButtons.GetControlTemplateElement()

                'Update Item-Add To Cart Button
                Me.FindName("ItemToCart1").Template = oItemDescCartButtons.GetControlTemplateElement()
                'Update Item-Hyperlink Datasheet
                Me.FindName("DataseetLoad1").Template = oItemDescButtons.GetControlTemplateElement()

                'Update txt 
                oTextBoxTemplate.Color2 = strHTMLColorHex
                txtQunatityToCart.Template = oTextBoxTemplate.GetControlTemplateElement()
                txtQunatityToCart1.Template = oTextBoxTemplate.GetControlTemplateElement()

            ' The hover colors exist only in the templates, so this case leaves the price box
            ' rectangles alone and just stores Color1h on the two button styles and the text box
            ' style, then reassigns all six templates.
            Case Database.DisplayFormatType.CartBackgroundColor1h
                'Buttonvorlagen Warenkorb
                oItemDescButtons.Color1h = strHTMLColorHex
                oItemDescCartButtons.Color1h = strHTMLColorHex

                'Update Item-Add To Cart Button
                Me.FindName("ItemToCart").Template = oItemDescCartButtons.GetControlTemplateElement()
                'Update Item-Hyperlink Datasheet
                Me.FindName("DataseetLoad").Template = oItemDescButtons.GetControlTemplateElement()

                'Update Item-Add To Cart Button
                Me.FindName("ItemToCart1").Template = oItemDescCartButtons.GetControlTemplateElement()
                'Update Item-Hyperlink Datasheet
                Me.FindName("DataseetLoad1").Template = oItemDescButtons.GetControlTemplateElement()

                'Update txt 
                oTextBoxTemplate.Color1h = strHTMLColorHex
                txtQunatityToCart.Template = oTextBoxTemplate.GetControlTemplateElement()
                txtQunatityToCart1.Template = oTextBoxTemplate.GetControlTemplateElement()

            ' Same pattern as Color1h for the second hover color: three style objects updated,
            ' then the four buttons and the two quantity boxes re-templated.
            Case Database.DisplayFormatType.CartBackgroundColor2h
                'Buttonvorlagen Warenkorb
                oItemDescButtons.Color2h = strHTMLColorHex
                oItemDescCartButtons.Color2h = strHTMLColorHex

                'Update Item-Add To Cart Button
                Me.FindName("ItemToCart").Template = oItemDescCartButtons.GetControlTemplateElement()
                'Update Item-Hyperlink Datasheet
                Me.FindName("DataseetLoad").Template = oItemDescButtons.GetControlTemplateElement()

                'Update Item-Add To Cart Button
                Me.FindName("ItemToCart1").Template = oItemDescCartButtons.GetControlTemplateElement()
                'Update Item-Hyperlink Datasheet
                Me.FindName("DataseetLoad1").Template = oItemDescButtons.GetControlTemplateElement()

                'Update txt 
                oTextBoxTemplate.Color2h = strHTMLColorHex
                txtQunatityToCart.Template = oTextBoxTemplate.GetControlTemplateElement()
                txtQunatityToCart1.Template = oTextBoxTemplate.GetControlTemplateElement()

            ' The border color is applied in two ways: each price box gets its own new
            ' SolidColorBrush as Stroke, and the button and text box templates store it as
            ' ItemBorderColor and are rebuilt.
            Case Database.DisplayFormatType.CartBackgroundBorderColor
                Me.FindName("rcItemDescriptionPriceBox").Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("rcItemDescriptionPriceBox1").Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                'Buttonvorlagen Warenkorb 
                oItemDescButtons.ItemBorderColor = strHTMLColorHex
                oItemDescCartButtons.ItemBorderColor = strHTMLColorHex
                'Update Item-Add To Cart Button
                Me.FindName("ItemToCart").Template = oItemDescCartButtons.GetControlTemplateElement()
                'Update Item-Hyperlink Datasheet
                Me.FindName("DataseetLoad").Template = oItemDescButtons.GetControlTemplateElement()

                'Update Item-Add To Cart Button
                Me.FindName("ItemToCart1").Template = oItemDescCartButtons.GetControlTemplateElement()
                'Update Item-Hyperlink Datasheet
                Me.FindName("DataseetLoad1").Template = oItemDescButtons.GetControlTemplateElement()

                'Update txt 
                oTextBoxTemplate.ItemBorderColor = strHTMLColorHex
                txtQunatityToCart.Template = oTextBoxTemplate.GetControlTemplateElement()
                txtQunatityToCart1.Template = oTextBoxTemplate.GetControlTemplateElement()

            ' The hover border color has no static rectangle to paint, so only the template styles
            ' change and the six controls are re-templated.
            Case Database.DisplayFormatType.CartBackgroundBorderColorHover
                'Buttonvorlagen Warenkorb
                oItemDescButtons.ItemBorderColorHover = strHTMLColorHex
                oItemDescCartButtons.ItemBorderColorHover = strHTMLColorHex
                'Update Item-Add To Cart Button
                Me.FindName("ItemToCart").Template = oItemDescCartButtons.GetControlTemplateElement()
                'Update Item-Hyperlink Datasheet
                Me.FindName("DataseetLoad").Template = oItemDescButtons.GetControlTemplateElement()

                'Update Item-Add To Cart Button
                Me.FindName("ItemToCart1").Template = oItemDescCartButtons.GetControlTemplateElement()
                'Update Item-Hyperlink Datasheet
                Me.FindName("DataseetLoad1").Template = oItemDescButtons.GetControlTemplateElement()

                'Update txt 
                oTextBoxTemplate.ItemBorderColorHover = strHTMLColorHex
                txtQunatityToCart.Template = oTextBoxTemplate.GetControlTemplateElement()
                txtQunatityToCart1.Template = oTextBoxTemplate.GetControlTemplateElement()

            ' Each control gets its own new SolidColorBrush, so changing one Foreground later
            ' never affects the others. The quantity boxes are reached through their fields while
            ' the rest go through FindName; both address named elements of the page.
            Case Database.DisplayFormatType.CartBackgroundFontColor
                Me.FindName("ItemToCart").Foreground = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))
                txtQunatityToCart.Foreground = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))
                txtQunatityToCart1.Foreground = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))

                Me.FindName("DataseetLoad").Foreground = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("lblPriceText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("ItemPriceDesc").Foreground = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("lblItemVat").Foreground = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("lblItemVat2").Foreground = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))

                Me.FindName("ItemToCart1").Foreground = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("DataseetLoad1").Foreground = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("lblPriceText1").Foreground = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("ItemPriceDesc1").Foreground = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))

            ' The style type is accepted but changes nothing, so the call still returns True.
            Case Database.DisplayFormatType.CartBackgroundStyle

            Case Database.DisplayFormatType.BackgroundColor_Description_Gradient1
                ' The description gradient does not follow the setting number: Gradient1 sets stop
                ' 1, Gradient2 stop 2 and Gradient3 stop 0, on both long-description rectangles.
                ' The brush needs at least three stops.
                Me.FindName("rcItemDescriptionLongBG").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcItemDescriptionLongBG1").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.BackgroundColor_Description_Gradient2
                Me.FindName("rcItemDescriptionLongBG").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcItemDescriptionLongBG1").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.BackgroundColor_Description_Gradient3
                Me.FindName("rcItemDescriptionLongBG").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcItemDescriptionLongBG1").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.BorderColor_Description
                ' The border replaces Stroke with a fresh brush on both long-description copies,
                ' instead of editing an existing one.
                Me.FindName("rcItemDescriptionLongBG").Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("rcItemDescriptionLongBG1").Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))

            Case Database.DisplayFormatType.BackgroundColor_DescriptionTitle_Gradient1
                '   ItemDescriptionTitleBackgroundColor1  rcItemDescriptionTitleBG
                Me.FindName("rcItemDescriptionTitleBG").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcItemDescriptionTitleBG1").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.BackgroundColor_DescriptionTitle_Gradient2
                Me.FindName("rcItemDescriptionTitleBG").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcItemDescriptionTitleBG1").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.BackgroundColor_DescriptionTitle_Gradient3
                Me.FindName("rcItemDescriptionTitleBG").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcItemDescriptionTitleBG1").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.BorderColor_DescriptionTitle
                Me.FindName("rcItemDescriptionTitleBG").Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("rcItemDescriptionTitleBG1").Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))

            Case Database.DisplayFormatType.DescriptionFontColor
                ' This description font color also reaches the thank-you caption and the
                ' conditions link, so those texts always match the item description text.
                Me.FindName("txtThanksOrder_Caption").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("ItemLongDescription").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("ItemLongDescription1").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("lblConditionsLink").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
            Case Database.DisplayFormatType.BackgroundColor_DescriptionImage_Gradient1
                ' rcItemDescriptionImage
                Me.FindName("rcItemDescriptionImage").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcItemDescriptionImage1").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.BackgroundColor_DescriptionImage_Gradient2
                ' Beschreibungsseite Bild Gradient2
                '  rcItemDescriptionImage
                Me.FindName("rcItemDescriptionImage").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcItemDescriptionImage1").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.BackgroundColor_DescriptionImage_Gradient3
                '  rcItemDescriptionImage
                Me.FindName("rcItemDescriptionImage").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcItemDescriptionImage1").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)


            Case Database.DisplayFormatType.ItemTitleFontColor
                ' Both item title copies get separate new brushes of the same color.
                Me.FindName("ItemTitle").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("ItemTitle1").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))

            Case Database.DisplayFormatType.BorderColor_DescriptionImage
                ' rcItemDescriptionImage
                Me.FindName("rcItemDescriptionImage").Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                ' The image frame border replaces Stroke on both copies with a new solid brush.
                Me.FindName("rcItemDescriptionImage1").Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))

            Case Database.DisplayFormatType.MatrixItemTemplateBorderColor

                ' Matrix item settings are stored on the shared oMatrixItemTemplate, which the
                ' matrix items are built from, so the change shows only after the matrix is
                ' refilled.
                oMatrixItemTemplate.ItemBorderColor = strHTMLColorHex
                ' The refill runs only when a matrix is active, using the subcategory held in its
                ' Tag. With no active matrix the value is just kept and takes effect at the next
                ' fill.
                If oActiveMatrix IsNot Nothing Then Matrix_FillMatrixBySubCategory(oActiveMatrix.Tag, LoadAll)


            Case Database.DisplayFormatType.MatrixItemTemplateBackgroundColor1
                oMatrixItemTemplate.Color1 = strHTMLColorHex
                If oActiveMatrix IsNot Nothing Then Matrix_FillMatrixBySubCategory(oActiveMatrix.Tag, LoadAll)


            Case Database.DisplayFormatType.MatrixItemTemplateBackgroundColor2
                oMatrixItemTemplate.Color2 = strHTMLColorHex
                If oActiveMatrix IsNot Nothing Then Matrix_FillMatrixBySubCategory(oActiveMatrix.Tag, LoadAll)


            Case Database.DisplayFormatType.MatrixItemTemplateFontColor
                ' Text colors follow the same store-then-refill rule as the background and border
                ' colors.
                oMatrixItemTemplate.ForeColor = strHTMLColorHex
                If oActiveMatrix IsNot Nothing Then Matrix_FillMatrixBySubCategory(oActiveMatrix.Tag, LoadAll)


            Case Database.DisplayFormatType.MatrixItemTemplateBorderColorh
                oMatrixItemTemplate.ItemBorderColorHover = strHTMLColorHex
                If oActiveMatrix IsNot Nothing Then Matrix_FillMatrixBySubCategory(oActiveMatrix.Tag, LoadAll)


            Case Database.DisplayFormatType.MatrixItemTemplateBackgroundColor1h
                oMatrixItemTemplate.Color1h = strHTMLColorHex
                If oActiveMatrix IsNot Nothing Then Matrix_FillMatrixBySubCategory(oActiveMatrix.Tag, LoadAll)


            Case Database.DisplayFormatType.MatrixItemTemplateBackgroundColor2h
                oMatrixItemTemplate.Color2h = strHTMLColorHex
                If oActiveMatrix IsNot Nothing Then Matrix_FillMatrixBySubCategory(oActiveMatrix.Tag, LoadAll)


            Case Database.DisplayFormatType.MatrixItemTemplateFontColorh
                oMatrixItemTemplate.ForeColorh = strHTMLColorHex
                If oActiveMatrix IsNot Nothing Then Matrix_FillMatrixBySubCategory(oActiveMatrix.Tag, LoadAll)


            Case Database.DisplayFormatType.MatrixItemTemplateBorderColorHover

            Case Database.DisplayFormatType.MatrixItemTemplateBorderWidth

            Case Database.DisplayFormatType.MatrixItemTemplateFontSize
                ' The string is handed to FontSize unchanged; any conversion to a number is left
                ' to the receiving property. The active matrix is then rebuilt so the new size
                ' shows.
                oMatrixItemTemplate.FontSize = strHTMLColorHex
                If oActiveMatrix IsNot Nothing Then Matrix_FillMatrixBySubCategory(oActiveMatrix.Tag, LoadAll)

            Case Database.DisplayFormatType.MatrixItemTemplateFontStyle

                ' Font style travels as the same string and is stored on the template before the
                ' active matrix is refilled.
                oMatrixItemTemplate.FontStyle = strHTMLColorHex
                If oActiveMatrix IsNot Nothing Then Matrix_FillMatrixBySubCategory(oActiveMatrix.Tag, LoadAll)


            Case Database.DisplayFormatType.MatrixItemTemplateCornerRadius
                ' Corner radius also arrives as the string value and reaches the screen only
                ' through the matrix refill below.
                oMatrixItemTemplate.CornerRadius = strHTMLColorHex
                If oActiveMatrix IsNot Nothing Then Matrix_FillMatrixBySubCategory(oActiveMatrix.Tag, LoadAll)


            Case Database.DisplayFormatType.NavigationBackgroundColor1
                ' svNav's Background must be a gradient brush; NavigationBackgroundColor1 edits
                ' stop 0 and Color2 edits stop 1 in place.
                Me.FindName("svNav").Background.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.NavigationBackgroundColor2
                Me.FindName("svNav").Background.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.CategoryNavigationBackgroundColor2
                ' The category menu is drawn from oCategoryNavigation, so each property change is
                ' followed by RefreshMenue with the caller's LoadAll. When many settings are
                ' applied in a row, each one triggers its own refresh.
                oCategoryNavigation.Color2 = strHTMLColorHex
                RefreshMenue(LoadAll)

            Case Database.DisplayFormatType.CategoryNavigationBackgroundColor1
                oCategoryNavigation.Color1 = strHTMLColorHex
                RefreshMenue(LoadAll)

            Case Database.DisplayFormatType.CategoryNavigationBackgroundColor3
                oCategoryNavigation.Color3 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationFontColor
                oCategoryNavigation.ForeColor = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationBackgroundColor3h
                oCategoryNavigation.Color3h = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationBackgroundColor1h
                oCategoryNavigation.Color1h = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationBackgroundColor2h
                oCategoryNavigation.Color2h = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationFontColorh
                oCategoryNavigation.ForeColorh = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationBorderColor
                oCategoryNavigation.BorderColor = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationBorderColorHover
                oCategoryNavigation.BorderColorHover = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationTextSize
                ' Text size, font style and left margin use the same string parameter as the
                ' colors; each is stored on oCategoryNavigation and made visible through
                ' RefreshMenue.
                oCategoryNavigation.FontSize = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationFontStyle
                oCategoryNavigation.FontStyle = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationMarginLeft
                oCategoryNavigation.MarginLeft = strHTMLColorHex
                RefreshMenue(LoadAll)


            Case Database.DisplayFormatType.CategoryNavigationActiveBackgroundColor1
                ' The highlighted category has its own style object, oCategoryNavigationActive, so
                ' its colors can differ from the normal entries; every change here also ends in
                ' RefreshMenue.
                oCategoryNavigationActive.Color1 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationActiveBackgroundColor2
                oCategoryNavigationActive.Color2 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationActiveBackgroundColor3
                oCategoryNavigationActive.Color3 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationActiveBorderColor
                oCategoryNavigationActive.BorderColor = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.CategoryNavigationActiveFontColor
                oCategoryNavigationActive.ForeColor = strHTMLColorHex
                RefreshMenue(LoadAll)


            Case Database.DisplayFormatType.ItemNavigationBackgroundColor3
                ' Item navigation follows the category pattern: store the value on
                ' oItemNavigation, then rebuild the menu with RefreshMenue(LoadAll).
                oItemNavigation.Color3 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationBackgroundColor2
                oItemNavigation.Color2 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationBackgroundColor1
                oItemNavigation.Color1 = strHTMLColorHex
                RefreshMenue(LoadAll)

            Case Database.DisplayFormatType.ItemNavigationFontColor

                oItemNavigation.ForeColor = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationBorderColor
                oItemNavigation.BorderColor = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationBorderColorHover
                oItemNavigation.BorderColorHover = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationBackgroundColor1h
                oItemNavigation.Color1h = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationBackgroundColor2h
                oItemNavigation.Color2h = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationBackgroundColor3h
                oItemNavigation.Color3h = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationFontColorh
                oItemNavigation.ForeColorh = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationBorderColorh
                oItemNavigation.ItemBorderColor = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationFontSize
                ' Font size, font style and margin for item entries are passed as the raw string
                ' and applied through the menu refresh.
                oItemNavigation.FontSize = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationFontStyle
                oItemNavigation.FontStyle = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationMarginLeft
                oItemNavigation.MarginLeft = strHTMLColorHex
                RefreshMenue(LoadAll)


            Case Database.DisplayFormatType.ItemNavigationActiveBackgroundColor1
                ' The active item entry is styled separately through oItemNavigationActive, and
                ' RefreshMenue redraws the menu with it.
                oItemNavigationActive.Color1 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationActiveBackgroundColor2
                oItemNavigationActive.Color2 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationActiveBackgroundColor3
                oItemNavigationActive.Color3 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationActiveBorderColor
                oItemNavigationActive.BorderColor = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.ItemNavigationActiveFontColor
                oItemNavigationActive.ForeColor = strHTMLColorHex
                RefreshMenue(LoadAll)

            Case Database.DisplayFormatType.ItemNavigationCategoryRadiusX

            Case Database.DisplayFormatType.ItemNavigationSubCategoryRadiusX

            Case Database.DisplayFormatType.ItemNavigationCategoryBorderWidth


            Case Database.DisplayFormatType.NavigationSlideBackgroundColor1
                ' The slide arrow's Fill is replaced with a new solid brush rather than having a
                ' stop edited, so it shows one flat color whatever brush it had before.
                Me.FindName("btnNavSlideArrow").fill = New SolidColorBrush(ConvertHexColorToARGB(strHTMLColorHex))
            Case Database.DisplayFormatType.NavigationSlideBackgroundColor2
                ' The slide button's gradient has stop 1 set by Color2 and stop 0 set by Color3.
                ' Its Fill must already be a gradient brush for the late-bound GradientStops
                ' access to work.
                Me.FindName("btnNavSlide").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.NavigationSlideBackgroundColor3

                Me.FindName("btnNavSlide").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.SubCategoryNavigationBackgroundColor1
                ' Subcategory entries are styled through oSubCategoryNavigation; every property
                ' write is followed by RefreshMenue(LoadAll).
                oSubCategoryNavigation.Color1 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationBackgroundColor2
                oSubCategoryNavigation.Color2 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationBackgroundColor3
                oSubCategoryNavigation.Color3 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationFontColor
                oSubCategoryNavigation.ForeColor = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationBackgroundColor1h
                oSubCategoryNavigation.Color1h = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationBackgroundColor2h
                oSubCategoryNavigation.Color3h = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationBackgroundColor3h
                oSubCategoryNavigation.Color2h = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationBorderColor
                oSubCategoryNavigation.BorderColor = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationBorderColorHover
                oSubCategoryNavigation.BorderColorHover = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationFontColorh
                oSubCategoryNavigation.ForeColorh = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationTextSize
                ' Size, style and margin values for subcategories are stored as given and take
                ' effect through the menu refresh.
                oSubCategoryNavigation.FontSize = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationFontStyle
                oSubCategoryNavigation.FontStyle = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationMarginLeft
                oSubCategoryNavigation.MarginLeft = strHTMLColorHex
                RefreshMenue(LoadAll)

            Case Database.DisplayFormatType.SubCategoryNavigationActiveBackgroundColor1
                ' The highlighted subcategory uses oSubCategoryNavigationActive, again followed by
                ' a menu rebuild.
                oSubCategoryNavigationActive.Color1 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationActiveBackgroundColor2
                oSubCategoryNavigationActive.Color2 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationActiveBackgroundColor3
                oSubCategoryNavigationActive.Color3 = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationActiveBorderColor
                oSubCategoryNavigationActive.BorderColor = strHTMLColorHex
                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SubCategoryNavigationActiveFontColor
                oSubCategoryNavigationActive.ForeColor = strHTMLColorHex
                RefreshMenue(LoadAll)

            Case Database.DisplayFormatType.SearchFontColor
                ' The search label receives a new solid brush for its text.
                Me.FindName("lblSearch").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
            Case Database.DisplayFormatType.SearchBackgroundColor2
                ' rcSearchBackground's fill must be a gradient; Color2 sets stop 1 and Color1 sets
                ' stop 0.
                Me.FindName("rcSearchBackground").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.SearchBackgroundColor1
                Me.FindName("rcSearchBackground").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.SearchInputFieldBackgroundColor
                ' The search box background and text are replaced with new solid brushes rather
                ' than having their existing brushes edited.
                Me.FindName("txtSearchBox").Background = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
            Case Database.DisplayFormatType.SearchInputFieldFontColor
                Me.FindName("txtSearchBox").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))


            Case Database.DisplayFormatType.CartRectangleBackgroundColor2
                ' One setting colors the cart, order and thank-you caption rectangles together;
                ' Color2 sets stop 0 on all three.
                Me.FindName("rcCartBackground").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcOrderBackground").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcThanksOrderBackgroundCaption").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.CartRectangleBackgroundColor1
                ' Color1 sets stop 2 on the cart and order rectangles but stop 1 on the thank-you
                ' caption, whose brush is addressed only at stops 0 and 1 anywhere in this method.
                Me.FindName("rcCartBackground").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcOrderBackground").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcThanksOrderBackgroundCaption").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.CartRectangleBackgroundColor3
                ' Color3 fills the middle stop of the cart and order rectangles only, leaving the
                ' caption's two-stop gradient as it is.
                Me.FindName("rcCartBackground").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcOrderBackground").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
            Case Database.DisplayFormatType.CartBackgroundBorderColor1
                'Buttonvorlagen
                ' Bestelltaste

                oOrderBasketButtons.Color1 = strHTMLColorHex
                Me.FindName("btnSendOrder").Template = oOrderBasketButtons.GetControlTemplateElement()
                Me.FindName("btnOrderNow").Template = oOrderBasketButtons.GetControlTemplateElement()

            Case Database.DisplayFormatType.CartBackgroundBorderColor2
                oOrderBasketButtons.Color2 = strHTMLColorHex
                Me.FindName("btnSendOrder").Template = oOrderBasketButtons.GetControlTemplateElement()
                Me.FindName("btnOrderNow").Template = oOrderBasketButtons.GetControlTemplateElement()

            Case Database.DisplayFormatType.CartBackgroundBorderColor1h

                ' Each hover fill color is stored first and the two order buttons are then
                ' re-templated, the same set-then-fetch order as the cart buttons.
                oOrderBasketButtons.Color1h = strHTMLColorHex
                Me.FindName("btnSendOrder").Template = oOrderBasketButtons.GetControlTemplateElement()
                Me.FindName("btnOrderNow").Template = oOrderBasketButtons.GetControlTemplateElement()

            Case Database.DisplayFormatType.CartBackgroundBorderColor2h
                oOrderBasketButtons.Color2h = strHTMLColorHex
                Me.FindName("btnSendOrder").Template = oOrderBasketButtons.GetControlTemplateElement()
                Me.FindName("btnOrderNow").Template = oOrderBasketButtons.GetControlTemplateElement()

            Case Database.DisplayFormatType.CartBackgroundBorderColorH
                ' The H variant stores ItemBorderColor on the order button style and rebuilds both
                ' button templates.
                oOrderBasketButtons.ItemBorderColor = strHTMLColorHex
                Me.FindName("btnSendOrder").Template = oOrderBasketButtons.GetControlTemplateElement()
                Me.FindName("btnOrderNow").Template = oOrderBasketButtons.GetControlTemplateElement()


            Case Database.DisplayFormatType.carBackgoudlColorH
                ' The text color is stored on the style object, but the buttons are painted
                ' directly through Foreground and keep their current templates. The stored value
                ' reaches the buttons only the next time a template is fetched.
                oOrderBasketButtons.ForeColor = strHTMLColorHex
                Me.FindName("btnSendOrder").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("btnOrderNow").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))


            Case Database.DisplayFormatType.CartRectangleStyle
                'Warenkorb Rechteck Stil Hintergrundfarbe
            Case Database.DisplayFormatType.carBackgoudlHeaderColor1
                ' The header color sets stop 0 on the cart and order headers and footers and stop
                ' 1 on the thank-you background.
                Me.FindName("rcCartHeader").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcCartFooter").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcOderHeader").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcOrderFooter").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)


                Me.FindName("rcThanksOrderBackground").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.carBackgoudlTitleColor1
                ' Title color 1 reverses that for the thank-you background: stop 1 on the four
                ' header and footer rectangles, stop 0 on rcThanksOrderBackground.
                Me.FindName("rcCartHeader").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcCartFooter").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcOderHeader").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcOrderFooter").Fill.GradientStops.Item(1).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

                Me.FindName("rcThanksOrderBackground").Fill.GradientStops.Item(0).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.carBackgoudlTitleColor2
                ' Title color 2 fills stop 2 of the four header and footer rectangles only; the
                ' thank-you background is not touched because this method uses only its stops 0
                ' and 1.
                Me.FindName("rcCartHeader").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcCartFooter").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcOderHeader").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)
                Me.FindName("rcOrderFooter").Fill.GradientStops.Item(2).color = globalfunctions.ConvertHexColorToARGB(strHTMLColorHex)

            Case Database.DisplayFormatType.CartBackgroundFontColorH ' Kaufbestätigung und Bestellfehler - mail
                ' Bestellung erfolgreich
                'txtThanksOrder
                Me.FindName("lblFaildOrderSend").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("txtThanksOrder").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("lblCartTitle").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("txtPriceTotal").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("lblBasketVat").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("txtPriceTotalCaption").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("txtItemCount").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("lblItems").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                Me.FindName("lblOrderTitle").Foreground = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))

            Case Database.DisplayFormatType.mailBGColor2
                'Kaufbestätigung und Bestellfehler - mail
                ' Bestellung erfolgreich
            Case Database.DisplayFormatType.mailBGColor1
                'Kaufbestätigung und Bestellfehler - mail
                ' Bestellung erfolgreich
            Case Database.DisplayFormatType.mailHBackgoudlColor
                'Kaufbestätigung und Bestellfehler - mail
                ' Bestellung erfolgreich

            Case Database.DisplayFormatType.FontFamily

                ' The font family is kept in strFontFamily before SetFontFamilys runs, and the
                ' menu is refreshed afterwards with the caller's LoadAll.
                strFontFamily = strHTMLColorHex
                SetFontFamilys()

                RefreshMenue(LoadAll)
            Case Database.DisplayFormatType.SearchFontFormat
                ' CType turns the string into a FontFormatType through its number, so "2" becomes
                ' the member with value 2. A non-numeric string throws InvalidCastException.
                globalfunctions.SetFontFormat(lblSearch, CType(strHTMLColorHex, FontFormatType))

            Case Database.DisplayFormatType.SearchFontSize
                ' The string is converted implicitly to Double using the current culture: "14"
                ' gives 14.0, while a non-numeric value throws InvalidCastException.
                lblSearch.FontSize = strHTMLColorHex


            Case Database.DisplayFormatType.ItemDescriptionTitlePictureAndlongDescriptiveRadiusX
                'Background
                rcItemDescriptionTitleBG.RadiusX = strHTMLColorHex
                rcItemDescriptionTitleBG.RadiusY = strHTMLColorHex
                rcItemDescriptionLongBG.RadiusX = strHTMLColorHex
                rcItemDescriptionLongBG.RadiusY = strHTMLColorHex
                rcItemDescriptionImage.RadiusX = strHTMLColorHex
                rcItemDescriptionImage.RadiusY = strHTMLColorHex
                imgItemLarge.RadiusX = strHTMLColorHex
                imgItemLarge.RadiusY = strHTMLColorHex


                'Background1
                rcItemDescriptionTitleBG1.RadiusX = strHTMLColorHex
                rcItemDescriptionTitleBG1.RadiusY = strHTMLColorHex
                rcItemDescriptionLongBG1.RadiusX = strHTMLColorHex
                rcItemDescriptionLongBG1.RadiusY = strHTMLColorHex
                rcItemDescriptionImage1.RadiusX = strHTMLColorHex
                rcItemDescriptionImage1.RadiusY = strHTMLColorHex
                imgItemLarge1.RadiusX = strHTMLColorHex
                imgItemLarge1.RadiusY = strHTMLColorHex


            Case Database.DisplayFormatType.CartBackgroundRadiusX

                'Background
                'Cartbackground
                rcCartBackground.RadiusX = strHTMLColorHex
                rcCartBackground.RadiusY = strHTMLColorHex

                'Corbheader
                rcCartHeader.RadiusX = strHTMLColorHex
                rcCartHeader.RadiusY = strHTMLColorHex
                'Cartfooter
                rcCartFooter.RadiusX = strHTMLColorHex
                rcCartFooter.RadiusY = strHTMLColorHex

                'Orderbackground
                rcOrderBackground.RadiusX = strHTMLColorHex
                rcOrderBackground.RadiusY = strHTMLColorHex

                'OrderHeader
                rcOderHeader.RadiusX = strHTMLColorHex
                rcOderHeader.RadiusY = strHTMLColorHex

                'OrderFooter

                rcOrderFooter.RadiusX = strHTMLColorHex
                rcOrderFooter.RadiusY = strHTMLColorHex

                'thanks order
                rcThanksOrderBackground.RadiusX = strHTMLColorHex
                rcThanksOrderBackground.RadiusY = strHTMLColorHex
                rcThanksOrderBackgroundCaption.RadiusX = strHTMLColorHex
                rcThanksOrderBackgroundCaption.RadiusY = strHTMLColorHex

            Case Database.DisplayFormatType.NaviagtionActiveRadiusX
                ' The top bar and all six tab rectangles, active and mouse-over, get the same
                ' radius on both axes, so hover and active states keep the bar's shape.
                rcTopNavBG.RadiusX = strHTMLColorHex
                rcTopNavBG.RadiusY = strHTMLColorHex

                ShopActive.RadiusX = strHTMLColorHex
                ShopActive.RadiusY = strHTMLColorHex
                CartActive.RadiusX = strHTMLColorHex
                CartActive.RadiusY = strHTMLColorHex
                OrderActive.RadiusX = strHTMLColorHex
                OrderActive.RadiusY = strHTMLColorHex

                ShopActiveMO.RadiusX = strHTMLColorHex
                ShopActiveMO.RadiusY = strHTMLColorHex
                CartActiveMO.RadiusX = strHTMLColorHex
                CartActiveMO.RadiusY = strHTMLColorHex
                OrderActiveMO.RadiusX = strHTMLColorHex
                OrderActiveMO.RadiusY = strHTMLColorHex

            Case Database.DisplayFormatType.NaviagtionActiveBorderColor1
                ' The border color reaches the top bar and all six tab rectangles, each through
                ' its own new SolidColorBrush.
                rcTopNavBG.Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                'ShopActive
                ShopActive.Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                CartActive.Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                OrderActive.Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                'ShopActiveMO

                ShopActiveMO.Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                CartActiveMO.Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
                OrderActiveMO.Stroke = New SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strHTMLColorHex))
        End Select
        ' True comes back whether a case matched or not, so the result cannot show whether the
        ' setting was applied; failures surface only as exceptions.
        Return True
    End Function

#End Region


End Class
