Option Explicit On
Option Strict On
Imports Microsoft.VisualBasic

Namespace WebXml
Namespace Settings
''' <summary>
''' Root of App_Data/Settings.xml: a Manifest plus named WebProperty values, read by
''' GetWebPropertyValueByName.
''' </summary>
Public Class Settings
    Public Manifest As Manifest
    Public Properties() As WebProperty

    Public Function GetFileName() As String
        Return "Settings"
    End Function
End Class
End Namespace
End Namespace
