Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Windows.Forms

' Safe Class that expose the AxHost.GetIPictureDispFromPicture method
Friend Class MyAxHost
    Inherits AxHost


    ' constructor
    Private Sub New()
        ' this is never called
        MyBase.New("")
    End Sub

    ' new safe exposed methods
    Shared Shadows Function IPictureDisp(ByVal image As System.Drawing.Image) As Object
        Return Helper.GetIPictureDispFromPicture(image)
    End Function

    Shadows Class Helper
        Public Shared Function GetIPictureDispFromPicture(ByVal image As Image) As Object
            Return AxHost.GetIPictureDispFromPicture(image)
        End Function
    End Class
End Class
