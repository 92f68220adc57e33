''' <summary>
''' Holds one appliance test as filled by ReadTestAccessDB: header data, then for each measurement
''' type its value as text and, for most types, a pass flag.
''' </summary>
Public Class clsTest
    Public intId As Integer
    Public datDate As Date
    ''' <summary>
    ''' Filled from the Asset ID column of Assets, not from the test itself.
    ''' </summary>
    Public strNumber As String
    Public strMode As String
    Public blnVisualCheckPass As Boolean
    Public strEarthCurrent As String
    Public strEarth As String
    Public blnEarthPass As Boolean
    Public strInsulation As String
    Public blnInsulationPass As Boolean
    Public strLeakage As String
    Public blnLeakagePass As Boolean
    Public strTouchLeakage As String
    Public blnTouchLeakagePass As Boolean
    Public strSubLeakage As String
    Public blnSubLeakagePass As Boolean
    Public strLoad As String
    ''' <summary>
    ''' Starts as an empty string, unlike the other strings, which stay Nothing until set.
    ''' </summary>
    Public strUser As String = ""
    ''' <summary>
    ''' Asset description and test comments joined with no separator between them.
    ''' </summary>
    Public strDescription As String
    Public blnPass As Boolean
    Public strFlash As String
    Public blnFlashPass As Boolean


    ''' <summary>
    ''' Needs a line of at least 14 characters: Substring(5, 9) throws ArgumentOutOfRangeException
    ''' on anything shorter.
    ''' </summary>
    Public Sub AddValueSSSFormat(ByVal strLine As String)
        Select Case strLine.Substring(0, 9)
            Case String.Concat(" Tester =")
            Case String.Concat(" Version")
            Case String.Concat(" Earth Current =")
            Case String.Concat(" Load =")

        End Select

        Select Case strLine.Substring(0, 5)
            Case "Title"

            Case "Earth"

            Case "Insul"

        End Select

        Select Case strLine.Substring(5, 9)
            Case "Mode ="

            Case "Test ="

            Case "Mess ="


        End Select

    End Sub
    ''' <summary>
    ''' Expects an upper-case three-letter English abbreviation; any other text, such as "Jan",
    ''' matches no case and the function returns 0, the Integer default.
    ''' </summary>
    Private Function GetMonthFromName(ByVal strMonth As String) As Integer
        Select Case strMonth
            Case "JAN"
                Return 1
            Case "FEB"
                Return 2
            Case "MAR"
                Return 3
            Case "APR"
                Return 4
            Case "MAY"
                Return 5
            Case "JUN"
                Return 6
            Case "JUL"
                Return 7
            Case "AUG"
                Return 8
            Case "SEP"
                Return 9
            Case "OCT"
                Return 10
            Case "NOV"
                Return 11
            Case "DEC"
                Return 12
        End Select
    End Function

End Class
