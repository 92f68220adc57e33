' Exports the selected invoices and invoice payments as one CSV text file in a given output
' folder. Export checks every affected invoice against the database first, then loads seven
' configuration values from a global XML setting into a shared array. Append builds the whole file
' text in memory from an invoice query and a payment query, and only then is the file opened and
' written in one pass with the Windows-1252 encoding. AppendRecords streams each result set and
' writes records according to how the invoice, project and job ids change between consecutive
' rows. GetConfigXML produces the default settings in the order whose positions Export reads.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Xml
Imports rentelin.Framework.Data
Imports rentelin.melbedor.Settings.Session

Public Class Exporter
    Inherits rentelin.melbedor.InvoiceExport.ExporterBase

    ''' <summary>
    ''' Holds seven values (indices 0 to 6), filled by Export and passed to every AppendOH call. The
    ''' field lives on the instance and is never cleared, so a slot that a later Export fails to
    ''' read keeps its earlier value, or Nothing on the first run.
    ''' </summary>
    Dim strXMLStrings(6) As String

    Public Overrides ReadOnly Property Author() As String
        Get
            Return "rentelin software gmbh"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "VISMA Export"
        End Get
    End Property

    Public Overrides ReadOnly Property Encoding() As System.Text.Encoding
        Get
            ' Code page 1252 is the Windows Western European single-byte encoding; Export passes
            ' it to the StreamWriter, so it decides the bytes of the output file.
            Return System.Text.Encoding.GetEncoding(1252)
        End Get
    End Property

    Public Overrides Sub Export()
        ' Validation runs before the path check and before any file is touched, so a
        ' ValidationException leaves an existing export file as it was.
        Validate()

        If Not Directory.Exists(Path) Then Throw New Exception("Output path does not exist.")

        ' The name is fixed, so every export to the same folder targets the same file.
        Dim strFileName As String = GetOutputFileName(Path)

        ' XMLConfig lesen
        Dim docConfig As New XmlDocument
        Dim nodeConfig As XmlNode

        nodeConfig = docConfig.CreateElement("XMLConfig")
        ' The stored setting is parsed as the children of a fresh wrapper element, and its entries
        ' are then addressed by position. Text that is not well-formed XML throws here, outside
        ' the Try below, and aborts the export.
        nodeConfig.InnerXml = GetGlobalProperty("InvoiceExport.XMLConfig")

        ' A missing entry, or an entry without a Value child, makes its line throw. The empty
        ' Catch then stops filling at that slot and the export goes on with the remaining slots
        ' unchanged.
        Try
            strXMLStrings(0) = nodeConfig.ChildNodes(0).SelectSingleNode("Value").InnerText
            strXMLStrings(1) = nodeConfig.ChildNodes(1).SelectSingleNode("Value").InnerText
            strXMLStrings(2) = nodeConfig.ChildNodes(2).SelectSingleNode("Value").InnerText
            strXMLStrings(3) = nodeConfig.ChildNodes(3).SelectSingleNode("Value").InnerText
            strXMLStrings(4) = nodeConfig.ChildNodes(4).SelectSingleNode("Value").InnerText
            strXMLStrings(5) = nodeConfig.ChildNodes(5).SelectSingleNode("Value").InnerText
            strXMLStrings(6) = nodeConfig.ChildNodes(6).SelectSingleNode("Value").InnerText
        Catch
        End Try


        ' Result points at the target before anything is written. FileMode.Create below truncates
        ' an existing file of this name.
        _Result = New FileInfo(strFileName)

        Dim stringBuilder As New Text.StringBuilder

        ' The whole text is built before the file is opened, so a failing query leaves the
        ' previous file intact.
        Append(stringBuilder)

        ' FileShare.None keeps other processes out of the file while it is written. Close in the
        ' Finally flushes the writer and releases the handle even if Write throws.
        Dim streamWriter As New StreamWriter(Result.Open(FileMode.Create, FileAccess.Write, FileShare.None), Me.Encoding)
        Try
            streamWriter.Write(stringBuilder)
        Finally
            streamWriter.Close()
        End Try
    End Sub

    Private _Result As FileInfo
    ''' <summary>
    ''' Stays Nothing until an Export call gets past validation and the path check.
    ''' </summary>
    Public Overloads ReadOnly Property Result() As FileInfo
        Get
            Return _Result
        End Get
    End Property

    Private Overloads Function GetOutputFileName() As String
        Return "Visma Global"
    End Function

    Private Overloads Function GetOutputFileName(ByVal outputPath As String) As String
        ' A path "C:\out" gives "C:\out\Visma Global.csv".
        Return outputPath & "\" & GetOutputFileName() & ".csv"
    End Function

    ''' <summary>
    ''' Invoice records always come before payment records in the output. This method neither
    ''' validates nor reloads the configuration, so it uses whatever strXMLStrings holds from the
    ''' last Export.
    ''' </summary>
    Public Overloads Sub Append(ByVal stringBuilder As System.Text.StringBuilder)
        AppendInvoices(stringBuilder)
        AppendInvoicePayments(stringBuilder)
    End Sub

    Private Sub AppendInvoices(ByVal stringBuilder As System.Text.StringBuilder)
        ' IdInvoices must not be Nothing, since its Length is read here. An empty array writes no
        ' invoice records.
        If IdInvoices.Length = 0 Then Exit Sub

        Dim strSQL As String

        ' The two queries differ only in where VatAccount and VatFactor come from. With VAT per
        ' item, the account is also matched on the item type and the factor is the item's
        ' TaxFactor. Otherwise the invoice-level account and VatFactor are used. The LEFT JOIN on
        ' InvoiceItem gives one row per item. An invoice without items still yields one row, whose
        ' computed Price falls back to 0. For example, a Price of 100, 3 CommitmentDays and an
        ' AllowanceFactor of 0.9 give a computed Price of 270.
        If PrgSet.blnVatOnInvoiceItem = True Then
            strSQL = "SELECT " & _
                                    "VatType2InvoiceAccount2InvoiceItemType.VatAccount AS VatAccount, " & _
                                    "invoice.Idinvoice AS Idinvoice, " & _
                                "invoiceitem.TaxFactor AS VatFactor, " & _
                                    "PaymentCondition.FirstDays, " & _
                                    "PaymentCondition.FirstPercent, " & _
                                    "PaymentCondition.NextDays, " & _
                                    "PaymentCondition.NextPercent, " & _
                                    "invoice.addressAccount, " & _
                                    "invoice.IdInvoiceType as IdInvoiceType, " & _
                                    "invoice.VatId AS VatId, " & _
                                    "invoice.Number AS Number, " & _
                                    "invoice.InvoiceDate AS InvoiceDate, " & _
                                    "Invoice.InvoiceSum, " & _
                                    "ISNULL(InvoiceItem.Price * InvoiceItem.CommitmentDays * InvoiceItem.AllowanceFactor, 0) as Price, " & _
                                    "InvoiceItem.Factor as Factor, " & _
                                    "InvoiceItem.AllowanceFactor, " & _
                                    "invoiceitem.Caption AS InvoiceItemCaption, " & _
                                    "invoice.Caption AS Caption, " & _
                                    "invoice.CustomNumber AS CustomNumber, " & _
                                    "UserAddress.Number AS [UserNumber], " & _
                                    "UserAddress.CustomNumber AS [UserCustomNumber], " & _
                                    "VatType.Caption AS VatCaption, " & _
                                    "ISNULL(invoice.Name1, '') AS Name1, " & _
                                    "ISNULL(invoice.Name2, '') AS Name2, " & _
                                    "ISNULL(invoice.street, '') AS Street, " & _
                                    "ISNULL(invoice.zipcode, '') AS ZipCode, " & _
                                    "ISNULL(invoice.city, '') AS City, " & _
                                    "ISNULL(invoice.Country, '') AS Country, " & _
                                    "ISNULL(invoice.state, '') AS State, " & _
                                    "PaymentCondition.Caption AS PaymentCaption, " & _
                                    "[User].Firstname + ' ' + [User].Surname AS [UserName], " & _
                                    "(SELECT COUNT(*) FROM InvoiceItem WHERE InvoiceItem.IdInvoice = Invoice.IdInvoice) AS CountLines, " & _
                                    "InvoiceItem.Price, " & _
                                    "InvoiceItem.Factor, " & _
                                    "InvoiceItem.CommitmentDays, " & _
                                    "InvoiceItem.AllowanceFactor, " & _
                                    "invoice.idstock, " & _
                                    "invoiceitem.idproject, " & _
                                    "invoiceitem.idjob, " & _
                                    "project.caption AS [PjCaption], " & _
                                    "project.StartDate AS [PjStart], " & _
                                    "project.EndDate AS [PjEnd], " & _
                                    "job.caption AS [JbCaption], " & _
                                    "Job.DayTimeOut AS [JbStart], " & _
                                    "job.DayTimeDelayBack AS [JbEnd] " & _
                               "FROM Invoice " & _
                               "LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & _
                               "LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice " & _
                               "LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType " & _
                               "LEFT OUTER JOIN VatType2InvoiceAccount2InvoiceItemType ON VatType2InvoiceAccount.IdVatType2InvoiceAccount = VatType2InvoiceAccount2InvoiceItemType.IdVatType2InvoiceAccount AND InvoiceItem.IdInvoiceItemType = VatType2InvoiceAccount2InvoiceItemType.IdInvoiceItemType " & _
                               "LEFT OUTER JOIN VatType ON Invoice.IdVatType = VatType.IdVatType " & _
                               "LEFT OUTER JOIN [User] ON Invoice.IdUser = [User].IdUser  LEFT OUTER JOIN Address UserAddress ON [User].IdAddress = UserAddress.IdAddress " & _
                               "LEFT OUTER JOIN Project ON InvoiceItem.IdProject = Project.IdProject " & _
                               "LEFT OUTER JOIN Job ON InvoiceItem.IdJob = Job.IdJob " & _
                               "WHERE invoice.Idinvoice IN(" & CommaSeparatedString(IdInvoices) & ") "

        Else

            ' Same columns and joins as the branch above, except that the join to
            ' VatType2InvoiceAccount2InvoiceItemType is absent.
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
                                    "Invoice.InvoiceSum, " & _
                                    "ISNULL(InvoiceItem.Price * InvoiceItem.CommitmentDays * InvoiceItem.AllowanceFactor, 0) as Price, " & _
                                    "InvoiceItem.Factor as Factor, " & _
                                    "InvoiceItem.AllowanceFactor, " & _
                                    "invoiceitem.Caption AS InvoiceItemCaption, " & _
                                    "invoice.Caption AS Caption, " & _
                                    "invoice.CustomNumber AS CustomNumber, " & _
                                    "UserAddress.Number AS [UserNumber], " & _
                                    "UserAddress.CustomNumber AS [UserCustomNumber], " & _
                                    "VatType.Caption AS VatCaption, " & _
                                    "ISNULL(invoice.Name1, '') AS Name1, " & _
                                    "ISNULL(invoice.Name2, '') AS Name2, " & _
                                    "ISNULL(invoice.street, '') AS Street, " & _
                                    "ISNULL(invoice.zipcode, '') AS ZipCode, " & _
                                    "ISNULL(invoice.city, '') AS City, " & _
                                    "ISNULL(invoice.Country, '') AS Country, " & _
                                    "ISNULL(invoice.state, '') AS State, " & _
                                    "PaymentCondition.Caption AS PaymentCaption, " & _
                                    "[User].Firstname + ' ' + [User].Surname AS [UserName], " & _
                                    "(SELECT COUNT(*) FROM InvoiceItem WHERE InvoiceItem.IdInvoice = Invoice.IdInvoice) AS CountLines, " & _
                                    "InvoiceItem.Price, " & _
                                    "InvoiceItem.Factor, " & _
                                    "InvoiceItem.CommitmentDays, " & _
                                    "InvoiceItem.AllowanceFactor, " & _
                                    "invoice.idstock, " & _
                                    "invoiceitem.idproject, " & _
                                    "invoiceitem.idjob, " & _
                                    "project.caption AS [PjCaption], " & _
                                    "project.StartDate AS [PjStart], " & _
                                    "project.EndDate AS [PjEnd], " & _
                                    "job.caption AS [JbCaption], " & _
                                    "Job.DayTimeOut AS [JbStart], " & _
                                    "job.DayTimeDelayBack AS [JbEnd] " & _
                               "FROM Invoice " & _
                               "LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & _
                               "LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice " & _
                               "LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType " & _
                               "LEFT OUTER JOIN VatType ON Invoice.IdVatType = VatType.IdVatType " & _
                               "LEFT OUTER JOIN [User] ON Invoice.IdUser = [User].IdUser  LEFT OUTER JOIN Address UserAddress ON [User].IdAddress = UserAddress.IdAddress " & _
                               "LEFT OUTER JOIN Project ON InvoiceItem.IdProject = Project.IdProject " & _
                               "LEFT OUTER JOIN Job ON InvoiceItem.IdJob = Job.IdJob " & _
                               "WHERE invoice.Idinvoice IN(" & CommaSeparatedString(IdInvoices) & ") "

        End If

        ' AppendRecords spots a new invoice only when the id differs from the previous row's. This
        ' sort keeps each invoice's rows together as long as the sort key differs between
        ' invoices.
        If Not UseCustomNumber Then
            strSQL = strSQL & " ORDER BY invoice.Number"
        Else
            strSQL = strSQL & " ORDER BY invoice.CustomNumber"
        End If

        AppendRecords(stringBuilder, strSQL, RecordType.Invoice)
    End Sub

    Private Sub AppendInvoicePayments(ByVal stringBuilder As System.Text.StringBuilder)
        ' Only Nothing ends the method here; otherwise the payment ids go straight into both IN
        ' lists below.
        If IdInvoicePayments Is Nothing Then Exit Sub

        Dim strSQL As String

        ' Each payment becomes a negative line: a payment of 250 is exported with Price -250,
        ' dated on AmountDate. The WHERE clause picks the owning invoices and keeps only the
        ' selected payments of each. The INNER JOIN drops invoices
        ' without a payment condition. Project and job are fixed at 0.
        strSQL = "SELECT " & _
                  "IdInvoicePayment, " & _
                  "invoice.VatFactor, " & _
                  "invoice.Idinvoice AS Idinvoice, " & _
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
                  "VatType.Caption AS VatCaption, " & _
                  "invoice.Caption AS Caption, " & _
                  "invoice.CustomNumber AS CustomNumber, " & _
                  "InvoicePayment.IdInvoicePayment, " & _
                  "InvoicePayment.CashAccount AS CashAccount, " & _
                  "UserAddress.Number AS [UserNumber], " & _
                  "UserAddress.CustomNumber AS [UserCustomNumber], " & _
                  "[User].Firstname + ' ' + [User].Surname AS [UserName], " & _
                  "0 as idproject, " & _
                  "0 as idjob, " & _
                  "invoice.idstock " & _
                   "FROM invoice " & _
                   "INNER JOIN PaymentCondition ON invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & _
                   "INNER JOIN InvoicePayment ON invoice.Idinvoice = InvoicePayment.Idinvoice " & _
                   "LEFT OUTER JOIN VatType ON Invoice.IdVatType = VatType.IdVatType " & _
                   "LEFT OUTER JOIN [User] ON Invoice.IdUser = [User].IdUser " & _
                   "LEFT OUTER JOIN Address UserAddress ON [User].IdAddress = UserAddress.IdAddress " & _
                   "WHERE (invoice.Idinvoice IN " & _
                                      "(SELECT Idinvoice FROM InvoicePayment " & _
                                      "WHERE IdInvoicePayment IN " & _
                                      "(" & CommaSeparatedString(IdInvoicePayments) & "))) " & _
                   "AND InvoicePayment.IdInvoicePayment IN (" & CommaSeparatedString(IdInvoicePayments) & ")"

        ' Payments are sorted the same way, so the change detection in AppendRecords groups them
        ' per invoice.
        If Not UseCustomNumber Then
            strSQL = strSQL & " ORDER BY invoice.Number"
        Else
            strSQL = strSQL & " ORDER BY invoice.CustomNumber"
        End If

        AppendRecords(stringBuilder, strSQL, RecordType.InvoicePayment)
    End Sub

    ''' <summary>
    ''' Writes the rows of one query as records. Three trackers all start at 0. Trace with rows
    ''' (invoice 5, project 2, job 0), (5, 2, 7), (6, 2, 7): row 1 writes a header, a Pj record and
    ''' an OL record, with no Jb record because job 0 equals the tracker. Row 2 writes Jb and OL.
    ''' Row 3 is a new invoice, so it writes a header, resets the trackers, then writes Pj, Jb and
    ''' OL.
    ''' </summary>
    Private Sub AppendRecords(ByVal stringBuilder As System.Text.StringBuilder, ByVal SQL As String, ByVal VismaRecordType As RecordType)
        Dim idInvoice As Integer = 0
        Dim idProject As Integer = 0
        Dim idJob As Integer = 0

        Dim dataReader As IDataReader

        Try
            ' Each row needs non-null idInvoice, idProject and idJob, because CInt of DBNull
            ' throws.
            dataReader = DataService.ExecuteReader(SQL)
            Do While dataReader.Read()

                ' Each row gets its own VismaRecord, built from the current reader position
                ' together with the record type and the base settings VatFactor and
                ' UseCustomNumber.
                Dim VismaRecord As New VismaRecord(dataReader, VismaRecordType, VatFactor, UseCustomNumber)

                ' The very first row always gets a header, as long as its id is not 0.
                If idInvoice <> CInt(dataReader("idInvoice")) Then
                    VismaRecord.AppendOH(stringBuilder, strXMLStrings)
                    idProject = 0
                    idJob = 0
                End If

                ' Payment rows never get Pj or Jb records; their project and job columns are 0
                ' anyway.
                If VismaRecordType = RecordType.Invoice Then
                    ' Project and job trackers are reset when the invoice changes, so each
                    ' invoice gets its own Pj and Jb records even if the previous row had the same
                    ' project or job.
                    If idProject <> CInt(dataReader("idProject")) Then
                        VismaRecord.AppendPj(stringBuilder)
                    End If
                    If idJob <> CInt(dataReader("idJob")) Then
                        VismaRecord.AppendJb(stringBuilder)
                    End If
                End If

                ' Every row produces exactly one OL record, after any header, Pj or Jb record for
                ' that row.
                VismaRecord.AppendOL(stringBuilder)

                ' The trackers are updated only after output, so the next row is compared against
                ' this one.
                idInvoice = dataReader("idInvoice")
                idProject = dataReader("idProject")
                idJob = dataReader("idJob")
            Loop
        Finally
            ' The reader is closed even when building a record throws partway through the loop.
            If dataReader IsNot Nothing Then dataReader.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Loads one row for every invoice that is either listed in IdInvoices or owns one of the
    ''' selected payments, and checks each row in turn. The first invoice that fails ends the export
    ''' with that invoice's error. MissingInvoiceAccount is 'True' when any item of the invoice has
    ''' IdInvoiceAccount 0; otherwise the scalar subquery yields no row and the value is NULL.
    ''' </summary>
    Public Overrides Sub Validate()
        If PrgSet.blnVatOnInvoiceItem Then
            ' do not check invoiceitem.idvattype2invoiceaccount!!!
        Else
        End If

        Dim dataReader As IDataReader
        Dim strSQL As String

        strSQL = "select" & Environment.NewLine
        strSQL = strSQL & "	InvoiceSum," & Environment.NewLine
        strSQL = strSQL & "	AddressAccount," & Environment.NewLine
        strSQL = strSQL & "	(select count(IdInvoiceItem) from InvoiceItem ii where ii.IdInvoice=Invoice.IdInvoice) as InvoiceItemCount," & Environment.NewLine
        strSQL = strSQL & "	CustomNumber," & Environment.NewLine
        strSQL = strSQL & "	(select 'True' where exists (select IdInvoiceItem from InvoiceItem ii where ii.IdInvoice=Invoice.IdInvoice and IdInvoiceAccount=0)) as MissingInvoiceAccount" & Environment.NewLine
        strSQL = strSQL & "from" & Environment.NewLine
        strSQL = strSQL & "	Invoice" & Environment.NewLine
        strSQL = strSQL & "where" & Environment.NewLine
        strSQL = strSQL & "	IdInvoice in (" & CommaSeparatedString(IdInvoices) & ") Or " & Environment.NewLine
        strSQL = strSQL & "	IdInvoice in (select " & Environment.NewLine
        strSQL = strSQL & "		IdInvoice " & Environment.NewLine
        strSQL = strSQL & "	from InvoicePayment ip " & Environment.NewLine
        strSQL = strSQL & "	where ip.IdInvoice=IdInvoice and " & Environment.NewLine
        strSQL = strSQL & "	IdInvoicePayment in (" & CommaSeparatedString(IdInvoicePayments) & "))"

        Try
            dataReader = DataService.ExecuteReader(strSQL)
            Do While dataReader.Read()
                Validate(dataReader)
            Loop
        Finally
            If dataReader IsNot Nothing Then dataReader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order, and the first one that fails decides which error is
    ''' reported. A NULL InvoiceSum makes CDec throw an InvalidCastException rather than a
    ''' ValidationException.
    ''' </summary>
    Private Overloads Sub Validate(dataReader As IDataReader)
        If CDec(dataReader("InvoiceSum")) = 0 Then
            Throw New ValidationException(e_ValidationError.InvoiceSum)
        End If

        If dataReader("AddressAccount") Is DBNull.Value Then
            Throw New ValidationException(e_ValidationError.MissingAddressAccount)
        End If

        If CInt(dataReader("InvoiceItemCount")) = 0 Then
            Throw New ValidationException(e_ValidationError.MissingInvoiceitem)
        End If

        ' Validate custom number if requested
        If UseCustomNumber Then
            ' Only checked when custom numbers are in use. A value of "123456" passes, while
            ' "1234567" or a NULL fails.
            If IsDBNull(dataReader("CustomNumber")) OrElse Len(CStr(dataReader("CustomNumber"))) > 6 Then
                Throw New ValidationException(e_ValidationError.CustomNumber)
            End If
        End If
        ' A non-null value can only be the 'True' from the query, meaning at least one item has no
        ' invoice account.
        If dataReader("MissingInvoiceAccount") IsNot DBNull.Value Then
            Throw New ValidationException(e_ValidationError.MissingInvoiceAccount)
        End If

    End Sub

    Public Overrides ReadOnly Property Version() As String
        Get
            Return "1.0.0.2"
        End Get
    End Property

    ''' <summary>
    ''' Returns a fixed display name that does not depend on the export state.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Visma"
    End Function

    ''' <summary>
    ''' Builds the default settings as seven Config entries, each with a Caption, a DataType and a
    ''' default Value. Their order matters because Export reads the stored setting by position:
    ''' entry 0 (default "InvoiceManager") lands in strXMLStrings(0), and so on up to entry 6, the
    ''' Integer entry with default "0". A new Value must be escaped XML text, or LoadXml throws.
    ''' </summary>
    Public Overrides Function GetConfigXML() As System.Xml.XmlNode
        Dim stringBuilder As New StringBuilder
        Dim xmlDocument As XmlDocument

        stringBuilder.Append("<XMLConfig>")
        stringBuilder.Append(Environment.NewLine)

        stringBuilder.Append("<Config>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Caption>")
        stringBuilder.Append("DeliveryCustomerName")
        stringBuilder.Append("</Caption>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<DataType>")
        stringBuilder.Append("String")
        stringBuilder.Append("</DataType>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Value>")
        stringBuilder.Append("InvoiceManager")
        stringBuilder.Append("</Value>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</Config>")

        stringBuilder.Append("<Config>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Caption>")
        stringBuilder.Append("DeliveryAddress1")
        stringBuilder.Append("</Caption>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<DataType>")
        stringBuilder.Append("String")
        stringBuilder.Append("</DataType>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Value>")
        stringBuilder.Append("Lev_adresse_1")
        stringBuilder.Append("</Value>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</Config>")

        stringBuilder.Append("<Config>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Caption>")
        stringBuilder.Append("DeliveryAddress2")
        stringBuilder.Append("</Caption>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<DataType>")
        stringBuilder.Append("String")
        stringBuilder.Append("</DataType>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Value>")
        stringBuilder.Append("Lev_adresse_2")
        stringBuilder.Append("</Value>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</Config>")

        stringBuilder.Append("<Config>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Caption>")
        stringBuilder.Append("DeliveryAddress3")
        stringBuilder.Append("</Caption>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<DataType>")
        stringBuilder.Append("String")
        stringBuilder.Append("</DataType>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Value>")
        stringBuilder.Append("Lev_adresse_3")
        stringBuilder.Append("</Value>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</Config>")

        stringBuilder.Append("<Config>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Caption>")
        stringBuilder.Append("DeliveryPostCode")
        stringBuilder.Append("</Caption>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<DataType>")
        stringBuilder.Append("String")
        stringBuilder.Append("</DataType>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Value>")
        stringBuilder.Append("")
        stringBuilder.Append("</Value>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</Config>")

        stringBuilder.Append("<Config>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Caption>")
        stringBuilder.Append("DeliveryPostOffice")
        stringBuilder.Append("</Caption>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<DataType>")
        stringBuilder.Append("String")
        stringBuilder.Append("</DataType>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Value>")
        stringBuilder.Append("")
        stringBuilder.Append("</Value>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</Config>")

        stringBuilder.Append("<Config>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Caption>")
        stringBuilder.Append("DeliveryCountryNo")
        stringBuilder.Append("</Caption>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<DataType>")
        stringBuilder.Append("Integer")
        stringBuilder.Append("</DataType>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("<Value>")
        stringBuilder.Append("0")
        stringBuilder.Append("</Value>")
        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</Config>")

        stringBuilder.Append(Environment.NewLine)
        stringBuilder.Append("</XMLConfig>")

        xmlDocument = New XmlDocument
        xmlDocument.LoadXml(stringBuilder.ToString)

        ' Returns the XMLConfig root element itself, not the document.
        Return xmlDocument.DocumentElement
    End Function

    ''' <summary>
    ''' Only forwards to the base class. The config array and Result are not reset here, so they
    ''' keep their values until the next Export overwrites them.
    ''' </summary>
    Public Overrides Sub Initialise(idInvoices() As Integer, idInvoicePayments() As Integer, vatFactor As Decimal, useCustomNumber As Boolean, path As String)
        MyBase.Initialise(idInvoices, idInvoicePayments, vatFactor, useCustomNumber, path)
    End Sub

End Class
