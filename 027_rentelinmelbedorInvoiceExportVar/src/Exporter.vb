' Writes selected invoices and invoice payments as fixed-width booking lines into one text file in
' the output directory. Export loads the company number and tax key from the stored XML config
' into VarialSettings, validates every affected invoice, then builds the whole text in a
' StringBuilder; a validation error is thrown before the output file is opened. Invoices are
' queried and appended first, payments second, and each query row becomes a VarialRecord that
' renders one line. The batch and line counters in VarialSettings are module state: AppendRecords
' resets and advances them, and VarialRecord.Append reads them, so rows must be appended in query
' order.
Imports System.IO
Imports rentelin.Framework.Data
Imports System.Text
Imports System.Data.SqlClient
Imports rentelin.melbedor.InvoiceExport
Imports rentelin.melbedor.Settings
Imports System.Xml

Public Class Exporter
	Inherits rentelin.melbedor.InvoiceExport.ExporterBase

	''' <summary>
	''' Set by Export to the file it writes, and stays Nothing until Export reaches the file-name
	''' step.
	''' </summary>
	Private _Result As FileInfo

	''' <summary>
	''' Only forwards to the base class, which keeps the values read back here through IdInvoices,
	''' IdInvoicePayments, VatFactor, UseCustomNumber and Path.
	''' </summary>
	Public Overrides Sub Initialise(ByVal idInvoices() As Integer, ByVal idInvoicePayments() As Integer, ByVal vatFactor As Decimal, ByVal useCustomNumber As Boolean, ByVal path As String)
		MyBase.Initialise(idInvoices, idInvoicePayments, vatFactor, useCustomNumber, path)
	End Sub

	Public ReadOnly Property Result() As FileInfo
		Get
			Return _Result
		End Get
	End Property

	Public Overrides ReadOnly Property Author() As String
		Get
			Return "Contoso Ltd."
		End Get
	End Property

	Public Overrides ReadOnly Property Description() As String
		Get
			Return "Varial Buchungsexport"
		End Get
	End Property

	Public Overrides ReadOnly Property Encoding() As System.Text.Encoding
		Get
			' Text is written as ASCII, so characters outside that range, such as umlauts in a VAT
			' ID or number, come out as question marks.
			Return System.Text.Encoding.ASCII
		End Get
	End Property

	Public Overrides Sub Export()
		' XML-Inhalt lesen
		Call GetXmlValues()

		' Datenkosistenz überprüfen
		Validate()

		' Checked only after validation, so a missing directory is reported only for data that
		' already passed.
		If Not Directory.Exists(Me.Path) Then
			Throw New System.Exception("Output path does not exist.")
		End If

		Dim writer As StreamWriter
		Dim builder As StringBuilder

		' Path plus a backslash plus a fixed name, so every export into the same directory targets
		' the same file.
		Dim fileName As String = GetOutputFileName(Path)
		_Result = New FileInfo(fileName)

		builder = New StringBuilder()

		Me.Append(builder)

		' FileMode.Create truncates an existing file of that name, and FileShare.None makes the
		' open fail while another process holds it.
		writer = New StreamWriter(Result.Open(FileMode.Create, FileAccess.Write, FileShare.None), Encoding)
		writer.Write(builder)
		writer.Close()
	End Sub

	''' <summary>
	''' Each AppendRecords call restarts the batch and line counters at 1, so the invoice section
	''' and the payment section number independently.
	''' </summary>
	Public Sub Append(ByVal output As StringBuilder)
		Me.AppendInvoices(output)
		AppendInvoicePayments(output)
	End Sub

	Private Sub AppendInvoices(ByVal output As StringBuilder)
		' An empty invoice list adds no lines, but payments are still appended afterwards.
		If Me.IdInvoices.Length = 0 Then Exit Sub

		Dim SQL As String

		' With VAT per invoice item, the tax factor comes from each item and the account from its
		' item type, and grouping yields one row per invoice for each distinct account and tax
		' factor; otherwise the invoice-level VAT factor is used. Price sums
		' Price*Factor*CommitmentDays*AllowanceFactor over the group and is 0 when an invoice has
		' no items.
		If Session.PrgSet.blnVatOnInvoiceItem Then
			SQL = "SELECT VatType2InvoiceAccount2InvoiceItemType.VatAccount AS VatAccount, invoice.Idinvoice AS Idinvoice, invoiceItem.TaxFactor AS VatFactor, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, " & _
					 "PaymentCondition.NextDays, PaymentCondition.NextPercent, invoice.addressAccount, invoice.IdInvoiceType as IdInvoiceType, invoice.VatId AS VatId, " & _
					 "invoice.Number AS Number, invoice.InvoiceDate AS InvoiceDate, ISNULL(SUM(InvoiceItem.Price * InvoiceItem.Factor * InvoiceItem.CommitmentDays * InvoiceItem.AllowanceFactor),0) AS Price, " & _
					 "Invoice.Caption AS Caption, invoice.CustomNumber AS CustomNumber " & _
					 "FROM Invoice " & _
					 "LEFT OUTER JOIN PaymentCondition " & _
					 "ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & _
					 "LEFT OUTER JOIN InvoiceItem " & _
					 "ON Invoice.IdInvoice = InvoiceItem.IdInvoice LEFT OUTER JOIN VatType2InvoiceAccount " & _
					 "ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND " & _
					 "Invoice.IdVatType = VatType2InvoiceAccount.IdVatType " & _
					 "LEFT OUTER JOIN VatType2InvoiceAccount2InvoiceItemType " & _
					 "ON VatType2InvoiceAccount.IdVatType2InvoiceAccount = VatType2InvoiceAccount2InvoiceItemType.IdVatType2InvoiceAccount AND " & _
					 "InvoiceItem.IdInvoiceItemType = VatType2InvoiceAccount2InvoiceItemType.IdInvoiceItemType " & Environment.NewLine & _
					 "WHERE invoice.Idinvoice IN(" & CommaSeparatedString(Me.IdInvoices) & ") GROUP BY invoice.Idinvoice, VatType2InvoiceAccount2InvoiceItemType.VatAccount, invoiceItem.TaxFactor, VatType2InvoiceAccount.VatAccount, " & _
					 "invoice.addressAccount, invoice.IdInvoiceType, invoice.VatId, invoice.Number, invoice.InvoiceDate, invoice.Caption, invoice.CustomNumber, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent"
		Else
			SQL = "SELECT VatType2InvoiceAccount.VatAccount AS VatAccount, invoice.Idinvoice AS Idinvoice, invoice.VatFactor, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, " & _
					 "PaymentCondition.NextDays, PaymentCondition.NextPercent, invoice.addressAccount, invoice.IdInvoiceType as IdInvoiceType, invoice.VatId AS VatId, " & _
					 "invoice.Number AS Number, invoice.InvoiceDate AS InvoiceDate, ISNULL(SUM(InvoiceItem.Price * InvoiceItem.Factor * InvoiceItem.CommitmentDays * InvoiceItem.AllowanceFactor),0) AS Price, " & _
					 "Invoice.Caption AS Caption, invoice.CustomNumber AS CustomNumber " & _
					 "FROM Invoice " & _
					 "LEFT OUTER JOIN PaymentCondition " & _
					 "ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & _
					 "LEFT OUTER JOIN InvoiceItem " & _
					 "ON Invoice.IdInvoice = InvoiceItem.IdInvoice LEFT OUTER JOIN VatType2InvoiceAccount " & _
					 "ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND " & _
					 "Invoice.IdVatType = VatType2InvoiceAccount.IdVatType " & _
					 "WHERE invoice.Idinvoice IN(" & CommaSeparatedString(Me.IdInvoices) & ") GROUP BY invoice.Idinvoice, invoice.VatFactor, VatType2InvoiceAccount.VatAccount, " & _
					 "invoice.addressAccount, invoice.IdInvoiceType, invoice.VatId, invoice.Number, invoice.InvoiceDate, invoice.Caption, invoice.CustomNumber, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent"
		End If

		' Rows are sorted by the number that is printed, and this order also decides how
		' AppendRecords forms batches.
		If Not Me.UseCustomNumber Then
			SQL = SQL & " ORDER BY invoice.Number"
		Else
			SQL = SQL & " ORDER BY invoice.CustomNumber"
		End If

		Me.AppendRecords(output, SQL, RecordType.Type_Invoice)
	End Sub

	Private Sub AppendInvoicePayments(ByVal output As StringBuilder)
		' With Nothing, no payment lines are written.
		If Not (Me.IdInvoicePayments Is Nothing) Then
			Dim SQL As String

			' Produces one row per selected payment. The amount is negated, and the payment date
			' is returned under the name InvoiceDate so VarialRecord reads both kinds of row by
			' the same column names. The inner join leaves out payments whose invoice has no
			' payment condition.
			SQL = "SELECT invoice.Idinvoice AS Idinvoice, invoice.VatFactor, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, " & _
					"PaymentCondition.NextDays, PaymentCondition.NextPercent, invoice.addressAccount, invoice.IdInvoiceType AS IdInvoiceType, " & _
					"invoice.VatId AS VatId, invoice.addressAccount AS addressAccount, invoice.Number AS Number, InvoicePayment.AmountDate AS InvoiceDate, " & _
					"ISNULL(InvoicePayment.Amount, 0) * -1 AS Price, invoice.Caption AS Caption, invoice.CustomNumber AS CustomNumber, InvoicePayment.IdInvoicePayment, InvoicePayment.CashAccount AS CashAccount FROM invoice " & _
				 "INNER JOIN PaymentCondition " & _
				 "ON invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition INNER JOIN InvoicePayment " & _
				 "ON invoice.Idinvoice = InvoicePayment.Idinvoice " & _
				 "WHERE (invoice.Idinvoice IN (SELECT Idinvoice FROM InvoicePayment WHERE IdInvoicePayment IN (" & CommaSeparatedString(Me.IdInvoicePayments) & "))) AND InvoicePayment.IdInvoicePayment IN (" & CommaSeparatedString(Me.IdInvoicePayments) & ")"


			If Not Me.UseCustomNumber Then
				SQL = SQL & " ORDER BY invoice.Number"
			Else
				SQL = SQL & " ORDER BY invoice.CustomNumber"
			End If

			Me.AppendRecords(output, SQL, RecordType.Type_InvoicePayment)
		End If
	End Sub

	Private Sub AppendRecords(ByVal output As StringBuilder, ByVal SQL As String, ByVal textRecordType As RecordType)
		' Zero means that no row has been read yet, which relies on invoice IDs being positive.
		Dim int_idInvoice_LastRow As Integer = 0

		VarialSettings.intStapelNummer = 1
		VarialSettings.intLfdNummer = 1

		Dim dataReader As IDataReader = Nothing
		Try
			dataReader = DataService.ExecuteReader(SQL)
			While dataReader.Read
				' The record is built before the counters change, but Append reads the module
				' counters only when it runs, so the update below must come between construction
				' and Append.
				Dim record As New VarialRecord(dataReader, textRecordType, Me.VatFactor, Me.UseCustomNumber)

				If int_idInvoice_LastRow > 0 Then
					If Not int_idInvoice_LastRow = CInt(dataReader("idInvoice")) Then
						VarialSettings.intStapelNummer = VarialSettings.intStapelNummer + 1
						VarialSettings.intLfdNummer = 1
					End If
				End If


				record.Append(output)

				int_idInvoice_LastRow = CInt(dataReader("idInvoice"))

				VarialSettings.intLfdNummer = VarialSettings.intLfdNummer + 1
			End While
		Finally
			If Not dataReader Is Nothing Then dataReader.Close()
		End Try
	End Sub

	Private Function GetOutputFileName() As String
		Return "XXSEQINP"
	End Function

	Private Function GetOutputFileName(ByVal outputPath As String) As String
		Return outputPath + "\" + GetOutputFileName()
	End Function

	''' <summary>
	''' Supplies the default settings as two Config entries, each with Caption, DataType and Value,
	''' and each Value defaults to 000. GetXmlValues reads them back by position: the first feeds
	''' intFirmennummer and the second intSteuerschlussel.
	''' </summary>
	Public Overrides Function GetConfigXML() As XmlNode
		Dim xmldoc As XmlDocument

		Dim stringXML As New StringBuilder

		stringXML.Append("<XMLConfig>")
		stringXML.Append(Environment.NewLine)

		stringXML.Append("<Config>")
		stringXML.Append(Environment.NewLine)

		stringXML.Append("<Caption>")
		stringXML.Append("Firmennummer (3stellig)")
		stringXML.Append("</Caption>")
		stringXML.Append(Environment.NewLine)

		stringXML.Append("<DataType>")
		stringXML.Append("Integer")
		stringXML.Append("</DataType>")
		stringXML.Append(Environment.NewLine)

		stringXML.Append("<Value>")
		stringXML.Append("000")
		stringXML.Append("</Value>")
		stringXML.Append(Environment.NewLine)

		stringXML.Append("</Config>")
		stringXML.Append(Environment.NewLine)

		stringXML.Append("<Config>")
		stringXML.Append(Environment.NewLine)

		stringXML.Append("<Caption>")
		stringXML.Append("Steuerschlüssel (max. 3stellig)")
		stringXML.Append("</Caption>")
		stringXML.Append(Environment.NewLine)

		stringXML.Append("<DataType>")
		stringXML.Append("Integer")
		stringXML.Append("</DataType>")
		stringXML.Append(Environment.NewLine)

		stringXML.Append("<Value>")
		stringXML.Append("000")
		stringXML.Append("</Value>")
		stringXML.Append(Environment.NewLine)

		stringXML.Append("</Config>")
		stringXML.Append(Environment.NewLine)

		stringXML.Append("</XMLConfig>")

		xmldoc = New XmlDocument
		' The XMLConfig root element is returned, not the document.
		xmldoc.LoadXml(stringXML.ToString)

		Return xmldoc.DocumentElement

	End Function

	''' <summary>
	''' Assigning Nothing to the structure resets both options to 0. If the stored config is empty,
	''' the company number and tax key stay 0 and are written as 000. The Config nodes are read by
	''' position, so the entry order in GetConfigXML matters. A non-numeric value makes CInt throw.
	''' </summary>
	Private Sub GetXmlValues()
		VarialSettings.oXMLOpt = Nothing

		Dim oXmlDoc As New XmlDocument
		Dim oXmlNode As XmlNode = oXmlDoc.CreateElement("XMLConfig")

		' The stored global property is parsed as the children of a new XMLConfig element, and
		' malformed XML makes the InnerXml setter throw an XmlException.
		oXmlNode.InnerXml = Session.GetGlobalProperty("InvoiceExport.XMLConfig")

		' ChildNodes returns Nothing for a missing index, so a config with fewer entries leaves
		' that option unset.
		If oXmlNode.ChildNodes(0) Is Nothing = False Then
			If oXmlNode.ChildNodes(0).SelectSingleNode("Value").InnerText.Length > 0 Then
				VarialSettings.oXMLOpt.intFirmennummer = CInt(oXmlNode.ChildNodes(0).SelectSingleNode("Value").InnerText)
			End If
		End If
		If oXmlNode.ChildNodes(1) Is Nothing = False Then
			If oXmlNode.ChildNodes(1).SelectSingleNode("Value").InnerText.Length > 0 Then
				VarialSettings.oXMLOpt.intSteuerschlussel = CInt(oXmlNode.ChildNodes(1).SelectSingleNode("Value").InnerText)
			End If
		End If
	End Sub

	''' <summary>
	''' Selects every invoice in IdInvoices plus every invoice that owns one of the
	''' IdInvoicePayments, and checks each row in turn. The first failing row throws and stops the
	''' export.
	''' </summary>
	Public Overrides Sub Validate()
		Dim SQL As String = "select" & Environment.NewLine
		SQL = SQL & vbTab & "InvoiceSum," & Environment.NewLine
		SQL = SQL & vbTab & "AddressAccount," & Environment.NewLine
		' Counted by subquery, so an invoice without items still returns a row, with 0, instead of
		' dropping out.
		SQL = SQL & vbTab & "(select count(IdInvoiceItem) from InvoiceItem ii where ii.IdInvoice=Invoice.IdInvoice) as InvoiceItemCount," & Environment.NewLine
		SQL = SQL & vbTab & "CustomNumber," & Environment.NewLine
		' Yields 'True' when any item has account 0 or NULL and NULL otherwise; only NULL passes
		' the check.
		SQL = SQL & vbTab & "(select 'True' where exists (select IdInvoiceItem from InvoiceItem ii where ii.IdInvoice=Invoice.IdInvoice and (ii.IdInvoiceAccount=0 OR ii.IdInvoiceAccount IS NULL))) as MissingInvoiceAccount" & Environment.NewLine
		SQL = SQL & "from" + Environment.NewLine
		SQL = SQL & vbTab & "Invoice" + Environment.NewLine
		SQL = SQL & "where" + Environment.NewLine
		SQL = SQL & vbTab & "IdInvoice in (" + CommaSeparatedString(Me.IdInvoices) + ") Or " + Environment.NewLine
		SQL = SQL & vbTab & "IdInvoice in (select " + Environment.NewLine
		SQL = SQL & vbTab + vbTab + "IdInvoice " + Environment.NewLine
		SQL = SQL & vbTab + "from InvoicePayment ip " + Environment.NewLine
		SQL = SQL & vbTab + "where ip.IdInvoice=IdInvoice and " + Environment.NewLine
		SQL = SQL & vbTab + "IdInvoicePayment in (" + CommaSeparatedString(Me.IdInvoicePayments) + "))"

		Dim dataReader As IDataReader = Nothing
		Try
			dataReader = DataService.ExecuteReader(SQL)
			While dataReader.Read
				Validate(dataReader)
			End While
		Finally
			If Not dataReader Is Nothing Then dataReader.Close()
		End Try
	End Sub

	''' <summary>
	''' Checks run in this order and the first failure is thrown, so an invoice whose InvoiceSum is
	''' 0 reports that error even if it also lacks an address account.
	''' </summary>
	Public Overloads Sub Validate(ByVal dataReader As IDataReader)
		If CDec(dataReader("InvoiceSum")) = 0 Then
			Throw New ValidationException(e_ValidationError.Invoice_has_no_invoice_items)
		End If

		If dataReader("AddressAccount") Is DBNull.Value Then
			Throw New ValidationException("Bitte geben Sie eine Debitorennummer an.")
		End If

		If CInt(dataReader("InvoiceItemCount")) = 0 Then
			Throw New ValidationException(e_ValidationError.Invoice_has_no_invoice_item)
		End If

		' Custom numbers are required only when the export prints them, and both NULL and an empty
		' string fail.
		If Me.UseCustomNumber Then
			If dataReader("CustomNumber") Is DBNull.Value OrElse Len(CStr(dataReader("CustomNumber"))) = 0 Then
				Throw New ValidationException(e_ValidationError.Invoice_has_no_custom_number)
			End If
		End If

		If Not dataReader("MissingInvoiceAccount") Is DBNull.Value Then
			Throw New ValidationException(e_ValidationError.Id_Invoice_Account_empty)
		End If
	End Sub

	Public Overrides ReadOnly Property Version() As String
		Get
			Return "1.0.0.1"
		End Get
	End Property

    Public Overrides Function ToString() As String
        Return "Varial"
    End Function
End Class
