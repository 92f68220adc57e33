' Stand-in for Windows' code page 850, in which every control character (U+0000-U+001F, U+007F) is the
' byte of the same value. Mono's table for code page 850 moves three of them (U+001A gives 0x7F, U+001C
' gives 0x1A, U+007F gives 0x1C, and back). CodePage850Encoding is Mono's table with the control
' characters mapped to themselves both ways; CodePage850Provider, once passed to Encoding.RegisterProvider,
' makes Encoding.GetEncoding(850) (or "ibm850") return it.
Public Class CodePage850Encoding
    Inherits Encoding

    Private ReadOnly table As Encoding

    Public Sub New(ByVal table As Encoding)
        MyBase.New(850)
        Me.table = table
    End Sub

    Private Shared Function IsControl(ByVal value As Integer) As Boolean
        Return value < &H20 OrElse value = &H7F
    End Function

    Public Overrides Function GetByteCount(ByVal chars() As Char, ByVal index As Integer, ByVal count As Integer) As Integer
        Return table.GetByteCount(chars, index, count)
    End Function

    ' The table writes one byte for each character (a character it lacks becomes "?"), so the byte of
    ' character i is at byteIndex + i.
    Public Overrides Function GetBytes(ByVal chars() As Char, ByVal charIndex As Integer, ByVal charCount As Integer, ByVal bytes() As Byte, ByVal byteIndex As Integer) As Integer
        Dim count As Integer = table.GetBytes(chars, charIndex, charCount, bytes, byteIndex)
        For i As Integer = 0 To charCount - 1
            If IsControl(AscW(chars(charIndex + i))) Then bytes(byteIndex + i) = CByte(AscW(chars(charIndex + i)))
        Next
        Return count
    End Function

    Public Overrides Function GetCharCount(ByVal bytes() As Byte, ByVal index As Integer, ByVal count As Integer) As Integer
        Return table.GetCharCount(bytes, index, count)
    End Function

    ' Each of the 256 bytes is one character in the table.
    Public Overrides Function GetChars(ByVal bytes() As Byte, ByVal byteIndex As Integer, ByVal byteCount As Integer, ByVal chars() As Char, ByVal charIndex As Integer) As Integer
        Dim count As Integer = table.GetChars(bytes, byteIndex, byteCount, chars, charIndex)
        For i As Integer = 0 To byteCount - 1
            If IsControl(bytes(byteIndex + i)) Then chars(charIndex + i) = ChrW(bytes(byteIndex + i))
        Next
        Return count
    End Function

    Public Overrides Function GetMaxByteCount(ByVal charCount As Integer) As Integer
        Return table.GetMaxByteCount(charCount)
    End Function

    Public Overrides Function GetMaxCharCount(ByVal byteCount As Integer) As Integer
        Return table.GetMaxCharCount(byteCount)
    End Function

End Class

Public Class CodePage850Provider
    Inherits EncodingProvider

    ' Made before this provider is registered, so GetEncoding(850) still gives Mono's table here.
    Private ReadOnly codePage850 As New CodePage850Encoding(Encoding.GetEncoding(850))

    Public Overrides Function GetEncoding(ByVal codepage As Integer) As Encoding
        Return If(codepage = 850, codePage850, Nothing)
    End Function

    ' Mono turns a name into its code page and then asks GetEncoding(Integer).
    Public Overrides Function GetEncoding(ByVal name As String) As Encoding
        Return Nothing
    End Function

End Class
