Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Symmetric encryption of short strings (e.g. the password in ConnectionSettings.xml). The key and
''' vector strings are turned into a 256-bit key and a 128-bit vector (SHA-256 / MD5 of their UTF-8
''' bytes); the cipher text is Base64.
''' </summary>
Public Class RijndaelCrypto
    Private _Key() As Byte
    Private _IV() As Byte

    Public Sub New(ByVal key As String, ByVal iv As String)
        _Key = SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes(key))
        _IV = MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(iv))
    End Sub

    Public Function Encrypt(ByVal value As String) As String
        Using oRijndael As New RijndaelManaged
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(value)
            Return Convert.ToBase64String(oRijndael.CreateEncryptor(_Key, _IV).TransformFinalBlock(bytes, 0, bytes.Length))
        End Using
    End Function

    ''' <summary>An empty string (e.g. no password stored) decrypts to an empty string.</summary>
    Public Function Decrypt(ByVal value As String) As String
        If value = "" Then Return ""
        Using oRijndael As New RijndaelManaged
            Dim bytes() As Byte = Convert.FromBase64String(value)
            Return Encoding.UTF8.GetString(oRijndael.CreateDecryptor(_Key, _IV).TransformFinalBlock(bytes, 0, bytes.Length))
        End Using
    End Function
End Class
