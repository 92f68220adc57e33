' Turns one invoice row from a data reader into a record and writes it as a German-tagged XML
' fragment for export. The constructor copies and normalises the row: it picks the sign of the
' price, the invoice number and the account. The read-only properties derive display values from
' those fields: the sign, a gross amount in hundredths, the due date and the discount amount.
' Append writes these in a fixed element order, and ToString calls it to produce a single record.
Option Explicit On
Option Strict On


Imports System.Text
Imports rentelin.melbedor.InvoiceExport

Public Class XMLRecord

	'Vorzeichen 	Wert des Vorzeichens "+" oder "-"
	'Brutto_Summe 	Brutto-Wert inklusive MwS

#Region "Variables"

	Public VatFactor As Decimal
	Public Type As RecordType
	Public Price As Decimal
	Public InvoiceType As InvoiceType
	Public AddressAccount As String
	Public Number As String
	Public InvoiceDate As Date
	Public FirstDays As Integer
	Public NextDays As Integer
	''' <summary>
	''' Stays 0 when no account column applies to the record kind.
	''' </summary>
	Public Account As Integer
	Public FirstPercent As Decimal
	Public NextPercent As Decimal
	Public Caption As String
	Public VatID As String

#End Region

#Region "Constructor"
	''' <summary>
	''' Reads columns by name, so the reader must already be positioned on a row that holds every
	''' column used here; the optional Caption, VatId, CustomNumber and CashAccount columns may hold
	''' DBNull.
	''' </summary>
	Public Sub New(ByVal datareader As IDataReader, ByVal recordKind As RecordType, ByVal vatRate As Decimal, ByVal useCustomNumber As Boolean)
		Me.VatFactor = CType(datareader("VatFactor"), Decimal)
		Me.InvoiceType = CType(datareader("IdInvoiceType"), InvoiceType)
		Me.Type = recordKind

		' Credit-note types keep the stored price and every other type is negated, so Prefix
		' reports the opposite sign of the stored value for ordinary invoices.
		If Me.InvoiceType = InvoiceType.Gutschrift OrElse Me.InvoiceType = InvoiceType.KreditorenGutschrift Then
			Me.Price = CType(datareader("Price"), Decimal)
		Else
			Me.Price = CType((datareader("Price")), Decimal) * (-1)
		End If
		Me.AddressAccount = CType(datareader("AddressAccount"), String)

		' A custom number is used only for non-creditor records when it is requested and not null;
		' otherwise the plain Number column is used.
		If useCustomNumber AndAlso recordKind <> RecordType.AddressKreditor Then
			If datareader("CustomNumber") Is DBNull.Value Then
				Me.Number = CType(datareader("Number"), String)
			Else
				Me.Number = CType(datareader("CustomNumber"), String)
			End If
		Else
			Me.Number = CType(datareader("Number"), String)
		End If
		Me.InvoiceDate = CType(datareader("InvoiceDate"), Date)
		Me.FirstDays = CType(datareader("FirstDays"), Integer)
		Me.NextDays = CType(datareader("NextDays"), Integer)
		' Address records take the VAT account; an Item with a CashAccount takes that; any other
		' case leaves Account at its default of 0.
		If recordKind = RecordType.AddressDebitor OrElse recordKind = RecordType.AddressKreditor Then
			Me.Account = CType(datareader("VatAccount"), Integer)
		ElseIf Me.Type = RecordType.Item AndAlso Not datareader("CashAccount") Is DBNull.Value Then
			Me.Account = CType(datareader("CashAccount"), Integer)
		End If
		Me.FirstPercent = CType(datareader("FirstPercent"), Decimal)
		Me.NextPercent = CType(datareader("NextPercent"), Decimal)
		If datareader("Caption") Is DBNull.Value Then
			Me.Caption = ""
		Else
			Me.Caption = CType(datareader("Caption"), String)
		End If
		If IsDBNull(datareader("VatId")) Then
			Me.VatID = ""
		Else
			Me.VatID = CType(datareader("VatId"), String)
		End If
	End Sub
#End Region

