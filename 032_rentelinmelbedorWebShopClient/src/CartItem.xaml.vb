' Shows one shopping-cart row and keeps the page-wide cart summary in step with it. A row holds
' the item, its unit price and a quantity text box; the up and down buttons change that quantity
' and reprice the row. Delete, up and down all end in CountTotalPrice, which walks every row in
' the root page's "CartBox" panel to rebuild the grand total. Delete also rewrites the page's item
' count, cart caption and singular or plural label.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Partial Public Class CartItem
    Private oText As New rentelin.melbedor.WebShop.Database.LocalizationText
    ' Variables
    Public intItemId As Integer   ' holds id of item
    Public oCurrentItem As rentelin.melbedor.WebShop.Database.Item ' holds item
    Public dblItemPrice As Double


    Public Sub New(ByVal Item As rentelin.melbedor.WebShop.Database.Item, _
                                            ByVal strFontFamily As String)
        InitializeComponent()

        ' Runs before any price text is set, so rows built while prices are hidden never show the
        ' price area.
        Call initDLLSettings()
        Dim fontfamily As New FontFamily(strFontFamily)
        ' The stock type id goes both into intItemId and onto the delete button's Tag, because
        ' btnDelete_Click compares the two to pick which rows to drop.
        intItemId = Item.IdStockType
        btnDelete.Tag = Item.IdStockType
        ItemTitle.Text = Item.Caption
        dblItemPrice = Item.SingleItemPrice
        oCurrentItem = Item

        ' The row price is the unit price times the quantity already in ItemCount, formatted with
        ' grouping and two decimals, for example 1234.5 becomes "1,234.50".
        ItemPrice.Text = Format(Item.SingleItemPrice * CType(ItemCount.Text, Double), "##,##0.00")
        btnDelete.FontFamily = fontfamily
        ItemTitle.FontFamily = fontfamily
        ItemPrice.FontFamily = fontfamily
        ItemCount.FontFamily = fontfamily
        btnUp.FontFamily = fontfamily
        btnDown.FontFamily = fontfamily
    End Sub

    Private Sub initDLLSettings()
        ' wenn Preis anzeigen = 0 sind Preise erst nach Login zu sehen
        If Page.GetShowPricesFlag() Then
            rItemPrice.Visibility = Visibility.Visible
            ItemPrice.Visibility = Visibility.Visible
        Else
            ' Preisanzeigefläche verbergen
            rItemPrice.Visibility = Visibility.Collapsed
            ItemPrice.Visibility = Visibility.Collapsed

            ' breiter machen
            rItemTitle.Margin = New Thickness(8, 4, 91, 4)
            ItemTitle.Margin = New Thickness(14, 7, 93, 5)
        End If

    End Sub

    ''' <summary>
    ''' Drops every row whose intItemId equals this button's Tag, not just this row. Survivors are
    ''' gathered first and the panel is then cleared and refilled, so Children is never changed
    ''' while it is being enumerated. Every child of CartBox must be a CartItem, or the loop's cast
    ''' fails.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnDelete.Click
        ' muss für jedes Element aus der Collection geschehen
#If SILVERLIGHT Then
        Dim oTempCol As New Collection
        Dim sCart, temp As CartItem
        For Each sCart In CType(CType(Application.Current.RootVisual, Page).FindName("CartBox"), StackPanel).Children()
            If sCart.intItemId <> sender.tag Then
                oTempCol.Add(sCart)
            End If
        Next

        CType(CType(Application.Current.RootVisual, Page).FindName("CartBox"), StackPanel).Children.Clear()

        For Each temp In oTempCol
            CType(CType(Application.Current.RootVisual, Page).FindName("CartBox"), StackPanel).Children.Add(temp)
        Next

        CountTotalPrice()
        CType(CType(Application.Current.RootVisual, Page).FindName("txtItemCount"), TextBlock).Text = CType(CType(Application.Current.RootVisual, Page).FindName("CartBox"), StackPanel).Children.Count
        CType(CType(Application.Current.RootVisual, Page).FindName("CartText"), TextBlock).Text = oText.GetTextValue(rentelin.melbedor.WebShop.Database.LanguageConstant.ShoppingCart) & " (" & CType(CType(Application.Current.RootVisual, Page).FindName("CartBox"), StackPanel).Children.Count & ")"
        ' A count of exactly 1 takes the singular label. Zero and any larger count take the
        ' plural.
        If CType(CType(Application.Current.RootVisual, Page).FindName("CartBox"), StackPanel).Children.Count = 1 Then
            CType(CType(Application.Current.RootVisual, Page).FindName("lblItems"), TextBlock).Text = oText.GetTextValue(rentelin.melbedor.WebShop.Database.LanguageConstant.ItemSingular)
        Else
            CType(CType(Application.Current.RootVisual, Page).FindName("lblItems"), TextBlock).Text = oText.GetTextValue(rentelin.melbedor.WebShop.Database.LanguageConstant.ItemPlural)
        End If
#End If

    End Sub

    Private Sub btnUp_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnUp.Click
        ' ItemCount.Text is converted to a number, raised by one and written back as text, so "2"
        ' becomes "3". The row price then follows, for example 9.50 times 3 gives "28.50".
        ItemCount.Text += 1
        ItemPrice.Text = Format(oCurrentItem.SingleItemPrice * CType(ItemCount.Text, Double), "##,##0.00")
        CountTotalPrice()
    End Sub

    Private Sub btnDown_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnDown.Click
        ' The quantity can only go down while it is above 1, so a row never falls below one unit.
        ' Removing a row is left to the delete button.
        If CType(ItemCount.Text, Double) > 1 Then

            ItemCount.Text -= 1
            ItemPrice.Text = Format(oCurrentItem.SingleItemPrice * CType(ItemCount.Text, Double), "##,##0.00")
            CountTotalPrice()
        End If
    End Sub

    Public Function GetQuantity() As Integer
        ' Fails if the quantity text is not a whole number.
        Return CType(ItemCount.Text, Integer)
    End Function

    Public Function GetItemPrice() As Double
        Return oCurrentItem.SingleItemPrice
    End Function

    Public Function GetCaption() As String
        Return oCurrentItem.Caption
    End Function

    ''' <summary>
    ''' Sums unit price times quantity over every row in CartBox. For example, rows of 4.00 times 2
    ''' and 1.50 times 1 give 9.50. The total is shown in the current culture's currency format.
    ''' </summary>
    Public Sub CountTotalPrice()
#If SILVERLIGHT Then
        Dim dblTotal As Double = 0
        Dim sItem As CartItem
        For Each sItem In CType(CType(Application.Current.RootVisual, Page).FindName("CartBox"), StackPanel).Children
            dblTotal = dblTotal + (sItem.dblItemPrice * CType(sItem.ItemCount.Text, Double))
        Next
        CType(CType(Application.Current.RootVisual, Page).FindName("txtPriceTotal"), TextBlock).Text = dblTotal.ToString("C")
        CType(CType(Application.Current.RootVisual, Page).FindName("txtPriceTotalCaption"), TextBlock).Text = " - Total"
#End If
    End Sub
End Class
