Imports Xunit
Public Class Scratch
    <Fact>
    Public Sub Dbg()
        Dim t As New OfficeBarTests()
        Dim frm As New frmAddressManSel2
        frm.intUserRight = enmUserRight.enmAll
        frm.blnMultiSelect = True
        AddHandler System.Windows.Forms.Application.ThreadException, Sub(s, e) Console.WriteLine("TE " & e.Exception.ToString)
        AddHandler System.Windows.Forms.Application.Idle, Sub() frm.Close()
        Try
            frm.ShowDialog()
        Catch ex As Exception
            Console.WriteLine("EXC " & ex.ToString)
            Throw
        End Try
    End Sub
End Class
