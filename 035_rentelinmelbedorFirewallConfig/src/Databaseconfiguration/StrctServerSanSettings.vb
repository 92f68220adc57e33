' Declares a Settings subclass with an integer product ID field, an UpdateProductID function and
' an override of UpdateField, whose bodies are empty and so return False.
Namespace Databaseconfiguration

    Public Class StrctServerSanSettings
        Inherits Settings

        Dim intProductID As Integer

        Public Function UpdateProductID() As Boolean

        End Function

        Public Overrides Function UpdateField(ByVal FieldName As String, ByVal NewValue As Object, ByVal Typ As SettingsPart, Optional ByVal Tvp As Object = Nothing) As Boolean

        End Function

    End Class

End Namespace
