' Mirrors selected 64-bit HKLM registry keys into their 32-bit Wow6432Node counterparts. Main
' stops unless Is64bit passes, then calls WriteWOW for fixed install-related paths and for Office
' versions 10.0 through 20.0. WriteWOW skips any source key that is missing, and otherwise creates
' the Wow6432Node key if needed. It copies the InstallLocation value only when a value name is
' passed.
Imports Microsoft.Win32

Module Module1

    Sub Main()

        If Is64bit() = False Then
            Console.WriteLine("No 64 Bit OS")
            Exit Sub
        End If
        'Software\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\71180C6F9A8ED104FBF1F7996D4BD895\InstallProperties 	InstallLocation
        WriteWOW("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\71180C6F9A8ED104FBF1F7996D4BD895\InstallProperties", "InstallLocation")

        'Software\Microsoft\Windows Mobile Device Center\6.1
        WriteWOW("SOFTWARE\Microsoft\Windows Mobile Device Center\6.1")

        'Software\Microsoft\ActiveSync
        WriteWOW("SOFTWARE\Microsoft\ActiveSync")
        'Software\Microsoft\Device Emulator\Device Emulator Manager\Path
        WriteWOW("SOFTWARE\Microsoft\Device Emulator\Device Emulator Manager\Path")


        'Software\Microsoft\Office\12.0\Excel\InstallRoot 	Path
        'Software\Microsoft\Office\12.0\Word\InstallRoot 	Path    
        For i As Integer = 10 To 20
            ' With i = 12 the path becomes "SOFTWARE\Microsoft\Office\12.0\Excel\InstallRoot".
            WriteWOW("SOFTWARE\Microsoft\Office\" & i & ".0\Excel\InstallRoot")
            WriteWOW("SOFTWARE\Microsoft\Office\" & i & ".0\Word\InstallRoot")
            WriteWOW("SOFTWARE\Microsoft\Office\" & i & ".0\Outlook\InstallRoot")
            WriteWOW("SOFTWARE\Microsoft\Office\" & i & ".0\PowerPoint\InstallRoot")

        Next

    End Sub

    Public Sub WriteWOW(ByVal RegKey As String, Optional ByVal ValName As String = "")
        Dim subval As String
        Dim rkLocalMachine As RegistryKey = Registry.LocalMachine
        Dim rkWowKey As RegistryKey
        Dim rkSourceKey As RegistryKey = rkLocalMachine.OpenSubKey(RegKey)

        If rkSourceKey Is Nothing Then
            Console.WriteLine(String.Format("Key {0} not found", RegKey))
            Exit Sub
        End If
        If ValName <> "" Then
            ' The value read is always "InstallLocation"; ValName only decides whether to read it
            ' and labels the output.
            subval = rkSourceKey.GetValue("InstallLocation")
            Console.WriteLine(ValName & ":" & subval)
        End If

        ' Replace is case-sensitive and inserts Wow6432Node after every "SOFTWARE\" occurrence.
        ' For example, "SOFTWARE\Microsoft\ActiveSync" becomes
        ' "SOFTWARE\Wow6432Node\Microsoft\ActiveSync".
        Dim KeyWOW As String = RegKey.Replace("SOFTWARE\", "SOFTWARE\Wow6432Node\")

        rkWowKey = rkLocalMachine.OpenSubKey(KeyWOW, True)

        If rkWowKey Is Nothing Then
            rkWowKey = rkLocalMachine.CreateSubKey(KeyWOW)
        End If

        ' Without ValName only the key's existence is mirrored and no values are copied.
        If ValName <> "" Then
            rkWowKey.SetValue("InstallLocation", subval)
        End If
        Console.WriteLine(String.Format("WOW key {0} written", RegKey))

    End Sub
    Public Function Is64bit() As Boolean
        Console.WriteLine("Is64bit")
        ' An IntPtr size of 8 bytes means the current process runs as 64-bit.
        Return (Runtime.InteropServices.Marshal.SizeOf(GetType(IntPtr)) = 8)
    End Function

End Module
