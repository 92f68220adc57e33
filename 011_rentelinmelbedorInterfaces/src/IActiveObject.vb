''' <summary>
''' Exposes read-only table, object and work-type ids, a caption and an active control name.
''' </summary>
Public Interface IActiveObject
    ReadOnly Property idObject As Integer
    ReadOnly Property idTable As Integer
    ReadOnly Property idTimeCardWorkType As Integer
    ReadOnly Property Caption As String
    ReadOnly Property strActiveControlName As String
End Interface
