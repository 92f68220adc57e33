''' <summary>
''' Dialog that collects the text of a message. Before showing it, the caller sets MessageLenMax and
''' CharTable. Load copies MessageLenMax into the text box limit and its label, and shows any preset
''' Message as the starting text. Each typed character not found in CharTable is suppressed by
''' marking the key press handled, and the current length label updates on every text change.
''' Message changes only when Send is pressed, which copies the text and closes the form.
''' </summary>
Public Class frmMessage
    Dim pstrMessage As String
    Dim pintMessageLenMax As Integer
    Dim pstrCharTable As String


    Private Sub cmdSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSend.Click
        pstrMessage = txtMessage.Text
        Me.Close()
    End Sub

    Property Message() As String
        Get
            Return pstrMessage
        End Get
        Set(ByVal Value As String)
            pstrMessage = Value
        End Set
    End Property

    Private Sub frmMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtMessage.Text = pstrMessage

        lblLenMax.Text = pintMessageLenMax.ToString
        txtMessage.MaxLength = pintMessageLenMax
    End Sub

    Private Sub txtMessage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMessage.TextChanged
        lblLenCur.Text = CStr(txtMessage.Text.Length)
    End Sub

    Property CharTable() As String
        Get
            Return pstrCharTable
        End Get
        Set(ByVal Value As String)
            pstrCharTable = Value
        End Set
    End Property

    Property MessageLenMax() As Integer
        Get
            Return pintMessageLenMax
        End Get
        Set(ByVal Value As Integer)
            pintMessageLenMax = Value
        End Set
    End Property


    Private Sub txtMessage_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMessage.KeyPress

        e.Handled = pstrCharTable.IndexOf(e.KeyChar) < 0

    End Sub
End Class
