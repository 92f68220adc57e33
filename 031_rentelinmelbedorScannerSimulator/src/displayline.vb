''' <summary>
''' Shows one 16-character display line on sixteen labels and applies terminal-style escape commands
''' to it. RunCommand picks the action from the first three characters, SetPos and GetStartPos move
''' a shared 1-based cursor, and PrintText writes characters from that cursor in normal or swapped
''' colours. The labels and both colours are captured in the Load handler, so commands issued before
''' Load leave the labels untouched.
''' </summary>
Public Class displayline
    'diese Klassen beinhaltet die Anzeige der jeweiligen Zeile.-
    Private lngPos As Long
    Private oCol As New Collection
    Private oColYellow As New Color
    Private oColBlack As New Color

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Private Sub lbl0D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl0D.Click"
    Private Sub lbl0D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl0D.Click

    End Sub
#End Region

#Region "Public Sub ClearLine()"
    Public Sub ClearLine()
        ' The cursor is saved and restored so that clearing does not move where the next text
        ' appears.
        Dim myPos As Long = lngPos
        lngPos = 1

        PrintText("                ", False)
        lngPos = myPos
    End Sub
#End Region

    Public Sub RunCommand(ByVal strCommand As String)
        ' Commands shorter than three characters throw here.
        Select Case strCommand.Substring(0, 3)
            Case Is = "[2K"
                PrintText(strCommand.Substring(3), False)
            Case Is = "[0m"
                PrintText(strCommand.Substring(3), False)
            Case Is = "[7m"
                PrintText(strCommand.Substring(3), True)
            ' The row digit only selects this case; the column follows the semicolon.
            Case Is = "[1;", "[2;", "[3;", "[4;"
                SetPos(strCommand)
                If strCommand.Length >= 5 Then
                    ' For "[1;12HText" the column is 12, so Mid from character 7 skips "[1;12H"
                    ' and prints "Text"; for "[1;5HText", Substring(5) skips "[1;5H".
                    If lngPos > 9 Then
                        PrintText(Mid(strCommand, 7), False)
                    Else
                        PrintText(strCommand.Substring(5), False)
                    End If
                End If
        End Select
    End Sub

#Region "Public Sub PrintText(ByVal strText As String, ByVal blnInvert As Boolean)"
    Public Sub PrintText(ByVal strText As String, ByVal blnInvert As Boolean)

        Dim myColor As New Color
        Dim myColorFont As New Color

        If blnInvert Then
            myColor = oColBlack
            myColorFont = oColYellow
        Else
            myColor = oColYellow
            myColorFont = oColBlack
        End If

        Dim chSingle As Char
        For Each chSingle In strText.ToCharArray
            Try
                CType(oCol.Item(lngPos), System.Windows.Forms.Label).Text = chSingle
                ' Colours are compared as strings so that labels which already match are not
                ' reassigned.
                If CType(oCol.Item(lngPos), System.Windows.Forms.Label).BackColor.ToString <> myColor.ToString Then
                    CType(oCol.Item(lngPos), System.Windows.Forms.Label).BackColor = myColor
                End If
                If CType(oCol.Item(lngPos), System.Windows.Forms.Label).ForeColor.ToString <> myColorFont.ToString Then
                    CType(oCol.Item(lngPos), System.Windows.Forms.Label).ForeColor = myColorFont
                End If
                ' After writing at position 16 the loop exits, so further characters are dropped.
                If lngPos > 15 Then
                    Exit For
                Else
                    lngPos += 1
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub
#End Region

    Public Sub SetPos(ByVal strCmd As String)
        lngPos = GetStartPos(strCmd)
    End Sub

    Public Function GetStartPos(ByVal strCmd As String) As Long
        ' "[1;7" returns 7. "[1;12H" returns 12 because index 4 is a digit, and "[1;5H" returns 5.
        If strCmd.Length = 4 Then
            Return CLng(strCmd.Substring(3, 1))
        Else
            Dim lngStartPos As Long
            If IsNumeric(strCmd.Substring(4, 1)) Then
                lngStartPos = CLng(strCmd.Substring(3, 2))
            Else
                lngStartPos = CLng(strCmd.Substring(3, 1))
            End If
            Return lngStartPos
        End If
    End Function

#Region "Private Sub displayline_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load"
    Private Sub displayline_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The first label's designer colours become the normal pair, and inverted text swaps them.
        oColYellow = lbl00.BackColor
        oColBlack = lbl00.ForeColor
        ' The order of adding fixes the positions: lbl00 is 1 and lbl0F is 16.
        oCol.Add(lbl00)
        oCol.Add(lbl01)
        oCol.Add(lbl02)
        oCol.Add(lbl03)
        oCol.Add(lbl04)
        oCol.Add(lbl05)
        oCol.Add(lbl06)
        oCol.Add(lbl07)
        oCol.Add(lbl08)
        oCol.Add(lbl09)
        oCol.Add(lbl0A)
        oCol.Add(lbl0B)
        oCol.Add(lbl0C)
        oCol.Add(lbl0D)
        oCol.Add(lbl0E)
        oCol.Add(lbl0F)
    End Sub
#End Region

    Private Sub lbl07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl07.Click

    End Sub
End Class