#Region "Properties"

	''' <summary>
	''' A zero price yields "+".
	''' </summary>
	Public ReadOnly Property Prefix() As String
		Get
			If Me.Price < 0 Then
				Return "-"
			Else
				Return "+"
			End If
		End Get
	End Property

	''' <summary>
	''' Gives the absolute amount in hundredths; address records add VAT first. For example, a price
	''' of -100 with VatFactor 19 gives 100 × 1.19 × 100 = 11900, written as "11900". The sign is
	''' carried separately by Prefix.
	''' </summary>
	Public ReadOnly Property FormattedVatInlcusivePrice() As String
		Get
			If Me.Type = RecordType.AddressDebitor Or Me.Type = RecordType.AddressKreditor Then
				Return CType(RoundArithmetic(Math.Abs(Me.Price) * (1 + (Me.VatFactor / 100)) * 100, 2), String)
			Else
				Return CType(RoundArithmetic(Math.Abs(Me.Price) * 100, 2), String)
			End If
		End Get
	End Property

	''' <summary>
	''' Rounds halves away from zero rather than to even, so 2.345 becomes 2.35.
	''' </summary>
	Public Function RoundArithmetic(ByVal value As Decimal, ByVal DecimalPlaces As Integer) As Double
		Return Math.Round(value, DecimalPlaces, MidpointRounding.AwayFromZero)
	End Function

	''' <summary>
	''' The due date is the invoice date plus the larger of FirstDays and NextDays, written as
	''' ddMMyy, followed by the invoice date as ddMM, giving ten characters.
	''' </summary>
	Public ReadOnly Property FormattedDateValues() As String
		Get
			Dim result As Date
			If FirstDays >= Me.NextDays Then
				result = Me.InvoiceDate.AddDays(FirstDays)
			Else
				result = Me.InvoiceDate.AddDays(Me.NextDays)
			End If

			Return result.ToString("ddMMyy") & Me.InvoiceDate.ToString("ddMM")
		End Get
	End Property

	Public ReadOnly Property FormattedRequiredPayment() As String
		Get
			Dim percent As Decimal
			If Me.FirstPercent >= Me.NextPercent Then
				percent = Me.FirstPercent
			Else
				percent = Me.NextPercent
			End If

			' Parses the hundredths string back to a number and applies the larger percentage:
			' "11900" at 2 percent gives 238.
			Return RoundArithmetic(CType((Math.Abs(CDbl(FormattedVatInlcusivePrice)) * Convert.ToDouble(percent) / 100), Decimal), 2).ToString
		End Get
	End Property

#End Region

#Region "To String"

	Public Overrides Function ToString() As String
		Dim stringBuilder As New StringBuilder()
		Me.Append(stringBuilder)
		Return stringBuilder.ToString
	End Function

	''' <summary>
	''' Appends to the caller's builder so that many records can share one buffer; no newline
	''' follows the closing tag.
	''' </summary>
	Public Sub Append(ByVal stringBuilder As StringBuilder)
		stringBuilder.Append("<Rechungsposition>")
		stringBuilder.Append("<Vorzeichen>")
		stringBuilder.Append(Me.Prefix)
		stringBuilder.Append("</Vorzeichen>")
		stringBuilder.Append(System.Environment.NewLine)
		stringBuilder.Append("<Brutto_Summe>")
		stringBuilder.Append(Me.FormattedVatInlcusivePrice)
		stringBuilder.Append("</Brutto_Summe>")
		stringBuilder.Append(System.Environment.NewLine)
		stringBuilder.Append("<Rechnungstyp>")
		stringBuilder.Append(CType(Me.InvoiceType, String))
		stringBuilder.Append("</Rechnungstyp>")
		stringBuilder.Append(System.Environment.NewLine)
		stringBuilder.Append("<Abgangskonto>")
		' Only the string fields are escaped; the numbers and dates are written as they are
		' formatted.
		stringBuilder.Append(System.Security.SecurityElement.Escape(Me.AddressAccount))
		stringBuilder.Append("</Abgangskonto>")
		stringBuilder.Append(System.Environment.NewLine)
		stringBuilder.Append("<Rechnungsnummer>")
		stringBuilder.Append(System.Security.SecurityElement.Escape(Me.Number))
		stringBuilder.Append("</Rechnungsnummer>")
		stringBuilder.Append(System.Environment.NewLine)
		stringBuilder.Append("<Faelligkeitsdatum>")
		' Uses the same larger-of-two-periods rule as FormattedDateValues, but writes the date in
		' the default format instead of ddMMyy.
		If FirstDays >= Me.NextDays Then
			stringBuilder.Append(Me.InvoiceDate.AddDays(FirstDays))
		Else
			stringBuilder.Append(Me.InvoiceDate.AddDays(Me.NextDays))
		End If
		stringBuilder.Append("</Faelligkeitsdatum>")
		stringBuilder.Append(System.Environment.NewLine)
		stringBuilder.Append("<Rechnungsdatum>")
		stringBuilder.Append(Me.InvoiceDate)
		stringBuilder.Append("</Rechnungsdatum>")
		stringBuilder.Append(System.Environment.NewLine)
		stringBuilder.Append("<Eingangkonto>")
		stringBuilder.Append(CType(Me.Account, String))
		stringBuilder.Append("</Eingangkonto>")
		stringBuilder.Append(System.Environment.NewLine)
		stringBuilder.Append("<Skonto>")
		stringBuilder.Append(Me.FormattedRequiredPayment)
		stringBuilder.Append("</Skonto>")
		stringBuilder.Append(System.Environment.NewLine)
		stringBuilder.Append("<Bezeichnung>")
		stringBuilder.Append(System.Security.SecurityElement.Escape(Me.Caption))
		stringBuilder.Append("</Bezeichnung>")
		stringBuilder.Append(System.Environment.NewLine)
		stringBuilder.Append("<UmStId>")
		stringBuilder.Append(System.Security.SecurityElement.Escape(Me.VatID))
		stringBuilder.Append("</UmStId>")
		stringBuilder.Append(System.Environment.NewLine)
		stringBuilder.Append("<MwSt>")
		stringBuilder.Append(CType(Me.VatFactor, String))
		stringBuilder.Append("</MwSt>")
		stringBuilder.Append(System.Environment.NewLine)
		stringBuilder.Append("</Rechungsposition>")
	End Sub

#End Region
End Class
