' Holds the shop's in-memory collections of categories, countries, states, stocks and users, plus
' one ApplicationSettings object built in the constructor. The constructor runs InitDatabase first
' and then assigns mail, display, address-format and template settings. GetSearchResult walks
' categories, then subcategories, then items, and gathers matching items into a new Items list.
Imports System.ComponentModel

Partial Public Class SourceDB
    Public Categorys As New Categorys
    Public Countrys As New Countrys
    Public States As New States
    Public Stocks As New Stocks
    Public ejUsers As New ejUsers


    ''' <summary>
    ''' "*" returns every item; any other text is a case-insensitive substring match on Caption, so
    ''' "zelt" matches "Partyzelt". An empty Search also matches every item, because IndexOf("")
    ''' returns 0. Search must not be Nothing, since ToLower is called on it.
    ''' </summary>
    Public Function GetSearchResult(ByVal Search As String) As Items
        Dim tmpItems As New Items
        For Each cat As Category In Categorys
            For Each subcat As SubCategory In cat.SubCategorys
                For Each item As Database.Item In subcat.Items
                    ' Parent is set on every item visited, matching or not, so a search also links
                    ' each item back to its subcategory.
                    item.Parent = subcat
                    If Search = "*" Then
                        tmpItems.Add(item)
                    ElseIf item.Caption.ToLower.IndexOf(Search.ToLower) > -1 Then
                        tmpItems.Add(item)
                    End If
                Next
            Next
        Next
        Return tmpItems
    End Function


    Sub New()
        ' Settings is still Nothing while InitDatabase runs, because it is assigned only after
        ' this call.
        InitDatabase()

        Settings = New ApplicationSettings
        Settings.EmailAddressSender = "shop@sender.example"
        Settings.SendCustomerConfirmation = True
        Settings.ShopOrderEmailReceipient = "shop@sender.example"
        Settings.ShowItemPrices = True
        Settings.SMTPServer = "smtp.mailhost.example"
        Settings.ItemDescriptionViewType = "BigDescription"
        Settings.ServerType = ServerType.ASPNET2
        Settings.ShowNavigationImage = True
        Settings.ShowCategoryItemCount = False
        Settings.AddressFormat = AddressFormat.CentralEurope
        Settings.ShowItemMatrix = True
        Settings.Key = "<LICENSE_KEY>"

        Settings.CustomerEmailSubjectTemplate = "melbedor Webshop1"
        ' The body is German text joined with vbCrLf and holds placeholders in braces.
        Settings.CustomerEmailTextTemplate = "Guten Tag {Customer.Name}," & vbCrLf & _
                                                "vielen Dank für Ihre Mietanfrage." & vbCrLf & vbCrLf & _
                                                "Anzahl Artikel                    Tagespreis" & vbCrLf & _
                                                "{Qty}  {Item}                     {Price}   " & vbCrLf & _
                                                vbCrLf & "Wir werden Umgehenden mit Ihnen Kontakt aufnehmen." & vbCrLf & vbCrLf & _
                                                "Mit freundlichen Grüßen" & vbCrLf & vbCrLf & _
                                                "*** Send by melbedor 4.0 Webshop ***" & vbCrLf & vbCrLf
        Settings.TermsAndConditionsText = "AGBs"
        Settings.TermsAndConditionsHyperlink = "http://www.termspage.example/Privacy/language/de-DE/Default.aspx"
        Settings.ShowService = True
        Settings.ShowVatString = False
        Settings.InitialLegDays = 0
        Settings.EnableFreeCountryText = True
        Settings.SMTPUsername = "mailuser"
        Settings.SMTPPassword = "<SMTP_PASSWORD>"
        Settings.SMTPPort = 25


    End Sub


    ''' <summary>
    ''' A public field that each new SourceDB fills with a fresh ApplicationSettings.
    ''' </summary>
    Public Settings As ApplicationSettings

End Class
