''' <summary>
''' Members without an explicit value take the previous member's value plus one, so the numbers
''' do not follow declaration order. For example, NavigationCategoryBackgroundColor2 and 3 are 2
''' and 3, while the Selected variants follow 113 as 114 and 115.
''' </summary>
<Serializable()> Public Enum DisplayFormatType


    'GlobalFont
    GlobalFontType = 101

    'Background
    BackgroundGeneralBackgroundColor1 = 38
    ''' <summary>
    ''' Takes 39, one after the explicit 38 above it.
    ''' </summary>
    BackgroundGeneralBackgroundColor2

    'Navigation
    NavigationGeneralShadowColor = 137

    NavigationBackgroundColor1 = 25
    NavigationBackgroundColor2 = 26

    NavigationCategoryForeColor = 0
    NavigationCategoryBorderColor = 116
    NavigationCategoryBackgroundColor1 = 1
    NavigationCategoryBackgroundColor2
    NavigationCategoryBackgroundColor3
    NavigationCategoryFontsize = 106
    NavigationCategoryFontstyle = 109
    NavigationCategoryMargin = 103

    NavigationCategoryHoverForeColor = 4
    NavigationCategoryHoverBorderColor = 117
    NavigationCategoryHoverBackgroundColor1 = 5
    NavigationCategoryHoverBackgroundColor2
    NavigationCategoryHoverBackgroundColor3

    NavigationCategorySelectedForeColor = 112
    NavigationCategorySelectedBorderColor = 118
    NavigationCategorySelectedBackgroundColor1 = 113
    NavigationCategorySelectedBackgroundColor2
    NavigationCategorySelectedBackgroundColor3

    NavigationSubCategoryForeColor = 8
    NavigationSubCategoryBorderColor = 119
    NavigationSubCategoryBackgroundColor1 = 9
    NavigationSubCategoryBackgroundColor2
    NavigationSubCategoryBackgroundColor3
    NavigationSubCategoryFontsize = 107
    NavigationSubCategoryFontstyle = 110
    NavigationSubCategoryMargin = 104

    NavigationSubCategoryHoverForeColor = 12
    NavigationSubCategoryHoverBorderColor = 120
    NavigationSubCategoryHoverBackgroundColor1 = 13
    NavigationSubCategoryHoverBackgroundColor2
    NavigationSubCategoryHoverBackgroundColor3

    NavigationSubCategorySelectedForeColor = 148
    NavigationSubCategorySelectedBorderColor = 138
    ''' <summary>
    ''' These follow the explicit 138 above, so they are 139, 140 and 141. Inserting a member
    ''' without a value right after the border member would shift all three.
    ''' </summary>
    NavigationSubCategorySelectedBackgroundColor1
    NavigationSubCategorySelectedBackgroundColor2
    NavigationSubCategorySelectedBackgroundColor3

    NavigationItemForeColor = 16
    NavigationItemBorderColor = 121
    NavigationItemBackgroundColor1 = 17
    NavigationItemBackgroundColor2
    NavigationItemBackgroundColor3
    NavigationItemFontsize = 108
    NavigationItemFontstyle = 111
    NavigationItemMargin = 105


    NavigationItemHoverForeColor = 20
    NavigationItemHoverBorderColor = 122
    NavigationItemHoverBackgroundColor1 = 21
    NavigationItemHoverBackgroundColor2
    NavigationItemHoverBackgroundColor3

    NavigationItemSelectedForeColor = 142
    NavigationItemSelectedBorderColor = 143
    ''' <summary>
    ''' These continue from 143 as 144 to 146, just below the explicit 147 of
    ''' ItemMatrixGeneralRoundCorners. One more implicit member here would take 147 too, and
    ''' Visual Basic accepts duplicate enum values without error.
    ''' </summary>
    NavigationItemSelectedBackgroundColor1
    NavigationItemSelectedBackgroundColor2
    NavigationItemSelectedBackgroundColor3

    NavigationItemImageBorderColor = 24
    NavigationScrollBarColor1 = 27
    NavigationScrollBarColor2
    NavigationScrollBarColor3

    NavigationShowHideTabColor1 = 30
    NavigationShowHideTabColor2
    NavigationShowHideTabArrowColor

    'Seach
    SearchBackgroundColor1 = 36
    SearchBackgroundColor2


    SearchLabelForeColor = 33
    SearchLabelFontsize = 129
    SearchLabelFontstyle = 130

    SearchSearchBoxForeColor = 34
    SearchSearchBoxBackgroundColor

    'Top-Navigation
    TopNavigationGeneralRoundCorners = 127
    TopNavigationGeneralForeColor = 132

    TopNavigationBackgroundBorderColor = 123
    TopNavigationBackgroundColor1 = 40
    TopNavigationBackgroundColor2
    TopNavigationBackgroundColor3

    TopNavigationButtonForeColor = 43
    TopNavigationButtonBorderColor = 124
    TopNavigationButtonBackgroundColor1 = 44
    TopNavigationButtonBackgroundColor2
    TopNavigationButtonBackgroundColor3

    TopNavigationButtonHoverForeColor = 47
    TopNavigationButtonHoverBorderColor = 125
    TopNavigationButtonHoverBackgroundColor1 = 48
    TopNavigationButtonHoverBackgroundColor2
    TopNavigationButtonHoverBackgroundColor3

    'Item-Description
    ItemDescriptionGeneralRoundCorners = 128

    ItemDescriptionTitelForecolor = 51
    ''' <summary>
    ''' From here the block runs implicitly from 51 up to
    ''' ItemDescriptionButtonsHoverBackgroundColor2 at 72, directly before the explicit 73 of
    ''' ShopingCartHeaderFooterForeColor.
    ''' </summary>
    ItemDescriptionTitelBordercolor
    ItemDescriptionTitelBackgroundColor1
    ItemDescriptionTitelBackgroundColor2
    ItemDescriptionTitelBackgroundColor3

    ItemDescriptionDescriptionForecolor = 56
    ItemDescriptionDescriptionBordercolor
    ItemDescriptionDescriptionBackgroundColor1
    ItemDescriptionDescriptionBackgroundColor2
    ItemDescriptionDescriptionBackgroundColor3

    ItemDescriptionImageBordercolor
    ItemDescriptionImageBackgroundColor1
    ItemDescriptionImageBackgroundColor2
    ItemDescriptionImageBackgroundColor3

    ItemDescriptionButtonsForeColor
    ItemDescriptionButtonsBorderColor
    ItemDescriptionButtonsBackgroundColor1
    ItemDescriptionButtonsBackgroundColor2
    ItemDescriptionButtonsHoverForeColor
    ItemDescriptionButtonsHoverBorderColor
    ItemDescriptionButtonsHoverBackgroundColor1
    ItemDescriptionButtonsHoverBackgroundColor2

    'Shoping-Cart
    ShopingCartHeaderFooterRoundCorners = 131

    ShopingCartHeaderFooterForeColor = 73
    ShopingCartHeaderFooterBorderColor = 126
    ShopingCartHeaderFooterBackgroundColor1 = 74
    ShopingCartHeaderFooterBackgroundColor2
    ShopingCartHeaderFooterBackgroundColor3

    ShopingCartBackgroundColor1 = 77
    ShopingCartBackgroundColor2
    ShopingCartBackgroundColor3

    ''' <summary>
    ''' This continues from ShopingCartBackgroundColor3 at 79, giving 80 to 90 through
    ''' ShopingCartScrollBarColor3. ItemMatrixBackgroundColor1 resumes at 91.
    ''' </summary>
    ShopingCartButtonForeColor
    ShopingCartButtonBorderColor
    ShopingCartButtonBackgroundColor1
    ShopingCartButtonBackgroundColor2
    ShopingCartButtonHoverForeColor
    ShopingCartButtonHoverBorderColor
    ShopingCartButtonHoverBackgroundColor1
    ShopingCartButtonHoverBackgroundColor2

    ShopingCartScrollBarColor1
    ShopingCartScrollBarColor2
    ShopingCartScrollBarColor3

    'Item-Matrix
    ItemMatrixGeneralFontsize = 149
    ItemMatrixGeneralFontstyle = 150
    ItemMatrixGeneralRoundCorners = 147

    ItemMatrixBackgroundColor1 = 91
    ItemMatrixBackgroundColor2

    ''' <summary>
    ''' The members below run on from 93 to 100, ending just before GlobalFontType at 101.
    ''' </summary>
    ItemMatrixBackgroundBorderColor
    ItemMatrixBackgroundForeColor

    ItemMatrixBackgroundImageBorderColor

    ItemMatrixBackgroundHoverColor1
    ItemMatrixBackgroundHoverColor2

    ItemMatrixBackgroundHoverBorderColor
    ItemMatrixBackgroundHoverForeColor

    ItemMatrixBackgroundHoverImageBorderColor

End Enum


''' <summary>
''' Values are set explicitly, so reordering the members keeps each value.
''' </summary>
Public Enum AddressFormat
    CentralEurope = 0
    UK = 1
    NorthAmerica = 2
End Enum

Public Enum ServerType

    ASPNET2 = 0
    PHP = 1
    PHP4 = 2
    
End Enum

''' <summary>
''' Every value comes from position, counting from Search at 0 up to AGBAccept at 41. Inserting
''' or removing a member renumbers everything after it, and any value kept outside this enum
''' would then point to another text.
''' </summary>
Public Enum LanguageConstant

    Search = 0
    Price
    ShoppingCard
    OrderOverview
    Item
    Items
    OrderNow
    Total
    Backtotheshop
    NoPicture
    NoPictureSmall
    AddItemtocart
    DownloadManual
    Country
    OrderFaildContactHoster
    OrderFaildCheckEntries
    SendingOrder
    Email
    CustomerCode
    ProjectName
    Period
    Company
    Firstname
    Lastname
    Street
    Address2
    ZipCode
    City
    State
    Phone
    OrderSendStatusCaption
    OrderSendStatusText
    OrderComment
    Service_Delivery
    Service_Setup
    VATString
    Service
    ButtonNext
    ButtonBack
    Stock
    Service_FullService
    AGBAccept
End Enum
