Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.IO
Imports System.Xml.Serialization
Imports System.Web.HttpContext

Namespace WebXml

''' <summary>
''' Turns an XML string into a Project, Login or Settings object with XmlSerializer, one function
''' per root type. Each call builds a new serializer for its type and reads from a StringReader over
''' the text. The untyped Deserialize result is converted to the declared return type on return.
''' Malformed XML surfaces as the serializer's exception, which only some callers catch.
''' </summary>
Module Deserialization

    Public Function GetDeserializedProjectObject(ByVal XML As String) As WebXml.Projects.Project
        Dim xmlSerializer As XmlSerializer = New XmlSerializer(GetType(WebXml.Projects.Project))
        Dim xmlReader As StringReader = New StringReader(XML)
        Return xmlSerializer.Deserialize(xmlReader)
    End Function

    Public Function GetDeserializedLoginObject(ByVal XML As String) As WebXml.Logins.Login
        Dim xmlSerializer As XmlSerializer = New XmlSerializer(GetType(WebXml.Logins.Login))
        Dim xmlReader As StringReader = New StringReader(XML)
        Return xmlSerializer.Deserialize(xmlReader)
    End Function


    Public Function GetDeserializedSettingsObject(ByVal XML As String) As WebXml.Settings.Settings
        Dim xmlSerializer As XmlSerializer = New XmlSerializer(GetType(WebXml.Settings.Settings))
        Dim xmlReader As StringReader = New StringReader(XML)
        Return xmlSerializer.Deserialize(xmlReader)
    End Function
End Module
End Namespace
