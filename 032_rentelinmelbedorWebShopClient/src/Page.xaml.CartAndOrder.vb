Imports rentelin.melbedor.WebShop.Client.ejShop_ws
Imports System.ServiceModel
Imports System.Net
Imports rentelin.melbedor.WebShop.Database
Imports System.Windows.Media.Animation
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Effects
Imports System.Windows.Media
Imports System.Windows
Imports System.Text

Partial Public Class Page
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Switches the page to the cart view. blnInAnimation is set here and not cleared in this
    ''' handler, so a further click while it is True does nothing.
    ''' </summary>
    Private Sub CartActiveMO_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles CartActiveMOC.MouseLeftButtonUp

        If Not blnInAnimation Then

            blnInAnimation = True

            ' The other views are hidden first; CartHide is not called, because the cart is the
            ' view being opened.
            SplashHide()

            ItemHide()

            OrderHide()

            MatrixHide()

            ' Only the Cart caption takes the selected colour, and Shop and Order take the normal
            ' one. Passing False keeps each colour's alpha.
            Me.FindName("ShopText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColor, False))
            Me.FindName("CartText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColorSelected, False))
            Me.FindName("OrderText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColor, False))

            ' Tells the hosting settings page that the cart opened; outside preview mode this does
            ' nothing.
            PushItemEventBackJS(DisplayFormatType.Cartopen)

            ' The fade-in runs only when the cart is not already open, so a repeated click does
            ' not restart it; blnCartState records that the cart is showing.
            If Not blnCartState Then
                CartBasket.Visibility = Windows.Visibility.Visible
                CartBasketFIN.Begin()
                blnCartState = True
            End If

            ShopActive.Visibility = Windows.Visibility.Collapsed
            OrderActive.Visibility = Windows.Visibility.Collapsed

            ' Slides the navigation out only when it is in, keeping blnNavigationState in step
            ' with the screen.
            If blnNavigationState Then
                blnNavigationState = False
                NavigationSlideOut.Begin()
            End If

            ' Of ShopActive, CartActive and OrderActive, only CartActive is left visible.
            CartActive.Visibility = Windows.Visibility.Visible

        End If

    End Sub

    ''' <summary>
    ''' Follows the same steps as the cart handler, but for the order form. btnOrderNow_Click calls
    ''' it with Nothing for both arguments, which works because neither argument is read.
    ''' </summary>
    Private Sub OrderActiveMO_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles OrderActiveMOC.MouseLeftButtonUp

        If Not blnInAnimation Then

            blnInAnimation = True

            SplashHide()

            ItemHide()

            CartHide()

            MatrixHide()

            Me.FindName("ShopText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColor, False))
            Me.FindName("CartText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColor, False))
            Me.FindName("OrderText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColorSelected, False))

            ' The order form fades in only on the first switch; blnOrderState keeps it from
            ' restarting while the form is open.
            If Not blnOrderState Then
                OrderForm.Visibility = Windows.Visibility.Visible
                OrderFIN.Begin()
                blnOrderState = True

            End If

            PushItemEventBackJS(DisplayFormatType.SalesForm)

            ShopActive.Visibility = Windows.Visibility.Collapsed
            CartActive.Visibility = Windows.Visibility.Collapsed
            If blnNavigationState Then
                blnNavigationState = False
                NavigationSlideOut.Begin()
            End If

            OrderActive.Visibility = Windows.Visibility.Visible
        End If

    End Sub

    ''' <summary>
    ''' Once the old item has faded out, the new item's text and picture are filled in and faded in.
    ''' This happens only when no item, cart, order or matrix view is open; otherwise the fade-out
    ''' ends with nothing new shown.
    ''' </summary>
    Private Sub ItemFadeOUT_Completed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemFadeOUT.Completed

        If Not blnItemState And Not blnCartState And Not blnOrderState And Not blnMatrixState Then

            ' txtItemTitle, txtItemDescription, dblItemPrice and oItem are read when the fade
            ' completes, so they hold whichever item was chosen last.
            ItemTitle.Text = txtItemTitle
            ItemLongDescription.Text = txtItemDescription
            ' The "C" format uses the current culture's currency, so 12.5 shows as $12.50 under
            ' en-US.
            ItemPriceDesc.Text = dblItemPrice.ToString("C")
            ItemDescription.Visibility = Windows.Visibility.Visible
            ' Shows the item's large picture, or txtNoPicture when the item has no large image
            ' path.
            SetPictureByItem(oItem, imgItemLarge, txtNoPicture)
            ' Set before the fade-in starts, so another completion during the fade-in finds a view
            ' open and does nothing.
            blnItemState = True
            ItemFadeIN.Begin()

        End If

    End Sub

    ''' <summary>
    ''' Counterpart of ItemFadeOUT_Completed for the second item layout, whose controls end in 1.
    ''' Both handlers share blnItemState, so only the first to complete fills in its layout.
    ''' </summary>
    Private Sub ItemFadeOUT1_Completed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemFadeOUT1.Completed

        If Not blnItemState And Not blnCartState And Not blnOrderState And Not blnMatrixState Then

            ItemTitle1.Text = txtItemTitle
            ItemLongDescription1.Text = txtItemDescription
            ItemPriceDesc1.Text = dblItemPrice.ToString("C")
            ItemDescription1.Visibility = Windows.Visibility.Visible
            SetPictureByItem(oItem, imgItemLarge1, txtNoPicture1)
            blnItemState = True
            ItemFadeIN1.Begin()


        End If

    End Sub


    ''' <summary>
    ''' Adds the item to the cart with the quantity from the second layout's box. Text that is not a
    ''' whole number, or a number of zero or less, selects the box for correction and adds nothing;
    ''' for example, "3" adds 3, while "0" or "abc" is rejected.
    ''' </summary>
    Private Sub ItemToCart1_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ItemToCart1.Click

        Dim intQuantity As Integer

        intQuantity = 1

        ' A lone minus sign is turned into 1 before parsing; "-2", however, parses to -2 and is
        ' rejected below.
        If txtQunatityToCart1.Text = "-" Then txtQunatityToCart1.Text = "1"

        ' TryParse sets intQuantity to 0 when it fails, so the 1 assigned above never survives as
        ' a default.
        If Not Int32.TryParse(txtQunatityToCart1.Text, intQuantity) Then

            txtQunatityToCart1.SelectAll()
            txtQunatityToCart1.Focus()

            Exit Sub
        Else
            If intQuantity <= 0 Then
                txtQunatityToCart1.SelectAll()
                txtQunatityToCart1.Focus()
                Exit Sub
            End If


        End If

        ' The item to add travels on the button's Tag. Because sender is typed Object, sender.tag
        ' is resolved at run time.
        AddItemToCart(sender.tag, intQuantity)

    End Sub

    ''' <summary>
    ''' Same checks as ItemToCart1_Click, applied to the first layout's quantity box.
    ''' </summary>
    Private Sub ItemToCart_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ItemToCart.Click


        Dim intQuantity As Integer

        intQuantity = 1

        If txtQunatityToCart.Text = "-" Then txtQunatityToCart.Text = "1"

        If Not Int32.TryParse(txtQunatityToCart.Text, intQuantity) Then

            txtQunatityToCart.SelectAll()
            txtQunatityToCart.Focus()

            Exit Sub
        Else
            If intQuantity <= 0 Then
                txtQunatityToCart.SelectAll()
                txtQunatityToCart.Focus()
                Exit Sub
            End If


        End If

        AddItemToCart(sender.tag, intQuantity)

    End Sub

    ''' <summary>
    ''' Adds the quantity of an item to the cart, or raises the count on the line that already holds
    ''' the same item, then refreshes the total and the captions. The merge and the captions are
    ''' compiled only when SILVERLIGHT is defined; without it, every add makes a new line.
    ''' </summary>
    Private Sub AddItemToCart(ByVal oitem As Item, ByVal quantity As Integer)


        Dim oCartItem As New CartItem(oitem, strFontFamily)
        oCartItem.ItemCount.Text = quantity

        Dim alreadyincart As Boolean = False

#If SILVERLIGHT Then
        ' Reaches the cart box through the application's root Page. A line matches when its
        ' intItemId equals the item's IdStockType.
        For Each ChildElement In TryCast(TryCast(Application.Current.RootVisual, Page).FindName("CartBox"), System.Windows.Controls.StackPanel).Children
            Dim childCartElement = CType(ChildElement, CartItem)
            If childCartElement.intItemId = oitem.IdStockType Then
                alreadyincart = True

                ' Adding a String and an Integer converts the text to a number, so "2" plus 3
                ' gives 5, not "23".
                childCartElement.ItemCount.Text += quantity

                ' The line price is the single price times the new count, formatted with grouping
                ' and two decimals; for example, 12.5 times 5 gives 62.50.
                childCartElement.ItemPrice.Text = Format((childCartElement.oCurrentItem.SingleItemPrice * CDbl(childCartElement.ItemCount.Text)), "##,##0.00")

                Exit For
            End If

        Next
#End If

        ' When no line matched, the CartItem built above becomes a new line.
        If Not alreadyincart Then
            CartBox.Children.Add(oCartItem)

        End If

        PushItemEventBackJS(DisplayFormatType.CartAdded)

        ' Recalculates the total from every line after the add.
        CountTotalPrice()

#If SILVERLIGHT Then
        ' The count is the number of cart lines, not the sum of quantities, so adding 3 of one
        ' item to an empty cart shows 1.
        TryCast(TryCast(Application.Current.RootVisual, Page).FindName("txtItemCount"), TextBlock).Text = CStr(TryCast(TryCast(Application.Current.RootVisual, Page).FindName("CartBox"), System.Windows.Controls.StackPanel).Children.Count)
        TryCast(TryCast(Application.Current.RootVisual, Page).FindName("CartText"), TextBlock).Text = oText.GetTextValue(LanguageConstant.Cart) & " (" & CStr(TryCast(TryCast(Application.Current.RootVisual, Page).FindName("CartBox"), System.Windows.Controls.StackPanel).Children.Count) & ")"

        ' The singular caption is used for exactly one line and the plural for any other count.
        If TryCast(TryCast(Application.Current.RootVisual, Page).FindName("CartBox"), System.Windows.Controls.StackPanel).Children.Count = 1 Then
            lblItems.Text = oText.GetTextValue(LanguageConstant.Item)
        Else
            lblItems.Text = oText.GetTextValue(LanguageConstant.Items)
        End If
#End If


    End Sub

    ''' <summary>
    ''' Sums dblItemPrice times the count over all cart lines and writes the total, the line count
    ''' and the cart caption. This happens only when SILVERLIGHT is defined. For example, lines of
    ''' 10.00 × 2 and 5.00 × 1 give 25, shown in currency format.
    ''' </summary>
    Private Sub CountTotalPrice()

        Dim priceTotal As Double = 0

#If SILVERLIGHT Then
        For Each ChildElement In TryCast(TryCast(Application.Current.RootVisual, Page).FindName("CartBox"), System.Windows.Controls.StackPanel).Children
            Dim childCartElement = CType(ChildElement, CartItem)

            ' CDbl throws if a line's count text is not numeric.
            priceTotal += childCartElement.dblItemPrice * CDbl(childCartElement.ItemCount.Text)
        Next

        TryCast(TryCast(Application.Current.RootVisual, Page).FindName("txtItemCount"), TextBlock).Text = CStr(TryCast(TryCast(Application.Current.RootVisual, Page).FindName("CartBox"), System.Windows.Controls.StackPanel).Children.Count)
        TryCast(TryCast(Application.Current.RootVisual, Page).FindName("CartText"), TextBlock).Text = oText.GetTextValue(LanguageConstant.Cart) & " (" & CStr(TryCast(TryCast(Application.Current.RootVisual, Page).FindName("CartBox"), System.Windows.Controls.StackPanel).Children.Count) & ")"
        TryCast(TryCast(Application.Current.RootVisual, Page).FindName("txtPriceTotal"), TextBlock).Text = priceTotal.ToString("C")
        TryCast(TryCast(Application.Current.RootVisual, Page).FindName("txtPriceTotalCaption"), TextBlock).Text = " - Total"
#End If

    End Sub

    ''' <summary>
    ''' Sums Items.Count over the category's subcategories, so subcategories with 3 and 4 items give
    ''' 7, and a category with no subcategories gives 0.
    ''' </summary>
    Private Function GetCountItemsInCategory(ByVal oCategory As Category) As Integer

        Dim itemCount As Integer = 0

        For Each subcategoryitemcount In oCategory.SubCategorys

            itemCount = itemCount + subcategoryitemcount.Items.Count

        Next

        Return itemCount

    End Function

    ''' <summary>
    ''' Has the same effect as clicking the order tab.
    ''' </summary>
    Private Sub btnOrderNow_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOrderNow.Click

        OrderActiveMO_MouseLeftButtonUp(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Reads the order form that matches the address format, adds every cart line to its order
    ''' message, picks the notification address, and sends the order through the ASP.NET service or
    ''' the PHP script according to ServerType. The result arrives later in the matching completed
    ''' handler; until then, the blinking "Sending order..." message stays up.
    ''' </summary>
    Private Sub btnSendOrder_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSendOrder.Click

        Dim oOrderform As Object = Nothing

        BlinkFailMessage.Begin()
        lblFaildOrderSend.Text = "Sending order..."

        ' Chooses the form type for EU, NA or UK addresses, and any other format uses the EU form.
        ' The form is the first child of chOrderForm.
        If esDB.Settings.AddressFormat = Database.AddressFormat.[EU] Then
            oOrderform = TryCast(chOrderForm.Children(0), frmOrderForm_EU)
        ElseIf esDB.Settings.AddressFormat = Database.AddressFormat.[NA] Then
            oOrderform = TryCast(chOrderForm.Children(0), frmOrderForm_NA)
        ElseIf esDB.Settings.AddressFormat = Database.AddressFormat.[UK] Then
            oOrderform = TryCast(chOrderForm.Children(0), frmOrderForm_UK)
        Else
            oOrderform = TryCast(chOrderForm.Children(0), frmOrderForm_EU)
        End If

        ' A Nothing message skips sending and shows the OrderIncomplete text instead.
        oShopOrderMessage = oOrderform.GetShopOrderMessage

        If oShopOrderMessage IsNot Nothing Then

            Dim oShopOrderItem As ShopOrderItem

            For Each ChildElement In CartBox.Children

                Dim childCartElement = CType(ChildElement, CartItem)

                ' Each cart line becomes one order item, taking its id, quantity, price and
                ' caption from the CartItem.
                oShopOrderItem = New ShopOrderItem(childCartElement.intItemId, childCartElement.GetQuantity, childCartElement.GetItemPrice, childCartElement.GetCaption)

                oShopOrderMessage.AddItem(oShopOrderItem)

            Next

            strSubject = esDB.Settings.CustomerEmailSubjectTemplate

            ' If filling the template fails, the mail body is left empty rather than stopping the
            ' order.
            Try
                strMailBudy = oShopOrderMessage.GetCustomerEmailText(esDB.Settings.CustomerEmailTextTemplate)
            Catch ex As Exception
                strMailBudy = ""
            End Try

            With esDB.Settings

                ' The default recipient is the shop's order address. It is replaced by the e-mail
                ' of the first user whose IdUser equals the order's IdUserManager.
                notificationmail = .ShopOrderEmailReceipient

                If esDB.ejUsers.Count > 0 Then
                    For Each oEjUser In esDB.ejUsers
                        If oEjUser.IdUser = oShopOrderMessage.IdUserManager Then
                            notificationmail = oEjUser.eMail
                            Exit For
                        End If
                    Next
                End If

                ' IdUserManager is cleared only after it has been used to choose the recipient.
                oShopOrderMessage.IdUserManager = 0

                ' The file name is the start and end dates as yyyy-MM-dd, followed by at most the
                ' first 10 characters of the project name; for example, a project called "Summer
                ' Festival" adds "Summer Fes".
                Dim Filename As String = oShopOrderMessage.StartDate.ToString("yyyy-MM-dd") & " - " & oShopOrderMessage.EndDate.ToString("yyyy-MM-dd")
                Filename &= " " & oShopOrderMessage.ProjectName.Substring(0, IIf(oShopOrderMessage.ProjectName.Length > 10, 10, oShopOrderMessage.ProjectName.Length))

                If .ServerType = ServerType.ASPnet Then

                    'invoke send mail service on melbedor server
                    Try

                        ' A plain HTTP binding with security mode None, pointed at the .asmx
                        ' service under the shop folder.
                        Dim oBinding As New BasicHttpBinding
                        oBinding.Security.Mode = BasicHttpSecurityMode.None

                        Dim oEndpointAddress As New EndpointAddress(strWebShopFolder & "/WebserviceASPNet/melbedorOfflineHostIntegration.asmx")

                        melbedorService = New melbedorOfflineHostIntegrationSoapClient(oBinding, oEndpointAddress)

                        ' The call is asynchronous: it returns at once, and the result comes to
                        ' melbedorService_SendMailCompleted. The Catch sees only errors raised
                        ' while starting the call.
                        melbedorService.SendmelbedorEmailAsync(.Key, .EmailAddressSender, notificationmail, strSubject, strMailBudy, oShopOrderMessage.GetXMLMessage, .SMTPServer, Filename, .SMTPAuthenticationRequired, .SMTPUsername, .SMTPPassword, .SMTPPort)

                    Catch ex As Exception

                        lblFaildOrderSend.Text = oText.GetTextValue(LanguageConstant.OrderError)

                    End Try

                ' PHP servers receive the order data as a URL-encoded form POST to ejShop.php.
                ElseIf .ServerType = ServerType.PHPOpenSource OrElse .ServerType = ServerType.PHPLicensed Then


                    Dim sb As New StringBuilder


                    melbedorPHPService = New WebClient()
                    melbedorPHPService.Headers("Content-Type") = "application/x-www-form-urlencoded"

                    ' Each text value passes through EncodeForUrl, so an & or = inside a value
                    ' cannot split the fields, and Nothing becomes an empty value.
                    sb.AppendFormat("{0}={1}", "SendMailKey", EncodeForUrl(.Key))
                    sb.AppendFormat("&{0}={1}", "from", EncodeForUrl(.EmailAddressSender))
                    sb.AppendFormat("&{0}={1}", "ccto", EncodeForUrl(oShopOrderMessage.Email))
                    ' On this path the shop copy goes to ShopOrderEmailReceipient rather than
                    ' notificationmail, and the customer address is passed along as ccto.
                    sb.AppendFormat("&{0}={1}", "ejto", EncodeForUrl(.ShopOrderEmailReceipient))
                    sb.AppendFormat("&{0}={1}", "subject", EncodeForUrl(strSubject))
                    sb.AppendFormat("&{0}={1}", "body", EncodeForUrl(strMailBudy))
                    sb.AppendFormat("&{0}={1}", "ejxml", EncodeForUrl(oShopOrderMessage.GetXMLMessage))
                    sb.AppendFormat("&{0}={1}", "smtp", EncodeForUrl(.SMTPServer))
                    ' sCC, authrequ and port are sent without escaping. authrequ is the Boolean
                    ' converted by CInt, which in VB gives -1 for True and 0 for False.
                    sb.AppendFormat("&{0}={1}", "sCC", .SendCustomerConfirmation)
                    sb.AppendFormat("&{0}={1}", "sFilename", EncodeForUrl(Filename))

                    sb.AppendFormat("&{0}={1}", "authrequ", CInt(.SMTPAuthenticationRequired))
                    sb.AppendFormat("&{0}={1}", "authuser", EncodeForUrl(.SMTPUsername))
                    sb.AppendFormat("&{0}={1}", "authpsw", EncodeForUrl(.SMTPPassword))
                    sb.AppendFormat("&{0}={1}", "port", .SMTPPort)


                    Try
                        ' The response text arrives in melbedorPHPService_UploadStringCompleted.
                        melbedorPHPService.UploadStringAsync(New Uri(strWebShopFolder & "/WebservicePHP/ejShop.php"), "Post", sb.ToString)

                    Catch ex As Exception
                        lblFaildOrderSend.Text = oText.GetTextValue(LanguageConstant.OrderError)
                    End Try

                End If

            End With

        Else
            ' BlinkFailMessage is stopped so that the incomplete-order text stays steady.
            lblFaildOrderSend.Text = oText.GetTextValue(LanguageConstant.OrderIncomplete)
            BlinkFailMessage.Stop()
        End If

    End Sub

    ''' <summary>
    ''' Handles the ASP.NET path. e.Result throws when the call failed, which lands in the Catch and
    ''' shows OrderError. With SendCustomerConfirmation on, a second call mails the customer,
    ''' reusing the subject and body from the order.
    ''' </summary>
    Private Sub melbedorService_SendMailCompleted(ByVal sender As Object, ByVal e As ejShop_ws.SendmelbedorEmailCompletedEventArgs) Handles melbedorService.SendmelbedorEmailCompleted

        Try

            ejCompleteSend(e.Result)

            If esDB.Settings.SendCustomerConfirmation Then
                'send email to customer
                Dim oBinding As New BasicHttpBinding
                oBinding.Security.Mode = BasicHttpSecurityMode.None

                Dim oEndpointAddress As New EndpointAddress(strWebShopFolder & "/WebserviceASPNet/melbedorOfflineHostIntegration.asmx")

                ' Assigning the WithEvents field moves its Handles wiring from the old client to
                ' the new one.
                melbedorService = New melbedorOfflineHostIntegrationSoapClient(oBinding, oEndpointAddress)

                With esDB.Settings
                    melbedorService.SendCustomerEmailAsync(.Key, .EmailAddressSender, oShopOrderMessage.Email, strSubject, strMailBudy, .SMTPServer, .SMTPAuthenticationRequired, .SMTPUsername, .SMTPPassword, .SMTPPort)
                End With

            End If

        Catch ex As Exception
            lblFaildOrderSend.Text = oText.GetTextValue(LanguageConstant.OrderError)
        End Try

    End Sub

    ''' <summary>
    ''' e.Result is the response text, and passing it to ejCompleteSend converts it to Boolean:
    ''' "True" or "1" gives success, "0" gives failure, and any other text throws into the Catch.
    ''' </summary>
    Private Sub melbedorPHPService_UploadStringCompleted(ByVal sender As Object, ByVal e As System.Net.UploadStringCompletedEventArgs) Handles melbedorPHPService.UploadStringCompleted

        Try

            ejCompleteSend(e.Result)
        Catch ex As Exception
            lblFaildOrderSend.Text = oText.GetTextValue(LanguageConstant.OrderError)
        End Try

    End Sub

    ''' <summary>
    ''' Finishes a send. Success fades in the thank-you box and clears the message, and failure
    ''' shows OrderError; in both cases the blinking stops.
    ''' </summary>
    Private Sub ejCompleteSend(ByVal blnResult As Boolean)

        If blnResult Then
            ThankBox_FI.Begin()

            lblFaildOrderSend.Text = ""
        Else
            lblFaildOrderSend.Text = oText.GetTextValue(LanguageConstant.OrderError)
        End If

        BlinkFailMessage.Stop()

    End Sub

    ''' <summary>
    ''' After the thank-you, empties the cart, resets the total and captions to zero lines, returns
    ''' to the shop view, and sets up a new order form.
    ''' </summary>
    Private Sub cmdBackToShop_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdBackToShop.Click

        CartBox.Children.Clear()
        CountTotalPrice()
        ThankBox_FOUT.Begin()
        ShopActiveMO_MouseLeftButtonUp(Nothing, Nothing)

        SetNewOrderForm()

    End Sub

    ''' <summary>
    ''' This handler and the ones after it only tell the preview host which settings group was
    ''' clicked. The item layouts' title, description and image areas report ArticleopenType1, 2 and
    ''' 3.
    ''' </summary>
    Private Sub rcSearchBackground_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles rcSearchBackground.MouseLeftButtonUp

        PushItemEventBackJS(DisplayFormatType.SearchRobot)

    End Sub

    Private Sub svNav_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles svNav.MouseLeftButtonUp

        PushItemEventBackJS(DisplayFormatType.Category)

    End Sub

    Private Sub rcItemDescriptionTitleBG_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles rcItemDescriptionTitleBG.MouseLeftButtonUp

        PushItemEventBackJS(DisplayFormatType.ArticleopenType1)

    End Sub

    Private Sub rcItemDescriptionTitleBG1_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles rcItemDescriptionTitleBG1.MouseLeftButtonUp

        PushItemEventBackJS(DisplayFormatType.ArticleopenType1)

    End Sub

    Private Sub rcItemDescriptionLongBG1_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles rcItemDescriptionLongBG1.MouseLeftButtonUp

        PushItemEventBackJS(DisplayFormatType.ArticleopenType2)

    End Sub

    Private Sub rcItemDescriptionLongBG_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles rcItemDescriptionLongBG.MouseLeftButtonUp

        PushItemEventBackJS(DisplayFormatType.ArticleopenType2)

    End Sub

    Private Sub rcItemDescriptionImage1_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles rcItemDescriptionImage1.MouseLeftButtonUp

        PushItemEventBackJS(DisplayFormatType.ArticleopenType3)

    End Sub

    Private Sub rcItemDescriptionImage_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles rcItemDescriptionImage.MouseLeftButtonUp

        PushItemEventBackJS(DisplayFormatType.ArticleopenType3)

    End Sub

End Class
