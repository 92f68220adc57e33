' Turns one row from either the invoice query or the payment query into one booking line of 632
' characters plus a newline. The constructor copies and normalises the row's columns, and the
' formatting properties derive cent amounts and a due date from them. Append then places every
' field at a fixed column. Append reads the company number, tax key and counters from
' VarialSettings when it runs, so their values at that moment end up in the line.
Imports System.Text
Imports System.Data.SqlClient

Public Class VarialRecord
    Public VatFactor As Decimal
    Public Type As RecordType
    Public Price As Decimal
    Public InvoiceType As InvoiceType
    Public AddressAccount As String
    Public Number As String
    Public InvoiceDate As Date
    Public FirstDays As Integer
    Public NextDays As Integer
    Public Account As Integer
    Public FirstPercent As Decimal
    Public NextPercent As Decimal
    Public Caption As String
    Public VatID As String

    Public Sub New(ByVal datareader As IDataReader, ByVal textRecordType As RecordType, ByVal defaultVatFactor As Decimal, ByVal useCustomNumber As Boolean)
        Me.Type = textRecordType
        ' The rate comes from the row as a percentage, for example 19, and not from the default
        ' passed in.
        Me.VatFactor = CDec(datareader("VatFactor"))

        Me.InvoiceType = CType(datareader("IdInvoiceType"), InvoiceType)


        ' Credits keep the query's sign and every other type is negated. An invoice summing 100
        ' becomes -100, and a payment of 50, already negated by its query to -50, becomes +50.
        If Me.InvoiceType = InvoiceType.Type_Credit Then
            Me.Price = CDec(datareader("Price"))
        Else
            Me.Price = CDec(datareader("Price")) * -1
        End If

        Me.AddressAccount = CStr(datareader("AddressAccount"))

        ' CustomNumber is used when requested and present; a NULL falls back to Number.
        If useCustomNumber Then
            If datareader("CustomNumber") Is DBNull.Value Then
                Me.Number = CStr(datareader("Number"))
            Else
                Me.Number = CStr(datareader("CustomNumber"))
            End If
        Else
            Me.Number = CStr(datareader("Number"))
        End If

        Me.InvoiceDate = CDate(datareader("InvoiceDate"))
        Me.FirstDays = CInt(datareader("FirstDays"))
        Me.NextDays = CInt(datareader("NextDays"))

        ' Invoice rows book to the VAT account. Payment rows book to the cash account and keep 0
        ' when it is NULL, which Append writes as 00000000.
        If textRecordType = RecordType.Type_Invoice Then
            Me.Account = CInt(datareader("VatAccount"))
        ElseIf Me.Type = RecordType.Type_InvoicePayment Then
            If datareader("CashAccount") Is DBNull.Value = False Then
                Me.Account = CInt(datareader("CashAccount"))
            End If
        End If
        Me.FirstPercent = CDec(datareader("FirstPercent"))
        Me.NextPercent = CDec(datareader("NextPercent"))
        ' NULL text columns become empty strings.
        If datareader("Caption") Is DBNull.Value Then
            Me.Caption = ""
        Else
            Me.Caption = CStr(datareader("Caption"))
        End If
        If IsDBNull(datareader("VatId")) Then
            Me.VatID = ""
        Else
            Me.VatID = CStr(datareader("VatId"))
        End If

    End Sub

    Public ReadOnly Property Prefix() As String
        Get
            ' Zero counts as positive.
            If Me.Price < 0 Then Return "-"
            Return "+"
        End Get
    End Property

    Public ReadOnly Property FormattedVatInlcusivePrice() As String
        'Amount verechnen
        Get
            ' The result is an unsigned amount in whole cents. Invoices add VAT: 100 at VatFactor
            ' 19 gives 100*1.19*100 = 11900. Payments are taken without VAT: 50.5 gives 5050.
            If Me.Type = RecordType.Type_Invoice Then
                Return CStr(RoundArithmetic(Math.Abs(Me.Price) * (1 + Me.VatFactor / 100) * 100, 0))
            Else
                Return CStr(RoundArithmetic(Math.Abs(Me.Price) * 100, 2))
            End If
        End Get
    End Property

    Public Function RoundArithmetic(ByVal value As Double, ByVal DecimalPlaces As Integer) As Double
        Dim Divisor As Double
        Divisor = 10 ^ DecimalPlaces
        ' Adds 0.5 and floors, so halves round up for positive values: 12.345 at 2 places gives
        ' Int(1234.5+0.5)/100 = 12.35. Int floors, so -2.5 at 0 places gives -2.
        RoundArithmetic = Int(value * Divisor + 0.5) / Divisor
    End Function

    Public ReadOnly Property FormattedDateValues() As String
        Get
            Dim datValue As Date
            ' The larger day count wins: FirstDays 14 and NextDays 30 add 30 days to InvoiceDate.
            If Me.FirstDays >= Me.NextDays Then
                datValue = Me.InvoiceDate.AddDays(Me.FirstDays)
            Else
                datValue = Me.InvoiceDate.AddDays(Me.NextDays)
            End If
            Return datValue.ToString("yyMMdd")
        End Get
    End Property

    Public ReadOnly Property FormattedRequiredPayment() As String
        Get
            Dim decPercent As Decimal
            ' The larger percentage is applied to the gross cent amount: 11900 at 2 percent gives
            ' 238.
            If Me.FirstPercent >= Me.NextPercent Then
                decPercent = Me.FirstPercent
            Else
                decPercent = Me.NextPercent
            End If
            Return RoundArithmetic(Math.Abs(CDbl(Me.FormattedVatInlcusivePrice)) * decPercent / 100, 2).ToString

        End Get
    End Property

    ''' <summary>
    ''' Produces the same line as Append, trailing newline included.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim builder As New StringBuilder()
        Me.Append(builder)
        Return builder.ToString()
    End Function

    Public Sub Append(ByVal output As StringBuilder)
        Dim tempStringBuilder As New StringBuilder()

        ' Starts from 632 spaces. Each Insert pushes the remaining spaces right, and because
        ' fields are inserted in ascending column order, every value lands at its own column.
        tempStringBuilder.Append("".PadRight(632, " "c))

        tempStringBuilder.Insert(0, "ej")
        tempStringBuilder.Insert(2, GetStrWithZeros(CStr(oXMLOpt.intFirmennummer), 3))
        ' This is the export date, not the invoice date.
        tempStringBuilder.Insert(11, Now.ToString("yyMMdd"))
        tempStringBuilder.Insert(17, GetStrWithZeros(CStr(intStapelNummer), 6))
        tempStringBuilder.Insert(23, GetStrWithZeros(CStr(intLfdNummer), 5))
        tempStringBuilder.Insert(33, "BUC")
        ' Credits get 1 and other types 2, and Insert writes the integer as one digit.
        If Me.InvoiceType = InvoiceType.Type_Credit Then
            tempStringBuilder.Insert(39, 1)
        Else
            tempStringBuilder.Insert(39, 2)
        End If
        tempStringBuilder.Insert(40, GetStrWithZeros(Me.AddressAccount, 8))
        tempStringBuilder.Insert(48, "0")
        tempStringBuilder.Insert(49, GetStrWithZeros(CStr(Me.Account), 8))
        tempStringBuilder.Insert(68, GetStrWithZeros(Me.Number, 11))
        tempStringBuilder.Insert(82, Me.FormattedDateValues())
        ' The branches differ only in the code AR or AG, the digit at 113 and the signs at 129 and
        ' 144, which are swapped for credits.
        If Me.InvoiceType = InvoiceType.Type_Credit Then
            tempStringBuilder.Insert(94, "AR")
            tempStringBuilder.Insert(113, 1)
            tempStringBuilder.Insert(115, GetStrWithZeros(Me.FormattedVatInlcusivePrice(), 14))
            tempStringBuilder.Insert(129, "+")
            ' The second amount is the VAT share in cents, gross minus net: 11900 - 10000 = 1900
            ' for an invoice. For payments both are equal, so it is 0.
            tempStringBuilder.Insert(130, GetStrWithZeros(CStr(RoundArithmetic(CDbl(Me.FormattedVatInlcusivePrice()) - Math.Abs(Me.Price) * 100, 0)), 14))
            tempStringBuilder.Insert(144, "-")
        Else
            tempStringBuilder.Insert(94, "AG")
            tempStringBuilder.Insert(113, 2)
            tempStringBuilder.Insert(115, GetStrWithZeros(Me.FormattedVatInlcusivePrice(), 14))
            tempStringBuilder.Insert(129, "-")
            tempStringBuilder.Insert(130, GetStrWithZeros(CStr(RoundArithmetic(CDbl(Me.FormattedVatInlcusivePrice()) - Math.Abs(Me.Price) * 100, 0)), 14))
            tempStringBuilder.Insert(144, "+")
        End If

        tempStringBuilder.Insert(160, GetStrWithZeros(CStr(oXMLOpt.intSteuerschlussel), 3))

        tempStringBuilder.Insert(205, Me.VatID)

        ' Cuts off everything past column 632, which is as many characters as were inserted,
        ' restoring the fixed width before the newline.
        tempStringBuilder.Remove(632, tempStringBuilder.Length - 632)
        tempStringBuilder.Append(Environment.NewLine)

        output.Append(tempStringBuilder.ToString())
    End Sub

    ''' <summary>
    ''' Left-pads with zeros up to intlength; a longer string is returned unchanged, not truncated.
    ''' </summary>
    Private Function GetStrWithZeros(ByVal str As String, ByVal intlength As Integer) As String
        Do While str.Length < intlength
            str = "0" + str
        Loop
        Return str
    End Function

End Class
