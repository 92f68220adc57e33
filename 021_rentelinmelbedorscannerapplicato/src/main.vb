' Program entry point. It refuses to start a second instance and stops the "melbedorscannservice"
' Windows service if it is running, ignoring any failure. It then runs the main form, in
' simulation mode when the command line contains "-simulation" in any letter case.
Imports System
Imports System.Net.Sockets

Module main
    Private oSession As Session

    Sub Main()
        ' The returned array includes the current process, so an upper bound above 0 means at
        ' least two are running.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            MsgBox("Die Scannerintegration kann nur in einer Instanz laufen")
            Exit Sub
        End If

        Try
            Dim oServiceMelbedorScanner As New System.ServiceProcess.ServiceController("melbedorscannservice", Environment.MachineName)

            If (oServiceMelbedorScanner.Status = ServiceProcess.ServiceControllerStatus.Running) Then
                oServiceMelbedorScanner.Stop()
            End If
        Catch eException As System.Exception

        End Try

        Dim oApplication As New applicatoin.frmMain

        ' This is a plain substring test on the whole lowercased command line, including the
        ' executable path.
        If InStr(Environment.CommandLine.ToLower, "-simulation") > 0 Then
            oApplication.Simulation = True
        End If

        Application.Run(oApplication)
    End Sub
End Module
