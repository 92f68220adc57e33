' Shows a wait dialog with a progress bar, a status label and an optional cancel button. The
' caller sets the header, run text, maximum, start value and cancel-button flag before the form
' loads, because the Load handler copies them into the controls only once. After that,
' RefreshValue moves the bar and changes the text. The cancel button only raises a flag that the
' caller polls through blnCanceled, and the same flag decides whether the form may close.
Imports System.Drawing
Imports System.Windows.Forms

Public Class frmWait
    Inherits System.Windows.Forms.Form

    Private pintmaxValue As Integer
    Private pintActValue As Integer
    Private pstrRunText As String
    Private pstrHeader As String
    Private pblnCancelButton As Boolean
    Private pblnCanceled As Boolean

    ''' <summary>
    ''' Running position for the indeterminate mode of RefreshValue; it starts at 1 so the first
    ''' call with 0 already shows a non-empty bar.
    ''' </summary>
    Private intthisValue As Integer = 1

    Private Sub frmWait_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If pstrHeader <> "" Then
            Me.Text = pstrHeader
        End If
        If pstrRunText <> "" Then
            lblRuntext.Text = pstrRunText
        End If

        Me.WindowState = FormWindowState.Normal

        cmdCancelButton.Enabled = pblnCancelButton

        pgbWait.Maximum = pintmaxValue
        ' A maximum of 0, the default when intmaxValue was never set, gives a bar of 100 steps.
        If pintmaxValue = 0 Then
            pgbWait.Maximum = 100
        End If
        ' The ProgressBar throws if this value lies outside its minimum and maximum, so
        ' intActValue must fit the maximum chosen above.
        pgbWait.Value = pintActValue
        pgbWait.Refresh()
        Me.Refresh()

    End Sub

    Public Property blnCanceled() As Boolean
        Get
            Return pblnCanceled
        End Get
        Set(ByVal Value As Boolean)
            pblnCanceled = Value
        End Set
    End Property


    Public Property LabelTextAlign() As ContentAlignment
        Get
            Return lblRuntext.TextAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            lblRuntext.TextAlign = Value
        End Set
    End Property

    Public Property intmaxValue() As Integer
        Get
            Return pintmaxValue
        End Get
        Set(ByVal Value As Integer)
            pintmaxValue = Value
        End Set
    End Property

    Public Property intActValue() As Integer
        Get
            Return pintActValue
        End Get
        Set(ByVal Value As Integer)
            pintActValue = Value
        End Set
    End Property

    Public Property strRunText() As String
        Get
            Return pstrRunText
        End Get
        Set(ByVal Value As String)
            pstrRunText = Value
        End Set
    End Property

    Public Property strHeader() As String
        Get
            Return pstrHeader
        End Get
        Set(ByVal Value As String)
            pstrHeader = Value
        End Set
    End Property

    Public Property blnCancelButton() As Boolean
        Get
            Return pblnCancelButton
        End Get
        Set(ByVal Value As Boolean)
            pblnCancelButton = Value
        End Set
    End Property

    Public Sub RefreshValue(ByVal intValue As Integer, Optional ByVal strText As String = "")

        If strText <> "" Then
            lblRuntext.Text = strText
        End If

        ' Out-of-range values are ignored rather than clamped: with a maximum of 100, a call with
        ' 150 or -5 leaves the bar where it was.
        If intValue <= pgbWait.Maximum AndAlso intValue > 0 Then
            pgbWait.Value = intValue
        End If

        ' With 0 the counter runs 1, 2, … up to the bar maximum and then wraps back to 1, so the
        ' bar keeps moving without a known total.
        If intValue = 0 Then
            pgbWait.Value = intthisValue
            intthisValue += 1
            If intthisValue > pgbWait.Maximum Then
                intthisValue = 1
            End If
        End If
        Me.Refresh()
        pgbWait.Refresh()

    End Sub

    Private Sub cmdCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelButton.Click
        ' Does not close the form; the caller must read blnCanceled and react.
        pblnCanceled = True
    End Sub

    ''' <summary>
    ''' Enter, GotFocus and Activated all restore a minimized dialog to normal size.
    ''' </summary>
    Private Sub frmWait_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Enter
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub frmWait_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.GotFocus
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub frmWait_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Any close, by the user or by code, is refused until the flag is set, so code that wants
        ' to close the dialog sets blnCanceled to True first.
        e.Cancel = Not pblnCanceled
    End Sub

    Private Sub frmWait_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        Me.WindowState = FormWindowState.Normal
    End Sub
End Class
