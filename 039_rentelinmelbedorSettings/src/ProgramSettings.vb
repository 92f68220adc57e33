''' <summary>
''' The program's settings of the running session, reached through Session.PrgSet.
''' </summary>
Public Class ProgramSettings
    ''' <summary>The properties row 'invoice.vatoninvoiceitem': VAT is taken per invoice item.</summary>
    Public blnVatOnInvoiceItem As Boolean
End Class
