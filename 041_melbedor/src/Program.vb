''' <summary>
''' melbedor.exe: the start of the main application for its plug-ins and libraries. Each command creates
''' the real classes the way the main application does and sets them going.
''' </summary>
Module Program

    ' Code page 850 as Windows has it (stubs/CodePage850), for the plug-ins that write in it (Datev).
    Private ReadOnly codePage850Provider As New CodePage850.CodePage850Provider()

    Function Main(ByVal args() As String) As Integer
        Text.Encoding.RegisterProvider(codePage850Provider)
        Dim command As String = If(args.Length > 0, args(0).ToLowerInvariant(), "")
        Dim rest() As String = args.Skip(1).ToArray()
        Select Case command
            Case "sms" : Return SmsCommand.Run(rest)
            Case "messenger" : Return MessengerCommand.Run(rest)
            Case "script" : Return ScriptCommand.Run(rest)
            Case "export" : Return ExportCommand.Run(rest)
            Case "tasks" : Return TasksCommand.Run(rest)
            Case "phone" : Return PhoneCommand.Run(rest)
            Case Else
                Console.WriteLine("usage: melbedor <command> [arguments]")
                Return 1
        End Select
    End Function

End Module
