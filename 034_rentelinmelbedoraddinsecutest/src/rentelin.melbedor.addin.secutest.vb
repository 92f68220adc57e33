' Loads appliance test records into the shared list oTests, either from an Access database over
' ODBC or, line by line, from a serial port. Main runs only the database path, with a fixed file.
' Each reader replaces oTests with a new list before filling it, so only the tests from the last
' read remain.
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System
Imports System.IO.Ports
Imports System.Runtime.InteropServices.Marshal

Module Module1
    ''' <summary>
    ''' Serial port number; ReadTestSerial opens "COM" plus this value, so 4 gives COM4.
    ''' </summary>
    Public intComPort As Integer = 4
    Public oTests As New ArrayList
    Public Sub Main()
        Call ReadTestAccessDB("C:\Program Files\Seaward\PATSLite\Demo database.mdb")
    End Sub
    ''' <summary>
    ''' Opens the port at 9600 baud with 8 data bits, no parity, one stop bit and XON/XOFF flow
    ''' control, then reads blocks of lines separated by blank lines. Each line of a block is echoed
    ''' to the console, and a new clsTest is added when the blank line after the block arrives.
    ''' </summary>
    Public Sub ReadTestSerial()
        oTests = New ArrayList
        Dim oSerialPort As New System.IO.Ports.SerialPort
        Dim strSerial As String = "start"

        oSerialPort.PortName = "COM" & intComPort.ToString
        oSerialPort.BaudRate = 9600
        oSerialPort.Parity = IO.Ports.Parity.None
        oSerialPort.StopBits = IO.Ports.StopBits.One
        oSerialPort.DataBits = 8
        oSerialPort.DtrEnable = False
        oSerialPort.RtsEnable = False

        oSerialPort.Handshake = IO.Ports.Handshake.XOnXOff
        oSerialPort.Open()


        Do Until strSerial.Equals("END OF DATA") = True

            Dim Test As New clsTest

            ' ReadLine blocks until a full line arrives. "END OF DATA" is recognised only as the
            ' first line of a block; inside a block it is echoed like any other line. A blank line
            ' here skips the inner loop and adds nothing.
            strSerial = oSerialPort.ReadLine
            If strSerial.Equals("END OF DATA") = True Then
                Exit Do
            End If
            Do While strSerial.Length > 0

                System.Console.WriteLine(strSerial)
                strSerial = oSerialPort.ReadLine()
                If strSerial.Length = 0 Then
                    oTests.Add(Test)
                End If
            Loop
        Loop


        oSerialPort.Close()

        ' Waits for Enter on the console before returning.
        System.Console.ReadLine()


    End Sub
    ''' <summary>
    ''' Reads every test through the ODBC Access driver. Each row of the join is one measurement,
    ''' and rows sharing a Test ID are folded into one clsTest. The rows are ordered by Test ID, so
    ''' all rows of one test come one after another.
    ''' </summary>
    Public Sub ReadTestAccessDB(ByVal strAccessDB As String)
        Dim strSQL As String
        Dim blnFinished As Boolean
        Dim intDBID As Integer
        ' The DBQ part of the connection string is the file path given by the caller.
        Dim oadoConnection As New OdbcConnection("Driver={Microsoft Access Driver (*.mdb)};DBQ=" & strAccessDB)
        Dim oCommand As New OdbcCommand("", oadoConnection)
        Dim oDataReader As OdbcDataReader = Nothing
        oTests = New ArrayList
        ' Opened before the Try, so a failed Open never reaches the Finally.
        oadoConnection.Open()
        Try
            oCommand.CommandType = CommandType.Text
            strSQL = "SELECT [Asset Tests].[Test ID], [Asset Tests].[Test Date], Assets.[Asset ID], [Asset Tests].User, Assets.Description, [Asset Tests].Comments, [Asset Test Records].[Test Type], [Asset Test Records].Value, [Asset Test Records].Unit, [Asset Test Records].[Passed Test], [Asset Tests].[Passed Test] FROM Assets INNER JOIN ([Asset Tests] INNER JOIN [Asset Test Records] ON [Asset Tests].[Test ID] = [Asset Test Records].[Test ID]) ON Assets.[Asset Key] = [Asset Tests].[Asset ID] ORDER BY [Asset Tests].[Test ID]"
            oCommand.CommandText = strSQL
            oDataReader = oCommand.ExecuteReader

            ' If the query returns no rows, oTests stays empty.
            If oDataReader.Read Then
                ' Each pass starts with the reader already on the first row of a new test: either
                ' the very first row or the row that ended the inner loop, which is why Read is
                ' not called here. For Test IDs 5, 5, 7 the result is two tests, the first built
                ' from two rows.
                Do
                    Dim o As New clsTest
                    intDBID = oDataReader(0)

                    o.intId = intDBID
                    o.datDate = oDataReader(1)
                    o.strNumber = oDataReader(2).ToString
                    o.strUser = oDataReader(3).ToString
                    o.strDescription = oDataReader(4).ToString & oDataReader(5).ToString
                    ' Column indexes follow the SELECT list: 9 is the record's own pass flag and
                    ' 10 is the whole test's. Only a stored 1 counts as a pass, and a null value
                    ' makes CInt throw.
                    o.blnPass = CInt(oDataReader(10)) = 1
                    Do While intDBID = CInt(oDataReader(0))
                        ' Test types not listed here are ignored, and a later row of the same type
                        ' overwrites an earlier one. Earth Current and Load set no pass flag.
                        Select Case oDataReader(6).ToString
                            Case "Visual"
                                o.blnVisualCheckPass = CInt(oDataReader(9)) = 1
                            Case "Insulation"
                                o.strInsulation = oDataReader(7).ToString
                                o.blnInsulationPass = CInt(oDataReader(9)) = 1
                            Case "Touch Leakage"
                                o.strTouchLeakage = oDataReader(7).ToString
                                o.blnTouchLeakagePass = CInt(oDataReader(9)) = 1
                            Case "Earth Current"
                                o.strEarthCurrent = oDataReader(7).ToString
                            Case "Earth"
                                o.strEarth = oDataReader(7).ToString
                                o.blnEarthPass = CInt(oDataReader(9)) = 1
                            Case "Leakage"
                                o.strLeakage = oDataReader(7).ToString
                                o.blnLeakagePass = CInt(oDataReader(9)) = 1
                            Case "Load"
                                o.strLoad = oDataReader(7).ToString
                            Case "Substitute Leakage"
                                o.strSubLeakage = oDataReader(7).ToString
                                o.blnSubLeakagePass = CInt(oDataReader(9)) = 1
                            Case "Flash"
                                o.strFlash = oDataReader(7).ToString
                                o.blnFlashPass = CInt(oDataReader(9)) = 1
                        End Select
                        ' Stepping past the last row of this test leaves the reader on the next
                        ' test's first row; blnFinished carries the end of data out to the outer
                        ' loop as well.
                        blnFinished = Not oDataReader.Read
                        If blnFinished = True Then
                            Exit Do
                        End If
                    Loop
                    oTests.Add(o)
                    If blnFinished = True Then
                        Exit Do
                    End If
                Loop
            End If
        Finally
            ' oDataReader starts as Nothing, so this check also covers a failed ExecuteReader; the
            ' reader is closed before its connection.
            If oDataReader IsNot Nothing Then
                oDataReader.Close()
            End If
            oadoConnection.Close()
        End Try
    End Sub

End Module
