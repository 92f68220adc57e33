' Builds one list entry for a shop item. The entry shows a caption and an optional picture, and
' its colors, font, size and indent all come from the constructor arguments. The three hex color
' strings are kept in fields, so the mouse handlers and the two public color setters can rebuild
' the caption brush later. SetSelectedColor sets a flag that makes the hover handlers leave the
' caption alone. They only change it again after SetNormalColor clears the flag.
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Ink
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Partial Public Class ContentHolder_Item
    Inherits UserControl


    ''' <summary>
    ''' These hex color strings are kept so the caption brush can be rebuilt through
    ''' ConvertHexColorToARGB each time the entry changes between normal, hover and selected.
    ''' </summary>
    Private strForeColorNormal As String = Nothing
    Private strForeColorHover As String = Nothing
    Private strForeSelectedColor As String = Nothing
    ''' <summary>
    ''' This flag is true from SetSelectedColor until SetNormalColor. While it is set, MouseEnter
    ''' and MouseLeave do not touch the caption color.
    ''' </summary>
    Private blnSelected As Boolean = False

    Public Sub New(ByVal oItem As rentelin.melbedor.WebShop.Database.Item, ByVal strForeGroundHexColor As String, ByVal strImageBorderColorHexColor As String, ByVal strForeGroundHoverHexColor As String, ByVal ShowNavigationImages As Boolean, ByVal oFontStream As System.IO.Stream, ByVal strFontFamily As String, ByVal strNoPic As String, ByVal dblLeftMargin As Double, ByVal dblFontSize As Double, ByVal intFontStyle As Integer, ByVal strForeSelectedHexColor As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        strForeColorNormal = strForeGroundHexColor
        strForeColorHover = strForeGroundHoverHexColor
        strForeSelectedColor = strForeSelectedHexColor

        Me.txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeColorNormal, False))
        Me.imgItem.Stroke = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strImageBorderColorHexColor, False))
        Me.txtCaption.Text = oItem.Caption

        Me.txtNoPicture.Text = strNoPic
        SetFontFormat(Me.txtCaption, intFontStyle)
        Me.txtCaption.FontSize = dblFontSize
        ' Only the left margin takes the indent. Top, right and bottom keep the values from the
        ' markup.
        Me.txtCaption.Margin = New System.Windows.Thickness(dblLeftMargin, Me.txtCaption.Margin.Top, Me.txtCaption.Margin.Right, Me.txtCaption.Margin.Bottom)

        If ShowNavigationImages Then
            Me.imgItem.Visibility = System.Windows.Visibility.Visible

            SetSmallPictureByItem(oItem, Me.imgItem, Me.txtNoPicture)
            ' When the indent leaves room, the picture sits 45 units left of the caption, so an
            ' indent of 60 puts it at 15. At 45 or less the picture keeps its markup margin.
            If dblLeftMargin > 45 Then
                Me.imgItem.Margin = New System.Windows.Thickness(dblLeftMargin - 45, Me.txtCaption.Margin.Top, Me.txtCaption.Margin.Right, Me.txtCaption.Margin.Bottom)
            End If

        Else
            ' With no picture, the caption moves 25 units further left, so an indent of 60 becomes
            ' 35.
            Me.txtCaption.Margin = New System.Windows.Thickness(dblLeftMargin - 25, Me.txtCaption.Margin.Top, Me.txtCaption.Margin.Right, Me.txtCaption.Margin.Bottom)
            Me.imgItem.Visibility = System.Windows.Visibility.Collapsed
        End If
        Me.txtCaption.FontFamily = New System.Windows.Media.FontFamily(strFontFamily)
#If SILVERLIGHT Then
        ' Only Silverlight builds use the font stream, and only when one is given. The family name
        ' set above then picks the face inside that stream.
        If oFontStream IsNot Nothing Then
            Me.txtCaption.FontSource = New System.Windows.Documents.FontSource(oFontStream)
        End If
#End If
    End Sub

    Public Function SetSelectedColor() As Boolean

        Me.blnSelected = True
        ' The flag is set before recoloring, so a later MouseLeave will not put the normal color
        ' back.
        Me.txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeSelectedColor, False))
    End Function

    Public Function SetNormalColor() As Boolean

        ' Clearing the flag lets the hover handlers recolor the caption again.
        Me.blnSelected = False
        Me.txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeColorNormal, False))
    End Function

    Private Sub LayoutRoot_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles LayoutRoot.MouseEnter

        If Not Me.blnSelected Then
            Me.txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeColorHover, False))
        End If
    End Sub

    Private Sub LayoutRoot_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles LayoutRoot.MouseLeave

        If Not Me.blnSelected Then
            Me.txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeColorNormal, False))
        End If
    End Sub

End Class
