''' <summary>
''' Declares an empty public class with no members, fields or methods.
''' </summary>
Public Class SMS

End Class
