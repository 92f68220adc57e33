' Stand-in for the sound device of the scanner simulator (031's display plays its beeps through
' Sound.PlaySoundFile). It plays nothing: each sound file that exists is recorded in Played, in
' the order played; a missing file plays nothing, as a device would.
Public Class Sound
    Public Shared ReadOnly Played As New List(Of String)

    Public Sub PlaySoundFile(ByVal strPath As String)
        If IO.File.Exists(strPath) Then
            SyncLock Played
                Played.Add(strPath)
            End SyncLock
        End If
    End Sub
End Class
