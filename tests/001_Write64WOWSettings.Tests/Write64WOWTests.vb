Imports Microsoft.Win32
Imports Xunit

Public Class Write64WOWTests

    Private Const InstallerKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\71180C6F9A8ED104FBF1F7996D4BD895\InstallProperties"

    ' MONO_REGISTRY_PATH is set for the whole test run (see .ci/run), so Registry.LocalMachine is a sandbox.
    <Fact>
    Public Sub Main_CopiesInstallLocationIntoWow6432Node()
        Using key = Registry.LocalMachine.CreateSubKey(InstallerKey)
            key.SetValue("InstallLocation", "/opt/melbedor/")
        End Using

        ' Main is expected to read InstallLocation under the installer key and write the same
        ' value under the matching Wow6432Node key.
        Write64WOWSettings.Module1.Main()

        ' The copy's path is formed by putting Wow6432Node after SOFTWARE, so
        ' SOFTWARE\Microsoft\... becomes SOFTWARE\Wow6432Node\Microsoft\....
        Using copy = Registry.LocalMachine.OpenSubKey(InstallerKey.Replace("SOFTWARE\", "SOFTWARE\Wow6432Node\"))
            Assert.NotNull(copy)
            Assert.Equal("/opt/melbedor/", copy.GetValue("InstallLocation"))
        End Using
        Registry.LocalMachine.DeleteSubKeyTree(InstallerKey)
        Registry.LocalMachine.DeleteSubKeyTree(InstallerKey.Replace("SOFTWARE\", "SOFTWARE\Wow6432Node\"))
    End Sub

    <Fact>
    Public Sub WriteWOW_MissingKey_ReportsNotFoundAndCreatesNothing()
        Dim output As New IO.StringWriter()
        Dim previous = Console.Out
        ' Console output is captured so that the not-found message can be checked. The Finally
        ' block restores the previous writer even if WriteWOW throws.
        Console.SetOut(output)
        Try
            Write64WOWSettings.Module1.WriteWOW("SOFTWARE\NoSuchVendor\NoSuchKey", "InstallLocation")
        Finally
            Console.SetOut(previous)
        End Try

        Assert.Contains("Key SOFTWARE\NoSuchVendor\NoSuchKey not found", output.ToString())
        ' A missing source key must not leave an empty Wow6432Node key behind.
        Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\NoSuchVendor\NoSuchKey"))
    End Sub

End Class
