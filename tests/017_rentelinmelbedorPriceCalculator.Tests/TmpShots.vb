Imports System.Windows.Forms
Imports Xunit
Partial Public Class PriceCalculatorTests
    Private Shared Sub Shot(ByVal n As Integer)
        Application.DoEvents() : System.Threading.Thread.Sleep(300) : Application.DoEvents()
        Process.Start("/bin/sh", "-c ""xwd -root -silent | xwdtopnm 2>/dev/null | pnmtopng > /tmp/j_shot" & n & ".png""").WaitForExit()
    End Sub
    <Fact>
    Public Sub ZZShots()
        Dim strPreview As String = ""
        Run(New String() {"/iduser", "1"},
            Sub(f) Press(f, "cmdNext"), Sub(f) Press(f, "cmdNext"), Sub(f) Press(f, "cmdNext"), Sub(f) Press(f, "cmdNext"), Sub(f) Press(f, "cmdNext"),
            Sub(f)
                StepOf(Of rentelin.melbedor.PriceCalculator.ctlSelectAddress)(f).RadioGroupBox1.CheckedIndex = 1
                Dim c As rentelin.melbedor.usercontrols.ctlcboStockTypeCategory = StepOf(Of rentelin.melbedor.usercontrols.ctlcboStockTypeCategory)(f)
                CType(c.Controls(1), Button).PerformClick()
                Shot(4)
                Press(f, "cmdCancel")
            End Sub)
        Console.WriteLine("DBG " & strPreview)
    End Sub
End Class
