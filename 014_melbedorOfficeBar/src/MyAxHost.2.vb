' Subclasses AxHost only to reach its protected shared GetIPictureDispFromPicture, so any caller
' can turn a .NET Image into an OLE picture through the shared IPictureDisp function.
Imports System.Drawing
Imports System.Windows.Forms

Public Class MyAxHost
    Inherits AxHost

    Sub New()
        MyBase.New("BB677D53-B97E-4f7e-B50C-89C174A96A34")
    End Sub

#Region " Hack to convert Bitmap To StdPic "

    ' Convert an Image object to an IPictureDisp object.
    Public Shared Function IPictureDisp(ByVal Image As Image) _
        As stdole.IPictureDisp
        Return CType(GetIPictureDispFromPicture(Image), stdole.IPictureDisp)
    End Function

#End Region
End Class 'MyAxHost
