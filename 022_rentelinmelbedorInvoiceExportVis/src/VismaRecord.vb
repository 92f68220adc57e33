' Turns one row of an invoice query into comma-separated export lines. The constructor copies the
' needed columns from an IDataReader into private fields, adjusting the price sign, VAT caption
' and invoice number as it goes. After that the object keeps only these values, not the reader.
' The Append methods then write a header (OH) or item (OL) records into the caller's
' StringBuilder, each line ending with CRLF, using the shared Separator and the GetDotFormated
' helper. AppendOH takes its header texts from the caller, while AppendJb and AppendPj use job and
' project columns that only the Customer record type loads.
Imports System.Text

Public Class VismaRecord

#Region "member variables"

    Private idInvoice As Integer
    ''' <summary>
    ''' Percentage rate, such as 25 for 25 %, divided by 100 in FormattedVatInlcusivePrice.
    ''' </summary>
    Private VatFactorValue As Decimal
    Private RecType As RecordType
    ''' <summary>
    ''' Signed amount after the constructor's cancel adjustment; Prefix, FormattedRequiredPayment
    ''' and AppendOL keep the sign, FormattedVatInlcusivePrice drops it.
    ''' </summary>
    Private Price As Decimal
    Private InvoiceType As InvoiceType
    Private AddressAccount As String
    Private Number As String
    Private InvoiceDate As Date
    Private FirstDays As Integer
    Private NextDays As Integer
    Private Account As Integer
    Private FirstPercent As Decimal
    Private NextPercent As Decimal
    Private Caption As String
    Private InvoiceItemCaption As String
    Private VatID As String
    Private UserName As String
    Private UserNumber As String
    Private UserCustomNumber As String
    ''' <summary>
    ''' Set to 0 in the constructor and written as the allowance field of AppendOL.
    ''' </summary>
    Private AllowanceFactor As Decimal
    ''' <summary>
    ''' Quantity multiplier read from the row for customer records and fixed at 1 for cash records.
    ''' </summary>
    Private Factor As Decimal
    Private VatCaption As String
    Private idStock As Integer

    ''' <summary>
    ''' Job and project texts and periods are loaded only for RecordType.Customer; for other types
    ''' the captions stay Nothing and the dates keep their default value.
    ''' </summary>
    Private JbCaption As String
    Private PjCaption As String
    Private JbStart As Date
    Private JbEnd As Date
    Private PjStart As Date
    Private PjEnd As Date

    ''' <summary>
    ''' Field delimiter shared by every Append method; a comma inside a value is only contained
    ''' where the code wraps that value in quotes.
    ''' </summary>
    Private Separator As String = ","
    ''' <summary>
    ''' Two fixed decimals with no digit grouping, so GetDotFormated only has to replace the decimal
    ''' separator.
    ''' </summary>
    Private strFormat As String = "0.00"

#End Region

    ''' <summary>
    ''' Reads the current row of datareader, so the reader must already be positioned on a row.
    ''' Columns other than Caption, VatId and UserCustomNumber are assigned without a DBNull check,
    ''' so a null in them fails the conversion. vatFactor is kept for FormattedVatInlcusivePrice,
    ''' and useCustomNumber picks which column becomes the exported invoice number.
    ''' </summary>
    Public Sub New (datareader As System.Data.IDataReader, type As RecordType, vatFactor As Decimal, useCustomNumber As Boolean)

        idInvoice = datareader ("idInvoice")
        VatFactorValue = vatFactor

        InvoiceType = datareader ("IdInvoiceType")

        ' preise in tabelle immer negativ! außer storno!!!
        If Me.InvoiceType = InvoiceType.Cancel Then
            ' Flips the sign of cancel rows, so a stored 100.00 becomes -100.00 and Prefix then
            ' yields "-".
            Price = CDec (datareader ("Price")) * - 1
        Else
            Price = CDec (datareader ("Price"))
        End If

        AddressAccount = datareader ("AddressAccount")
        VatCaption = datareader ("VatCaption")

        ' Exact, case-sensitive match: only "Tax" maps to "Utleie", and every other value becomes
        ' "Kultur".
        If VatCaption = "Tax" Then
            VatCaption = "Utleie"
        Else
            VatCaption = "Kultur"
        End If

        If useCustomNumber Then
            Number = datareader ("CustomNumber")
        Else
            Number = datareader ("Number")
        End If
        InvoiceDate = datareader ("InvoiceDate")
        FirstDays = CInt (datareader ("FirstDays"))
        NextDays = CInt (datareader ("NextDays"))

        ' Neither branch runs for other record types, which leaves Account at 0,
        ' InvoiceItemCaption as Nothing and Factor at 0.
        If type = RecordType.Customer Then
            Account = datareader ("VatAccount")
            InvoiceItemCaption = datareader ("InvoiceItemCaption")
            Factor = datareader ("Factor")
            JbCaption = datareader ("JbCaption")
            PjCaption = datareader ("PjCaption")
            ' CDate throws on DBNull, so customer rows need all four period dates.
            JbStart = CDate (datareader ("JbStart"))
            JbEnd = CDate (datareader ("JbEnd"))
            PjStart = CDate (datareader ("PjStart"))
            PjEnd = CDate (datareader ("PjEnd"))
        ElseIf type = RecordType.Cash Then
            Account = datareader ("CashAccount")
            InvoiceItemCaption = ""
            Factor = 1
        End If

        FirstPercent = datareader ("FirstPercent")
        NextPercent = datareader ("NextPercent")
        ' Caption, VatId and UserCustomNumber may be null in the data and become empty strings.
        If datareader ("Caption") Is DBNull.Value Then
            Caption = ""
        Else
            Caption = CStr (datareader ("Caption"))
        End If
        If IsDBNull ( datareader( "VatId" ) ) Then
            VatID = ""
        Else
            VatID = datareader ("VatId")
        End If
        UserName = datareader ("UserName")
        UserNumber = datareader ("UserNumber")
        If IsDBNull ( datareader( "UserCustomNumber" )) Then
            UserCustomNumber = ""
        Else
            UserCustomNumber = datareader ("UserCustomNumber")
        End If
        AllowanceFactor = 0
        idStock = datareader ("IdStock")

    End Sub

#Region "Properties"

    ''' <summary>
    ''' Sign character for the amount; zero counts as positive, so a price of 0 gives "+".
    ''' </summary>
    Public ReadOnly Property Prefix () As String
        Get
            If Price < 0 Then
                Return "-"
            Else
                Return "+"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unsigned gross amount in hundredths, as a whole-number string: Math.Abs(Price) is raised by
    ''' VatFactorValue percent, multiplied by 100 and rounded to even on .5. For example, Price
    ''' -80.00 with vatFactor 25 gives 80 * 1.25 * 100 = 10000, written "10000". The sign comes from
    ''' Prefix.
    ''' </summary>
    Public ReadOnly Property FormattedVatInlcusivePrice () As String
        Get
            Return CStr (Math.Round (Math.Abs (Price) * (1 + VatFactorValue / 100) * 100))
        End Get
    End Property

    ''' <summary>
    ''' Day, month and two-digit year, each two digits with no separator; every date column written
    ''' by the Append methods uses it.
    ''' </summary>
    Public ReadOnly Property FormattedDateValues () As String
        Get
            Return InvoiceDate.ToString ("ddMMyy")
        End Get
    End Property

    ''' <summary>
    ''' Takes the larger of FirstPercent and NextPercent (FirstPercent on a tie), multiplies it by
    ''' the signed Price, rounds the result and pads it to at least three digits. For example, 0.3
    ''' and 0.5 with Price 40 give 20, written "020"; Price -40 gives "-020".
    ''' </summary>
    Public ReadOnly Property FormattedRequiredPayment () As String
        Get
            Dim perc As Decimal
            If FirstPercent >= NextPercent Then
                perc = FirstPercent
            Else
                perc = NextPercent
            End If

            Return Math.Round (perc * Price).ToString ("000")

        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Writes one OH header line of 21 fields. strXMLStrings needs at least seven entries: entries
    ''' 0 to 5 are wrapped in quotes as given, without doubling inner quotes, and entry 6 is written
    ''' bare. A shorter array throws IndexOutOfRangeException partway through, which leaves a
    ''' partial line in stringBuilder.
    ''' </summary>
    Public Sub AppendOH (stringBuilder As StringBuilder, strXMLStrings() As String)
        'Create string for OH
        stringBuilder.Append ("""OH""")
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""")
        ' Number is quoted, but its inner quotes are not doubled, unlike UserName below.
        stringBuilder.Append (Number)
        stringBuilder.Append ("""")
        stringBuilder.Append (Separator)
        ' date factoring & ordering
        ' doesn't exist in quickjob-database entries, therefore duplicates
        stringBuilder.Append (FormattedDateValues)
        stringBuilder.Append (Separator)
        stringBuilder.Append (FormattedDateValues)
        stringBuilder.Append (Separator)
        ' Written without quotes; it is an empty string when the column was null.
        stringBuilder.Append (UserCustomNumber)
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""")
        stringBuilder.Append (UserName.Replace ("""", """"""))
        stringBuilder.Append ("""")
        stringBuilder.Append (Separator)
        stringBuilder.Append (AddressAccount)
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""" & strXMLStrings (0) & """")
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""" & strXMLStrings (1) & """")
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""" & strXMLStrings (2) & """")
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""" & strXMLStrings (3) & """")
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""" & strXMLStrings (4) & """")
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""" & strXMLStrings (5) & """")
        stringBuilder.Append (Separator)
        stringBuilder.Append (strXMLStrings (6))
        stringBuilder.Append (Separator)
        ' idStock is followed by six zero fields that close the header line.
        stringBuilder.Append (idStock)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Chr (13) & Chr (10))
    End Sub

    ''' <summary>
    ''' Writes one OL item line of 17 fields from InvoiceItemCaption, the signed Price and Factor.
    ''' AppendPj and AppendJb repeat the same field layout with zero amounts.
    ''' </summary>
    Public Sub AppendOL (stringBuilder As StringBuilder)
        'Create string for OL
        stringBuilder.Append ("""OL""")
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""")
        stringBuilder.Append (VatCaption)
        stringBuilder.Append ("""")
        stringBuilder.Append (Separator)
        ' field length issue: only 30 characters
        ' should be changed in GUI, but not possible / time exp.
        stringBuilder.Append ("""")
        ' Cuts the text to 30 characters before doubling quotes, so a caption that contains quotes
        ' can still come out longer than 30 characters.
        If InvoiceItemCaption.Length > 30 Then
            stringBuilder.Append (InvoiceItemCaption.Substring (0, 30).Replace ("""", """"""))
        Else
            stringBuilder.Append (InvoiceItemCaption.Replace ("""", """"""))
        End If
        stringBuilder.Append ("""")
        stringBuilder.Append (Separator)
        ' amount of items (?)
        stringBuilder.Append (1)
        stringBuilder.Append (Separator)
        stringBuilder.Append (idStock)
        stringBuilder.Append (Separator)
        ' DUMMY PLACHOLDERS
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        ' Signed net amount with a dot decimal, for example -80 becomes "-80.00"; no VAT is added
        ' here, unlike FormattedVatInlcusivePrice.
        stringBuilder.Append (GetDotFormated (Price))
        stringBuilder.Append (Separator)
        stringBuilder.Append (GetDotFormated (AllowanceFactor))
        stringBuilder.Append (Separator)
        ' to sum, rebate, vatBase etc.
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        stringBuilder.Append (GetDotFormated (Factor))
        stringBuilder.Append (Separator)
        stringBuilder.Append (FormattedDateValues)
        stringBuilder.Append (Chr (13) & Chr (10))
    End Sub

    ''' <summary>
    ''' Writes two OL lines for the project: one with the shortened project caption and one with its
    ''' period text. Both lines carry zero amounts and factor 1. It needs a Customer record, since
    ''' PjCaption is Nothing for other types.
    ''' </summary>
    Public Sub AppendPj (stringBuilder As StringBuilder)
        ' PROJECT ROW
        stringBuilder.Append ("""OL""")
        ' record type
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""")
        stringBuilder.Append (VatCaption)
        stringBuilder.Append ("""")
        ' vat caption
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""")
        If PjCaption.Length > 30 Then
            stringBuilder.Append (PjCaption.Substring (0, 30).Replace ("""", """"""))
        Else
            stringBuilder.Append (PjCaption.Replace ("""", """"""))
        End If
        stringBuilder.Append ("""")
        ' invoice text item
        stringBuilder.Append (Separator)
        ' count
        stringBuilder.Append (1)
        stringBuilder.Append (Separator)
        stringBuilder.Append (idStock)
        stringBuilder.Append (Separator)
        ' DUMMY entries
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        ' unit price
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        ' allowence
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        ' rebate
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        ' vatBase
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        ' factor
        stringBuilder.Append (GetDotFormated (1))
        stringBuilder.Append (Separator)
        stringBuilder.Append (FormattedDateValues)
        ' end with CRLF
        stringBuilder.Append (Chr (13) & Chr (10))

        ' DATE VALUES ROW
        stringBuilder.Append ("""OL""")
        ' record type
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""")
        stringBuilder.Append (VatCaption)
        stringBuilder.Append ("""")
        ' vat caption
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""")
        ' StringBuilder has no Date overload, so these values go through Append(Object) and come
        ' out in the current culture's default date-time text, midnight time included. This text
        ' is neither cut to 30 characters nor quote-escaped.
        stringBuilder.Append (PjStart.Date)
        stringBuilder.Append (" - ")
        stringBuilder.Append (PjEnd.Date)
        stringBuilder.Append ("""")
        ' invoice text
        stringBuilder.Append (Separator)
        ' count
        stringBuilder.Append (1)
        stringBuilder.Append (Separator)
        stringBuilder.Append (idStock)
        stringBuilder.Append (Separator)
        ' DUMMY entries
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        ' unit price
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        ' allowence
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        ' rebate
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        ' vatBase
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        ' factor
        stringBuilder.Append (GetDotFormated (1))
        stringBuilder.Append (Separator)
        ' The closing date column holds the invoice date, not the project period.
        stringBuilder.Append (FormattedDateValues)
        stringBuilder.Append (Chr (13) & Chr (10))

    End Sub

    ''' <summary>
    ''' Writes one OL line for the job caption in the same 17-field layout as AppendOL, with zero
    ''' amounts and factor 1. Like AppendPj, it needs a Customer record because JbCaption is Nothing
    ''' otherwise.
    ''' </summary>
    Public Sub AppendJb (stringBuilder As StringBuilder)
        'JOBROW
        stringBuilder.Append ("""OL""")
        ' record type
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""")
        stringBuilder.Append (VatCaption)
        stringBuilder.Append ("""")
        ' vat caption
        stringBuilder.Append (Separator)
        stringBuilder.Append ("""")
        If JbCaption.Length > 30 Then
            stringBuilder.Append (JbCaption.Substring (0, 30).Replace ("""", """"""))
        Else
            stringBuilder.Append (JbCaption.Replace ("""", """"""))
        End If
        stringBuilder.Append ("""")
        ' invoice text item
        stringBuilder.Append (Separator)
        ' count
        stringBuilder.Append (1)
        stringBuilder.Append (Separator)
        stringBuilder.Append (idStock)
        stringBuilder.Append (Separator)
        ' DUMMY entries
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        stringBuilder.Append (0)
        stringBuilder.Append (Separator)
        ' unit price
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        ' allowence
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        ' rebate
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        ' vatBase
        stringBuilder.Append (GetDotFormated (0))
        stringBuilder.Append (Separator)
        ' factor
        stringBuilder.Append (GetDotFormated (1))
        stringBuilder.Append (Separator)
        stringBuilder.Append (FormattedDateValues)
        stringBuilder.Append (Chr (13) & Chr (10))
    End Sub

#End Region

    ''' <summary>
    ''' Formats with two fixed decimals, then replaces the current culture's decimal separator with
    ''' a dot. For example, 1234.5 under a comma culture turns from "1234,50" into "1234.50".
    ''' Decimal arguments such as Price are widened to Double when passed in.
    ''' </summary>
    Private Function GetDotFormated (dbl As Double) As String
        Return dbl.ToString (strFormat).Replace (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
    End Function

End Class
