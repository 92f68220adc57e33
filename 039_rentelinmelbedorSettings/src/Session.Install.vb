''' <summary>
''' The folders of the installed program.
''' </summary>
Public Enum ejPath
    ''' <summary>The folder of the program files (melbedor.exe and its tools).</summary>
    BinaryPath
End Enum

Partial Public Class Session

    ''' <summary>
    ''' The installed program's folder of that kind, without a closing separator: the folder of
    ''' the running program, as it is installed beside melbedor.exe.
    ''' </summary>
    Public Shared Function GetInstallPath(ByVal enmPath As ejPath) As String
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar)
    End Function

End Class
