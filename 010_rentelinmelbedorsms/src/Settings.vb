' Finds SMS provider implementations by loading each file in a folder whose name starts with
' "rentelin.melbedor.sms." and creating the Provider type named after the file's middle part,
' which GetProviderName extracts. Instances are added to a Collection in the order GetFiles lists
' the files.
Imports System.Reflection
Public Class Settings

    Function GetProviders(ByVal Path As IO.DirectoryInfo) As Collection
        Dim Col As New Collection

        Dim file As IO.FileInfo

        ' Any exception from loading a file or creating its instance is swallowed, so that file is
        ' simply left out.
        For Each file In Path.GetFiles("rentelin.melbedor.sms.*")
            Try
                With Assembly.LoadFrom(file.FullName)
                    Col.Add(.CreateInstance("rentelin.melbedor.sms." + GetProviderName(file.Name) + ".Provider", True))
                End With
            Catch
            End Try
        Next

        Return Col

    End Function

    Function GetProviderName(ByVal strDll As String) As String
        ' "rentelin.melbedor.sms." is 22 characters and the last four drop the extension, so
        ' "rentelin.melbedor.sms.Foo.dll" gives "Foo".
        Dim strProvider As String = strDll.Substring(22)
        Return strProvider.Substring(0, strProvider.Length - 4)
    End Function

End Class
