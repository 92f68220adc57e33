' Text helpers: ScannText cuts a string into pieces at a separator and returns them in a VB
' Collection, passing each piece that ends before a separator through ReplaceChar so character
' code 234 reads as " Ohm".
Imports System.Runtime.InteropServices
Imports System.IO.Ports

Module Main
    Public Sub MegaSleepEvent(Optional ByRef dblTime As Double = 0.6)
    End Sub
    Public Sub ReplaceChar(ByRef strString As String)
        strString = Replace(strString, Chr(234), " Ohm")
    End Sub

    ''' <summary>
    ''' With separator ";", "a;;b" gives "a", "" and "b" keyed "1" to "3", and "a;b;" gives only "a"
    ''' and "b" because an empty tail is dropped. Input without the separator comes back whole under
    ''' key "0", and neither that piece nor a tail goes through ReplaceChar.
    ''' </summary>
    Public Function ScannText(ByVal strInputString As String, ByVal strSeperator As String) As Collection


        Dim colArguments As New Collection
        Dim intCount As Long
        Dim strProcessString As String
        Dim intPosition As Long
        Dim strArgument As String

        strProcessString = strInputString
        intPosition = InStr(1, strProcessString, strSeperator)
        If intPosition = 0 Then
            colArguments.Add(strInputString, intCount)
            Return colArguments
        Else

            While intPosition > 0
                intCount = intCount + 1
                strArgument = Mid(strProcessString, 1, intPosition - 1)
                ReplaceChar(strArgument)

                colArguments.Add(strArgument, intCount)
                strProcessString = Mid(strProcessString, intPosition + 1)
                intPosition = InStr(1, strProcessString, strSeperator)
            End While

            If Len(strProcessString) > 0 Then
                intCount = intCount + 1
                strArgument = strProcessString
                colArguments.Add(strArgument, intCount)
            End If
            Return colArguments
        End If
    End Function

End Module
