' Exports the selected sales invoices, invoice payments and purchase invoices as one XML file,
' building each section from a database query and letting XMLRecord render every row. Export first
' runs Validate over invoices and payments, then ValidatePI when purchase invoices are selected,
' so any ValidationException stops the run before a file is created. Append then runs the three
' queries in a fixed order, and AppendRecords turns each row into an XMLRecord that writes into
' one shared StringBuilder. That text is written between GetHeader and the closing root tag into a
' file named after the current time, which Result then exposes.
Imports System.IO
Imports rentelin.Framework.Data
Imports rentelin.melbedor.InvoiceExport
Public Class Exporter
    Inherits ExporterBase

    ''' <summary>
    ''' Builds one query that returns, per invoice, its sum, debtor account, item count, custom
    ''' number and a missing-account flag, then hands each row to the row-level overload. The first
    ''' row that fails throws, so later rows are not checked.
    ''' </summary>
    Public Overrides Sub Validate()
        Dim strSQL As String = "select" & Environment.NewLine
        strSQL = strSQL & vbTab & "InvoiceSum," & Environment.NewLine
        strSQL = strSQL & vbTab & "AddressAccount," & Environment.NewLine
        ' Correlated count of the invoice's items; the row check rejects a result of 0 as
        ' NoInvoiceItems.
        strSQL = strSQL & vbTab & "(select count(IdInvoiceItem) from InvoiceItem ii where ii.IdInvoice=Invoice.IdInvoice) as InvoiceItemCount," & Environment.NewLine
        strSQL = strSQL & vbTab & "CustomNumber," & Environment.NewLine
        ' Yields 'True' only when none of the invoice's items has an account mapped for the
        ' invoice's VAT type, and NULL otherwise. An invoice with one mapped item and one unmapped
        ' item therefore passes this check.
        strSQL = strSQL & vbTab & "(select 'True' where not exists (select IdInvoiceItem from InvoiceItem ii INNER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = ii.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType where ii.IdInvoice=Invoice.IdInvoice)) as MissingInvoiceAccount" & Environment.NewLine
        strSQL = strSQL & "from" & Environment.NewLine
        strSQL = strSQL & vbTab & "Invoice" & Environment.NewLine
        strSQL = strSQL & "where" & Environment.NewLine
        ' The row set is the union of invoices listed in IdInvoices and invoices reached through
        ' the payments in IdInvoicePayments, so paid invoices are validated even when they are not
        ' exported as invoices.
        strSQL = strSQL & vbTab & "IdInvoice in (" & CommaSeparatedString(IdInvoices) & ") Or " & Environment.NewLine
        strSQL = strSQL & vbTab & "IdInvoice in (select " & Environment.NewLine
        strSQL = strSQL & vbTab & vbTab & "IdInvoice " & Environment.NewLine
        strSQL = strSQL & vbTab & "from InvoicePayment ip " & Environment.NewLine
        strSQL = strSQL & vbTab & "where ip.IdInvoice=IdInvoice and " & Environment.NewLine
        strSQL = strSQL & vbTab & "IdInvoicePayment in (" & CommaSeparatedString(IdInvoicePayments) & "))"

        Dim dataReader As IDataReader = Nothing
        Try
            ' The reader is closed in the Finally block, so it is released whether the loop ends
            ' normally or a ValidationException leaves it.
            dataReader = DataService.ExecuteReader(strSQL)
            Do While dataReader.Read
                Validate(dataReader)

            Loop
        Finally
            dataReader.Close()
        End Try

    End Sub
    ''' <summary>
    ''' The checks run in a fixed order, and that order decides which error is reported when several
    ''' apply. A zero-sum invoice with no debtor account reports ZeroSum, not NoDebitorAccount.
    ''' </summary>
    Public Overloads Sub Validate(ByVal dataReader As IDataReader)
        If CDec(dataReader("InvoiceSum")) = 0 Then Throw New ValidationException(e_ValidationError.ZeroSum)
        If dataReader("AddressAccount") Is DBNull.Value Then Throw New ValidationException(e_ValidationError.NoDebitorAccount)
        If CInt(dataReader("InvoiceItemCount")) = 0 Then Throw New ValidationException(e_ValidationError.NoInvoiceItems)
        ' The custom number is required only when the export numbers records by it. Both NULL and
        ' an empty string count as missing.
        If UseCustomNumber Then
            If dataReader("CustomNumber") Is DBNull.Value OrElse Len(CStr(dataReader("CustomNumber"))) = 0 Then
                Throw New ValidationException(e_ValidationError.MissingCustomNumber)
            End If
        End If
        ' A non-NULL value means the subquery produced 'True', meaning no item of this invoice
        ' maps to an account for its VAT type.
        If dataReader("MissingInvoiceAccount") IsNot DBNull.Value Then Throw New ValidationException(e_ValidationError.MissingAccount)
    End Sub
    ''' <summary>
    ''' Validates purchase invoices against the same query that AppendPurchaseInvoices exports, so
    ''' the checked rows are exactly the rows that will be written. It then checks that the selected
    ''' purchase invoices have items.
    ''' </summary>
    Public Overrides Sub ValidatePI()
        Dim strSQL As String = GetPurchaseInvoiceSQL()

        Dim dataReader As IDataReader = Nothing
        Try
            dataReader = DataService.ExecuteReader(strSQL)
            Do While dataReader.Read
                ValidatePI(dataReader)

            Loop
        Finally
            dataReader.Close()
        End Try

        ' Counts items grouped per selected purchase invoice; the scalar is converted with CInt,
        ' and a value of zero raises NoInvoiceItems.
        Dim itemsFound As Integer = CInt(DataService.ExecuteScalar("SELECT ISNULL(COUNT(*), 0) FROM PurchaseInvoiceItem " & _
                                "WHERE IdPurchaseInvoice IN (" & CommaSeparatedString(IdPurchaseInvoices) & ") " & _
                                "GROUP BY IdPurchaseInvoice "))
        If itemsFound = 0 Then Throw New ValidationException(e_ValidationError.NoInvoiceItems)

    End Sub

    ''' <summary>
    ''' Reuses the sales-invoice error codes for purchase rows. Here Price is the summed amount of
    ''' one account/item-type/VAT group, AddressAccount is the vendor number and Number is the
    ''' document number.
    ''' </summary>
    Private Overloads Sub ValidatePI(ByVal dataReader As IDataReader)
        If CDec(dataReader("Price")) = 0 Then Throw New ValidationException(e_ValidationError.ZeroSum)
        If dataReader("AddressAccount") Is DBNull.Value Then Throw New ValidationException(e_ValidationError.NoDebitorAccount)
        ' A missing or empty document number is reported as MissingCustomNumber, the same code the
        ' sales check uses for custom numbers.
        If dataReader("Number") Is DBNull.Value OrElse Len(dataReader("Number")) = 0 Then Throw New ValidationException(e_ValidationError.MissingCustomNumber)
        ' VatAccount comes from the mapping chosen inside GetPurchaseInvoiceSQL, so NULL means no
        ' account mapping matched this group.
        If dataReader("VatAccount") Is DBNull.Value Then Throw New ValidationException(e_ValidationError.MissingAccount)
        ' Caption is aliased to the document number in the query; ToString turns a DBNull into an
        ' empty string, which passes the character check below.
        Dim caption As String = dataReader("Caption").ToString
        ' Any one of the listed characters in the caption rejects the row. For example "RE-17/4"
        ' passes and "RE[17]" fails. To allow or forbid another character, remove or add its
        ' IndexOf clause here.
        If caption.IndexOf("^") > -1 OrElse _
            caption.IndexOf("°") > -1 OrElse _
            caption.IndexOf("§") > -1 OrElse _
            caption.IndexOf("²") > -1 OrElse _
            caption.IndexOf("³") > -1 OrElse _
            caption.IndexOf("{") > -1 OrElse _
            caption.IndexOf("}") > -1 OrElse _
            caption.IndexOf("[") > -1 OrElse _
            caption.IndexOf("]") > -1 OrElse _
            caption.IndexOf("\") > -1 OrElse _
            caption.IndexOf("~") > -1 OrElse _
            caption.IndexOf("|") > -1 OrElse _
            caption.IndexOf("`") > -1 OrElse _
            caption.IndexOf("´") > -1 Then
            Throw New ValidationException(e_ValidationError.MisplacedCharacter)
        End If
    End Sub
    ''' <summary>
    ''' Every check runs before the output file is opened, so a failed validation leaves no partial
    ''' file behind. Validate always runs, even when only purchase invoices are selected.
    ''' </summary>
    Public Overrides Sub Export()
        Validate()

        ' Purchase validation is skipped for a Nothing or empty array, because ValidatePI would
        ' otherwise query with an empty IN list.
        If IdPurchaseInvoices IsNot Nothing AndAlso IdPurchaseInvoices.Length > 0 Then
            ValidatePI()
        End If

        ' Path comes from ExporterBase and must already exist; no directory is created.
        If Not Directory.Exists(Path) Then Throw New Exception("Output path does not exist.")

        ' The file name uses the local time down to the second without zero padding. Month 3, day
        ' 7 and hour 9 appear as "_3_7_9_". Two exports in the same second get the same name, and
        ' FileMode.Create truncates the earlier file.
        Dim outputFileName As String = GetOutputFileName(Path)
        ' Result is assigned before writing, so callers can read the target file from it after
        ' Export returns.
        _Result = New FileInfo(outputFileName)

        Dim stringBuilder As New System.Text.StringBuilder
        ' The whole body is built in memory before the file is opened, so a query failure here
        ' also leaves no file.
        Append(stringBuilder)

        ' The file is opened exclusively, and the writer uses the Encoding property, which matches
        ' the utf-8 declaration that GetHeader writes.
        Dim streamWriter As New StreamWriter(Result.Open(FileMode.Create, FileAccess.Write, FileShare.None), Encoding)
        streamWriter.Write(GetHeader)
        streamWriter.Write(stringBuilder)
        ' Closes the root element that GetHeader opened. Records appended between the two must
        ' form well-formed children of it.
        streamWriter.Write("</Rechnungsexport>")
        ' Closing the writer flushes the buffered text and closes the underlying file stream.
        streamWriter.Close()
    End Sub
    ''' <summary>
    ''' Puts the XML declaration in front of the root opening tag; the declaration must stay the
    ''' very first text in the file.
    ''' </summary>
    Private Function GetHeader() As String
        Dim result As String = "<Rechnungsexport>"
        result = "<?xml version=""1.0"" encoding=""utf-8"" ?>" & Environment.NewLine & result
        Return result
    End Function

    ''' <summary>
    ''' Holds the file that Export writes; it stays Nothing until Export has passed validation and
    ''' the path check.
    ''' </summary>
    Private _Result As FileInfo
    Public ReadOnly Property Result() As FileInfo
        Get
            Return Me._Result
        End Get
    End Property

    ''' <summary>
    ''' Joins year, month, day, hour, minute and second of the local clock with underscores; each
    ''' part is read from Now separately.
    ''' </summary>
    Private Function GetOutputFileName() As String
        Return Now.Year & "_" & Now.Month & "_" & _
            Now.Day & "_" & Now.Hour & "_" & _
            Now.Minute & "_" & Now.Second
    End Function

    ''' <summary>
    ''' Joins the folder, the timestamp and the .xml extension with a backslash separator.
    ''' </summary>
    Private Function GetOutputFileName(ByVal outputPath As String) As String
        Return outputPath & "\" & GetOutputFileName() & ".xml"
    End Function
    ''' <summary>
    ''' Returns the fixed label "XML" as this exporter's string form.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "XML"
    End Function
    ''' <summary>
    ''' Fixes the section order in the output: sales invoices, then payments, then purchase
    ''' invoices. Each section is skipped when its ID list is absent, and all three write into the
    ''' same builder.
    ''' </summary>
    Public Sub Append(ByVal stringBuilder As System.Text.StringBuilder)
        AppendInvoices(stringBuilder)
        AppendInvoicePayments(stringBuilder)
        AppendPurchaseInvoices(stringBuilder)
    End Sub
    ''' <summary>
    ''' Emits one record per invoice and VAT account. Item amounts are rounded to 2 places before
    ''' summing, so 10.005 × 1 × 3 × 1 contributes 30.02, not 30.015. An invoice with no items still
    ''' yields a row with Price 0, because of the outer joins and ISNULL.
    ''' </summary>
    Private Sub AppendInvoices(ByVal stringBuilder As System.Text.StringBuilder)
        ' An empty selection exits before any query is built.
        If IdInvoices.Length = 0 Then Exit Sub
        Dim strSQL As String

        ' With VAT on invoice items, the account comes from the per-item-type mapping and
        ' VatFactor is the item's TaxFactor in percent: a TaxFactor of 0.07 becomes 7.
        If rentelin.melbedor.Settings.Session.PrgSet.blnVatOnInvoiceItem Then
            strSQL = "SELECT " & _
                "VatType2InvoiceAccount2InvoiceItemType.VatAccount AS VatAccount, " & _
                "invoice.Idinvoice AS Idinvoice, " & _
                "invoiceItem.TaxFactor * 100 AS VatFactor, " & _
                "PaymentCondition.FirstDays, " & _
                "PaymentCondition.FirstPercent, " & _
                "PaymentCondition.NextDays, " & _
                "PaymentCondition.NextPercent, " & _
                "invoice.addressAccount, " & _
                "invoice.IdInvoiceType as IdInvoiceType, " & _
                "invoice.VatId AS VatId, " & _
                "invoice.Number AS Number, " & _
                "invoice.InvoiceDate AS InvoiceDate, " & _
                "ISNULL(SUM(ROUND(InvoiceItem.Price * InvoiceItem.Factor * InvoiceItem.CommitmentDays * InvoiceItem.AllowanceFactor, 2)),0)" & _
                " AS Price, " & _
                "Invoice.Caption AS Caption, " & _
                "invoice.CustomNumber AS CustomNumber " & _
            "FROM Invoice " & _
                "LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & _
                "LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice " & _
                "LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType " & _
                "LEFT OUTER JOIN VatType2InvoiceAccount2InvoiceItemType ON VatType2InvoiceAccount.IdVatType2InvoiceAccount = VatType2InvoiceAccount2InvoiceItemType.IdVatType2InvoiceAccount AND InvoiceItem.IdInvoiceItemType = VatType2InvoiceAccount2InvoiceItemType.IdInvoiceItemType " & _
    Environment.NewLine & "WHERE invoice.Idinvoice IN(" & _
            CommaSeparatedString(IdInvoices) & _
            ") " & _
            "GROUP BY invoice.Idinvoice, invoice.VatFactor, VatType2InvoiceAccount.VatAccount, invoice.addressAccount, invoice.IdInvoiceType, invoice.VatId, invoice.Number, invoice.InvoiceDate, invoice.Caption, invoice.CustomNumber, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent"
        Else
            ' Without VAT on items, the account comes from the invoice-account mapping for the
            ' invoice's VAT type, and VatFactor is taken from the invoice as stored.
            strSQL = "SELECT " & _
                "VatType2InvoiceAccount.VatAccount AS VatAccount, " & _
                "invoice.Idinvoice AS Idinvoice, " & _
                "invoice.VatFactor, " & _
                "PaymentCondition.FirstDays, " & _
                "PaymentCondition.FirstPercent, " & _
                "PaymentCondition.NextDays, " & _
                "PaymentCondition.NextPercent, " & _
                "invoice.addressAccount, " & _
                "invoice.IdInvoiceType as IdInvoiceType, " & _
                "invoice.VatId AS VatId, " & _
                "invoice.Number AS Number, " & _
                "invoice.InvoiceDate AS InvoiceDate, " & _
                "ISNULL(SUM(ROUND(InvoiceItem.Price * InvoiceItem.Factor * InvoiceItem.CommitmentDays * InvoiceItem.AllowanceFactor, 2)),0)" & _
                " AS Price, " & _
                "Invoice.Caption AS Caption, " & _
                "invoice.CustomNumber AS CustomNumber " & _
            "FROM Invoice " & _
                "LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & _
                "LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice " & _
                "LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType " & _
                "WHERE invoice.Idinvoice IN(" & _
                CommaSeparatedString(IdInvoices) & _
                ") " & _
            "GROUP BY invoice.Idinvoice, invoice.VatFactor, VatType2InvoiceAccount.VatAccount, invoice.addressAccount, invoice.IdInvoiceType, invoice.VatId, invoice.Number, invoice.InvoiceDate, invoice.Caption, invoice.CustomNumber, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent"
        End If

        ' The sort key follows UseCustomNumber, the same flag passed to XMLRecord, so records
        ' appear in the order of the number they carry.
        If Not UseCustomNumber Then
            strSQL = strSQL & " ORDER BY invoice.Number"
        Else
            strSQL = strSQL & " ORDER BY invoice.CustomNumber"

        End If
        ' RecordType.Invoice tells XMLRecord how to interpret this row layout.
        AppendRecords(stringBuilder, strSQL, RecordType.Invoice)

    End Sub
    ''' <summary>
    ''' Emits one record per selected payment, reusing the invoice's data but dated with the payment
    ''' date. Price is the negated payment amount: 150 becomes -150, and NULL becomes 0. The inner
    ''' join on PaymentCondition means a payment whose invoice has no payment condition yields no
    ''' record.
    ''' </summary>
    Private Sub AppendInvoicePayments(ByVal stringBuilder As System.Text.StringBuilder)
        If IdInvoicePayments Is Nothing Then Exit Sub

        Dim strSQL As String
        strSQL = "SELECT " & _
            "invoice.Idinvoice AS Idinvoice, " & _
            "invoice.VatFactor, " & _
            "PaymentCondition.FirstDays, " & _
            "PaymentCondition.FirstPercent, " & _
            "PaymentCondition.NextDays, " & _
            "PaymentCondition.NextPercent, " & _
            "invoice.addressAccount, " & _
            "invoice.IdInvoiceType AS IdInvoiceType, " & _
            "invoice.VatId AS VatId, " & _
            "invoice.addressAccount AS addressAccount, " & _
            "invoice.Number AS Number, " & _
            "InvoicePayment.AmountDate AS InvoiceDate, " & _
            "ISNULL(InvoicePayment.Amount, 0) * -1 AS Price, " & _
            "invoice.Caption AS Caption, " & _
            "invoice.CustomNumber AS CustomNumber, " & _
            "InvoicePayment.IdInvoicePayment, " & _
            "InvoicePayment.CashAccount AS CashAccount " & _
            "FROM invoice " & _
            "INNER JOIN PaymentCondition ON invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & _
            "INNER JOIN InvoicePayment ON invoice.Idinvoice = InvoicePayment.Idinvoice " & _
            "WHERE (InvoicePayment.IdInvoicePayment IN (" & _
            CommaSeparatedString(IdInvoicePayments) & _
            "))"

        ' Same ordering rule as the invoice section, so payments follow invoice numbers or custom
        ' numbers consistently.
        If Not UseCustomNumber Then
            strSQL = strSQL & " ORDER BY invoice.Number"
        Else
            strSQL = strSQL & " ORDER BY invoice.CustomNumber"
        End If

        AppendRecords(stringBuilder, strSQL, RecordType.InvoicePayment)
    End Sub
    ''' <summary>
    ''' Only a Nothing array skips this section; the query text is the same one ValidatePI has
    ''' already checked.
    ''' </summary>
    Private Sub AppendPurchaseInvoices(ByVal stringBuilder As System.Text.StringBuilder)
        Dim strSQL As String = ""
        If IdPurchaseInvoices IsNot Nothing Then
            strSQL = GetPurchaseInvoiceSQL()
            AppendRecords(stringBuilder, strSQL, RecordType.PurchaseInvoice)
        End If
    End Sub

    ''' <summary>
    ''' Builds the purchase-invoice query. Its derived table Totals unions, per item, the
    ''' split-assignment totals, the normal assignments (those with no link), the remainder of
    ''' partly assigned items, and fully unassigned items. The UNION takes its column names from the
    ''' first branch, so every branch's amount is read as SplitItemAssignments and its account and
    ''' type as the AssignedSplitTotals_ columns.
    ''' </summary>
    Private Function GetPurchaseInvoiceSQL() As String
        Dim strSQL As String
        ' Example: an item with Factor 2 and Uniteprice 50 totals 100. A normal assignment of 60
        ' adds a 60 row on its own account, and the remainder branch adds 40 on the item's own
        ' account. An item with no assignments adds 100. Only positive amounts survive the WHERE
        ' clause, and HAVING drops groups that sum to 0. The VAT account and factor switch on the
        ' stored property 'invoice.vatoninvoiceitem', not on the session setting used for sales
        ' invoices. Every row carries IdInvoiceType 4.
        strSQL = "SELECT " & _
        " CASE WHEN (select CAST(Value AS NVARCHAR(10)) from properties where name = 'invoice.vatoninvoiceitem') = 'True' THEN VatType2InvoiceAccount2InvoiceItemType.VatAccount ELSE VatType2InvoiceAccount.VatAccount END AS VatAccount, " & _
        "PurchaseInvoice.IdPurchaseInvoice, " & _
        "SUM(ROUND(Totals.SplitItemAssignments, 2)) AS Price, " & _
        "Totals.AssignedSplitTotals_IdInvoiceAccount AS IdInvoiceAccount, " & _
        "Totals.AssignedSplitTotals_IdInvoiceItemType AS IdInvoiceItemType, " & _
        "Totals.IdVatType, " & _
        "(CASE WHEN (select CAST(Value AS NVARCHAR(10)) from properties where name = 'invoice.vatoninvoiceitem') = 'True' THEN dbo.GetVatFactor(Totals.IdVatType, Totals.AssignedSplitTotals_IdInvoiceItemType) ELSE (SELECT SUM(vatarea2vattype.Value) FROM vatarea2vattype WHERE vatarea2vattype.IdVatType = Totals.IdVatType) END) * 100 AS VatFactor, " & _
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
        "PurchaseInvoice.DocumentNumber as Caption " & _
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
    "GROUP BY VatType2InvoiceAccount2InvoiceItemType.VatAccount, " & _
    "   PurchaseInvoice.IdPurchaseInvoice, " & _
    "Totals.AssignedSplitTotals_IdInvoiceAccount, " & _
    "Totals.AssignedSplitTotals_IdInvoiceItemType, " & _
    "Totals.IdVatType, " & _
    "dbo.GetVatFactor(Totals.IdVatType, Totals.AssignedSplitTotals_IdInvoiceItemType), " & _
    "PurchaseInvoice.Number, " & _
    "PurchaseInvoice.CustomNumber, " & _
    "PurchaseInvoice.DocumentDate, " & _
    "PurchaseInvoice.DocumentNumber, " & _
    "PurchaseInvoice.FirstPaymentDays, " & _
    "PurchaseInvoice.FirstPaymentDiscount, " & _
    "PurchaseInvoice.SecondPaymentDays, " & _
    "PurchaseInvoice.SecondPaymentDiscount, " & _
    "Address.VatId, " & _
    "Address.Vendornumber, " & _
    "VatType2InvoiceAccount.VatAccount " & _
    "HAVING ISNULL(SUM(ROUND(Totals.SplitItemAssignments, 2)), 0) <> 0 "

        ' The ORDER BY is appended after the HAVING clause, so callers receive rows sorted by
        ' document number.
        strSQL = strSQL & " ORDER BY PurchaseInvoice.DocumentNumber"
        Return strSQL
    End Function
    ''' <summary>
    ''' Opens a reader on the given query and turns each row, in query order, into an XMLRecord.
    ''' Each record receives the record type plus VatFactor and UseCustomNumber from the base class,
    ''' and appends its own markup.
    ''' </summary>
    Private Sub AppendRecords(ByVal stringBuilder As System.Text.StringBuilder, ByVal SQL As String, ByVal textRecordType As RecordType)
        Dim dataReader As IDataReader = Nothing
        Try
            dataReader = DataService.ExecuteReader(SQL)
            Do While dataReader.Read
                Dim xmlRecord As New XMLRecord(dataReader, textRecordType, VatFactor, UseCustomNumber)
                xmlRecord.Append(stringBuilder)

            Loop
        Finally
            ' Releases the reader even when an XMLRecord throws partway through the rows.
            dataReader.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Descriptive metadata that ExporterBase consumers read alongside ToString.
    ''' </summary>
    Public Overrides ReadOnly Property Author() As String
        Get
            Return "Northwind Data Services"
        End Get
    End Property
    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Einfacher XML Buchungsexport"
        End Get
    End Property
    ''' <summary>
    ''' Export uses this encoding for the StreamWriter; keep it consistent with the encoding named
    ''' in GetHeader's declaration.
    ''' </summary>
    Public Overrides ReadOnly Property Encoding() As System.Text.Encoding
        Get
            Return Text.Encoding.UTF8
        End Get
    End Property
    Public Overrides ReadOnly Property Version() As String
        Get
            Return "4.0.2.2"
        End Get
    End Property

    ''' <summary>
    ''' This exporter has no configuration, so it supplies no configuration node.
    ''' </summary>
    Public Overrides Function GetConfigXML() As System.Xml.XmlNode
        Return Nothing
    End Function
End Class
