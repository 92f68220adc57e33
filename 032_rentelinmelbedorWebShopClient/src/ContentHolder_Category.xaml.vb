' Shows one category entry as a caption followed by an item count in brackets. Both texts share
' one font, size, style and colour. The constructor stores normal, hover and selected hex colours
' and starts in the normal colour. SetSelectedColor sets blnSelected, which stops the mouse enter
' and leave handlers from repainting until SetNormalColor clears it again. SetItemsCount keeps the
' raw count in txtCount.Tag and the bracketed text in txtCount.Text.
Imports System.IO
Imports System.Windows.Media
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class ContentHolder_Category

    Dim strForeColorNormal As String = Nothing
    Dim strForeColorHover As String = Nothing
    Dim strForeSelectedColor As String = Nothing
    ''' <summary>
    ''' While True, hover does not repaint, so the selected colour stays on screen.
    ''' </summary>
    Dim blnSelected As Boolean = False

    Public Sub New(ByVal strCaption As String, _
                   ByVal strForeGroundHexColor As String, _
                   ByVal strForeGroundHoverHexColor As String, _
                   ByVal oFontStream As Stream, _
                    ByVal strFontFamily As String, _
                    ByVal dblLeftMargin As Double, _
                    ByVal dblFontSize As Double, _
                    ByVal intFontStyle As Integer, _
                    ByVal strForeSelectedHexColor As String)
        InitializeComponent()
        strForeColorNormal = strForeGroundHexColor
        strForeColorHover = strForeGroundHoverHexColor
        strForeSelectedColor = strForeSelectedHexColor
        txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strForeColorNormal, False))
        txtCount.Foreground = New System.Windows.Media.SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strForeColorNormal, False))
        txtCaption.Text = strCaption
        ' A new entry starts with zero items. The Tag holds the number itself, so other code can
        ' read it without parsing "(0)".
        txtCount.Text = "(0)"
        txtCount.Tag = 0
        txtCaption.FontFamily = New FontFamily(strFontFamily)
        txtCount.FontFamily = New FontFamily(strFontFamily)
#If SILVERLIGHT Then
        ' An embedded font stream is used only when one is given. Otherwise the font family name
        ' alone picks the font.
        If oFontStream IsNot Nothing Then
            txtCaption.FontSource = New System.Windows.Documents.FontSource(oFontStream)
            txtCount.FontSource = New System.Windows.Documents.FontSource(oFontStream)
        End If
#End If

        globalfunctions.SetFontFormat(txtCaption, intFontStyle)
        globalfunctions.SetFontFormat(txtCount, intFontStyle)
        txtCaption.FontSize = dblFontSize
        txtCount.FontSize = dblFontSize

        ' Only the left margin comes from the caller, so nesting depth can be shown by indenting.
        ' Top, right and bottom margins keep their layout values.
        txtCaption.Margin = New Thickness(dblLeftMargin, _
                                          txtCaption.Margin.Top, _
                                          txtCaption.Margin.Right, _
                                          txtCaption.Margin.Bottom)

    End Sub
    ''' <summary>
    ''' Paints both texts in the selected colour and locks out hover changes until SetNormalColor is
    ''' called.
    ''' </summary>
    Public Function SetSelectedColor() As Boolean
        blnSelected = True
        txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strForeSelectedColor, False))
        txtCount.Foreground = New System.Windows.Media.SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strForeSelectedColor, False))

    End Function
    Public Function SetNormalColor() As Boolean
        blnSelected = False
        txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strForeColorNormal, False))
        txtCount.Foreground = New System.Windows.Media.SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strForeColorNormal, False))

    End Function
    Public Sub SetItemsCount(ByVal intCount As Integer)
        txtCount.Tag = intCount
        ' An input of 5 stores 5 in the Tag and shows "(5)".
        txtCount.Text = "(" & intCount & ")"
    End Sub
    
    Private Sub LayoutRoot_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles LayoutRoot.MouseEnter
        If blnSelected = False Then
            txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strForeColorHover, False))
            txtCount.Foreground = New System.Windows.Media.SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strForeColorHover, False))
        End If
    End Sub

    ''' <summary>
    ''' Restores the normal colour only for unselected entries. A selected entry keeps its selected
    ''' colour when the mouse leaves.
    ''' </summary>
    Private Sub LayoutRoot_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles LayoutRoot.MouseLeave
        If blnSelected = False Then
            txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strForeColorNormal, False))
            txtCount.Foreground = New System.Windows.Media.SolidColorBrush(globalfunctions.ConvertHexColorToARGB(strForeColorNormal, False))
        End If
    End Sub
End Class
