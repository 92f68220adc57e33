' Turns one invoice row from a data reader into one tab-separated export line. The constructor
' copies the columns and normalises them: it sets the sign of the price, picks the number and the
' account, and turns a null caption or VAT ID into an empty string. Read-only properties then
' derive the sign, the rounded amount, the date block and the required payment. Append writes them
' in a fixed column order, and ToString reuses Append on a new builder.
Imports System.Text

Public Class TextRecord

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

    Public Sub New(ByVal datareader As IDataReader, ByVal type As RecordType, ByVal vatFactor As Decimal, ByVal useCustomNumber As Boolean)

        Me.VatFactor = CDec(datareader("VatFactor"))
        Me.Type = type
        InvoiceType = CType(datareader("IdInvoiceType"), InvoiceType)

        'Daten aus datareader extrahieren
        If InvoiceType = InvoiceType.Refund Or InvoiceType = InvoiceType.CreditNote Then
            Me.Price = CDec(datareader("Price"))
        Else
            ' Refunds and credit notes keep the stored sign and every other invoice type is
            ' negated, so a stored 100 becomes -100 and Prefix later gives "-".
            Me.Price = CDec(datareader("Price")) * -1
        End If

        Me.AddressAccount = CStr(datareader("AddressAccount"))

        ' Determine whether to use Number or CustomNumber
        If useCustomNumber AndAlso type <> RecordType.Venue Then
            ' CustomNumber is read only when the caller asks for it and the record is not a venue,
            ' and a null CustomNumber falls back to Number.
            If datareader("CustomNumber") Is System.DBNull.Value Then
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

        If type = RecordType.Customer OrElse type = RecordType.Venue Then
            ' Customer and venue records take the VAT account. Supplier records take the cash
            ' account only when it is not null, and otherwise Account stays 0 and is written as
            ' "0".
            Me.Account = CInt(datareader("VatAccount"))
        ElseIf Me.Type = RecordType.Supplier Then
            If Not datareader("CashAccount") Is DBNull.Value Then
                Me.Account = CInt(datareader("CashAccount"))
            End If
        End If

        Me.FirstPercent = CDec(datareader("FirstPercent"))
        Me.NextPercent = CDec(datareader("NextPercent"))


        ' CStr of DBNull would throw, so null captions and VAT IDs become empty columns instead.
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
            ' A zero price counts as positive and gets "+".
            If Me.Price < 0 Then
                Return "-"
            Else
                Return "+"
            End If
        End Get
    End Property

    Public ReadOnly Property FormattedVatInlcusivePrice() As String
        Get
            If Me.Type = RecordType.Customer OrElse Me.Type = RecordType.Venue Then
                ' Customer and venue amounts are grossed up by VatFactor as a percentage, so a
                ' price of -100 at 19 gives 100 × 1.19 = 119. Supplier amounts are only made
                ' positive, and the sign travels separately in Prefix.
                Return CStr(RoundArithmetic(System.Math.Abs(Me.Price) * (1 + Me.VatFactor / 100), 2))
            Else
                Return CStr(RoundArithmetic(System.Math.Abs(Me.Price), 2))
            End If
        End Get
    End Property
    ''' <summary>
    ''' Unlike the default to-even rounding of Math.Round, halves go away from zero, so 2.345
    ''' becomes 2.35 rather than 2.34, and the result comes back as Double.
    ''' </summary>
    Public Function RoundArithmetic(ByVal value As Decimal, ByVal DecimalPlaces As Integer) As Double
        'guaranteed compliance to 'mathematically correct' rounding
        '3.45  ->  3.5
        ' 3.44  ->  3.4

        Return Math.Round(value, DecimalPlaces, MidpointRounding.AwayFromZero)

    End Function

    Public ReadOnly Property FormattedDateValues() As String
        Get
            'Change dates
            Dim DatePayed As Date

            ' The larger day count sets the due date. With FirstDays 10 and NextDays 30, 30 days
            ' are added, and the result is six digits of due date followed by four of invoice day
            ' and month.
            If Me.FirstDays >= Me.NextDays Then
                'es kann nur einen Wert geben - setze diesen
                DatePayed = Me.InvoiceDate.AddDays(Me.FirstDays)
            Else
                DatePayed = Me.InvoiceDate.AddDays(Me.NextDays)
            End If
            Return DatePayed.ToString("ddMMyy") & Me.InvoiceDate.ToString("ddMM")

        End Get
    End Property

    Public ReadOnly Property FormattedRequiredPayment() As String
        Get
            'higher percent = required needs first percent
            Dim Percent As Decimal
            ' The higher percentage applies to the string from FormattedVatInlcusivePrice parsed
            ' back to Decimal, so 119 at 3 percent gives 3.57.
            If Me.FirstPercent >= Me.NextPercent Then
                Percent = Me.FirstPercent
            Else
                Percent = Me.NextPercent
            End If

            Return RoundArithmetic(System.Math.Abs(CDec(Me.FormattedVatInlcusivePrice)) * Percent / 100, 2).ToString
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim StringBuilder As New StringBuilder
        Me.Append(StringBuilder)
        Return StringBuilder.ToString()
    End Function

    Public Sub Append(ByVal stringBuilder As StringBuilder)
        ' Each field is followed by a tab, and the line ends with a newline so that many records
        ' can be appended to one builder. Numbers go through CStr and so use the current culture's
        ' decimal separator.
        stringBuilder.Append(Me.Prefix)
        stringBuilder.Append(vbTab)
        stringBuilder.Append(Me.FormattedVatInlcusivePrice)
        stringBuilder.Append(vbTab)
        stringBuilder.Append(CStr(CInt(Me.InvoiceType)))
        stringBuilder.Append(vbTab)
        stringBuilder.Append(Me.AddressAccount)
        stringBuilder.Append(vbTab)
        stringBuilder.Append(Me.Number)
        stringBuilder.Append(vbTab)
        stringBuilder.Append(Me.FormattedDateValues)
        stringBuilder.Append(vbTab)
        stringBuilder.Append(CStr(Me.Account))
        stringBuilder.Append(vbTab)
        stringBuilder.Append(Me.FormattedRequiredPayment)
        stringBuilder.Append(vbTab)
        stringBuilder.Append(Me.Caption)
        stringBuilder.Append(vbTab)
        stringBuilder.Append(Me.VatID)
        stringBuilder.Append(vbTab)
        stringBuilder.Append(CStr(Me.VatFactor))
        stringBuilder.Append(ControlChars.NewLine)
    End Sub
End Class
