''' <summary>
''' Validation errors named by the plug-ins that use the namespace-level list.
''' </summary>
Public Enum e_ValidationError
    ''' <summary>
    ''' The names that mean the same thing are grouped by the first GetMessage into one message
    ''' each, so adding a name there needs a matching Case.
    ''' </summary>
    InvoiceSumZero
    ZeroSum
    MissingInvoiceSum
    InvoiceSum
    Invoice_has_no_invoice_items
    AddressAccountMissing
    NoDebitorAccount
    MissingAddressAccount
    InvoiceItemsMissing
    NoInvoiceItems
    NoInvoiceItem
    MissingInvoiceitem
    Invoice_has_no_invoice_item
    InvoiceCustomNumberMissing
    MissingCustomNumber
    CustomNumber
    Invoice_has_no_custom_number
    InvoiceVatAccountMissing
    MissingAccount
    MissingInvoiceAccount
    Id_Invoice_Account_empty
    MisplacedCharacter
End Enum

''' <summary>
''' Thrown by Validate and ValidatePI on the first row that can't be exported; the main
''' application shows its Message.
''' </summary>
Public Class ValidationException
    Inherits Exception

    ''' <summary>
    ''' This nested enum has the same name as the namespace-level enum but is a different type; the
    ''' constructor used is chosen by the enum type the plug-in passes.
    ''' </summary>
    Public Enum e_ValidationError
        InvoiceSum0
        AdressTokenMissing
        InvoiceItemsMissing
        InvoceCustomNMRInvalid
        CustomNumberMissing
        InvoiceAccountMissing
        InvalidCharacters
    End Enum

    ''' <summary>
    ''' Plug-ins that build their own text use this constructor; the text becomes Message unchanged.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    ''' <summary>
    ''' The namespace-level enum is resolved here through the InvoiceExport qualifier, not the
    ''' nested one.
    ''' </summary>
    Public Sub New(ByVal validationError As InvoiceExport.e_ValidationError)
        MyBase.New(GetMessage(validationError))
    End Sub

    Public Sub New(ByVal validationError As e_ValidationError)
        MyBase.New(GetMessage(validationError))
    End Sub

    ''' <summary>
    ''' Several names map to one message; for example, ZeroSum and InvoiceSum both give the zero-sum
    ''' text.
    ''' </summary>
    Private Shared Function GetMessage(ByVal validationError As InvoiceExport.e_ValidationError) As String
        Select Case validationError
            Case InvoiceExport.e_ValidationError.InvoiceSumZero, InvoiceExport.e_ValidationError.ZeroSum, InvoiceExport.e_ValidationError.MissingInvoiceSum, InvoiceExport.e_ValidationError.InvoiceSum, InvoiceExport.e_ValidationError.Invoice_has_no_invoice_items
                Return "An invoice has a sum of zero."
            Case InvoiceExport.e_ValidationError.AddressAccountMissing, InvoiceExport.e_ValidationError.NoDebitorAccount, InvoiceExport.e_ValidationError.MissingAddressAccount
                Return "An invoice has no address account."
            Case InvoiceExport.e_ValidationError.InvoiceItemsMissing, InvoiceExport.e_ValidationError.NoInvoiceItems, InvoiceExport.e_ValidationError.NoInvoiceItem, InvoiceExport.e_ValidationError.MissingInvoiceitem, InvoiceExport.e_ValidationError.Invoice_has_no_invoice_item
                Return "An invoice has no invoice items."
            Case InvoiceExport.e_ValidationError.InvoiceCustomNumberMissing, InvoiceExport.e_ValidationError.MissingCustomNumber, InvoiceExport.e_ValidationError.CustomNumber, InvoiceExport.e_ValidationError.Invoice_has_no_custom_number
                Return "An invoice has no custom number."
            Case InvoiceExport.e_ValidationError.MisplacedCharacter
                Return "A caption holds a character that can't be exported."
            ' The Else branch covers InvoiceVatAccountMissing, MissingAccount,
            ' MissingInvoiceAccount and Id_Invoice_Account_empty, and also any value with no name,
            ' such as an integer cast to the enum.
            Case Else
                Return "An invoice item has no invoice account for the VAT type."
        End Select
    End Function

    ''' <summary>
    ''' Each value of the nested enum has its own Case, except InvalidCharacters.
    ''' </summary>
    Private Shared Function GetMessage(ByVal validationError As e_ValidationError) As String
        Select Case validationError
            Case e_ValidationError.InvoiceSum0
                Return "An invoice has a sum of zero."
            Case e_ValidationError.AdressTokenMissing
                ' The lengths 5 and 6 in these messages are only text; the length checks
                ' themselves are made by the plug-ins that throw these errors.
                Return "An invoice has no address account of 5 characters."
            Case e_ValidationError.InvoiceItemsMissing
                Return "An invoice has no invoice items."
            Case e_ValidationError.InvoceCustomNMRInvalid
                Return "An invoice's custom number is not 6 characters long."
            Case e_ValidationError.CustomNumberMissing
                Return "An invoice has no custom number."
            Case e_ValidationError.InvoiceAccountMissing
                Return "An invoice item has no invoice account for the VAT type."
            ' Only InvalidCharacters reaches the Else branch through a named value.
            Case Else
                Return "A caption holds a character that can't be exported."
        End Select
    End Function

End Class
