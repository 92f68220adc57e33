Namespace WebXml
''' <summary>
''' Pairs an address id with a View flag checked before attachment downloads.
''' </summary>
Public Class ACL
    Public IdAddress As Integer
    Public View As Boolean

End Class
End Namespace
