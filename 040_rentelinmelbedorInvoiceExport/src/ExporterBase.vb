''' <summary>
''' Base of every invoice export plug-in. The main application creates the plug-in's Exporter,
''' hands it the selection with Initialise, then calls Validate, ValidatePI and Export.
''' </summary>
Public MustInherit Class ExporterBase

    Public IdInvoices() As Integer
    Public IdInvoicePayments() As Integer
    Public IdPurchaseInvoices() As Integer
    Public VatFactor As Decimal
    Public UseCustomNumber As Boolean
    Public Path As String

    Public MustOverride ReadOnly Property Author() As String
    Public MustOverride ReadOnly Property Description() As String
    Public MustOverride ReadOnly Property Version() As String
    Public MustOverride ReadOnly Property Encoding() As System.Text.Encoding

    ''' <summary>
    ''' The options the plug-in offers: an XMLConfig element of Config entries (Caption, DataType,
    ''' Value), or Nothing. The main application keeps their inner XML in the global property
    ''' "InvoiceExport.XMLConfig".
    ''' </summary>
    Public MustOverride Function GetConfigXML() As System.Xml.XmlNode
    Public MustOverride Sub Validate()
    Public MustOverride Sub Export()

    Public Overridable Sub ValidatePI()
    End Sub

    Public Overridable Sub Initialise(ByVal idInvoices() As Integer, ByVal idInvoicePayments() As Integer, ByVal vatFactor As Decimal, ByVal useCustomNumber As Boolean, ByVal path As String)
        Me.IdInvoices = idInvoices
        Me.IdInvoicePayments = idInvoicePayments
        Me.VatFactor = vatFactor
        Me.UseCustomNumber = useCustomNumber
        Me.Path = path
    End Sub

    Public Overridable Sub Initialise(ByVal idInvoices() As Integer, ByVal idInvoicePayments() As Integer, ByVal idPurchaseInvoices() As Integer, ByVal vatFactor As Decimal, ByVal useCustomNumber As Boolean, ByVal path As String)
        Me.IdInvoices = idInvoices
        Me.IdInvoicePayments = idInvoicePayments
        Me.IdPurchaseInvoices = idPurchaseInvoices
        Me.VatFactor = vatFactor
        Me.UseCustomNumber = useCustomNumber
        Me.Path = path
    End Sub

    ''' <summary>
    ''' The ids for an IN (...) list: "1,2,3". An empty selection gives "0", which matches no row.
    ''' </summary>
    Public Function CommaSeparatedString(ByVal ids() As Integer) As String
        If ids Is Nothing OrElse ids.Length = 0 Then Return "0"
        Return String.Join(",", ids)
    End Function

End Class
