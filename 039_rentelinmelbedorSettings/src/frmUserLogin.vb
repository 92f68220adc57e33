''' <summary>
''' Signs a user in by login name: OK sets Session.PrgSet.oejLoggedUser, Cancel leaves it empty.
''' </summary>
Public Class frmUserLogin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The login name is passed exactly as typed to omGetUserByLogin in cmdOK_Click; it is not
    ''' trimmed or changed in any way.
    ''' </summary>
    Friend WithEvents txtLoginname As New System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As New System.Windows.Forms.Button
    Friend WithEvents cmdCancel As New System.Windows.Forms.Button

    Public Sub New()
        Dim lbl As New System.Windows.Forms.Label
        Me.Text = "Anmeldung"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ClientSize = New System.Drawing.Size(280, 96)
        lbl.Text = "Benutzer"
        lbl.SetBounds(12, 16, 80, 20)
        txtLoginname.SetBounds(96, 12, 172, 20)
        cmdOK.Text = "OK"
        cmdOK.SetBounds(108, 56, 76, 26)
        cmdCancel.Text = "Abbrechen"
        ' Because this button has its own DialogResult, Cancel closes the dialog without a
        ' handler, and Session.PrgSet.oejLoggedUser keeps whatever it held before.
        cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        cmdCancel.SetBounds(192, 56, 76, 26)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {lbl, txtLoginname, cmdOK, cmdCancel})
        ' With these settings, Enter runs the cmdOK_Click lookup and Escape acts like cmdCancel.
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdCancel
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim oId As Object = rentelin.Framework.Data.DataService.ExecuteScalar("omGetUserByLogin", txtLoginname.Text)
        ' If no row or a NULL id comes back, the login is unknown; the dialog stays open because
        ' DialogResult is not set.
        If oId Is Nothing OrElse oId Is DBNull.Value Then
            System.Windows.Forms.MessageBox.Show("Unbekannter Benutzer", Me.Text)
            Exit Sub
        End If
        Session.PrgSet.oejLoggedUser = New rentelin.melbedor.ObjectModel.User(CInt(oId))
        ' The user is stored first, so a caller that sees OK can rely on oejLoggedUser being set.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
