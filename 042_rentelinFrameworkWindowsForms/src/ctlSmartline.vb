''' <summary>A caption over a line that fades from oTopColor to oBottomColor, to head a section.</summary>
Public Class ctlSmartline
    Inherits UserControl

    Private pstrSmartCaption As String = ""
    ''' <summary>
    ''' Grey top line over a white one by default.
    ''' </summary>
    Private poTopColor As Color = Color.FromArgb(172, 168, 153)
    Private poBottomColor As Color = Color.White

    Public Sub New()
        ' ResizeRedraw repaints on every resize so the line always reaches the current width;
        ' double buffering avoids flicker.
        Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Public Property SmartCaption() As String
        Get
            Return pstrSmartCaption
        End Get
        Set(ByVal value As String)
            pstrSmartCaption = value
            Me.Invalidate()
        End Set
    End Property

    Public Property oTopColor() As Color
        Get
            Return poTopColor
        End Get
        Set(ByVal value As Color)
            poTopColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property oBottomColor() As Color
        Get
            Return poBottomColor
        End Get
        Set(ByVal value As Color)
            poBottomColor = value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' The line sits at half the height, rounded down by integer division.
        Dim intY As Integer = Me.Height \ 2
        Dim intTextWidth As Integer = 0
        If pstrSmartCaption.Length > 0 Then
            ' The line starts 4 pixels after the text, e.g. text 60 pixels wide starts the line at
            ' x = 64.
            intTextWidth = TextRenderer.MeasureText(pstrSmartCaption, Me.Font).Width + 4
            TextRenderer.DrawText(e.Graphics, pstrSmartCaption, Me.Font, New Point(0, intY - Me.Font.Height \ 2), Me.ForeColor)
        End If
        ' When the caption takes the whole width, no line is drawn.
        If Me.Width - intTextWidth <= 0 Then Exit Sub
        e.Graphics.DrawLine(New Pen(poTopColor), intTextWidth, intY, Me.Width, intY)
        ' One pixel below the top line, so the two colors appear as a two-tone rule.
        e.Graphics.DrawLine(New Pen(poBottomColor), intTextWidth, intY + 1, Me.Width, intY + 1)
    End Sub
End Class
