''' <summary>
''' The shop's data as the shop export writes it into the partial class: catalogue, countries,
''' states, stocks and users.
''' </summary>
Partial Public Class SourceDB

    ''' <summary>
    ''' Builds the catalogue as a three-level tree, with Category over SubCategory over Item, and
    ''' then fills the flat lookup lists. The cat and subcat variables are reused, and each object
    ''' is added to its parent only after it has been filled.
    ''' </summary>
    Private Sub InitDatabase()
        Dim cat As Category
        Dim subcat As SubCategory

        cat = New Category("Tontechnik", 1)
        ' Subcategory numbers continue across categories (1 and 2 under Tontechnik, then 3 under
        ' Lichttechnik), so they are unique in the whole catalogue. Item numbers are grouped per
        ' category as 1xx and 2xx.
        subcat = New SubCategory("Lautsprecher", 1)
        ' The Item arguments, in order, are caption, number, price, a flag, a file extension
        ' (empty when there is none) and the description text.
        subcat.Items.Add(New Item("Aktivlautsprecher 12 Zoll", 101, 35, True, ".pdf", "Aktivlautsprecher mit 12 Zoll Tieftöner, 400 Watt."))
        subcat.Items.Add(New Item("Subwoofer 18 Zoll", 102, 55, True, "", "Subwoofer mit 18 Zoll Tieftöner, 800 Watt."))
        cat.SubCategorys.Add(subcat)
        subcat = New SubCategory("Mischpulte", 2)
        subcat.Items.Add(New Item("Mischpult 16 Kanal", 103, 60, False, ".pdf", "Analoges Mischpult mit 16 Kanälen."))
        cat.SubCategorys.Add(subcat)
        Categorys.Add(cat)

        cat = New Category("Lichttechnik", 2)
        subcat = New SubCategory("Scheinwerfer", 3)
        subcat.Items.Add(New Item("LED-Scheinwerfer", 201, 12.5, True, "", "LED-Scheinwerfer RGB, DMX-steuerbar."))
        subcat.Items.Add(New Item("Stativ", 202, 8, False, "", "Lichtstativ bis 3,5 m."))
        cat.SubCategorys.Add(subcat)
        Categorys.Add(cat)

        Countrys.Add(New Country("Deutschland", 1))
        Countrys.Add(New Country("Österreich", 2))
        Countrys.Add(New Country("Schweiz", 3))

        States.Add(New State("Bayern", 1))
        States.Add(New State("Hessen", 2))

        Stocks.Add(New Stock("Hauptlager", 1))
        Stocks.Add(New Stock("Außenlager", 2))

        ' The list gets one ejUser, with number 1, a caption and a sender address.
        ejUsers.Add(New ejUser(1, "Verkauf", "verkauf@sender.example"))
    End Sub

End Class
