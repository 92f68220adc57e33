''' <summary>
''' Maps each LanguageConstant value to one fixed German interface string through a single Select
''' Case and holds no state, so calls may come in any order and the same constant always yields the
''' same text.
''' </summary>
Public Class LocalizationText
    ''' <summary>
    ''' Returns the German interface text for a constant. Constants without a case here get Nothing,
    ''' so callers must check the result before using it.
    ''' </summary>
    Public Function GetTextValue(ByVal LanguageConstant As LanguageConstant) As String
        ' Each case tests one distinct enum value and returns at once, so the order of the cases
        ' never changes the result and there is no fall-through between them.
        Select Case LanguageConstant
            Case LanguageConstant.Search
                ' The parentheses only group the literal, so Return ("Suchen") hands back the same
                ' string as Return "Suchen".
                Return ("Suchen")
            Case LanguageConstant.Price
                Return ("Preis")
            Case LanguageConstant.ShoppingCard
                Return ("Warenkorb")
            Case LanguageConstant.OrderOverview
                Return ("Anfrage")
            Case LanguageConstant.Item
                Return ("Artikel")
            ' Item and Items share the same word, as do Backtotheshop and ButtonBack. Each case is
            ' separate, so editing one leaves its twin unchanged.
            Case LanguageConstant.Items
                Return ("Artikel")
            ' OrderNow returns "Anfragen", the verb form of the "Anfrage" text that OrderOverview
            ' returns, so the two stay separate cases even though the words are close.
            Case LanguageConstant.OrderNow
                Return ("Anfragen")
            Case LanguageConstant.Total
                Return ("Summe")
            Case LanguageConstant.Backtotheshop
                Return ("Zurück")
            Case LanguageConstant.NoPicture
                Return ("Ohne Bild")
            ' NoPicture and NoPictureSmall return the same text, so any difference between the two
            ' placeholders cannot come from this string.
            Case LanguageConstant.NoPictureSmall
                Return ("Ohne Bild")
            Case LanguageConstant.AddItemtocart
                Return ("Artikel in Warenkorb")
            Case LanguageConstant.DownloadManual
                Return ("Download Manual")
            Case LanguageConstant.Country
                Return ("Land")
            ' Both failure messages open with the same sentence and differ only in the second one,
            ' so the constant picked decides whether the user is sent to the webmaster or back to
            ' their own entries.
            Case LanguageConstant.OrderFaildContactHoster
                Return ("Fehler bei der Verarbeitung. Bitte kontaktieren Sie den Webmaster")
            Case LanguageConstant.OrderFaildCheckEntries
                Return ("Fehler bei der Verarbeitung. Bitte überprüfen Sie ihre Eingaben")
            Case LanguageConstant.SendingOrder
                Return ("Anfrage wird bearbeitet...")
            Case LanguageConstant.Email
                Return ("Email")
            Case LanguageConstant.CustomerCode
                Return ("Kundennummer")
            Case LanguageConstant.ProjectName
                Return ("Projekt Bezeichnung")
            Case LanguageConstant.Period
                Return ("Zeitraum")
            Case LanguageConstant.Company
                Return ("Firma")
            Case LanguageConstant.Firstname
                Return ("Vorname")
            Case LanguageConstant.Lastname
                Return ("Nachname")
            Case LanguageConstant.Street
                Return ("Straße")
            Case LanguageConstant.Address2
                Return ("Adresse 2")
            Case LanguageConstant.ZipCode
                Return ("Postleitzahl")
            Case LanguageConstant.City
                Return ("Stadt")
            Case LanguageConstant.State
                Return ("Staat")
            Case LanguageConstant.Phone
                Return ("Telefon")
            ' The caption and body of the confirmation sit under two constants and come back as
            ' two separate strings, and nothing here joins them.
            Case LanguageConstant.OrderSendStatusCaption
                Return ("Vielen Dank für Ihre Anfrage.")
            Case LanguageConstant.OrderSendStatusText
                Return ("Sie erhalten in Kürze eine Bestätigungsemail. Wir werden Ihre Anfrage so schnell wie möglich bearbeiten.")
            Case LanguageConstant.OrderComment
                Return ("Bemerkung")
            Case LanguageConstant.Service_Delivery
                Return ("Anlieferung/Abholung")
            Case LanguageConstant.Service_Setup
                Return ("Auf-/Abbau")
            ' Only the phrase is returned, with no rate or amount in it.
            Case LanguageConstant.VATString
                Return ("inkl. MwSt.")
            Case LanguageConstant.Service
                Return ("Service")
            Case LanguageConstant.ButtonNext
                Return ("Weiter")
            Case LanguageConstant.ButtonBack
                Return ("Zurück")
            Case LanguageConstant.Stock
                Return ("Lager")
            Case LanguageConstant.Service_FullService
                Return ("Full-Service")
            Case LanguageConstant.AGBAccept
                ' The acceptance sentence is a fixed string with no link or placeholder inside it.
                Return ("Ich akzeptiere die AGBs.")
            ' Any constant added to LanguageConstant lands here until it gets its own case.
            Case Else
                Return (Nothing)
        End Select
    End Function

End Class
