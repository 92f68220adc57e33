Namespace Databaseconfiguration

    ''' <summary>
    ''' The parts of the settings, each kept by its own Settings class.
    ''' </summary>
    Public Enum SettingsPart
        ServerScanSettings
    End Enum

    ''' <summary>
    ''' Base of a settings part: each part writes a changed field itself.
    ''' </summary>
    Public MustInherit Class Settings
        Public MustOverride Function UpdateField(ByVal FieldName As String, ByVal NewValue As Object, ByVal Typ As SettingsPart, Optional ByVal Tvp As Object = Nothing) As Boolean
    End Class

End Namespace
