Namespace WebXml
''' <summary>
''' Carries a version string that defaults to the WEBXML_VERSION constant.
''' </summary>
Public Class Manifest
    Const WEBXML_VERSION As String = "4.0.0.3"

    Public Version As String = WEBXML_VERSION


End Class
End Namespace
