Imports System.Windows
Imports System.Windows.Browser

''' <summary>
''' This is the object page script sees as "ejSLShop". Each member only forwards to the running App.
''' </summary>
Public Class MyScriptableManagedType

    'save the name in this class instance
    Private _name As String

    'attribute makes this method can call from javascript, and the return type must be JSON-acceptable structure, can't be plain class
    <ScriptableMember()>
    Public Function ResizeSlShop(ByVal width As Integer, ByVal height As Integer) As Boolean

        ' Script callers receive True once the resize has been forwarded.
        DirectCast(Application.Current, App).ResizeApp(width, height)
        Return True

    End Function

    'method to set the element color
    <ScriptableMember()>
    Public Sub JSetElementColorByHex(ByVal DFT As Integer, ByVal HtmlHexCode As String)
        DirectCast(Application.Current, App).SetElementColorByHex(DFT, HtmlHexCode)
    End Sub
End Class
