''' <summary>
''' A popup at the bottom right of the screen: a background bitmap with a title and a text drawn in
''' their rectangles and a close bitmap. Show makes it appear for msShow, stay for msStay and go for
''' msHide milliseconds; a click on the text raises TextClick with the identifier it was shown with.
''' Its window handle exists from construction on, so Invoke works before the first Show.
''' </summary>
Public Class TaskBarNotifier
    Inherits Form

    Public Event TextClick(ByVal sender As Object, ByVal e As TaskBarNotifierEventArgs)

    Public TitleRectangle As Rectangle
    Public TextRectangle As Rectangle

    Private pimgBackground As Bitmap
    Private pimgClose As Bitmap
    Private pptClose As Point
    Private pstrTitle As String = ""
    Private pstrText As String = ""
    Private pstrIdentifier As String
    Private WithEvents ptmrHide As New Timer

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.StartPosition = FormStartPosition.Manual
        Me.CreateHandle()
    End Sub

    ''' <summary>The form takes the bitmap's size; pixels of transparencyColor are not drawn.</summary>
    Public Sub SetBackgroundBitmap(ByVal image As Image, ByVal transparencyColor As Color)
        pimgBackground = New Bitmap(image)
        pimgBackground.MakeTransparent(transparencyColor)
        Me.Size = pimgBackground.Size
    End Sub

    Public Sub SetCloseBitmap(ByVal image As Image, ByVal transparencyColor As Color, ByVal position As Point)
        pimgClose = New Bitmap(image)
        pimgClose.MakeTransparent(transparencyColor)
        pptClose = position
    End Sub

    Public Overloads Sub Show(ByVal strTitle As String, ByVal strText As String, ByVal msShow As Integer, ByVal msStay As Integer, ByVal msHide As Integer, ByVal identifier As String)
        pstrTitle = strTitle
        pstrText = strText
        pstrIdentifier = identifier
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Me.Location = New Point(area.Right - Me.Width, area.Bottom - Me.Height)
        ptmrHide.Stop()
        ptmrHide.Interval = Math.Max(1, msShow + msStay + msHide)
        ptmrHide.Start()
        Me.Show()
        Me.Invalidate()
    End Sub

    Private Sub ptmrHide_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ptmrHide.Tick
        ptmrHide.Stop()
        Me.Hide()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If pimgBackground IsNot Nothing Then e.Graphics.DrawImage(pimgBackground, 0, 0)
        If pimgClose IsNot Nothing Then e.Graphics.DrawImage(pimgClose, pptClose)
        Using fntTitle As New Font(Me.Font, FontStyle.Bold)
            TextRenderer.DrawText(e.Graphics, pstrTitle, fntTitle, TitleRectangle, Color.Black, TextFormatFlags.WordBreak)
        End Using
        TextRenderer.DrawText(e.Graphics, pstrText, Me.Font, TextRectangle, Color.Black, TextFormatFlags.WordBreak)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If pimgClose IsNot Nothing AndAlso New Rectangle(pptClose, pimgClose.Size).Contains(e.Location) Then
            Me.Hide()
        ElseIf TextRectangle.Contains(e.Location) Then
            RaiseEvent TextClick(Me, New TaskBarNotifierEventArgs(pstrIdentifier))
        End If
    End Sub

End Class

Public Class TaskBarNotifierEventArgs
    Inherits EventArgs

    Public ReadOnly Identifier As String

    Public Sub New(ByVal identifier As String)
        Me.Identifier = identifier
    End Sub

End Class
