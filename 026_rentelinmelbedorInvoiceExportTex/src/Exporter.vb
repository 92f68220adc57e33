Imports System.IO
Imports rentelin.Framework.Data

''' <summary>
''' Writes one tab-separated TextRecord line per invoice and VAT account (and, with VAT on invoice
''' items, item tax factor), then one per payment, to a text file named by the time of the export.
''' </summary>
Public Class Exporter
    Inherits ExporterBase

    ''' <summary>
    ''' Set by Export to the file it wrote; it stays Nothing until an export has run.
    ''' </summary>
    Private _Result As FileInfo
    Public ReadOnly Property Result() As FileInfo
        Get
            Return _Result
        End Get
    End Property

    ''' <summary>
    ''' Checks the selected invoices and the invoices of the selected payments; the first bad one
    ''' throws.
    ''' </summary>
    Public Overrides Sub Validate()
        ' Each row describes one invoice to check, from the selected invoices and the invoices of
        ' the selected payments, with both id lists passed as comma-separated strings. The Finally
        ' block closes the reader even when a check throws.
        Dim dataReader As IDataReader = DataService.ExecuteReader("TextExportValidate", CommaSeparatedString(IdInvoices), CommaSeparatedString(IdInvoicePayments))
        Try
            Do While dataReader.Read
                If CDec(dataReader("InvoiceSum")) = 0 Then Throw New ValidationException(e_ValidationError.InvoiceSumZero)
                If dataReader("AddressAccount") Is DBNull.Value Then Throw New ValidationException(e_ValidationError.AddressAccountMissing)
                If CInt(dataReader("InvoiceItemCount")) = 0 Then Throw New ValidationException(e_ValidationError.InvoiceItemsMissing)
                ' Checked only with UseCustomNumber on; a custom number that is null or has length
                ' 0 counts as missing.
                If UseCustomNumber AndAlso (dataReader("CustomNumber") Is DBNull.Value OrElse Len(dataReader("CustomNumber")) = 0) Then
                    Throw New ValidationException(e_ValidationError.InvoiceCustomNumberMissing)
                End If
                If dataReader("MissingInvoiceAccount") IsNot DBNull.Value Then Throw New ValidationException(e_ValidationError.InvoiceVatAccountMissing)
            Loop
        Finally
            dataReader.Close()
        End Try
    End Sub

    Public Overrides Sub Export()
        ' Validation runs first, so no file is written when any invoice fails. The output
        ' directory is checked only after that.
        Validate()
        If Not Directory.Exists(Path) Then Throw New Exception("Output path does not exist.")

        Dim stringBuilder As New System.Text.StringBuilder
        ' Invoice records come before payment records in the file. Both are built fully in memory
        ' before the file is opened, so a failing query leaves no partial file behind.
        AppendRecords(stringBuilder, DataService.ExecuteReader("TextExportInvoices", CommaSeparatedString(IdInvoices), UseCustomNumber, Settings.Session.PrgSet.blnVatOnInvoiceItem), RecordType.Invoice)
        AppendRecords(stringBuilder, DataService.ExecuteReader("TextExportPayments", CommaSeparatedString(IdInvoicePayments), UseCustomNumber), RecordType.InvoicePayment)

        ' The parts of the current time are not zero-padded, so 9:05:03 ends the name in
        ' _9_5_3.txt. A second export in the same second gets the same name, and FileMode.Create
        ' replaces that file.
        _Result = New FileInfo(Path & "\" & Now.Year & "_" & Now.Month & "_" & Now.Day & "_" & Now.Hour & "_" & Now.Minute & "_" & Now.Second & ".txt")
        Dim streamWriter As New StreamWriter(Result.Open(FileMode.Create, FileAccess.Write, FileShare.None), Encoding)
        streamWriter.Write(stringBuilder)
        streamWriter.Close()
    End Sub

    ''' <summary>
    ''' Turns each row into a TextRecord that appends its own line to the builder, passing VatFactor
    ''' and UseCustomNumber to every record. It closes the reader it is given, even on failure, so
    ''' the caller must not use that reader afterwards.
    ''' </summary>
    Private Sub AppendRecords(ByVal stringBuilder As System.Text.StringBuilder, ByVal dataReader As IDataReader, ByVal textRecordType As RecordType)
        Try
            Do While dataReader.Read
                Dim textRecord As New TextRecord(dataReader, textRecordType, VatFactor, UseCustomNumber)
                textRecord.Append(stringBuilder)
            Loop
        Finally
            dataReader.Close()
        End Try
    End Sub

    Public Overrides ReadOnly Property Author() As String
        Get
            Return "rentelin software gmbh"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Text Buchungsexport"
        End Get
    End Property

    ''' <summary>
    ''' System.Text.Encoding.UTF8 makes the StreamWriter in Export begin the file with a byte-order
    ''' mark.
    ''' </summary>
    Public Overrides ReadOnly Property Encoding() As System.Text.Encoding
        Get
            Return System.Text.Encoding.UTF8
        End Get
    End Property

    Public Overrides ReadOnly Property Version() As String
        Get
            Return "1.0.0.0"
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "Text"
    End Function

    ''' <summary>
    ''' The exporter has no configuration XML.
    ''' </summary>
    Public Overrides Function GetConfigXML() As System.Xml.XmlNode
        Return Nothing
    End Function

End Class
