''' <summary>
''' Invoice.IdInvoiceType; purchase invoice rows are read as 4. The plug-ins name the same
''' type differently, so the names of one type share one value.
''' </summary>
Public Enum InvoiceType
    Express = 2

    ' credit note
    CreditInvoice = 3
    Gutschrift = 3
    CreditNote = 3
    Cancel = 3
    Type_Credit = 3

    ' purchase invoice (creditor)
    RecredInvoice = 4
    KreditorenGutschrift = 4
    Refund = 4
End Enum
