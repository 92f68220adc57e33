' Builds one entry for a subcategory list. It has a caption and an item count in brackets, and
' both texts share the same colors, font, size and style, though only the caption is indented.
' Colors are stored as hex strings and turned into new brushes each time the state changes.
' SetSelectedColor and SetNormalColor recolor both texts and toggle a flag. That flag stops the
' mouse enter and leave handlers from overriding the selected color. The count shows "(0)" until
' SetItemsCount gives a number.
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation


Partial Public Class ContentHoolder_SubCategory
    Inherits UserControl

    ''' <summary>
    ''' These hex color strings are kept so both text brushes can be rebuilt whenever the entry
    ''' changes between normal, hover and selected.
    ''' </summary>
    Private strForeColorNormal As String = Nothing
    Private strForeColorHover As String = Nothing
    Private strForeSelectedColor As String = Nothing
    ''' <summary>
    ''' This flag is true from SetSelectedColor until SetNormalColor. While it is set, the hover
    ''' handlers leave both texts in the selected color.
    ''' </summary>
    Private blnSelected As Boolean = False

    Public Sub New(ByVal strCaption As String, ByVal strForeGroundHexColor As String, ByVal strForeGroundHoverHexColor As String, ByVal oFontStream As System.IO.Stream, ByVal strFontFamily As String, ByVal dblLeftMargin As Double, ByVal dblFontSize As Double, ByVal intFontStyle As Integer, ByVal strForeSelectedHexColor As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        strForeColorNormal = strForeGroundHexColor
        strForeColorHover = strForeGroundHoverHexColor
        strForeSelectedColor = strForeSelectedHexColor

        Me.txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeColorNormal, False))
        ' The count starts in the same normal color as the caption, so the two texts always change
        ' color together.
        Me.txtCount.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeColorNormal, False))

        Me.txtCaption.Text = strCaption
        Me.txtCount.Text = "(0)"
        Me.txtCaption.FontFamily = New System.Windows.Media.FontFamily(strFontFamily)
        Me.txtCount.FontFamily = New System.Windows.Media.FontFamily(strFontFamily)
#If SILVERLIGHT Then
        ' In Silverlight builds that get a stream, each text gets its own FontSource built from
        ' that stream. The family name set above picks the face inside it.
        If oFontStream IsNot Nothing Then
            Me.txtCaption.FontSource = New System.Windows.Documents.FontSource(oFontStream)
            Me.txtCount.FontSource = New System.Windows.Documents.FontSource(oFontStream)
        End If
#End If

        ' The same style number goes to both texts, so the count matches the caption.
        SetFontFormat(Me.txtCaption, intFontStyle)
        SetFontFormat(Me.txtCount, intFontStyle)

        Me.txtCaption.FontSize = dblFontSize
        Me.txtCount.FontSize = dblFontSize

        ' Only the caption's left margin takes the indent. The count keeps its markup margin, and
        ' the caption keeps its top, right and bottom.
        Me.txtCaption.Margin = New System.Windows.Thickness(dblLeftMargin, Me.txtCaption.Margin.Top, Me.txtCaption.Margin.Right, Me.txtCaption.Margin.Bottom)
    End Sub

    Public Sub SetItemsCount(ByVal intCount As Integer)

        Me.txtCount.Tag = 0
        ' The count is wrapped in parentheses, so 12 shows as "(12)" and 0 as "(0)".
        Me.txtCount.Text = "(" & intCount & ")"
    End Sub

    Public Function SetSelectedColor() As Boolean

        ' The flag is set before recoloring, so a later MouseLeave will not put the normal color
        ' back on either text.
        Me.blnSelected = True
        Me.txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeSelectedColor, False))
        Me.txtCount.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeSelectedColor, False))
    End Function

    Public Function SetNormalColor() As Boolean

        Me.blnSelected = False
        Me.txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeColorNormal, False))
        Me.txtCount.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeColorNormal, False))
    End Function

    Private Sub LayoutRoot_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles LayoutRoot.MouseEnter
        ' The hover color goes on both texts only when the entry is not selected.
        If Not Me.blnSelected Then
            Me.txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeColorHover, False))
            Me.txtCount.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeColorHover, False))
        End If
    End Sub

    Private Sub LayoutRoot_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles LayoutRoot.MouseLeave
        ' Leaving puts the normal color back only when the entry is not selected, so a selected
        ' entry keeps its color.
        If Not Me.blnSelected Then
            Me.txtCaption.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeColorNormal, False))
            Me.txtCount.Foreground = New System.Windows.Media.SolidColorBrush(ConvertHexColorToARGB(strForeColorNormal, False))
        End If
    End Sub
End Class
