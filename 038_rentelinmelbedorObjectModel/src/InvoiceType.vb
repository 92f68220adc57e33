''' <summary>
''' Invoice.IdInvoiceType, as rentelin.melbedor.InvoiceExport.InvoiceType.
''' </summary>
Public Enum InvoiceType
    CreditNote = 3
End Enum
