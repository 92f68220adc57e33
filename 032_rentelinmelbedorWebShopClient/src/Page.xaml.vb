' Applies the shop's colors by passing each display format's name and value to the element color
' setter, then paints the ShopText element with the top navigation's selected foreground color.
#If (SILVERLIGHT) Then
Imports System.ServiceModel
#End If

Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Browser
Imports rentelin.melbedor.WebShop.Database

Partial Public Class Page
    Inherits UserControl

#Region " Define colors "

    Private Sub InitShopColors()

        For k As Integer = 0 To oDisplayFormats.LongCount - 1
            ' The value is looked up again by the format's name, so formats sharing a name all
            ' receive the entry that name resolves to.
            SetElementColorByDisplayFormatType(oDisplayFormats(k).Name, oDisplayFormats(oDisplayFormats(k).Name).Value, True)
        Next

        Me.FindName("ShopText").Foreground = New SolidColorBrush(ConvertHexColorToARGB(oTopNavigation.ForeColorSelected, False))
    End Sub

#End Region

End Class
