''' <summary>
''' The client of the scanner session. The form holds one; no member of it is used.
''' </summary>
Public Class Client
End Class
