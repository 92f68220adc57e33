Namespace WebpartCompactFramework
''' <summary>
''' Empty class; it declares no members, state or behavior.
''' </summary>
Public Class GlobalClasses

End Class
End Namespace
