' Backs up and restores the folder holding the per-user melbedor settings, under the roaming
' application data path, as a zip archive with the ".ejconfig" extension. Main starts the window
' whose buttons call the two routines. ExportConfig stores each file in that folder under a
' "user/" entry prefix. ImportConfig writes entries carrying that prefix back into the same
' folder. Both open the archive before the Try and close it in Finally, so a failure part-way
' still releases the file.
Imports System.IO
Imports C1.C1Zip

Module Main
    <STAThread()> _
    Public Sub Main()
        Application.Run(New frmMain)
    End Sub


    Sub ExportConfig()
        Dim dlg As New SaveFileDialog
        Dim z As C1ZipFile
        Dim fi As FileInfo
        Dim di As DirectoryInfo
        Dim exportFile As FileInfo

        dlg.Filter = "melbedor Einstellungen (*.ejconfig)|*.ejconfig"
        dlg.ShowDialog()

        ' A cancelled dialog leaves FileName empty, so nothing is written.
        If dlg.FileName = "" Then
            Exit Sub
        End If

        exportFile = New FileInfo(dlg.FileName)

        ' Removing an existing file first keeps entries from an earlier export out of the new
        ' archive.
        If exportFile.Exists Then
            exportFile.Delete()
        End If

        'Datei erstellen
        z = New C1ZipFile
        z.Open(exportFile.FullName)
        Try
            'DV anmelden
            di = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\rentelin software\melbedor 4.0")

            ' Only files directly in the folder are stored, not subfolders; resetting attributes
            ' to Normal clears read-only or hidden flags on the source files themselves.
            For Each fi In di.GetFiles
                fi.Attributes = FileAttributes.Normal
                z.Entries.Add(fi.FullName, "user/" & fi.Name)
            Next
        Finally
            z.Close()
        End Try

    End Sub

    Sub ImportConfig()
        Dim z As C1ZipFile
        Dim ze As C1ZipEntry
        Dim di As DirectoryInfo
        Dim fl As FileInfo
        Dim dlg As New OpenFileDialog

        dlg.Filter = "melbedor Einstellungen (*.ejconfig)|*.ejconfig"
        dlg.ShowDialog()

        If dlg.FileName = "" Then
            Exit Sub
        End If

        fl = New FileInfo(dlg.FileName)

        If fl.Exists = False Then
            Exit Sub
        End If

        z = New C1ZipFile

        'Datei öffnen
        z.Open(fl.FullName)
        Try
            'DV anmelden
            di = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\rentelin software\melbedor 4.0")
            If di.Exists = False Then
                di.Create()
            End If

            ' The trailing separator keeps a sibling folder like "melbedor 4.0x" from passing the
            ' prefix test below.
            Dim baseDir As String = Path.GetFullPath(di.FullName).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim target As String

            For Each ze In z.Entries
                ' IndexOf matches "user/" anywhere in the name and Replace strips every
                ' occurrence, so "user/a.xml" lands as "a.xml" in the settings folder.
                If ze.FileName.IndexOf("user/") > -1 Then
                    target = Path.GetFullPath(di.FullName & "\" & ze.FileName.Replace("user/", ""))
                    ' An entry such as "user/../x.dat" resolves outside the folder and is skipped.
                    If Not target.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
                        Continue For
                    End If
                    z.Entries.Extract(ze.FileName, target)
                End If
            Next
        Finally
            z.Close()
        End Try

    End Sub
End Module
