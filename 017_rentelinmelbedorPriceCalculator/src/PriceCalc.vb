''' <summary>
''' Recalculates one price column, either for stock types or for the items of one price list. The
''' wizard steps fill the public fields. Fillfgd loads each row's old price and its base price times
''' dblFactor into a preview grid, rounding the new price with GetRounded. Calc then writes the
''' grid's new prices back, one UPDATE per row. Fillfgd must run before Calc, which works on the
''' grid kept in fgdPreview.
''' </summary>
Public Class PriceCalc


    Public idUser As Integer = 0 'Der aktuell angemeldete Benutzer
    ''' <summary>
    ''' 0 means stock type master data and 1 means a price list; the value chooses the table and the
    ''' ID column.
    ''' </summary>
    Public intType As Integer 'Stammdaten Preisliste
    Public idPriceList As Integer 'Bei intType = 1 die ID der zu berechnenden Preisliste

    ''' <summary>
    ''' Inserted verbatim into the SQL, so it must be a column of StockType or, for a price list, of
    ''' PriceListItem.
    ''' </summary>
    Public strCalcFieldNameDB As String 'Datenbankfeldname des zu berechnenden Preises
    Public strCalcFieldNameView As String 'Sichtbarer Feldname des zu berechnenden Preises
    Public strBaseFieldNameDB As String 'Datenbankfeldname des Basispreises
    Public strBaseFieldNameView As String 'Sichtbarer Feldname des Basispreises

    Public dblFactor As Double 'Kalkulierungsfaktor

    ''' <summary>
    ''' Digit counts: 2 and 1 are decimals, 0 and -1 are whole numbers, and -2 is tens, because the
    ''' helpers raise negative counts by one.
    ''' </summary>
    Public intRound1 As Integer = 2 'Rundung unter 1
    Public intRound10 As Integer = 2 'Rundung Preisfeldwert x < 10
    Public intRound100 As Integer = 2 'Rundung Preisfeldwert x < 100
    Public intRound1000 As Integer = 2 'Rundung Preisfeldwert x < 1000
    Public intRound1000up As Integer = 2 'Rundung Preisfeldwert x >= 1000
    ''' <summary>
    ''' 0 rounds half away from zero, 1 rounds up and 2 rounds down.
    ''' </summary>
    Public intRoundType As Integer = 0 'Standard Rundung
    Public blnRound5Base As Boolean = False
    ''' <summary>
    ''' Used only in master-data mode and appended after the joins, so it is either empty or starts
    ''' with WHERE.
    ''' </summary>
    Public strWhereClause As String = "" 'Eingrenzung



    ''' <summary>
    ''' Set by Fillfgd and read by Calc.
    ''' </summary>
    Public fgdPreview As Framework.Windows.Forms.CustomFlexGrid

    ''' <summary>
    ''' Fills a header row plus one row per record: ID, number, custom number, caption, old price
    ''' and rounded new price.
    ''' </summary>
    Public Sub Fillfgd(ByVal fgd As Framework.Windows.Forms.CustomFlexGrid)

        fgd.Prepare()
        fgd.Clear()
        fgd.Cols.Count = 6
        fgd.Rows.Count = 1
        fgd.Rows.Fixed = 1
        fgd.strColFormats = New String() {"", "", "", "C", "C"}


        fgd(0, 0) = "ID"
        fgd(0, 1) = "Nummer"
        fgd(0, 2) = "Benutzernummer"
        fgd(0, 3) = "Bezeichnung"
        fgd(0, 4) = String.Format("Alter {0}", strCalcFieldNameView)
        fgd(0, 5) = String.Format("Neuer {0}", strCalcFieldNameView)

        Dim reader As System.Data.IDataReader

        Dim strSQL As String = ""
        ' Reads the type from mdlMain.oPriceCalc, while Calc uses this instance's intType.
        If mdlMain.oPriceCalc.intType = 0 Then
            strSQL = "SELECT StockType.IdStockType, StockType.Number, StockType.CustomNumber, StockType.Caption, ISNULL(" & Me.strCalcFieldNameDB & ", 0), ISNULL(" & Me.strBaseFieldNameDB & ", 0) * " & Framework.Windows.forms.TypeConverter.GetSQLNumeric(Me.dblFactor.ToString) & " FROM StockType INNER JOIN StockTypeCategory ON StockType.IdStockTypeCategory = StockTypeCategory.IdStockTypeCategory LEFT OUTER JOIN Owner ON Stocktype.IdOwner = Owner.IdOwner " & Me.strWhereClause
        Else
            ' Column 0 is IdPriceListItem here and IdStockType in master data; Calc uses it as the
            ' update key.
            strSQL = "SELECT PriceListItem.IdPriceListItem, StockType.Number, StockType.CustomNumber, StockType.Caption, ISNULL(" & Me.strCalcFieldNameDB & ", 0), ISNULL(" & Me.strBaseFieldNameDB & ", 0) * " & Framework.Windows.forms.TypeConverter.GetSQLNumeric(Me.dblFactor.ToString) & " FROM PriceListItem INNER JOIN StockType ON PriceListItem.IdStockType = StockType.IdStockType WHERE IdPriceList = " & Me.idPriceList
        End If

        reader = Framework.Data.DataService.ExecuteReader(strSQL)
        While reader.Read
            fgd.Rows.Add()
            For intCount As Integer = 0 To 3
                fgd(fgd.Rows.Count - 1, intCount) = reader(intCount).ToString
            Next
            fgd(fgd.Rows.Count - 1, 4) = CDbl(reader(4))
            ' Example: a base of 8 times a factor of 1.25 is 10, so intRound100 applies.
            fgd(fgd.Rows.Count - 1, 5) = Me.GetRounded(CDbl(reader(5)))

        End While
        reader.Close()

        Me.fgdPreview = fgd
        fgd.AutoSizeCols()
        fgd.Refresh()


    End Sub

    ''' <summary>
    ''' Picks the digit count by size band, then rounds in the intRoundType direction, then
    ''' optionally applies the 5-rounding. The bands are checked in order, so 9.99 uses intRound10
    ''' and 10 uses intRound100.
    ''' </summary>
    Public Function GetRounded(ByVal dbl2Round As Double) As Double
        'Std Runden kaufmännisch
        Dim dblRet As Double

        'Determine Digits to Round
        Dim intRoundDigits As Integer
        Select Case dbl2Round
            Case Is < 1
                intRoundDigits = Me.intRound1
            Case Is < 10
                intRoundDigits = Me.intRound10
            Case Is < 100
                intRoundDigits = Me.intRound100
            Case Is < 1000
                intRoundDigits = Me.intRound1000
            Case Is >= 1000
                intRoundDigits = Me.intRound1000up
        End Select

        Select Case Me.intRoundType

            Case Is = 0 'rnd you know
                dblRet = RoundArithemtic(intRoundDigits, dbl2Round)

            Case Is = 1 'Aufrunden
                dblRet = RoundCeiling(intRoundDigits, dbl2Round)

            Case Is = 2 'Abrunden
                dblRet = RoundFloor(intRoundDigits, dbl2Round)

        End Select


        ' intFive is the last kept digit; it decides between setting that digit to 5 and rounding
        ' one digit coarser.
        If Me.blnRound5Base Then
            'Std Runden auf 5
            Dim intFive As Integer = 0
            Select Case intRoundDigits
                Case Is = 2
                    intFive = CType(dblRet.ToString("N").Substring(dblRet.ToString("N").Length - 1), Integer)
                Case Is = 1
                    intFive = CType(dblRet.ToString("N").Substring(dblRet.ToString("N").Length - 2, 1), Integer)
                Case Is = 0
                    intFive = CType(Right(CInt(dblRet).ToString, 1), Integer)
                Case Is < 0
                    ' Divides off the lower digits: with -2, 150 becomes 15, and 5 is taken as the
                    ' tens digit.
                    intFive = CType(Right(CInt(dblRet / 10 ^ Math.Abs(CType(IIf(intRoundDigits < 0, intRoundDigits + 1, intRoundDigits), Integer))).ToString, 1), Integer)
            End Select
            Select Case intRoundType
                Case Is = 0 'rnd you know
                    ' Digits 3 to 7 become 5: 12.34 gives 12.35, 12.38 gives 12.4 and 12.32 gives
                    ' 12.3.
                    If intFive < 3 OrElse intFive > 7 Then
                        dblRet = RoundArithemtic(intRoundDigits - 1, dblRet)
                    Else
                        'Set 5
                        dblRet = SetDigit2Five(dblRet, intRoundDigits)
                    End If
                Case Is = 1 'Aufrunden
                    ' Digits 0 to 5 become 5 and digits 6 to 9 round coarser, so 12.37 gives 12.4.
                    If intFive < 6 Then
                        'Set 5
                        dblRet = SetDigit2Five(dblRet, intRoundDigits)
                    Else
                        dblRet = RoundArithemtic(intRoundDigits - 1, dblRet)
                    End If
                Case Is = 2 'Abrunden
                    ' Digits 0 to 4 round coarser and digits 5 to 9 become 5: 12.34 gives 12.3 and
                    ' 12.38 gives 12.35.
                    If intFive < 5 Then
                        dblRet = RoundArithemtic(intRoundDigits - 1, dblRet)
                    Else
                        'Set 5
                        dblRet = SetDigit2Five(dblRet, intRoundDigits)
                    End If
            End Select

        End If

        Return dblRet
    End Function

    ''' <summary>
    ''' Replaces the kept digit of the two-decimal text with 5, counted from the decimal separator.
    ''' 2 is the second decimal, 1 the first decimal, -1 the units and -2 the tens. 0 is mapped to
    ''' -1 because offset 0 is the separator itself. Example: 120 with -2 becomes 150.
    ''' </summary>
    Private Function SetDigit2Five(ByVal dblRounded As Double, ByVal intRoundDigits As Integer) As Double

        Dim strRet As String = dblRounded.ToString("0.00")

        Dim strOut As String = ""
        Dim intCount As Integer = 1
        For Each stc As Char In strRet.ToCharArray
            If intCount - (strRet.Length - 2) = If(intRoundDigits = 0, -1, intRoundDigits) Then
                strOut &= "5"
            Else
                strOut &= CStr(stc)
            End If
            intCount += 1
        Next

        Return CDbl(strOut)
    End Function

    Private Function RoundArithemtic(ByVal intRoundDigits As Integer, ByVal dbl2Round As Double) As Double
        'Arithmetic Round

        'Parameter Input Handling
        If intRoundDigits < 0 Then
            intRoundDigits += 1
        End If

        If intRoundDigits >= 0 Then
            RoundArithemtic = Math.Round(dbl2Round, intRoundDigits, MidpointRounding.AwayFromZero)
        Else
            ' Floors first, then scales: with -3 (-2 after the shift), 1250.7 gives 12.5, which
            ' rounds to 13, so the result is 1300.
            RoundArithemtic = Math.Round(Math.Floor(dbl2Round) / 10 ^ Math.Abs(intRoundDigits), 0, MidpointRounding.AwayFromZero) * 10 ^ Math.Abs(intRoundDigits)
        End If

    End Function 'Round

    ''' <summary>
    ''' Scales to the kept digit and takes the ceiling: 12.341 with 2 gives 12.35, and 123 with -2
    ''' (-1 after the shift) gives 130.
    ''' </summary>
    Private Function RoundCeiling(ByVal intRoundDigits As Integer, ByVal dbl2Round As Double) As Double
        'Aufrunden
        '--------------
        'Parameter Input Handling
        If intRoundDigits < 0 Then
            intRoundDigits += 1
        End If

        Select Case intRoundDigits
            Case Is = 2
                'Runden auf 2 nachkommastellen
                Return Math.Ceiling(dbl2Round * 100) / 100
            Case Is = 1
                'Runden auf 1 nachkommastelle
                Return Math.Ceiling(dbl2Round * 10) / 10
            Case Is = 0
                'Runden auf ganze zahlen
                Return Math.Ceiling(dbl2Round)
            Case Is < 0
                'Runden auf Zehner und größer
                Return Math.Ceiling(dbl2Round / 10 ^ Math.Abs(intRoundDigits)) * 10 ^ Math.Abs(intRoundDigits)
        End Select

    End Function

    ''' <summary>
    ''' Uses the same scaling as RoundCeiling but takes the floor: 12.349 with 2 gives 12.34, and
    ''' 129 with -2 gives 120.
    ''' </summary>
    Private Function RoundFloor(ByVal intRoundDigits As Integer, ByVal dbl2Round As Double) As Double
        'Abrunden
        '--------------
        'Parameter Input Handling
        If intRoundDigits < 0 Then
            intRoundDigits += 1
        End If

        Select Case intRoundDigits
            Case Is = 2
                'Runden auf 2 nachkommastellen
                Return Math.Floor(dbl2Round * 100) / 100

            Case Is = 1
                'Runden auf 1 nachkommastelle
                Return Math.Floor(dbl2Round * 10) / 10
            Case Is = 0
                'Runden auf ganze zahlen
                Return Math.Floor(dbl2Round)
            Case Is < 0
                'Runden auf Zehner und größer
                Return Math.Floor(dbl2Round / 10 ^ Math.Abs(intRoundDigits)) * 10 ^ Math.Abs(intRoundDigits)
        End Select

    End Function

    ''' <summary>
    ''' Row 0 is the header, so updates run from row 1 and the bar's maximum is the number of data
    ''' rows. With no data rows, nothing is written.
    ''' </summary>
    Public Sub Calc(ByVal ProgressBar1 As ProgressBar)

        Dim intCount As Integer

        ProgressBar1.Value = 0
        ProgressBar1.Maximum = fgdPreview.Rows.Count - 1

        If intType = 0 Then
            'Stammdaten
            For intCount = 1 To fgdPreview.Rows.Count - 1
                Framework.Data.DataService.ExecuteNonQuery("UPDATE StockType SET " & strCalcFieldNameDB & " = " & Framework.Windows.Forms.TypeConverter.GetSQLNumeric(fgdPreview(intCount, 5).ToString) & " WHERE IdSTockType = " & CInt(fgdPreview(intCount, 0)))
                ProgressBar1.Value = intCount
                ProgressBar1.Refresh()
            Next
        Else
            'Preisliste
            For intCount = 1 To fgdPreview.Rows.Count - 1
                Framework.Data.DataService.ExecuteNonQuery("UPDATE PriceListItem SET " & strCalcFieldNameDB & " = " & Framework.Windows.Forms.TypeConverter.GetSQLNumeric(fgdPreview(intCount, 5).ToString) & " WHERE IdPriceListItem = " & CInt(fgdPreview(intCount, 0)))
                ProgressBar1.Value = intCount
                ProgressBar1.Refresh()
            Next
        End If


    End Sub

End Class	'PriceCalc
