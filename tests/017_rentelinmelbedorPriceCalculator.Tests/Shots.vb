Imports System.Windows.Forms
Imports Xunit
Partial Public Class PriceCalculatorTests
    Private Shared Sub SP(ByVal f As Form, ByVal n As Integer, ByVal b As String)
        Application.DoEvents() : System.Threading.Thread.Sleep(300) : Application.DoEvents()
        Process.Start("/bin/sh", "-c ""xwd -root -silent | xwdtopnm 2>/dev/null | pnmtopng > /tmp/j_shot" & n & ".png""").WaitForExit()
        If n = 7 Then Dim g = StepOf(Of rentelin.melbedor.PriceCalculator.ctlPreview)(f).fgd : Console.WriteLine("DBG " & g.AutoScrollMinSize.ToString() & " " & g.HorizontalScroll.Visible & " " & g.AutoScroll & " " & g.ClientSize.ToString() & " " & g.DisplayRectangle.ToString())
        Press(f, b)
    End Sub
    <Fact>
    Public Sub ZZShots()
        Dim a As New List(Of Action(Of Form))
        For i As Integer = 1 To 7
            Dim n As Integer = i
            a.Add(Sub(f) SP(f, n, "cmdNext"))
        Next
        a.Add(Sub(f) SP(f, 8, "cmdCancel"))
        Run(New String() {"/iduser", "1"}, a.ToArray())
    End Sub
End Class
