''' <summary>
''' Builds a complete table of default look-and-feel settings for the shop's screens, keyed by
''' DisplayFormatType so each setting is read or overwritten by key rather than by position. The
''' constructor seeds every entry in one pass. FormatValue pairs a key with its text value, and
''' GetKeyForItem tells the base KeyedCollection to index entries by that key. All values are
''' strings, whether they hold colour codes or plain numbers, so readers convert them at the point
''' of use. A default is changed by setting Value on the existing entry, because adding a second
''' entry with the same key throws.
''' </summary>
Public Class DisplayFormats
    Inherits System.Collections.ObjectModel.KeyedCollection(Of DisplayFormatType, FormatValue)

    ''' <summary>
    ''' Seeds one FormatValue per key; the order only sets each entry's positional index, since
    ''' lookups go through the key. Adding the same DisplayFormatType twice here makes
    ''' KeyedCollection throw ArgumentException, so the constructor would fail and no table would be
    ''' built.
    ''' </summary>
    Public Sub New()
        ' The font family is stored once for all areas, while font sizes and styles below are
        ' stored separately per area.
        Me.Add(New FormatValue(DisplayFormatType.GlobalFontType, "Arial"))
        ' Colours are stored as text of the form # followed by eight hex digits; nothing in this
        ' class parses them, so a malformed code only fails where a consumer converts it.
        Me.Add(New FormatValue(DisplayFormatType.BackgroundGeneralBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.BackgroundGeneralBackgroundColor2, "#FFFFFFFF"))

        Me.Add(New FormatValue(DisplayFormatType.NavigationGeneralShadowColor, "#00FFFFFF"))

        ' Navigation background takes two colour stops, while the category, subcategory and item
        ' blocks below take three each, so each group must be read with its own stop count.
        Me.Add(New FormatValue(DisplayFormatType.NavigationBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationBackgroundColor2, "#FFFFFFFF"))

        ' The category level opens a block of normal, Hover and Selected states; the subcategory
        ' and item blocks repeat the same layout, and a key added for one level is not present for
        ' the others unless added there too.
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryForeColor, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryBackgroundColor2, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryBackgroundColor3, "#FFFFFFFF"))
        ' Font size, style and margin are numbers kept as text:
        ' CInt(formats(DisplayFormatType.NavigationCategoryFontsize).Value) yields 12, and a
        ' non-numeric value would only fail at that conversion.
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryFontsize, "12"))
        ' Font style is the one visual setting besides margin that differs between levels: 1 at
        ' the category level, 0 at the subcategory and item levels; what the number selects is
        ' decided by the consumer.
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryFontstyle, "1"))
        ' Margins rise with depth in the catalogue tree: 10 here, 20 for subcategories and 60 for
        ' items.
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryMargin, "10"))
        ' Hover and Selected fore colours hold one shared code across all three navigation levels,
        ' so changing that highlight means editing six entries in the navigation blocks alone, and
        ' the same code recurs in the search, top-navigation, cart and matrix groups.
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryHoverForeColor, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryHoverBorderColor, "#FFFFFFFF"))
        ' The three hover background stops share one code here and at the subcategory and item
        ' levels, nine entries in all.
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryHoverBackgroundColor1, "#FFF0F0F0"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryHoverBackgroundColor2, "#FFF0F0F0"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategoryHoverBackgroundColor3, "#FFF0F0F0"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategorySelectedForeColor, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategorySelectedBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategorySelectedBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategorySelectedBackgroundColor2, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationCategorySelectedBackgroundColor3, "#FFFFFFFF"))

        ' Mirrors the category block key for key, differing only in font style (0 instead of 1)
        ' and margin (20 instead of 10).
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryForeColor, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryBackgroundColor2, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryBackgroundColor3, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryFontsize, "12"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryFontstyle, "0"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryMargin, "20"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryHoverForeColor, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryHoverBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryHoverBackgroundColor1, "#FFF0F0F0"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryHoverBackgroundColor2, "#FFF0F0F0"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategoryHoverBackgroundColor3, "#FFF0F0F0"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategorySelectedForeColor, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategorySelectedBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategorySelectedBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategorySelectedBackgroundColor2, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationSubCategorySelectedBackgroundColor3, "#FFFFFFFF"))

        ' Same layout as the levels above, with a smaller font size (10) and the largest margin
        ' (60).
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemForeColor, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemBackgroundColor2, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemBackgroundColor3, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemFontsize, "10"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemFontstyle, "0"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemMargin, "60"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemHoverForeColor, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemHoverBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemHoverBackgroundColor1, "#FFF0F0F0"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemHoverBackgroundColor2, "#FFF0F0F0"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemHoverBackgroundColor3, "#FFF0F0F0"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemSelectedForeColor, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemSelectedBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemSelectedBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemSelectedBackgroundColor2, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemSelectedBackgroundColor3, "#FFFFFFFF"))
        ' Only the item level has an image border entry; the category and subcategory blocks have
        ' no such key.
        Me.Add(New FormatValue(DisplayFormatType.NavigationItemImageBorderColor, "#FF000000"))

        ' These scroll-bar stops and the cart's scroll-bar stops further down are separate keys,
        ' so changing one set leaves the other unchanged.
        Me.Add(New FormatValue(DisplayFormatType.NavigationScrollBarColor1, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationScrollBarColor2, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationScrollBarColor3, "#FF000000"))

        ' The show/hide tab has two stops holding different codes, plus a separate arrow colour.
        Me.Add(New FormatValue(DisplayFormatType.NavigationShowHideTabColor1, "#FF2D2D2D"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationShowHideTabColor2, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.NavigationShowHideTabArrowColor, "#FFFFFFFF"))

        ' Search settings: two background stops, then the label's colour, size and style, then the
        ' search box's own fore and background colours.
        Me.Add(New FormatValue(DisplayFormatType.SearchBackgroundColor1, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.SearchBackgroundColor2, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.SearchLabelForeColor, "#FFFFFFFF"))
        ' The search label size of 11 sits between the item size (10) and the category size (12).
        Me.Add(New FormatValue(DisplayFormatType.SearchLabelFontsize, "11"))
        Me.Add(New FormatValue(DisplayFormatType.SearchLabelFontstyle, "0"))
        Me.Add(New FormatValue(DisplayFormatType.SearchSearchBoxForeColor, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.SearchSearchBoxBackgroundColor, "#FFFFFFFF"))

        ' RoundCorners values are numeric text as well: 0 for top navigation, the cart
        ' header/footer and the item matrix, and 5 only for the item description.
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationGeneralRoundCorners, "0"))
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationGeneralForeColor, "#FFFFFFFF"))

        ' Border and all three background stops of the top navigation bar share one code.
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationBackgroundBorderColor, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationBackgroundColor1, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationBackgroundColor2, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationBackgroundColor3, "#FFD2232A"))

        ' Top-navigation buttons have normal and Hover states but no Selected state, unlike the
        ' side navigation levels.
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationButtonForeColor, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationButtonBorderColor, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationButtonBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationButtonBackgroundColor2, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationButtonBackgroundColor3, "#FFFFFFFF"))
        ' On hover only the three background stops change; the fore and border codes equal the
        ' normal state's.
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationButtonHoverForeColor, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationButtonHoverBorderColor, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationButtonHoverBackgroundColor1, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationButtonHoverBackgroundColor2, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.TopNavigationButtonHoverBackgroundColor3, "#FFD2232A"))

        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionGeneralRoundCorners, "5"))

        ' Title and description areas share one layout: fore colour, border colour and three
        ' background stops.
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionTitelForecolor, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionTitelBordercolor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionTitelBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionTitelBackgroundColor2, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionTitelBackgroundColor3, "#FFFFFFFF"))

        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionDescriptionForecolor, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionDescriptionBordercolor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionDescriptionBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionDescriptionBackgroundColor2, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionDescriptionBackgroundColor3, "#FFFFFFFF"))

        ' The image area has a border and three background stops but no fore colour.
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionImageBordercolor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionImageBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionImageBackgroundColor2, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionImageBackgroundColor3, "#FFFFFFFF"))

        ' Buttons here have two background stops for normal and two for hover rather than three;
        ' any other key of this group must be added here before it is read, or the indexer throws
        ' KeyNotFoundException.
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionButtonsForeColor, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionButtonsBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionButtonsBackgroundColor1, "#FFFFFFFF"))
        ' The normal second stop differs from the first, while both hover stops equal that second
        ' stop.
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionButtonsBackgroundColor2, "#FFDCDCDC"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionButtonsHoverForeColor, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionButtonsHoverBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionButtonsHoverBackgroundColor1, "#FFDCDCDC"))
        Me.Add(New FormatValue(DisplayFormatType.ItemDescriptionButtonsHoverBackgroundColor2, "#FFDCDCDC"))

        ' Cart header and footer share one group of keys: corners, fore, border and three
        ' background stops.
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartHeaderFooterRoundCorners, "0"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartHeaderFooterForeColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartHeaderFooterBorderColor, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartHeaderFooterBackgroundColor1, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartHeaderFooterBackgroundColor2, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartHeaderFooterBackgroundColor3, "#FFD2232A"))

        Me.Add(New FormatValue(DisplayFormatType.ShopingCartBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartBackgroundColor2, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartBackgroundColor3, "#FFFFFFFF"))

        ' Cart buttons repeat the item-description button values exactly, entry for entry, so a
        ' change to one set does not carry over to the other.
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartButtonForeColor, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartButtonBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartButtonBackgroundColor1, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartButtonBackgroundColor2, "#FFDCDCDC"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartButtonHoverForeColor, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartButtonHoverBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartButtonHoverBackgroundColor1, "#FFDCDCDC"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartButtonHoverBackgroundColor2, "#FFDCDCDC"))

        ' The cart keeps its own scroll-bar stops, independent of the navigation scroll-bar keys.
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartScrollBarColor1, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartScrollBarColor2, "#FF000000"))
        Me.Add(New FormatValue(DisplayFormatType.ShopingCartScrollBarColor3, "#FF000000"))

        ' The item matrix has the smallest font size, 8; its Background keys each have a Hover
        ' counterpart.
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixGeneralFontsize, "8"))
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixGeneralFontstyle, "0"))
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixGeneralRoundCorners, "0"))
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixBackgroundColor1, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixBackgroundColor2, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixBackgroundBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixBackgroundForeColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixBackgroundImageBorderColor, "#FFFFFFFF"))
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixBackgroundHoverColor1, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixBackgroundHoverColor2, "#FFD2232A"))
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixBackgroundHoverBorderColor, "#FFFFFFFF"))
        ' The matrix fore colour is the only matrix setting whose Hover code differs from its
        ' normal code; the hover stops, border and image border repeat the normal values.
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixBackgroundHoverForeColor, "#FF000000"))
        ' Last seeded entry; Count of a new table equals the number of Add calls in this
        ' constructor.
        Me.Add(New FormatValue(DisplayFormatType.ItemMatrixBackgroundHoverImageBorderColor, "#FFFFFFFF"))
    End Sub

    ''' <summary>
    ''' Tells KeyedCollection which key indexes an entry and is called on each Add or Insert;
    ''' setting Name after the entry is added does not re-index it, so the entry stays reachable
    ''' only under its old key.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As FormatValue) As DisplayFormatType
        Return item.Name
    End Function

End Class

''' <summary>
''' Pairs one setting key with its text value; the collection reads Name as the lookup key, so Name
''' should stay fixed once the pair is added, while Value may be changed freely.
''' </summary>
Public Class FormatValue

    Public Name As DisplayFormatType
    ''' <summary>
    ''' Holds colour codes and numbers alike as text; neither this class nor the collection
    ''' validates it, so any string is accepted.
    ''' </summary>
    Public Value As String

    Public Sub New(ByVal Name As DisplayFormatType, ByVal Value As String)
        Me.Name = Name
        Me.Value = Value
    End Sub
End Class
