''' <summary>
''' Holds the shop's settings as public fields with no logic of its own, so any caller can read or
''' overwrite each one; a field that is never assigned keeps its type's default: Nothing for
''' strings, False for booleans and 0 for integers.
''' </summary>
Public Class ApplicationSettings
    ''' <summary>
    ''' Both nested settings objects are created with the instance, so they exist right after
    ''' construction, unlike the string fields, which start as Nothing.
    ''' </summary>
    Public DisplayFormats As New DisplayFormats
    Public LocalizationText As New LocalizationText
    Public SMTPServer As String
    Public EmailAddressSender As String
    Public ShopOrderEmailReceipient As String
    Public SendCustomerConfirmation As Boolean
    Public ShowItemPrices As Boolean
    Public ServerType As ServerType
    Public ShowNavigationImage As Boolean
    Public ItemDescriptionViewType As String
    Public ShowItemMatrix As Boolean
    Public CurrencyFormat As String
    Public NumberFormat As String
    Public CurrencyChar As String
    Public ShowCategoryItemCount As Boolean
    Public AddressFormat As AddressFormat
    Public Key As String
    Public CustomerEmailSubjectTemplate As String
    Public CustomerEmailTextTemplate As String
    Public TermsAndConditionsText As String
    Public TermsAndConditionsHyperlink As String
    Public ShowService As Boolean
    Public ShowVatString As Boolean
    Public InitialLegDays As Integer
    Public EnableFreeCountryText As Boolean
    Public SMTPAuthenticationRequired As Boolean
    Public SMTPUsername As String
    Public SMTPPassword As String
    ''' <summary>
    ''' Stays 0 until a caller assigns a port.
    ''' </summary>
    Public SMTPPort As Integer
End Class
