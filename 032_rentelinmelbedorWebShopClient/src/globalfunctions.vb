Imports System.Windows.Browser
Imports System.Windows.Markup
Imports System.Windows.Media.Imaging
Imports rentelin.melbedor.WebShop.Database

''' <summary>
''' Helpers the shop's controls share: colour and font settings, control templates built from the
''' theme settings, item pictures, and the calls back to the hosting page.
''' </summary>
Public Module globalfunctions

    ''' <summary>
    ''' GetControlTemplateXAML gives TextBox and the three scroll viewer members their own XAML;
    ''' every other member gets the button template.
    ''' </summary>
    Public Enum Templates
        NavigationCategory
        NavigationSubCategory
        NavigationCategoryActive
        NavigationSubCategoryActive
        NvaigationItem
        NvaigationItemActive
        CMDButton
        TextBox
        CartButton
        NavStyleScrollViewer
        NavSytleScrollViewer2
        NavTemplateScrollViewer3
    End Enum

    ''' <summary>
    ''' Bit 0 means bold and bit 1 means italic, so BoldItalic is Bold Or Italic, which is 3.
    ''' </summary>
    Public Enum FontFormatType
        Normal = 0
        Bold = 1
        Italic = 2
        BoldItalic = 3
    End Enum

    ''' <summary>
    ''' Declares the default and x: namespaces on each template root so that XamlReader.Parse can
    ''' resolve the elements and x:Name.
    ''' </summary>
    Private Const XamlNamespaces As String = "xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation"" xmlns:x=""http://schemas.microsoft.com/winfx/2006/xaml"""

    ''' <summary>
    ''' One look of a control: its colours, font and margins, and the template XAML in which
    ''' the [Name] marks take those values.
    ''' </summary>
    Public Class NavigationTemplate
        ''' <summary>
        ''' The defaults are opaque black text with opaque white fills and borders, so every colour
        ''' mark is filled even when nothing is set.
        ''' </summary>
        Public ForeColor As String = "#FF000000"
        Public ForeColorh As String = "#FF000000"
        ''' <summary>
        ''' No template mark uses this colour; the page reads it directly for the selected top
        ''' navigation caption.
        ''' </summary>
        Public ForeColorSelected As String = "#FF000000"
        Public Color1 As String = "#FFFFFFFF"
        Public Color2 As String = "#FFFFFFFF"
        Public Color3 As String = "#FFFFFFFF"
        Public Color1h As String = "#FFFFFFFF"
        Public Color2h As String = "#FFFFFFFF"
        Public Color3h As String = "#FFFFFFFF"
        Public BorderColor As String = "#FFFFFFFF"
        Public BorderColorHover As String = "#FFFFFFFF"
        Public ItemBorderColor As String = "#FFFFFFFF"
        Public ItemBorderColorHover As String = "#FFFFFFFF"
        Public FontSize As Double = 12
        Public FontStyle As Integer = FontFormatType.Normal
        Public MarginLeft As Double = 0
        Public CornerRadius As Double = 0

        Private strXAML As String

        Public Sub New(ByVal strXAML As String)
            Me.strXAML = strXAML
        End Sub

        ''' <summary>
        ''' Replaces each [Name] mark with its value and parses the result; an empty XAML string
        ''' gives Nothing. Colours are inserted as written, so each must be a colour string XAML
        ''' accepts, such as #FF336699.
        ''' </summary>
        Public Function GetControlTemplateElement() As ControlTemplate
            If strXAML = "" Then
                Return Nothing
            End If
            Dim strFilled As String = strXAML
            ' Marks that share a prefix, such as [ForeColor] and [ForeColorh], or [BorderColor]
            ' and [BorderColorHover], differ before the closing bracket, so one replacement never
            ' touches the other.
            strFilled = strFilled.Replace("[ForeColor]", ForeColor).Replace("[ForeColorh]", ForeColorh)
            strFilled = strFilled.Replace("[Color1]", Color1).Replace("[Color2]", Color2).Replace("[Color3]", Color3)
            strFilled = strFilled.Replace("[Color1h]", Color1h).Replace("[Color2h]", Color2h).Replace("[Color3h]", Color3h)
            strFilled = strFilled.Replace("[BorderColor]", BorderColor).Replace("[BorderColorHover]", BorderColorHover)
            ' The invariant culture keeps the decimal point, so 2.5 is written as "2.5" rather
            ' than the "2,5" a comma culture would produce, which XAML would not read as one
            ' radius.
            strFilled = strFilled.Replace("[CornerRadius]", CornerRadius.ToString(Globalization.CultureInfo.InvariantCulture))
            ' CType throws if the parsed root is not a ControlTemplate.
            Return CType(XamlReader.Parse(strFilled), ControlTemplate)
        End Function
    End Class

    ''' <summary>
    ''' The template XAML for one kind of control. Buttons show their content on a three-stop
    ''' gradient that takes the hover colours under the mouse.
    ''' </summary>
    Public Function GetControlTemplateXAML(ByVal oTemplate As Templates) As String
        Select Case oTemplate
            Case Templates.TextBox
                Return "<ControlTemplate " & XamlNamespaces & " TargetType=""TextBox"">" & _
                       "<Border BorderBrush=""[BorderColor]"" BorderThickness=""1"" CornerRadius=""[CornerRadius]"" Background=""[Color1]"">" & _
                       "<ScrollViewer x:Name=""PART_ContentHost"" Foreground=""[ForeColor]"" /></Border></ControlTemplate>"
            ' All three scroll viewer members share one template: a Color1 background around the
            ' content.
            Case Templates.NavStyleScrollViewer, Templates.NavSytleScrollViewer2, Templates.NavTemplateScrollViewer3
                Return "<ControlTemplate " & XamlNamespaces & " TargetType=""ScrollViewer"">" & _
                       "<Border Background=""[Color1]""><ScrollContentPresenter /></Border></ControlTemplate>"
            ' The hover look comes from the IsMouseOver trigger, which swaps the border, gradient
            ' and text colours on the elements named Bg and Content.
            Case Else
                Return "<ControlTemplate " & XamlNamespaces & " TargetType=""Button"">" & _
                       "<Border x:Name=""Bg"" BorderBrush=""[BorderColor]"" BorderThickness=""1"" CornerRadius=""[CornerRadius]"">" & _
                       "<Border.Background><LinearGradientBrush StartPoint=""0,0"" EndPoint=""0,1"">" & _
                       "<GradientStop Offset=""0"" Color=""[Color1]"" /><GradientStop Offset=""0.5"" Color=""[Color2]"" /><GradientStop Offset=""1"" Color=""[Color3]"" />" & _
                       "</LinearGradientBrush></Border.Background>" & _
                       "<ContentPresenter x:Name=""Content"" TextBlock.Foreground=""[ForeColor]"" HorizontalAlignment=""Left"" VerticalAlignment=""Center"" /></Border>" & _
                       "<ControlTemplate.Triggers><Trigger Property=""IsMouseOver"" Value=""True"">" & _
                       "<Setter TargetName=""Bg"" Property=""BorderBrush"" Value=""[BorderColorHover]"" />" & _
                       "<Setter TargetName=""Bg"" Property=""Background""><Setter.Value><LinearGradientBrush StartPoint=""0,0"" EndPoint=""0,1"">" & _
                       "<GradientStop Offset=""0"" Color=""[Color1h]"" /><GradientStop Offset=""0.5"" Color=""[Color2h]"" /><GradientStop Offset=""1"" Color=""[Color3h]"" />" & _
                       "</LinearGradientBrush></Setter.Value></Setter>" & _
                       "<Setter TargetName=""Content"" Property=""TextBlock.Foreground"" Value=""[ForeColorh]"" />" & _
                       "</Trigger></ControlTemplate.Triggers></ControlTemplate>"
        End Select
    End Function

    ''' <summary>
    ''' "#AARRGGBB" or "#RRGGBB" (then opaque). With blnTransparent the colour keeps its RGB
    ''' and gets alpha 0, for the far end of a fading shade.
    ''' </summary>
    Public Function ConvertHexColorToARGB(ByVal strHexColor As String, Optional ByVal blnTransparent As Boolean = False) As Color
        ' Accepts the colour with or without '#'. Six digits get FF prepended, so "#336699"
        ' becomes FF336699, giving alpha 255, red 51, green 102 and blue 153.
        Dim strHex As String = strHexColor.TrimStart("#"c)
        If strHex.Length = 6 Then
            strHex = "FF" & strHex
        End If
        ' Pairs are read as AA RR GG BB. Fewer than eight hex digits after padding makes Substring
        ' throw, and characters past the eighth are ignored.
        Dim bytAlpha As Byte = Convert.ToByte(strHex.Substring(0, 2), 16)
        ' Only the alpha is dropped, so a fade towards this colour changes opacity without
        ' shifting the hue towards black.
        If blnTransparent Then
            bytAlpha = 0
        End If
        Return Color.FromArgb(bytAlpha, Convert.ToByte(strHex.Substring(2, 2), 16), Convert.ToByte(strHex.Substring(4, 2), 16), Convert.ToByte(strHex.Substring(6, 2), 16))
    End Function

    ''' <summary>
    ''' Bold and italic are tested separately, so BoldItalic (3) sets both, and any value outside 0
    ''' to 3 gives normal weight and style.
    ''' </summary>
    Public Sub SetFontFormat(ByVal oTextBlock As TextBlock, ByVal intFontFormat As FontFormatType)
        If intFontFormat = FontFormatType.Bold Or intFontFormat = FontFormatType.BoldItalic Then
            oTextBlock.FontWeight = FontWeights.Bold
        Else
            oTextBlock.FontWeight = FontWeights.Normal
        End If
        If intFontFormat = FontFormatType.Italic Or intFontFormat = FontFormatType.BoldItalic Then
            oTextBlock.FontStyle = FontStyles.Italic
        Else
            oTextBlock.FontStyle = FontStyles.Normal
        End If
    End Sub

    ''' <summary>
    ''' Shows the item's large picture in the rectangle, or the "no picture" text where the item
    ''' has none.
    ''' </summary>
    Public Sub SetPictureByItem(ByVal oItem As Item, ByVal rcPicture As Rectangle, ByVal txtNoPicture As TextBlock)
        ShowPicture(oItem.GetLareImagePath, rcPicture, txtNoPicture)
    End Sub

    Public Sub SetSmallPictureByItem(ByVal oItem As Item, ByVal rcPicture As Rectangle, ByVal txtNoPicture As TextBlock)
        ShowPicture(oItem.GetSmallImagePath, rcPicture, txtNoPicture)
    End Sub

    ''' <summary>
    ''' An empty path clears the fill and shows the text. Otherwise the text is hidden first and
    ''' shown again only if the download fails.
    ''' </summary>
    Private Sub ShowPicture(ByVal strPath As String, ByVal rcPicture As Rectangle, ByVal txtNoPicture As TextBlock)
        If strPath = "" Then
            rcPicture.Fill = Nothing
            txtNoPicture.Visibility = Visibility.Visible
        Else
            txtNoPicture.Visibility = Visibility.Collapsed
            rcPicture.Fill = GetImageSourceFromUri(strPath, txtNoPicture)
        End If
    End Sub

    ''' <summary>
    ''' A brush painting the picture at the site path; oNoPicture (a UIElement, or Nothing) is
    ''' shown when the picture can't be loaded.
    ''' </summary>
    Public Function GetImageSourceFromUri(ByVal strPath As String, ByVal oNoPicture As Object) As Brush
        ' The path is taken as a relative Uri. The image loads after this returns, so a failure is
        ' reported later through DownloadFailed.
        Dim oImage As New BitmapImage(New Uri(strPath, UriKind.Relative))
        ' Anything other than a UIElement, Nothing included, gets no failure handler.
        If TypeOf oNoPicture Is UIElement Then
            AddHandler oImage.DownloadFailed, Sub() CType(oNoPicture, UIElement).Visibility = Visibility.Visible
        End If
        Return New ImageBrush(oImage)
    End Function

    ''' <summary>
    ''' Tells the shop settings page hosting the preview which settings group was clicked.
    ''' </summary>
    Public Sub PushItemEventBackJS(ByVal oDFT As DisplayFormatType)
        ' Outside preview mode nothing is sent. In preview mode, the host page's JavaScript
        ' function PushItemEventBackJS receives the enum's integer value.
        If App.blnPreviewMode Then
            HtmlPage.Window.Invoke("PushItemEventBackJS", CInt(oDFT))
        End If
    End Sub

    ''' <summary>
    ''' Nothing becomes an empty string; any other value is percent-escaped, so "a b&amp;c" becomes
    ''' "a%20b%26c".
    ''' </summary>
    Public Function EncodeForUrl(ByVal strValue As String) As String
        If strValue Is Nothing Then
            Return ""
        End If
        Return Uri.EscapeDataString(strValue)
    End Function

End Module
