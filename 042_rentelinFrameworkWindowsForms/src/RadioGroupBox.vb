''' <summary>
''' A FlowLayoutPanel for RadioButtons that knows which of them is checked, by index in the order
''' they were added, and tells when that index changes.
''' </summary>
Public Class RadioGroupBox
    Inherits FlowLayoutPanel

    Public Event CheckedIndexChanged(ByVal intIndex As Integer, ByVal rb As RadioButton)

    ''' <summary>
    ''' -1 means no button is checked. The field can also hold an index past the current buttons;
    ''' OnControlAdded checks the button once one arrives at that index.
    ''' </summary>
    Private pintCheckedIndex As Integer = -1

    Public Property CheckedIndex() As Integer
        Get
            Return pintCheckedIndex
        End Get
        Set(ByVal value As Integer)
            Dim rbs As List(Of RadioButton) = RadioButtons()
            ' Within range, checking the button fires its CheckedChanged handler, and that handler
            ' stores the index and raises CheckedIndexChanged. Out of range, the value is only
            ' stored and no event is raised.
            If value >= 0 AndAlso value < rbs.Count Then
                rbs(value).Checked = True
            Else
                pintCheckedIndex = value
            End If
        End Set
    End Property

    ''' <summary>The checked RadioButton, or Nothing.</summary>
    Public Function CheckedRadioButton() As RadioButton
        For Each rb As RadioButton In RadioButtons()
            If rb.Checked Then Return rb
        Next
        Return Nothing
    End Function

    Private Function RadioButtons() As List(Of RadioButton)
        Dim rbs As New List(Of RadioButton)
        For Each ctl As Control In Me.Controls
            If TypeOf ctl Is RadioButton Then rbs.Add(CType(ctl, RadioButton))
        Next
        Return rbs
    End Function

    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        MyBase.OnControlAdded(e)
        Dim rb As RadioButton = TryCast(e.Control, RadioButton)
        If rb Is Nothing Then Exit Sub
        AddHandler rb.CheckedChanged, AddressOf RadioButton_CheckedChanged
        ' Count - 1 is the index of the button just added. If CheckedIndex was set to 2 on an
        ' empty panel, the third button added gets index 3 - 1 = 2 and is checked. Its handler
        ' then finds the index unchanged and raises no event.
        If RadioButtons().Count - 1 = pintCheckedIndex Then rb.Checked = True
    End Sub

    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim rb As RadioButton = CType(sender, RadioButton)
        ' Unchecking the previous button fires CheckedChanged too; only the newly checked button
        ' counts.
        If Not rb.Checked Then Exit Sub
        ' Indexes follow the order of Controls, with non-RadioButton controls skipped.
        Dim intIndex As Integer = RadioButtons().IndexOf(rb)
        If intIndex = pintCheckedIndex Then Exit Sub
        pintCheckedIndex = intIndex
        RaiseEvent CheckedIndexChanged(intIndex, rb)
    End Sub
End Class
