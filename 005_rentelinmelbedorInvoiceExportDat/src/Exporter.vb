' Exporter derives from ExporterBase and turns selected sales invoices, invoice payments and
' purchase invoices into two fixed-format booking files encoded in code page 850. Initialise loads
' the three record sets into DataTables. Export then validates the source rows, works out the date
' range, reads the advisor, client and invoice numbers from stored configuration, moves older
' numbered output files aside, writes the data file and then the header file, and copies both into
' a timestamped archive folder. The data file has to be written before the header file, because
' the header takes the record count and the last block's padding from state that ProcessDataTable
' leaves behind. Each record is produced by a DatevRecord object and padded to a 256-character
' block, and a totals terminator follows the last record.
Imports rentelin.melbedor.InvoiceExport

Public Class Exporter
    Inherits ExporterBase

    ''' <summary>
    ''' Names of the two files written into Path. FILENAME1 receives the record data from
    ''' GetDatevData and FILENAME2 the header from GetDatevPreInfo; RenameFiles and Archive use the
    ''' same names.
    ''' </summary>
    Private FILENAME1 As String = "DE001"
    Private FILENAME2 As String = "DV01"
    Private Const STRDATNR As String = "001"
    ''' <summary>
    ''' Default advisor number. Export overwrites it from the first configuration entry and pads or
    ''' truncates it to exactly 7 characters, and both output files rely on that width.
    ''' </summary>
    Private STRADVISORNR As String = "0000001"  'Beraternummer 7 Zeichen
    Private Const STRADVISORNAME As String = "MELBEDOR  "
    Private Const STRFUNCNR As String = "11"
    Private Const STRFUNCNAME As String = "EJ"
    ''' <summary>
    ''' Default client number. Export replaces it from the second configuration entry and forces it
    ''' to that width.
    ''' </summary>
    Private STRCLIENTNR As String = "00001" '5 Stellen
    ''' <summary>
    ''' Default invoice number. Export replaces it from the third configuration entry and forces it
    ''' to that width.
    ''' </summary>
    Private STRINVOICENR As String = "000001" '6 Stellen
    Private Const STRPRIMANR As String = "001"
    Private Const STRPASSWORD As String = "    " '4 Stellen
    Private Const STRFORCORRECT As String = " " '1 STELLE
    Private Const STRFIBU As String = "1" '1 STELLE
    Private Const STRCOST1 As String = "f"
    Private Const STRCOST2 As String = "g"
    Private Const STREND As String = "y"
    Private strErrNmr As Integer
    ''' <summary>
    ''' Start and end of the covered date range as "ddMMyy" text. SetFormatedDate fills them and
    ''' both file headers write them; they hold Nothing until Export calls SetFormatedDate.
    ''' </summary>
    Private strStartdate As String
    Private strEnddate As String
    ''' <summary>
    ''' Number of zero characters appended after the most recent record to reach the next
    ''' 256-character boundary. ProcessDataTable sets it and BytesUsedInBlock reads it when the
    ''' header is built, so the data file must be built first.
    ''' </summary>
    Public BytesUnusedInBlock As Integer
    ''' <summary>
    ''' Running sum of each record's VAT-inclusive price rounded to 2 places; GetTerminator writes
    ''' its sign and magnitude. Nothing here resets it, so it covers every record this instance has
    ''' produced.
    ''' </summary>
    Public PriceTotal As Decimal
    ''' <summary>
    ''' Source rows loaded by Initialise. A table left as Nothing is skipped by ProcessDataTable and
    ''' by TotalRecords.
    ''' </summary>
    Private InvoiceDataTable As DataTable
    Private InvoicePaymentDataTable As DataTable
    Private PurchaseInvoiceDataTable As DataTable
    ''' <summary>
    ''' Count of records emitted across all three tables. It is compared with TotalRecords to find
    ''' the very last record.
    ''' </summary>
    Private RecordsProcessed As Integer
    ''' <summary>
    ''' FileInfo of the data file and of the header file written by Export.
    ''' </summary>
    Public Result1 As IO.FileInfo
    Public Result2 As IO.FileInfo
    Private decSumFormatedPrice As Decimal

    ''' <summary>
    ''' Builds one query over Invoice that covers invoices selected directly and invoices that own a
    ''' selected payment. Each row goes to the row-level overload, which throws ValidationException
    ''' on the first broken rule, so Export stops before any file is written.
    ''' </summary>
    Public Overrides Sub Validate()
        Dim sql As String

        sql = "select" & Environment.NewLine
        sql = sql & vbTab & "Caption," & Environment.NewLine
        sql = sql & vbTab & "InvoiceSum," & Environment.NewLine
        sql = sql & vbTab & "AddressAccount," & Environment.NewLine
        ' Per-invoice item count, which the row overload rejects when it is zero.
        sql = sql & vbTab & "(select count(IdInvoiceItem) from InvoiceItem ii where ii.IdInvoice=Invoice.IdInvoice) as InvoiceItemCount," & Environment.NewLine
        sql = sql & vbTab & "CustomNumber," & Environment.NewLine
        ' Yields 'True' when no item of the invoice maps to an invoice account for the invoice's
        ' VAT type, and NULL otherwise; any non-NULL value fails validation.
        sql = sql & vbTab & "(select 'True' where not exists (select IdInvoiceItem from InvoiceItem ii INNER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = ii.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType where ii.IdInvoice=Invoice.IdInvoice)) as MissingInvoiceAccount" & Environment.NewLine


        sql = sql & "from" & Environment.NewLine
        sql = sql & vbTab & "Invoice" & Environment.NewLine
        sql = sql & "where" & Environment.NewLine
        ' OR joins directly selected invoices with the parents of selected payments, so a
        ' payment-only export still checks its invoices.
        sql = sql & vbTab & "IdInvoice in (" & CommaSeparatedString(IdInvoices) & ") Or " & Environment.NewLine

        sql = sql & vbTab & "IdInvoice in (select" & Environment.NewLine
        sql = sql & vbTab & vbTab & "IdInvoice " & Environment.NewLine
        sql = sql & vbTab & "from InvoicePayment ip " & Environment.NewLine
        sql = sql & vbTab & "where ip.IdInvoice=IdInvoice and " & Environment.NewLine
        sql = sql & vbTab & "IdInvoicePayment in (" & CommaSeparatedString(IdInvoicePayments) & "))"


        Dim RdrValidation As IDataReader
        RdrValidation = Nothing
        Try
            ' The reader is closed in Finally, so it is released even when the row overload
            ' throws.
            RdrValidation = Framework.Data.DataService.ExecuteReader(sql)
            While RdrValidation.Read()
                Validate(RdrValidation)
            End While
        Finally
            RdrValidation.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the row rules in this order: nonzero InvoiceSum, an address account that is present
    ''' and exactly 5 characters long, at least one item, the custom number checks when
    ''' UseCustomNumber is set, an invoice account mapping, and a caption free of fourteen listed
    ''' characters. The first rule that fails decides the error code.
    ''' </summary>
    Private Overloads Sub Validate(ByVal dataReader As IDataReader)
        If CType(dataReader("InvoiceSum"), Decimal) = 0 Then
            Throw New ValidationException(ValidationException.e_ValidationError.InvoiceSum0)
        End If
        If dataReader("AddressAccount") Is DBNull.Value Then
            Throw New ValidationException(ValidationException.e_ValidationError.AdressTokenMissing)
        End If
        ' Example: the account "1234" has length 4 and raises AdressTokenMissing, just as a NULL
        ' account does.
        If Len(CType(dataReader("AddressAccount"), String)) <> 5 Then
            Throw New ValidationException(ValidationException.e_ValidationError.AdressTokenMissing)
        End If
        If CType(dataReader("InvoiceItemCount"), Integer) = 0 Then
            Throw New ValidationException(ValidationException.e_ValidationError.InvoiceItemsMissing)
        End If
        If UseCustomNumber Then
            ' NULL is skipped here so that the next check reports a missing number. Any non-NULL
            ' value must be 6 characters long, so an empty string fails here with
            ' InvoceCustomNMRInvalid rather than with CustomNumberMissing.
            If Not dataReader("CustomNumber") Is DBNull.Value AndAlso Not Len(dataReader("CustomNumber")) = 6 Then
                Throw New ValidationException(ValidationException.e_ValidationError.InvoceCustomNMRInvalid)
            End If
        End If
        If UseCustomNumber Then
            If dataReader("CustomNumber") Is DBNull.Value OrElse Len(dataReader("CustomNumber")) = 0 Then
                Throw New ValidationException(ValidationException.e_ValidationError.CustomNumberMissing)
            End If
        End If

        ' NULL here means at least one item maps to an account for the invoice's VAT type.
        If Not dataReader("MissingInvoiceAccount") Is DBNull.Value Then
            Throw New ValidationException(ValidationException.e_ValidationError.InvoiceAccountMissing)
        End If

        Dim caption As String
        ' ToString turns a NULL caption into an empty string, which passes the character check
        ' below.
        caption = dataReader("Caption").ToString()
        ' Any one of the fourteen characters anywhere in the caption rejects the whole invoice.
        If caption.IndexOf("^") > -1 OrElse caption.IndexOf("°") > -1 OrElse caption.IndexOf("§") > -1 OrElse caption.IndexOf("²") > -1 OrElse caption.IndexOf("³") > -1 OrElse caption.IndexOf("{") > -1 OrElse caption.IndexOf("}") > -1 OrElse caption.IndexOf("[") > -1 OrElse caption.IndexOf("]") > -1 OrElse caption.IndexOf("\") > -1 OrElse caption.IndexOf("~") > -1 OrElse caption.IndexOf("|") > -1 OrElse caption.IndexOf("`") > -1 OrElse caption.IndexOf("´") > -1 Then
            Throw New ValidationException(ValidationException.e_ValidationError.InvalidCharacters)
        End If
    End Sub

    ''' <summary>
    ''' Runs the same query that later fills PurchaseInvoiceDataTable, so the rows checked are the
    ''' rows exported. Each row goes to the row-level overload, and an item count check follows.
    ''' </summary>
    Public Overrides Sub ValidatePI()
        Dim sql As String
        sql = GetPurchaseInvoiceSQL()

        Dim RdrValidation As IDataReader
        RdrValidation = Nothing
        Try
            RdrValidation = Framework.Data.DataService.ExecuteReader(sql)
            While RdrValidation.Read()
                ValidatePI(RdrValidation)
            End While
        Finally
            RdrValidation.Close()
        End Try
        Dim RecordCount As Integer
        ' Counts items grouped by the selected purchase invoices. A resulting count of 0 raises
        ' InvoiceItemsMissing.
        RecordCount = CType(Framework.Data.DataService.ExecuteScalar("SELECT ISNULL(COUNT(*), 0) FROM PurchaseInvoiceItem WHERE IdPurchaseInvoice IN (" & CommaSeparatedString(IdPurchaseInvoices) & ") GROUP BY IdPurchaseInvoice "), Integer)
        If RecordCount = 0 Then
            Throw New ValidationException(ValidationException.e_ValidationError.InvoiceItemsMissing)
        End If
    End Sub

    ''' <summary>
    ''' Each purchase row covers one invoice, account, item type and VAT type. It needs a nonzero
    ''' Price, a 5-character vendor number in AddressAccount, a non-empty document number in Number,
    ''' a VatAccount, and a caption without the fourteen listed characters.
    ''' </summary>
    Private Overloads Sub ValidatePI(ByVal dataReader As IDataReader)
        If CType(dataReader("Price"), Decimal) = 0 Then
            Throw New ValidationException(ValidationException.e_ValidationError.InvoiceSum0)
        End If
        If dataReader("AddressAccount") Is DBNull.Value Then
            Throw New ValidationException(ValidationException.e_ValidationError.AdressTokenMissing)
        End If
        If Len(CType(dataReader("AddressAccount"), String)) <> 5 Then
            Throw New ValidationException(ValidationException.e_ValidationError.AdressTokenMissing)
        End If
        ' Number holds the purchase invoice's DocumentNumber here; NULL or empty raises
        ' CustomNumberMissing.
        If dataReader("Number") Is DBNull.Value OrElse Len(dataReader("Number")) = 0 Then
            Throw New ValidationException(ValidationException.e_ValidationError.CustomNumberMissing)
        End If
        If dataReader("VatAccount") Is DBNull.Value Then
            Throw New ValidationException(ValidationException.e_ValidationError.InvoiceAccountMissing)
        End If

        Dim caption As String
        caption = dataReader("Caption").ToString()
        If caption.IndexOf("^") > -1 OrElse caption.IndexOf("°") > -1 OrElse caption.IndexOf("§") > -1 OrElse caption.IndexOf("²") > -1 OrElse caption.IndexOf("³") > -1 OrElse caption.IndexOf("{") > -1 OrElse caption.IndexOf("}") > -1 OrElse caption.IndexOf("[") > -1 OrElse caption.IndexOf("]") > -1 OrElse caption.IndexOf("\") > -1 OrElse caption.IndexOf("~") > -1 OrElse caption.IndexOf("|") > -1 OrElse caption.IndexOf("`") > -1 OrElse caption.IndexOf("´") > -1 Then
            Throw New ValidationException(ValidationException.e_ValidationError.InvalidCharacters)
        End If
    End Sub

    ''' <summary>
    ''' The order of steps matters. Validation comes first so nothing is written for bad data, then
    ''' the date range, the configuration numbers, the renaming of old files, the data file, the
    ''' header file and the archive. Initialise must have run before, since the tables and id arrays
    ''' come from it.
    ''' </summary>
    Public Overrides Sub Export()
        Validate()
        ' Purchase invoices are validated only when some were selected.
        If Not IdPurchaseInvoices Is Nothing AndAlso IdPurchaseInvoices.Length > 0 Then
            ValidatePI()
        End If
        SetFormatedDate()
        If IO.Directory.Exists(Me.Path) = False Then
            Throw New Exception("Folder does not exist.")
        End If

        Dim XMLTemp As New Xml.XmlDocument
        Dim xmlElem As Xml.XmlNode = XMLTemp.CreateElement("XMLConfig")
        ' Loads the stored configuration XML as children of a wrapper element so that the entries
        ' can be read by position.
        xmlElem.InnerXml = rentelin.melbedor.Settings.Session.GetGlobalProperty("InvoiceExport.XMLConfig", False, True)
        ' Entry 0 holds the advisor number, and an empty Value keeps the default. Example: "1234"
        ' becomes "0001234" after padding, and "123456789" is cut to "1234567".
        If (Not xmlElem.ChildNodes(0) Is Nothing) AndAlso (xmlElem.ChildNodes(0).SelectSingleNode("Value").InnerText.Length > 0) Then
            STRADVISORNR = xmlElem.ChildNodes(0).SelectSingleNode("Value").InnerText
            If STRADVISORNR.Length > 7 Then
                STRADVISORNR = STRADVISORNR.Substring(0, 7)
            End If
        End If
        ' Left-pads with zeros to the fixed width of 7.
        While STRADVISORNR.Length < 7
            STRADVISORNR = "0" & STRADVISORNR
        End While
        ' Entry 1 holds the client number and is handled like the advisor number but at width 5,
        ' so "42" becomes "00042".
        If (Not xmlElem.ChildNodes(1) Is Nothing) AndAlso (xmlElem.ChildNodes(1).SelectSingleNode("Value").InnerText.Length > 0) Then
            STRCLIENTNR = xmlElem.ChildNodes(1).SelectSingleNode("Value").InnerText
            If STRCLIENTNR.Length > 5 Then
                STRCLIENTNR = STRCLIENTNR.Substring(0, 5)
            End If
        End If
        While STRCLIENTNR.Length < 5
            STRCLIENTNR = "0" & STRCLIENTNR
        End While
        ' Entry 2 holds the invoice number at width 6, so "7" becomes "000007".
        If (Not xmlElem.ChildNodes(2) Is Nothing) AndAlso (xmlElem.ChildNodes(2).SelectSingleNode("Value").InnerText.Length > 0) Then
            STRINVOICENR = xmlElem.ChildNodes(2).SelectSingleNode("Value").InnerText
            If STRINVOICENR.Length > 6 Then
                STRINVOICENR = STRINVOICENR.Substring(0, 6)
            End If
        End If
        While STRINVOICENR.Length < 6
            STRINVOICENR = "0" & STRINVOICENR
        End While

        ' Older numbered files are moved aside before the new files are created.
        RenameFiles(Path)
        Result1 = New IO.FileInfo(Path & "\" & FILENAME1)
        ' FileMode.Create truncates an existing file, and FileShare.None makes the open fail if
        ' the file is held elsewhere. The writer uses code page 850, so each character becomes one
        ' byte.
        Dim output1 As New IO.StreamWriter(Result1.Open(System.IO.FileMode.Create, System.IO.FileAccess.Write, IO.FileShare.None), Encoding)
        ' The data file must come first: GetDatevData sets BytesUnusedInBlock, and GetDatevPreInfo
        ' reads it.
        output1.Write(GetDatevData())
        output1.Close()

        Result2 = New IO.FileInfo(Path & "\" & FILENAME2)
        Dim output2 As New IO.StreamWriter(Result2.Open(System.IO.FileMode.Create, System.IO.FileAccess.Write, IO.FileShare.None), Encoding)
        output2.Write(GetDatevPreInfo())
        output2.Close()

        ' Archive copies the two files just written.
        Archive()
    End Sub

    ''' <summary>
    ''' Builds the header file as fixed-width fields in a set order, so changing one field's width
    ''' shifts every later field. It uses strStartdate, strEnddate and the padded configuration
    ''' numbers from Export, and TotalRecords and BytesUnusedInBlock from a prior GetDatevData call.
    ''' </summary>
    Public Function GetDatevPreInfo() As String
        Dim sBuilder As New System.Text.StringBuilder

        ' File number followed by three spaces.
        sBuilder.Append(STRDATNR & New String(CChar(" "), 3))
        sBuilder.Append(STRADVISORNR)
        sBuilder.Append(STRADVISORNAME)
        sBuilder.Append(" "c)
        sBuilder.Append(Chr(1) & Chr(0)) 'Future Use
        sBuilder.Append(Chr(1) & Chr(0))
        sBuilder.Append(New String(CChar(" "), 37))
        sBuilder.Append("V")
        sBuilder.Append(Chr(1) & Chr(0))
        sBuilder.Append(STRFUNCNR)
        sBuilder.Append(STRFUNCNAME)
        sBuilder.Append(STRADVISORNR)
        sBuilder.Append(STRCLIENTNR)
        ' "0001" followed by the two-digit current year.
        sBuilder.Append("0001" & Now.ToString("yy"))

        ' Four zeros precede the start date here, unlike the same field in the data file.
        sBuilder.Append("0000" & strStartdate)
        sBuilder.Append(strEnddate)
        sBuilder.Append(STRPRIMANR)
        sBuilder.Append(STRPASSWORD)
        ' Record count as a single character, followed by a zero character.
        sBuilder.Append(Chr(TotalRecords) & Chr(0))
        ' Turns the byte value into a character through the export encoding, so writing it with
        ' the same encoding reproduces that exact byte. Example: a padding of 212 gives
        ' BytesUsedInBlock 43, which is written as byte 43.
        sBuilder.Append(Encoding.GetChars(New Byte() {CByte(BytesUsedInBlock())})(0) & Chr(0))
        sBuilder.Append(Chr(1) & Chr(0))
        sBuilder.Append(New String(CChar(" "), 8))
        sBuilder.Append(" ")
        sBuilder.Append("1")
        Return sBuilder.ToString
    End Function

    ''' <summary>
    ''' Builds the data file: a fixed header block, then the records of the sales invoice, payment
    ''' and purchase invoice tables in that order, each padded to a 256-character block. It should
    ''' run once per instance, because PriceTotal and RecordsProcessed keep accumulating.
    ''' </summary>
    Public Function GetDatevData() As String

        Dim sBuilder1 As New System.Text.StringBuilder

        ' Two control characters open the data file.
        sBuilder1.Append(Chr(29))
        sBuilder1.Append(Chr(24))
        sBuilder1.Append("1"c)
        sBuilder1.Append(STRDATNR)
        sBuilder1.Append(STRFUNCNR)
        sBuilder1.Append(STRFUNCNAME)
        sBuilder1.Append(STRADVISORNR)
        sBuilder1.Append(STRCLIENTNR)
        ' Same year-stamped field as in the header file. The date range follows it without the
        ' leading zeros.
        sBuilder1.Append("0001" & Now.ToString("yy"))

        sBuilder1.Append(strStartdate)
        sBuilder1.Append(strEnddate)
        sBuilder1.Append(STRPRIMANR)
        sBuilder1.Append(STRPASSWORD)
        sBuilder1.Append("melbedor         ")
        sBuilder1.Append("                ") '16 Stellen
        ' Fixed marker that closes the header block before the first record.
        sBuilder1.Append("y")

        ' The order of these calls sets the record order in the file, and the terminator follows
        ' whichever record is last overall.
        ProcessDataTable(InvoiceDataTable, RecordType.Invoice, sBuilder1)
        ProcessDataTable(InvoicePaymentDataTable, RecordType.InvoicePayment, sBuilder1)
        ProcessDataTable(PurchaseInvoiceDataTable, RecordType.PurchaseInvoice, sBuilder1)

        Return sBuilder1.ToString()
    End Function

    ''' <summary>
    ''' Builds a DatevRecord for each row from the row, its type and this exporter, appends its
    ''' text, and updates the totals. After the last record overall it adds the terminator, then
    ''' pads the builder with Chr(0) to the next multiple of 256 characters.
    ''' </summary>
    Private Sub ProcessDataTable(ByVal dataTable As DataTable, ByVal recordType As RecordType, ByVal stringBuilder As System.Text.StringBuilder)
        If dataTable Is Nothing Then
            Exit Sub
        End If
        Dim counter As Integer
        For Each dataRow As DataRow In dataTable.Rows
            counter += 1
            RecordsProcessed += 1
            Dim DatevRecord As New DatevRecord(dataRow, recordType, Me)
            ' Each price is rounded to 2 places away from zero before it is added, so 10.005 adds
            ' 10.01.
            PriceTotal = PriceTotal + RoundArithmetic(DatevRecord.VatInclusivePrice, 2)
            decSumFormatedPrice = decSumFormatedPrice + DatevRecord.FormattedVatInclusivePrice
            DatevRecord.Output(stringBuilder)
            ' True only for the final row of this table when no records remain in later tables.
            ' With 3 invoices, 2 payments and an empty purchase table, it fires on the second
            ' payment, where 5 = 5.
            If counter = dataTable.Rows.Count And RecordsProcessed = TotalRecords Then
                stringBuilder.Append(GetTerminator())
            End If
            ' Example: a builder length of 300 gives 300 Mod 256 = 44, so 212 zeros are added and
            ' the length becomes 512.
            BytesUnusedInBlock = 256 - (stringBuilder.Length Mod 256)
            stringBuilder.Append(New String(Chr(0), BytesUnusedInBlock))
        Next
    End Sub

    ''' <summary>
    ''' Midpoint values round away from zero, so 2.345 becomes 2.35 and -2.345 becomes -2.35, where
    ''' banker's rounding would give 2.34. The result is returned as Double.
    ''' </summary>
    Public Function RoundArithmetic(ByVal value As Decimal, ByVal DecimalPlaces As Integer) As Double
        Return System.Math.Round(value, DecimalPlaces, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Sum of rows across the three tables, skipping any table that is Nothing. The header uses it,
    ''' and ProcessDataTable uses it to find the last record.
    ''' </summary>
    Private ReadOnly Property TotalRecords() As Integer
        Get
            Dim totalRecordCount As Integer
            If Not InvoiceDataTable Is Nothing Then
                totalRecordCount = InvoiceDataTable.Rows.Count
            End If
            If Not InvoicePaymentDataTable Is Nothing Then
                totalRecordCount += InvoicePaymentDataTable.Rows.Count
            End If
            If Not PurchaseInvoiceDataTable Is Nothing Then
                totalRecordCount += PurchaseInvoiceDataTable.Rows.Count
            End If
            Return totalRecordCount
        End Get
    End Property

    ''' <summary>
    ''' Loads the sales invoice rows. With VAT per item, rows group by invoice, item-type VAT
    ''' account and item tax rate, with VatFactor as TaxFactor times 100. Otherwise they group by
    ''' invoice and invoice-account VAT account with the invoice's own VatFactor. Price sums item
    ''' lines that are each rounded to 2 places, and groups whose unrounded total is zero are
    ''' dropped. The company token is removed from Number and CustomNumber.
    ''' </summary>
    Private Sub SetInvoiceDataTable()
        Dim strSQL As String = ""
        If Not IdInvoices Is Nothing Then
            If Settings.Session.PrgSet.blnVatOnInvoiceItem Then
                ' Example: items at tax rates 0.19 and 0.07 yield two rows for the same invoice,
                ' with VatFactor 19 and 7.
                strSQL = "SELECT VatType2InvoiceAccount2InvoiceItemType.VatAccount AS VatAccount, Invoice.IdInvoice AS Idinvoice, InvoiceItem.TaxFactor * 100 AS VatFactor, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent, invoice.addressAccount AS addressAccount, invoice.IdInvoiceType as IdInvoiceType, invoice.VatId AS VatId, REPLACE(Invoice.Number, Company.Token, '') AS Number, Invoice.InvoiceDate AS InvoiceDate, ISNULL(SUM(ROUND(Invoiceitem.Price * Invoiceitem.Factor * Invoiceitem.CommitmentDays * Invoiceitem.AllowanceFactor, 2)),0) AS Price, invoice.Caption AS Caption, REPLACE(invoice.CustomNumber, Company.Token, '') AS CustomNumber FROM Invoice LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType LEFT OUTER JOIN VatType2InvoiceAccount2InvoiceItemType ON VatType2InvoiceAccount.IdVatType2InvoiceAccount = VatType2InvoiceAccount2InvoiceItemType.IdVatType2InvoiceAccount AND InvoiceItem.IdInvoiceItemType = VatType2InvoiceAccount2InvoiceItemType.IdInvoiceItemType LEFT OUTER JOIN Company ON Invoice.IdCompany = Company.IdCompany WHERE invoice.Idinvoice IN(" & CommaSeparatedString(IdInvoices) & ") GROUP BY invoice.Idinvoice, VatType2InvoiceAccount2InvoiceItemType.VatAccount, Company.Token, Company.IdCompany, Invoice.addressAccount, Invoice.IdInvoiceType, Invoice.VatId, Invoice.Number, Invoice.InvoiceDate, InvoiceItem.TaxFactor, Invoice.Caption, Invoice.CustomNumber, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent HAVING ISNULL(SUM(invoiceitem.Price * invoiceitem.Factor * invoiceitem.CommitmentDays * invoiceitem.AllowanceFactor),0) <> 0"

            Else
                strSQL = "SELECT VatType2InvoiceAccount.VatAccount AS VatAccount, invoice.Idinvoice AS Idinvoice, Invoice.VatFactor AS VatFactor, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent, invoice.addressAccount AS addressAccount, invoice.IdInvoiceType as IdInvoiceType, invoice.VatId AS VatId, REPLACE(invoice.Number, Company.Token, '') AS Number, invoice.InvoiceDate AS InvoiceDate, ISNULL(SUM(ROUND(invoiceitem.Price * invoiceitem.Factor * invoiceitem.CommitmentDays * invoiceitem.AllowanceFactor, 2)),0) AS Price, invoice.Caption AS Caption, REPLACE(invoice.CustomNumber, Company.Token, '') AS CustomNumber FROM Invoice LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType LEFT OUTER JOIN Company ON Invoice.IdCompany = Company.IdCompany WHERE invoice.Idinvoice IN(" & CommaSeparatedString(IdInvoices) & ") GROUP BY invoice.Idinvoice, VatType2InvoiceAccount.VatAccount, Company.Token, Company.IdCompany, invoice.addressAccount, invoice.IdInvoiceType, invoice.VatId, invoice.Number, invoice.InvoiceDate, Invoice.VatFactor, invoice.Caption, invoice.CustomNumber, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent HAVING ISNULL(SUM(invoiceitem.Price * invoiceitem.Factor * invoiceitem.CommitmentDays * invoiceitem.AllowanceFactor),0) <> 0"
            End If
        End If
        ' Wenn UseCustomNumber = true  dann sollte nach Kundennummer sortiert werden
        If UseCustomNumber = False Then
            strSQL = strSQL & " ORDER BY invoice.Number"
        Else
            strSQL = strSQL & " ORDER BY invoice.CustomNumber"
        End If
        ' The first result table becomes InvoiceDataTable.
        InvoiceDataTable = Framework.Data.DataService.ExecuteDataSet(strSQL).Tables(0)
    End Sub

    ''' <summary>
    ''' Loads one row per selected payment, with the column names the record builder expects. The
    ''' payment amount is negated into Price, the payment date is exposed as InvoiceDate, and
    ''' CashAccount is added. The inner join to PaymentCondition leaves out payments whose invoice
    ''' has no payment condition.
    ''' </summary>
    Private Sub SetInvoicePaymentDataTable()
        Dim sql As String
        If Not IdInvoicePayments Is Nothing Then
            ' Example: a payment of 150.00 appears with Price -150.00.
            sql = "SELECT invoice.Idinvoice AS Idinvoice, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent, invoice.addressAccount, invoice.IdInvoiceType AS IdInvoiceType, invoice.VatId AS VatId, invoice.addressAccount AS addressAccount, invoice.Number AS Number, InvoicePayment.AmountDate AS InvoiceDate, ISNULL(InvoicePayment.Amount, 0) * -1 AS Price, invoice.Caption AS Caption, invoice.CustomNumber AS CustomNumber, InvoicePayment.IdInvoicePayment, InvoicePayment.CashAccount AS CashAccount, Invoice.VatFactor AS VatFactor FROM invoice INNER JOIN PaymentCondition ON invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition INNER JOIN InvoicePayment ON invoice.Idinvoice = InvoicePayment.Idinvoice WHERE (InvoicePayment.IdInvoicePayment IN (" & CommaSeparatedString(IdInvoicePayments) & "))"
        Else
            sql = "SELECT * FROM invoice WHERE Idinvoice = 0" ' Ensure that no records will be selected
        End If
        If Not UseCustomNumber Then
            sql = sql & " ORDER BY invoice.Number"
        Else
            sql = sql & " ORDER BY invoice.CustomNumber"
        End If

        InvoicePaymentDataTable = Framework.Data.DataService.ExecuteDataSet(sql).Tables(0)
    End Sub

    ''' <summary>
    ''' Returns the query that both ValidatePI and SetPurchaseInvoiceDataTable run, so both see the
    ''' same rows.
    ''' </summary>
    Private Function GetPurchaseInvoiceSQL() As String
        Dim sql As String

        ' The derived table Totals yields per-item amounts from four UNION ALL branches. They are
        ' split items (an assignment linked to itself heads a split, and its linked parts sum
        ' Quantity times item total), unlinked assignments (Unitprice times Quantity), the
        ' unassigned remainder of partly assigned items, and wholly unassigned items. A UNION
        ' takes its column names from its first branch, which is why the outer query uses the
        ' SplitItemAssignments and AssignedSplitTotals_ names for every branch. Only positive
        ' amounts pass, invoice.vatoninvoiceitem picks the VAT account and factor source, and
        ' IdInvoiceType is fixed at 4.
        sql = "SELECT  CASE WHEN (select CAST(Value AS NVARCHAR(10)) from properties where name = 'invoice.vatoninvoiceitem') = 'True' THEN VatType2InvoiceAccount2InvoiceItemType.VatAccount ELSE VatType2InvoiceAccount.VatAccount END AS VatAccount, " & _
                "PurchaseInvoice.IdPurchaseInvoice, " & _
                "SUM(ROUND(Totals.SplitItemAssignments, 2)) AS Price, " & _
                "Totals.AssignedSplitTotals_IdInvoiceAccount AS IdInvoiceAccount, " & _
                "Totals.AssignedSplitTotals_IdInvoiceItemType AS IdInvoiceItemType, " & _
                "Totals.IdVatType, " & _
                "(CASE WHEN (select CAST(Value AS NVARCHAR(10)) from properties where name = 'invoice.vatoninvoiceitem') = 'True' THEN dbo.GetVatFactor(Totals.IdVatType, Totals.AssignedSplitTotals_IdInvoiceItemType) * 100 ELSE (SELECT SUM(vatarea2vattype.Value) FROM vatarea2vattype WHERE vatarea2vattype.IdVatType = Totals.IdVatType) END) AS VatFactor, " & _
                "PurchaseInvoice.DocumentNumber as Number, " & _
                "PurchaseInvoice.CustomNumber, " & _
                "PurchaseInvoice.DocumentDate as InvoiceDate, " & _
                "PurchaseInvoice.FirstPaymentDays as FirstDays, " & _
                "PurchaseInvoice.FirstPaymentDiscount as FirstPercent, " & _
                "PurchaseInvoice.SecondPaymentDays as NextDays, " & _
                "PurchaseInvoice.SecondPaymentDiscount as NextPercent, " & _
                "Address.VatId, " & _
                "Address.Vendornumber as AddressAccount, " & _
                "4 as IdInvoiceType, " & _
                "PurchaseInvoice.Caption as Caption " & _
                " " & _
                "FROM " & _
                "( " & _
                "/*Split Item Assignments Totals */" & _
                "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem, " & _
                "AssignedSplitTotals.SplitItemAssignments, " & _
                "AssignedSplitTotals.IdInvoiceAccount AS AssignedSplitTotals_IdInvoiceAccount, " & _
                "AssignedSplitTotals.IdInvoiceItemType AS AssignedSplitTotals_IdInvoiceItemType, " & _
                "PurchaseInvoiceItem.IdVatType " & _
                " " & _
                "FROM PurchaseInvoiceItem " & _
                "INNER JOIN " & _
                "( " & _
                "/*Total of Purchase Invoice Items That are split vs the value of all the assignments of these splits */" & _
                "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem, " & _
                "SplitTotals.SplitItemAssignments, SplitTotals.IdInvoiceAccount, SplitTotals.IdInvoiceItemType " & _
                "FROM PurchaseInvoiceItemAssignment INNER JOIN PurchaseInvoiceItem ON PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                "LEFT OUTER JOIN " & _
                "( " & _
                "/*For each split item, find out the total of its assigned parts */" & _
                "SELECT      PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink, " & _
                "SUM(ROUND(Quantity * SplitItemTotals.ItemTotal, 2)) AS SplitItemAssignments, " & _
                "IdInvoiceAccount, IdInvoiceItemType " & _
                "FROM PurchaseInvoiceItemAssignment LEFT OUTER JOIN " & _
                "( " & _
                "SELECT      (Uniteprice * Factor) AS ItemTotal, T2.IdPurchaseInvoiceItemAssignment " & _
                "FROM  PurchaseInvoiceItem T1 INNER JOIN PurchaseInvoiceItemAssignment T2 " & _
                "ON T1.IdPurchaseInvoiceItem = T2.IdPurchaseInvoiceItem " & _
                ") AS SplitItemTotals ON SplitItemTotals.IdPurchaseInvoiceItemAssignment = PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink " & _
                " " & _
                "WHERE PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink IN " & _
                "(/*All Circular references*/ " & _
                "SELECT IdPurchaseInvoiceItemAssignment " & _
                "FROM PurchaseInvoiceItemAssignment " & _
                "WHERE (IdPurchaseInvoiceItemAssignment = IdPurchaseInvoiceItemAssignmentLink) " & _
                ") AND PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignment <> PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink " & _
                "GROUP BY PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink, IdInvoiceAccount, IdInvoiceItemType " & _
                ") AS SplitTotals ON SplitTotals.IdPurchaseInvoiceItemAssignmentLink = PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink " & _
                "WHERE (PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignment = PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink) " & _
                ") AS AssignedSplitTotals ON AssignedSplitTotals.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                " " & _
                "UNION ALL " & _
                " " & _
                "/*Normal Item Assignments Totals*/ " & _
                "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem, " & _
                "AssignedTotals.Total, " & _
                "AssignedTotals.IdInvoiceAccount AS AssignedTotals_IdInvoiceAccount, " & _
                "AssignedTotals.IdInvoiceItemType AS AssignedTotals_IdInvoiceItemType, " & _
                "PurchaseInvoiceItem.IdVatType " & _
                " " & _
                "FROM PurchaseInvoiceItem INNER JOIN " & _
                "( " & _
                "SELECT IdPurchaseInvoiceItem, SUM(ROUND(Unitprice * Quantity, 2)) AS Total, PurchaseInvoiceItemAssignment.IdInvoiceAccount, PurchaseInvoiceItemAssignment.IdInvoiceItemType " & _
                "FROM dbo.PurchaseInvoiceItemAssignment " & _
                "WHERE IdPurchaseInvoiceItemAssignmentLink IS NULL " & _
                "GROUP BY IdPurchaseInvoiceItem, PurchaseInvoiceItemAssignment.IdInvoiceAccount, PurchaseInvoiceItemAssignment.IdInvoiceItemType " & _
                ") AS AssignedTotals ON AssignedTotals.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                " " & _
                "UNION ALL " & _
                " " & _
                "/*Unassigned Totals AND Partial Unassigned Totals*/ " & _
                "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem, " & _
                "(Factor * Uniteprice) - AssignedTotals.AssignedTotal AS UnassignedTotal, " & _
                "PurchaseInvoiceItem.IdInvoiceAccount, " & _
                "PurchaseInvoiceItem.IdInvoiceItemType, " & _
                "PurchaseInvoiceItem.IdVatType " & _
                " " & _
                "FROM PurchaseInvoiceItem LEFT OUTER JOIN " & _
                "( " & _
                "SELECT X.IdPurchaseInvoiceItem, SUM(ROUND(X.Total, 2)) AS AssignedTotal " & _
                "FROM " & _
                "( " & _
                "/*Split Item Assignments Totals*/ " & _
                "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem AS IdPurchaseInvoiceItem, " & _
                "AssignedSplitTotals.SplitItemAssignments AS Total, " & _
                "AssignedSplitTotals.IdInvoiceAccount AS AssignedSplitTotals_IdInvoiceAccount, " & _
                "AssignedSplitTotals.IdInvoiceItemType AS AssignedSplitTotals_IdInvoiceItemType, " & _
                "PurchaseInvoiceItem.IdVatType " & _
                " " & _
                "FROM PurchaseInvoiceItem " & _
                "INNER JOIN " & _
                "( " & _
                "/*Total of Purchase Invoice Items That are split vs the value of all the assignments of these splits*/ " & _
                "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem, " & _
                "SplitTotals.SplitItemAssignments, " & _
                "SplitTotals.IdInvoiceAccount, " & _
                "SplitTotals.IdInvoiceItemType " & _
                "FROM PurchaseInvoiceItemAssignment INNER JOIN PurchaseInvoiceItem ON PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                "LEFT OUTER JOIN " & _
                "( " & _
                "/*For each split item, find out the total of its assigned parts*/ " & _
                "SELECT      PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink, " & _
                "SUM(ROUND(Quantity * SplitItemTotals.ItemTotal, 2)) AS SplitItemAssignments, " & _
                "IdInvoiceAccount, IdInvoiceItemType " & _
                "FROM PurchaseInvoiceItemAssignment LEFT OUTER JOIN " & _
                "( " & _
                "SELECT      (Uniteprice * Factor) AS ItemTotal, T2.IdPurchaseInvoiceItemAssignment " & _
                "FROM  PurchaseInvoiceItem T1 INNER JOIN PurchaseInvoiceItemAssignment T2 " & _
                "ON T1.IdPurchaseInvoiceItem = T2.IdPurchaseInvoiceItem " & _
                ") AS SplitItemTotals ON SplitItemTotals.IdPurchaseInvoiceItemAssignment = PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink " & _
                " " & _
                "WHERE PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink IN " & _
                "(/*All Circular references*/ " & _
                "SELECT IdPurchaseInvoiceItemAssignment " & _
                "FROM PurchaseInvoiceItemAssignment " & _
                "WHERE (IdPurchaseInvoiceItemAssignment = IdPurchaseInvoiceItemAssignmentLink) " & _
                ") AND PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignment <> PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink " & _
                "GROUP BY PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink, IdInvoiceAccount, IdInvoiceItemType " & _
                ") AS SplitTotals ON SplitTotals.IdPurchaseInvoiceItemAssignmentLink = PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink " & _
                "WHERE (PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignment = PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink) " & _
                ") AS AssignedSplitTotals ON AssignedSplitTotals.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                " " & _
                "UNION ALL " & _
                " " & _
                "/*Normal Item Assignments Totals*/ " & _
                "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem AS IdPurchaseInvoiceItem, " & _
                "AssignedTotals.Total AS Total, " & _
                "AssignedTotals.IdInvoiceAccount AS AssignedTotals_IdInvoiceAccount, " & _
                "AssignedTotals.IdInvoiceItemType AS AssignedTotals_IdInvoiceItemType, " & _
                "PurchaseInvoiceItem.IdVatType " & _
                " " & _
                "FROM PurchaseInvoiceItem INNER JOIN " & _
                "( " & _
                "SELECT IdPurchaseInvoiceItem, SUM(ROUND(Unitprice * Quantity, 2)) AS Total, PurchaseInvoiceItemAssignment.IdInvoiceAccount, PurchaseInvoiceItemAssignment.IdInvoiceItemType " & _
                "FROM dbo.PurchaseInvoiceItemAssignment " & _
                "WHERE IdPurchaseInvoiceItemAssignmentLink IS NULL " & _
                "GROUP BY IdPurchaseInvoiceItem, PurchaseInvoiceItemAssignment.IdInvoiceAccount, PurchaseInvoiceItemAssignment.IdInvoiceItemType " & _
                ") AS AssignedTotals ON AssignedTotals.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                ") AS X " & _
                "GROUP BY X.IdPurchaseInvoiceItem " & _
                ") AS AssignedTotals ON AssignedTotals.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                "WHERE ((Factor * Uniteprice) - AssignedTotals.AssignedTotal) <> 0 " & _
                " " & _
                "UNION ALL " & _
                " " & _
                "/*Completely Unassigned Lines*/ " & _
                "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem, " & _
                "(Factor * Uniteprice) AS Total, " & _
                "PurchaseInvoiceItem.IdInvoiceAccount, " & _
                "PurchaseInvoiceItem.IdInvoiceItemType, " & _
                "PurchaseInvoiceItem.IdVatType " & _
                "FROM PurchaseInvoiceItem " & _
                "WHERE NOT EXISTS " & _
                "(SELECT IdPurchaseInvoiceItem " & _
                "FROM PurchaseInvoiceItemAssignment " & _
                "WHERE PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem ) " & _
                ") AS Totals " & _
                " " & _
                "INNER JOIN PurchaseInvoiceItem ON PurchaseInvoiceItem.IdPurchaseInvoiceItem = Totals.IdPurchaseInvoiceItem " & _
                "INNER JOIN PurchaseInvoice ON PurchaseInvoice.IdPurchaseInvoice = PurchaseInvoiceItem.IdPurchaseInvoice " & _
                "LEFT OUTER JOIN Address ON PurchaseInvoice.IdAddressCreditor = Address.IdAddress " & _
                "LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = Totals.AssignedSplitTotals_IdInvoiceAccount AND Totals.IdVatType = VatType2InvoiceAccount.IdVatType LEFT OUTER JOIN VatType2InvoiceAccount2InvoiceItemType ON VatType2InvoiceAccount.IdVatType2InvoiceAccount = VatType2InvoiceAccount2InvoiceItemType.IdVatType2InvoiceAccount AND Totals.AssignedSplitTotals_IdInvoiceItemType = VatType2InvoiceAccount2InvoiceItemType.IdInvoiceItemType  " & _
                "WHERE Totals.SplitItemAssignments IS NOT NULL AND Totals.SplitItemAssignments > 0 AND PurchaseInvoice.IdPurchaseInvoice IN (" & CommaSeparatedString(IdPurchaseInvoices) & ") " & _
                "GROUP BY VatType2InvoiceAccount2InvoiceItemType.VatAccount,    PurchaseInvoice.IdPurchaseInvoice, " & _
                "Totals.AssignedSplitTotals_IdInvoiceAccount, " & _
                "Totals.AssignedSplitTotals_IdInvoiceItemType, " & _
                "Totals.IdVatType, " & _
                "dbo.GetVatFactor(Totals.IdVatType, Totals.AssignedSplitTotals_IdInvoiceItemType), " & _
                "PurchaseInvoice.Number, " & _
                "PurchaseInvoice.CustomNumber, " & _
                "PurchaseInvoice.DocumentDate, " & _
                "PurchaseInvoice.Caption, " & _
                "PurchaseInvoice.DocumentNumber, " & _
                "PurchaseInvoice.FirstPaymentDays, " & _
                "PurchaseInvoice.FirstPaymentDiscount, " & _
                "PurchaseInvoice.SecondPaymentDays, " & _
                "PurchaseInvoice.SecondPaymentDiscount, " & _
                "Address.VatId, " & _
                "Address.Vendornumber, " & _
                "VatType2InvoiceAccount.VatAccount " & _
                "HAVING ISNULL(SUM(ROUND(Totals.SplitItemAssignments, 2)), 0) <> 0 "

        ' Purchase rows come out in document number order, whatever UseCustomNumber says.
        sql = sql & " ORDER BY PurchaseInvoice.DocumentNumber"
        Return sql
    End Function

    ''' <summary>
    ''' Leaves PurchaseInvoiceDataTable as Nothing when no ids were given, so ProcessDataTable and
    ''' TotalRecords skip it.
    ''' </summary>
    Private Sub SetPurchaseInvoiceDataTable()
        Dim sql As String
        sql = ""
        If Not IdPurchaseInvoices Is Nothing Then
            sql = GetPurchaseInvoiceSQL()
            PurchaseInvoiceDataTable = Framework.Data.DataService.ExecuteDataSet(sql).Tables(0)
        End If
    End Sub

    ''' <summary>
    ''' Builds the closing totals field: "w" for a negative PriceTotal and "x" otherwise, then the
    ''' absolute total in cents, then "yz". Example: a PriceTotal of -1234.56 gives "w123456yz", and
    ''' 0 gives "x0yz".
    ''' </summary>
    Public Function GetTerminator() As String
        Dim strTerm As String = ""
        If PriceTotal < 0 Then
            strTerm = strTerm & "w"
        Else
            strTerm = strTerm & "x"
        End If
        ' Multiplying by 100 before rounding to 0 places turns the 2-place total into whole cents.
        strTerm = strTerm & RoundArithmetic((System.Math.Abs(PriceTotal) * 100), 0)
        strTerm = strTerm & "yz"
        Return strTerm
    End Function

    ''' <summary>
    ''' Finds the earliest and latest document dates across the selection and stores them as
    ''' "ddMMyy". Sales invoices and the parents of selected payments are read in one query, and
    ''' purchase invoice dates can only widen that range.
    ''' </summary>
    Public Sub SetFormatedDate()
        Dim strSQL As String = ""
        Dim strWhereCriteria1 As String = ""
        Dim strWhereCriteria2 As String = ""
        ' datStart holds the start (earliest) date and datEnd the end (latest) date.
        ' They begin far in the future and far in the past, so any purchase invoice date
        ' replaces them when no sales range was read.
        Dim datStart As New Date(2099, 1, 1), datEnd As New Date(1970, 1, 1)
        strSQL = "SELECT MIN(InvoiceDate) as startdate, MAX(InvoiceDate) as enddate FROM invoice "
        If Not IdInvoices Is Nothing AndAlso IdInvoices.Length > 0 Then
            strWhereCriteria1 = " Idinvoice IN(" + CommaSeparatedString(IdInvoices) + ") "
        End If
        If Not IdInvoicePayments Is Nothing AndAlso IdInvoicePayments.Length > 0 Then
            strWhereCriteria2 = " Idinvoice IN(SELECT InvoicePayment.Idinvoice FROM InvoicePayment WHERE IdInvoicePayment IN(" & CommaSeparatedString(IdInvoicePayments) & ")) "
        End If
        ' The WHERE clause joins whichever id lists are present. With neither list, no query runs
        ' and the defaults remain.
        If strWhereCriteria1.Length > 0 AndAlso strWhereCriteria2.Length = 0 Then
            strSQL = strSQL & " WHERE " & strWhereCriteria1
        ElseIf strWhereCriteria2.Length > 0 AndAlso strWhereCriteria1.Length = 0 Then
            strSQL = strSQL & " WHERE " & strWhereCriteria2
        ElseIf strWhereCriteria1.Length > 0 AndAlso strWhereCriteria2.Length > 0 Then
            strSQL = strSQL & " WHERE " & strWhereCriteria1 & " OR " & strWhereCriteria2
        End If
        If strWhereCriteria1.Length + strWhereCriteria2.Length > 0 Then
            Dim RdrDateRange As IDataReader
            RdrDateRange = Framework.Data.DataService.ExecuteReader(strSQL)
            If RdrDateRange.Read Then
                ' The earliest invoice date goes into datStart and the latest into datEnd.
                ' Payments contribute their parent invoice's InvoiceDate, not the payment
                ' date.
                datStart = CType(RdrDateRange("startdate"), Date)
                datEnd = CType(RdrDateRange("enddate"), Date)
            End If
            RdrDateRange.Close()
        End If

        If Not Me.IdPurchaseInvoices Is Nothing AndAlso Me.IdPurchaseInvoices.Length > 0 Then
            strSQL = "SELECT MIN(DocumentDate) as startdate, MAX(DocumentDate) as enddate FROM PurchaseInvoice WHERE IdPurchaseInvoice IN (" + CommaSeparatedString(IdPurchaseInvoices) + ")"
            Dim RdrDateRangePI As IDataReader
            RdrDateRangePI = Framework.Data.DataService.ExecuteReader(strSQL)
            If RdrDateRangePI.Read Then
                ' The minute comparison keeps the earlier start. With no sales selection, the
                ' far-future default is replaced by any purchase date, and the far-past end
                ' default likewise.
                If CType(RdrDateRangePI("startdate"), Date).Subtract(datStart).TotalMinutes < 0 Then
                    datStart = CType(RdrDateRangePI("startdate"), Date)
                End If
                If CType(RdrDateRangePI("enddate"), Date).Subtract(datEnd).TotalMinutes > 0 Then
                    datEnd = CType(RdrDateRangePI("enddate"), Date)
                End If
            End If
            RdrDateRangePI.Close()
        End If

        ' Day, month and two-digit year take two characters each, six in total, matching the fixed
        ' header fields.
        strStartdate = datStart.ToString("ddMMyy")
        strEnddate = datEnd.ToString("ddMMyy")
    End Sub

    ''' <summary>
    ''' Derived from the padding after the last record as 255 minus that padding, so a padding of
    ''' 212 gives 43. GetDatevData must run first; before that BytesUnusedInBlock is 0 and the
    ''' result is 255.
    ''' </summary>
    Public Function BytesUsedInBlock() As Integer
        Return 255 - BytesUnusedInBlock
    End Function

    ''' <summary>
    ''' Copies both output files into a new subfolder under Path, named from the current time in
    ''' day-month-year_hour-minute-second form. The working files stay in place.
    ''' </summary>
    Public Sub Archive()
        Dim dirInfo As New System.IO.DirectoryInfo(Path & "\DATEV_Archiv\" & Now.ToString("dd-MM-yyyy_hh-mm-ss"))
        dirInfo.Create()
        IO.File.Copy(Path & "\" & FILENAME1, dirInfo.FullName & "\" & FILENAME1)
        IO.File.Copy(Path & "\" & FILENAME2, dirInfo.FullName & "\" & FILENAME2)
    End Sub

    ''' <summary>
    ''' Moves earlier output aside. A file whose name starts with "DE", lacks "notej" and has a
    ''' numeric remainder above 1 gets ".notej" appended, so "DE002" becomes "DE002.notej". "DE001"
    ''' stays and is overwritten by Export, "DV01" does not match the prefix, and renamed files fail
    ''' the "notej" test.
    ''' </summary>
    Public Sub RenameFiles(ByVal path As String)
        Dim di As New System.IO.DirectoryInfo(path)
        Dim fiArr As System.IO.FileInfo() = di.GetFiles
        Dim Fi As System.IO.FileInfo
        For Each Fi In fiArr
            If Left(Fi.Name, 2) = "DE" And _
            InStr(Fi.Name, "notej") = 0 Then
                If IsNumeric(Mid(Fi.Name, 3)) Then
                    If CInt(Mid(Fi.Name, 3)) > 1 Then
                        ' Clears attributes such as read-only before the move.
                        Fi.Attributes = IO.FileAttributes.Normal
                        Fi.MoveTo(Fi.FullName & ".notej")
                    End If
                End If
            End If
        Next
    End Sub

    Public Overrides ReadOnly Property Author() As String
        Get
            Return "rentelin software gmbh"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Datev Buchungsexport nach DATEV-Spezifikation (OBE 7.Auflage/ März 2001)"
        End Get
    End Property

    ''' <summary>
    ''' Code page 850 is a single-byte encoding, so character counts in the builders equal byte
    ''' counts in the files, which the 256-character block padding relies on.
    ''' </summary>
    Public Overrides ReadOnly Property Encoding() As System.Text.Encoding
        Get
            Return System.Text.Encoding.GetEncoding(850)
        End Get
    End Property

    ''' <summary>
    ''' Display name of this exporter.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Datev"
    End Function

    Public Overrides ReadOnly Property Version() As String
        Get
            Return "4.0.1.1"
        End Get
    End Property

    ''' <summary>
    ''' Passes the arguments to the base class first, since the loading calls read the id arrays and
    ''' UseCustomNumber from it. This overload loads no purchase invoices, so that table stays
    ''' Nothing.
    ''' </summary>
    Public Overrides Sub Initialise(ByVal idInvoices() As Integer, ByVal idInvoicePayments() As Integer, ByVal vatFactor As Decimal, ByVal useCustomNumber As Boolean, ByVal path As String)
        MyBase.Initialise(idInvoices, idInvoicePayments, vatFactor, useCustomNumber, path)
        SetInvoiceDataTable()
        SetInvoicePaymentDataTable()
    End Sub

    ''' <summary>
    ''' Same as the other overload, with the purchase invoice ids passed on and their table loaded
    ''' as well.
    ''' </summary>
    Public Overrides Sub Initialise(ByVal idInvoices() As Integer, ByVal idInvoicePayments() As Integer, ByVal idPurchaseInvoices() As Integer, ByVal vatFactor As Decimal, ByVal useCustomNumber As Boolean, ByVal path As String)
        MyBase.Initialise(idInvoices, idInvoicePayments, idPurchaseInvoices, vatFactor, useCustomNumber, path)
        SetInvoiceDataTable()
        SetInvoicePaymentDataTable()
        SetPurchaseInvoiceDataTable()
    End Sub

    ''' <summary>
    ''' Returns the configuration template with three entries in a fixed order: advisor number,
    ''' client number, invoice number. Export reads stored values by that position, so reordering
    ''' the entries changes which field receives which value. Each Value starts empty, and Export
    ''' keeps its defaults until one is set.
    ''' </summary>
    Public Overrides Function GetConfigXML() As System.Xml.XmlNode
        Dim strBuild As New System.Text.StringBuilder
        strBuild.Append("<XMLConfig>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("<Config>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("<Caption>")
        strBuild.Append("Beraternummer")
        strBuild.Append("</Caption>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("<DataType>")
        strBuild.Append("String")
        strBuild.Append("</DataType>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("<Value>")
        strBuild.Append("")
        strBuild.Append("</Value>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("</Config>")

        strBuild.Append("<Config>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("<Caption>")
        strBuild.Append("Mandantennummer")
        strBuild.Append("</Caption>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("<DataType>")
        strBuild.Append("String")
        strBuild.Append("</DataType>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("<Value>")
        strBuild.Append("")
        strBuild.Append("</Value>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("</Config>")

        strBuild.Append("<Config>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("<Caption>")
        strBuild.Append("Abrechnungsnummer")
        strBuild.Append("</Caption>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("<DataType>")
        strBuild.Append("String")
        strBuild.Append("</DataType>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("<Value>")
        strBuild.Append("")
        strBuild.Append("</Value>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("</Config>")
        strBuild.Append(Environment.NewLine)
        strBuild.Append("</XMLConfig>")

        Dim XmlTemp As New System.Xml.XmlDocument
        XmlTemp.LoadXml(strBuild.ToString())

        Return XmlTemp.DocumentElement
    End Function

End Class
