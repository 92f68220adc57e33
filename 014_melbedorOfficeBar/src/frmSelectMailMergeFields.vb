''' <summary>Picks one of the mail merge data source's fields (oFields: the document's MailMerge.DataSource.FieldNames).</summary>
Public Class frmSelectMailMergeFields
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enumerated late-bound in Load, so it must be assigned before the form is shown, and each
    ''' element must expose a Name member.
    ''' </summary>
    Public oFields As Object
    ''' <summary>
    ''' Stays "" unless Ok or a double-click picks a field, so callers can treat "" as cancelled.
    ''' </summary>
    Public strFieldName As String = ""

    Friend WithEvents lstFields As New ListBox
    Friend WithEvents cmdOk As New Button
    Friend WithEvents cmdCancel As New Button

    Public Sub New()
        MyBase.New()
        Me.Text = "Seriendruckfeld einfügen"
        Me.ClientSize = New Size(260, 300)
        Me.StartPosition = FormStartPosition.CenterScreen
        lstFields.SetBounds(4, 4, 252, 260)
        lstFields.Name = "lstFields"
        cmdOk.Name = "cmdOk"
        cmdOk.Text = "&Ok"
        cmdOk.SetBounds(92, 270, 80, 24)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.Text = "&Abbrechen"
        cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        cmdCancel.SetBounds(176, 270, 80, 24)
        Me.Controls.AddRange(New Control() {lstFields, cmdOk, cmdCancel})
        Me.AcceptButton = cmdOk
        Me.CancelButton = cmdCancel
    End Sub

    Private Sub frmSelectMailMergeFields_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each oField As Object In oFields
            lstFields.Items.Add(oField.Name)
        Next
        ' With no fields, Ok stays disabled. Otherwise the first field is preselected, so Enter
        ' alone returns a name.
        cmdOk.Enabled = lstFields.Items.Count > 0
        If cmdOk.Enabled Then lstFields.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Handles both the Ok click and a double-click in the list, so double-clicking takes the
    ''' selected field and closes the form in one step.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click, lstFields.DoubleClick
        strFieldName = CStr(lstFields.SelectedItem)
        Me.Close()
    End Sub
End Class
