' Handles clicks, animation completions and quantity input for the shop item view, which shows
' most parts twice, as a control and a twin with suffix 1 that has matching handlers. Most click
' handlers only tell the host page's JavaScript which display format was touched, via
' globalfunctions.PushItemEventBackJS. The datasheet buttons also open the item's manual in a new
' browser window outside preview mode. The quantity boxes share a small protocol: "-" stands for
' an empty box, KeyDown lets only digit and deletion keys through, and LostFocus turns what is
' left into a whole number.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports System.Windows.Browser

Partial Public Class Page
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' The format event is pushed before the preview check, so it fires in preview mode too. The
    ''' popup opens only outside preview and only if the item has a manual path. That path is joined
    ''' to strWebShopFolder and opened as a relative URI, so it resolves against the current page
    ''' address.
    ''' </summary>
    Private Sub DataseetLoad_Click(sender As Object, e As RoutedEventArgs) Handles DataseetLoad.Click
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.DataShee)
        If App.blnPreviewMode = False Then
            Dim oPopup As New HtmlPopupWindowOptions()
            oPopup.Resizeable = True
            If oItem.GetManualPath <> "" Then
                HtmlPage.PopupWindow(New Uri(strWebShopFolder & oItem.GetManualPath, UriKind.Relative), "_blank", oPopup)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same behaviour as DataseetLoad_Click for the twin button; a change to one should be made to
    ''' both.
    ''' </summary>
    Private Sub DataseetLoad1_Click(sender As Object, e As RoutedEventArgs) Handles DataseetLoad1.Click
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.DataShee)
        If App.blnPreviewMode = False Then
            Dim oPopup As New HtmlPopupWindowOptions()
            oPopup.Resizeable = True
            If oItem.GetManualPath <> "" Then
                HtmlPage.PopupWindow(New Uri(strWebShopFolder & oItem.GetManualPath, UriKind.Relative), "_blank", oPopup)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicking the price and description area reports the same DataShee format as the datasheet
    ''' buttons.
    ''' </summary>
    Private Sub cItemDescPrice_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles cItemDescPrice.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.DataShee)
    End Sub

    Private Sub cItemDescPrice1_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles cItemDescPrice1.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.DataShee)
    End Sub

    Private Sub imgItemLarge_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgItemLarge.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.ItemImageBig)
    End Sub

    Private Sub imgItemLarge1_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgItemLarge1.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.ItemImageBig)
    End Sub

    ''' <summary>
    ''' The cart and order backgrounds both report CartIcon, while their headers and footers all
    ''' report InformationHeader.
    ''' </summary>
    Private Sub rcCartBackground_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles rcCartBackground.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.CartIcon)
    End Sub

    Private Sub rcCartHeader_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles rcCartHeader.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.InformationHeader)
    End Sub

    Private Sub rcCartFooter_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles rcCartFooter.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.InformationHeader)
    End Sub

    Private Sub rcOrderBackground_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles rcOrderBackground.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.CartIcon)
    End Sub

    Private Sub rcOderHeader_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles rcOderHeader.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.InformationHeader)
    End Sub

    Private Sub rcOrderFooter_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles rcOrderFooter.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.InformationHeader)
    End Sub

    Private Sub ItemTitle_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles ItemTitle.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.ItemTitel)
    End Sub

    Private Sub ItemTitle1_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles ItemTitle1.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.ItemTitel)
    End Sub

    Private Sub ItemLongDescription_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles ItemLongDescription.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.ItemDescription)
    End Sub

    Private Sub ItemLongDescription1_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles ItemLongDescription1.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.ItemDescription)
    End Sub

    ''' <summary>
    ''' blnInAnimation goes back to False when any of the four storyboards CartActiveFOUT,
    ''' CartBasketFOUT, ItemFadeIN or ItemFadeIN1 completes.
    ''' </summary>
    Private Sub CartActiveFOUT_Completed(sender As Object, e As EventArgs) Handles CartActiveFOUT.Completed
        blnInAnimation = False
    End Sub

    Private Sub CartBasketFOUT_Completed(sender As Object, e As EventArgs) Handles CartBasketFOUT.Completed
        blnInAnimation = False
    End Sub

    Private Sub ItemFadeIN_Completed(sender As Object, e As EventArgs) Handles ItemFadeIN.Completed
        blnInAnimation = False
    End Sub

    Private Sub ItemFadeIN1_Completed(sender As Object, e As EventArgs) Handles ItemFadeIN1.Completed
        blnInAnimation = False
    End Sub

    ''' <summary>
    ''' Unlike the datasheet buttons, this link is not held back in preview mode. The
    ''' single-argument Uri constructor needs an absolute address, so the setting must hold a full
    ''' URL. An empty setting opens nothing.
    ''' </summary>
    Private Sub lblConditionsLink_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles lblConditionsLink.MouseLeftButtonUp
        Dim oPopup As New HtmlPopupWindowOptions()
        oPopup.Resizeable = True

        If esDB.Settings.TermsAndConditionsHyperlink.Length > 0 Then
            HtmlPage.PopupWindow(New Uri(esDB.Settings.TermsAndConditionsHyperlink), "_blank", oPopup)
        End If
    End Sub

    ''' <summary>
    ''' Collapsing the splash once the fade ends takes it out of layout and hit testing, so it no
    ''' longer covers the shop beneath it.
    ''' </summary>
    Private Sub SplashFadeOUT_Completed(sender As Object, e As EventArgs) Handles SplashFadeOUT.Completed
        ShopSplash.Visibility = System.Windows.Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' When the box holds the "-" placeholder left by LostFocus, it is cleared so typing starts
    ''' fresh. Otherwise the whole number is selected, so the first keystroke replaces it.
    ''' </summary>
    Private Sub txtQunatityToCart_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtQunatityToCart.GotFocus
        If txtQunatityToCart.Text = "-" Then
            txtQunatityToCart.Text = String.Empty
        Else
            txtQunatityToCart.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Allow-list of the top-row digits, the keypad digits, Delete and Backspace. Marking any other
    ''' key as handled keeps it from reaching the text box.
    ''' </summary>
    Private Sub txtQunatityToCart_KeyDown(sender As Object, e As KeyEventArgs) Handles txtQunatityToCart.KeyDown
        If e.Key <> Key.D0 AndAlso _
           e.Key <> Key.D1 AndAlso _
           e.Key <> Key.D2 AndAlso _
           e.Key <> Key.D3 AndAlso _
           e.Key <> Key.D4 AndAlso _
           e.Key <> Key.D5 AndAlso _
           e.Key <> Key.D6 AndAlso _
           e.Key <> Key.D7 AndAlso _
           e.Key <> Key.D8 AndAlso _
           e.Key <> Key.D9 AndAlso _
           e.Key <> Key.NumPad0 AndAlso _
           e.Key <> Key.NumPad1 AndAlso _
           e.Key <> Key.NumPad2 AndAlso _
           e.Key <> Key.NumPad3 AndAlso _
           e.Key <> Key.NumPad4 AndAlso _
           e.Key <> Key.NumPad5 AndAlso _
           e.Key <> Key.NumPad6 AndAlso _
           e.Key <> Key.NumPad7 AndAlso _
           e.Key <> Key.NumPad8 AndAlso _
           e.Key <> Key.NumPad9 AndAlso _
           e.Key <> Key.Delete AndAlso _
           e.Key <> Key.Back Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An empty box gets the "-" placeholder back. Any other text is parsed as an Integer. Text
    ''' that fails, for example "abc" or a value too large such as "99999999999", becomes 1. Parsing
    ''' also normalises the text, so "007" comes back as "7".
    ''' </summary>
    Private Sub txtQunatityToCart_LostFocus(sender As Object, e As RoutedEventArgs) Handles txtQunatityToCart.LostFocus
        If String.IsNullOrEmpty(txtQunatityToCart.Text) Then
            txtQunatityToCart.Text = "-"
        Else
            Dim nItemCnt As Integer
            If Integer.TryParse(txtQunatityToCart.Text, nItemCnt) = False Then
                nItemCnt = 1
            End If

            ' The Integer is turned back into text here, so the box always shows the parsed value.
            txtQunatityToCart.Text = nItemCnt
        End If
    End Sub

    ''' <summary>
    ''' Twin of txtQunatityToCart_GotFocus; it uses the same "-" placeholder convention.
    ''' </summary>
    Private Sub txtQunatityToCart1_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtQunatityToCart1.GotFocus
        If txtQunatityToCart1.Text = "-" Then
            txtQunatityToCart1.Text = String.Empty
        Else
            txtQunatityToCart1.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Same key allow-list as txtQunatityToCart_KeyDown.
    ''' </summary>
    Private Sub txtQunatityToCart1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtQunatityToCart1.KeyDown
        If e.Key <> Key.D0 AndAlso _
           e.Key <> Key.D1 AndAlso _
           e.Key <> Key.D2 AndAlso _
           e.Key <> Key.D3 AndAlso _
           e.Key <> Key.D4 AndAlso _
           e.Key <> Key.D5 AndAlso _
           e.Key <> Key.D6 AndAlso _
           e.Key <> Key.D7 AndAlso _
           e.Key <> Key.D8 AndAlso _
           e.Key <> Key.D9 AndAlso _
           e.Key <> Key.NumPad0 AndAlso _
           e.Key <> Key.NumPad1 AndAlso _
           e.Key <> Key.NumPad2 AndAlso _
           e.Key <> Key.NumPad3 AndAlso _
           e.Key <> Key.NumPad4 AndAlso _
           e.Key <> Key.NumPad5 AndAlso _
           e.Key <> Key.NumPad6 AndAlso _
           e.Key <> Key.NumPad7 AndAlso _
           e.Key <> Key.NumPad8 AndAlso _
           e.Key <> Key.NumPad9 AndAlso _
           e.Key <> Key.Delete AndAlso _
           e.Key <> Key.Back Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same normalisation as txtQunatityToCart_LostFocus: empty becomes "-", and text that does not
    ''' parse becomes 1.
    ''' </summary>
    Private Sub txtQunatityToCart1_LostFocus(sender As Object, e As RoutedEventArgs) Handles txtQunatityToCart1.LostFocus
        If String.IsNullOrEmpty(txtQunatityToCart1.Text) Then
            txtQunatityToCart1.Text = "-"
        Else
            Dim nItemCnt As Integer
            If Integer.TryParse(txtQunatityToCart1.Text, nItemCnt) = False Then
                nItemCnt = 1
            End If

            txtQunatityToCart1.Text = nItemCnt
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both quantity boxes. Clicking either one reports DataShee, like the
    ''' datasheet and price areas.
    ''' </summary>
    Private Sub txtQunatityToCart_MouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles txtQunatityToCart.MouseLeftButtonUp, txtQunatityToCart1.MouseLeftButtonUp
        globalfunctions.PushItemEventBackJS(Database.DisplayFormatType.DataShee)
    End Sub

End Class
