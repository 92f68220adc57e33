''' <summary>
''' The kind of row an exporter hands its record class. The plug-ins name the same kind
''' differently, so the names of one kind share one value.
''' </summary>
Public Enum RecordType
    Invoice = 0
    AddressDebitor = 0
    Customer = 0
    Type_Invoice = 0

    InvoicePayment = 1
    Payment = 1
    PaymentDetail = 1
    Item = 1
    Cash = 1
    Supplier = 1
    Type_InvoicePayment = 1

    PurchaseInvoice = 2
    CreditNote = 2
    AddressKreditor = 2
    Venue = 2
End Enum
