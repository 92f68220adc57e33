''' <summary>
''' Raises RefreshNow shortly after the user stops changing one of the given controls (typing in a
''' search box, picking in a list, setting a date), so a form reloads its list once, not per key.
''' </summary>
Public Class RefreshDelay
    Public Event RefreshNow(ByVal sender As Object)

    Private WithEvents tmrDelay As New Timer
    Private oLastSender As Object

    Public Sub New(ByVal oControls() As Control)
        tmrDelay.Interval = 400
        For Each oControl As Control In oControls
            If TypeOf oControl Is ComboBox Then
                AddHandler CType(oControl, ComboBox).SelectedIndexChanged, AddressOf ControlChanged
            ElseIf TypeOf oControl Is DateTimePicker Then
                AddHandler CType(oControl, DateTimePicker).ValueChanged, AddressOf ControlChanged
            Else
                AddHandler oControl.TextChanged, AddressOf ControlChanged
            End If
        Next
    End Sub

    Private Sub ControlChanged(ByVal sender As Object, ByVal e As EventArgs)
        oLastSender = sender
        tmrDelay.Stop()
        tmrDelay.Start()
    End Sub

    Private Sub tmrDelay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrDelay.Tick
        tmrDelay.Stop()
        RaiseEvent RefreshNow(oLastSender)
    End Sub
End Class
