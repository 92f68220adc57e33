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

    ''' <summary>
    ''' NavigationBackgroundColor1 and 2 are given explicitly as 25 and 26, so moving the shadow
    ''' color above does not change them; 25 sits right after NavigationItemImageBorderColor at 24.
    ''' </summary>
    NavigationBackgroundColor1 = 25
    NavigationBackgroundColor2 = 26

    ''' <summary>
    ''' Zero is also the value of any DisplayFormatType variable or field that was never assigned,
    ''' so such a default reads as NavigationCategoryForeColor rather than as no setting.
    ''' </summary>
    NavigationCategoryForeColor = 0
    ''' <summary>
    ''' Plain and hover border colors of the navigation levels, the top navigation and the cart
    ''' header share one explicit run from 116 to 126. The Selected border colors of sub-categories
    ''' and items sit apart at 138 and 143.
    ''' </summary>
    NavigationCategoryBorderColor = 116
    ''' <summary>
    ''' Only the first gradient member is numbered, so Color2 and Color3 become 2 and 3. The
    ''' explicit 4 of NavigationCategoryHoverForeColor then continues the same run with no gap or
    ''' overlap.
    ''' </summary>
    NavigationCategoryBackgroundColor1 = 1
    NavigationCategoryBackgroundColor2
    NavigationCategoryBackgroundColor3
    ''' <summary>
    ''' Font sizes take 106 to 108 and font styles 109 to 111, for category, sub-category and item
    ''' in that order. The margins use 103 to 105 in the same order, so the three levels differ by
    ''' one within each kind of setting.
    ''' </summary>
    NavigationCategoryFontsize = 106
    NavigationCategoryFontstyle = 109
    NavigationCategoryMargin = 103

    ''' <summary>
    ''' Fore colors and gradients of the plain and hover states of all three navigation levels form
    ''' one dense run from 0 to 24. For example, the sub-category hover gradient covers 13 to 15,
    ''' and the item block starts at 16.
    ''' </summary>
    NavigationCategoryHoverForeColor = 4
    NavigationCategoryHoverBorderColor = 117
    NavigationCategoryHoverBackgroundColor1 = 5
    NavigationCategoryHoverBackgroundColor2
    NavigationCategoryHoverBackgroundColor3

    ''' <summary>
    ''' The Selected state of categories is numbered outside the 0 to 24 run, with its fore color at
    ''' 112 directly below its gradient at 113.
    ''' </summary>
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

    ''' <summary>
    ''' The sub-category Selected fore color is 148. That falls inside the item-matrix range of 147
    ''' to 150, not next to its own border and gradient at 138 to 141.
    ''' </summary>
    NavigationSubCategorySelectedForeColor = 148
    NavigationSubCategorySelectedBorderColor = 138
    ''' <summary>
    ''' These follow the explicit 138 above, so they are 139, 140 and 141. Inserting a member
    ''' without a value right after the border member would shift all three.
    ''' </summary>
    NavigationSubCategorySelectedBackgroundColor1
    NavigationSubCategorySelectedBackgroundColor2
    NavigationSubCategorySelectedBackgroundColor3

    ''' <summary>
    ''' The item level follows the category layout: fore color 16, gradient 17 to 19, and hover
    ''' members 20 to 23 below.
    ''' </summary>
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

    ''' <summary>
    ''' Fore and border color of the Selected item are 142 and 143, one apart, so the implicit
    ''' gradient after them starts at 144.
    ''' </summary>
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

    ''' <summary>
    ''' The value 24 closes the low run that began with NavigationCategoryForeColor at 0.
    ''' </summary>
    NavigationItemImageBorderColor = 24
    ''' <summary>
    ''' Only the first scroll bar color is numbered, giving 27 to 29. The explicit 30 on the
    ''' show/hide tab equals what implicit counting would give, so dropping it would change nothing.
    ''' </summary>
    NavigationScrollBarColor1 = 27
    NavigationScrollBarColor2
    NavigationScrollBarColor3

    NavigationShowHideTabColor1 = 30
    NavigationShowHideTabColor2
    ''' <summary>
    ''' The arrow color follows the two tab colors as 32, and the explicit 33 of
    ''' SearchLabelForeColor comes right after it.
    ''' </summary>
    NavigationShowHideTabArrowColor

    'Seach
    SearchBackgroundColor1 = 36
    ''' <summary>
    ''' SearchBackgroundColor2 becomes 37, which leaves 38 for BackgroundGeneralBackgroundColor1,
    ''' declared much earlier.
    ''' </summary>
    SearchBackgroundColor2


    ''' <summary>
    ''' The search numbers do not follow declaration order: label 33, search box 34 and 35,
    ''' background 36 and 37. The label font size and style sit at 129 and 130.
    ''' </summary>
    SearchLabelForeColor = 33
    SearchLabelFontsize = 129
    SearchLabelFontstyle = 130

    SearchSearchBoxForeColor = 34
    ''' <summary>
    ''' The search box background follows its fore color as 35; SearchInputFieldBackgroundColor
    ''' further down is another name for it.
    ''' </summary>
    SearchSearchBoxBackgroundColor

    'Top-Navigation
    TopNavigationGeneralRoundCorners = 127
    ''' <summary>
    ''' The general fore color of the top navigation is 132, separate from its button fore colors at
    ''' 43 and 47.
    ''' </summary>
    TopNavigationGeneralForeColor = 132

    TopNavigationBackgroundBorderColor = 123
    ''' <summary>
    ''' The top navigation background gradient takes 40 to 42, right after the general background at
    ''' 38 and 39. Buttons then run 43 to 46 and button hover 47 to 50, ending just before the item
    ''' description titel at 51.
    ''' </summary>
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

    ''' <summary>
    ''' The explicit 56 equals what implicit numbering gives after
    ''' ItemDescriptionTitelBackgroundColor3 at 55. Any other value would move every implicit member
    ''' after it up to ItemDescriptionButtonsHoverBackgroundColor2.
    ''' </summary>
    ItemDescriptionDescriptionForecolor = 56
    ItemDescriptionDescriptionBordercolor
    ItemDescriptionDescriptionBackgroundColor1
    ItemDescriptionDescriptionBackgroundColor2
    ItemDescriptionDescriptionBackgroundColor3

    ''' <summary>
    ''' The image members carry no values, so the image border color is 61 and its gradient 62 to
    ''' 64.
    ''' </summary>
    ItemDescriptionImageBordercolor
    ItemDescriptionImageBackgroundColor1
    ItemDescriptionImageBackgroundColor2
    ItemDescriptionImageBackgroundColor3

    ''' <summary>
    ''' Buttons have two gradient members, not three, so the button block spans 65 to 72: plain
    ''' state 65 to 68 and hover 69 to 72.
    ''' </summary>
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

    ''' <summary>
    ''' The header and footer fore color starts a new explicit run at 73, one past the last implicit
    ''' item description member. Its gradient sits at 74 to 76.
    ''' </summary>
    ShopingCartHeaderFooterForeColor = 73
    ShopingCartHeaderFooterBorderColor = 126
    ShopingCartHeaderFooterBackgroundColor1 = 74
    ShopingCartHeaderFooterBackgroundColor2
    ShopingCartHeaderFooterBackgroundColor3

    ''' <summary>
    ''' The explicit 77 again matches the implicit count after 76, so this group follows the header
    ''' gradient without a gap.
    ''' </summary>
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
    ''' <summary>
    ''' At 150 this is the highest value among the settings declared above the alias names. The
    ''' separately numbered names further down start at 200, so those two ranges cannot overlap.
    ''' </summary>
    ItemMatrixGeneralFontstyle = 150
    ''' <summary>
    ''' Round corners of the item matrix is 147, just above the Selected item gradient at 144 to
    ''' 146.
    ''' </summary>
    ItemMatrixGeneralRoundCorners = 147

    ''' <summary>
    ''' The explicit 91 follows ShopingCartScrollBarColor3 at 90, and Color2 becomes 92.
    ''' </summary>
    ItemMatrixBackgroundColor1 = 91
    ItemMatrixBackgroundColor2

    ''' <summary>
    ''' The members below run on from 93 to 100, ending just before GlobalFontType at 101.
    ''' </summary>
    ItemMatrixBackgroundBorderColor
    ItemMatrixBackgroundForeColor

    ItemMatrixBackgroundImageBorderColor

    ''' <summary>
    ''' The hover gradient is 96 and 97, after the border, fore and image border colors at 93 to 95.
    ''' </summary>
    ItemMatrixBackgroundHoverColor1
    ItemMatrixBackgroundHoverColor2

    ItemMatrixBackgroundHoverBorderColor
    ItemMatrixBackgroundHoverForeColor

    ItemMatrixBackgroundHoverImageBorderColor

    ' Names the shop client (part 032) uses: the settings above under its own names, then its
    ' own settings and the groups it reports to the hosting page.
    BackgroundColor_DescriptionImage_Gradient1 = ItemDescriptionImageBackgroundColor1
    ''' <summary>
    ''' Each name here is set to an existing member, so it shares that value rather than adding one.
    ''' For example, BackgroundColor_DescriptionImage_Gradient2 equals
    ''' ItemDescriptionImageBackgroundColor2, which is 63. When one value has several names,
    ''' Enum.ToString and Enum.GetName may return any of them, so a name read back from a value can
    ''' differ from the one written.
    ''' </summary>
    BackgroundColor_DescriptionImage_Gradient2 = ItemDescriptionImageBackgroundColor2
    BackgroundColor_DescriptionImage_Gradient3 = ItemDescriptionImageBackgroundColor3
    BackgroundColor_DescriptionTitle_Gradient1 = ItemDescriptionTitelBackgroundColor1
    BackgroundColor_DescriptionTitle_Gradient2 = ItemDescriptionTitelBackgroundColor2
    BackgroundColor_DescriptionTitle_Gradient3 = ItemDescriptionTitelBackgroundColor3
    BackgroundColor_Description_Gradient1 = ItemDescriptionDescriptionBackgroundColor1
    BackgroundColor_Description_Gradient2 = ItemDescriptionDescriptionBackgroundColor2
    BackgroundColor_Description_Gradient3 = ItemDescriptionDescriptionBackgroundColor3
    BorderColor_Description = ItemDescriptionDescriptionBordercolor
    BorderColor_DescriptionImage = ItemDescriptionImageBordercolor
    BorderColor_DescriptionTitle = ItemDescriptionTitelBordercolor
    CategoryNavigationActiveBackgroundColor1 = NavigationCategorySelectedBackgroundColor1
    CategoryNavigationActiveBackgroundColor2 = NavigationCategorySelectedBackgroundColor2
    CategoryNavigationActiveBackgroundColor3 = NavigationCategorySelectedBackgroundColor3
    CategoryNavigationActiveBorderColor = NavigationCategorySelectedBorderColor
    CategoryNavigationActiveFontColor = NavigationCategorySelectedForeColor
    CategoryNavigationBackgroundColor1 = NavigationCategoryBackgroundColor1
    ''' <summary>
    ''' Names ending in a lowercase h map to the Hover members. For example,
    ''' CategoryNavigationBackgroundColor1h equals NavigationCategoryHoverBackgroundColor1, which is
    ''' 5.
    ''' </summary>
    CategoryNavigationBackgroundColor1h = NavigationCategoryHoverBackgroundColor1
    CategoryNavigationBackgroundColor2 = NavigationCategoryBackgroundColor2
    CategoryNavigationBackgroundColor2h = NavigationCategoryHoverBackgroundColor2
    CategoryNavigationBackgroundColor3 = NavigationCategoryBackgroundColor3
    CategoryNavigationBackgroundColor3h = NavigationCategoryHoverBackgroundColor3
    CategoryNavigationBorderColor = NavigationCategoryBorderColor
    CategoryNavigationBorderColorHover = NavigationCategoryHoverBorderColor
    CategoryNavigationFontColor = NavigationCategoryForeColor
    CategoryNavigationFontColorh = NavigationCategoryHoverForeColor
    CategoryNavigationFontStyle = NavigationCategoryFontstyle
    CategoryNavigationMarginLeft = NavigationCategoryMargin
    CategoryNavigationTextSize = NavigationCategoryFontsize
    DescriptionFontColor = ItemDescriptionDescriptionForecolor
    ''' <summary>
    ''' FontFamily is the same setting as GlobalFontType, value 101.
    ''' </summary>
    FontFamily = GlobalFontType
    ItemNavigationActiveBackgroundColor1 = NavigationItemSelectedBackgroundColor1
    ItemNavigationActiveBackgroundColor2 = NavigationItemSelectedBackgroundColor2
    ItemNavigationActiveBackgroundColor3 = NavigationItemSelectedBackgroundColor3
    ItemNavigationActiveBorderColor = NavigationItemSelectedBorderColor
    ItemNavigationActiveFontColor = NavigationItemSelectedForeColor
    ItemNavigationBackgroundColor1 = NavigationItemBackgroundColor1
    ItemNavigationBackgroundColor1h = NavigationItemHoverBackgroundColor1
    ItemNavigationBackgroundColor2 = NavigationItemBackgroundColor2
    ItemNavigationBackgroundColor2h = NavigationItemHoverBackgroundColor2
    ItemNavigationBackgroundColor3 = NavigationItemBackgroundColor3
    ItemNavigationBackgroundColor3h = NavigationItemHoverBackgroundColor3
    ItemNavigationBorderColor = NavigationItemBorderColor
    ItemNavigationBorderColorHover = NavigationItemHoverBorderColor
    ItemNavigationFontColor = NavigationItemForeColor
    ItemNavigationFontColorh = NavigationItemHoverForeColor
    ItemNavigationFontSize = NavigationItemFontsize
    ItemNavigationFontStyle = NavigationItemFontstyle
    ItemNavigationMarginLeft = NavigationItemMargin
    ItemTitleFontColor = ItemDescriptionTitelForecolor
    ''' <summary>
    ''' A member added without a value inside this block would take the previous name's value plus
    ''' one. After LayoutRootBGColor2 at 39 that would be 40, the same as
    ''' TopNavigationBackgroundColor1.
    ''' </summary>
    LayoutRootBGColor1 = BackgroundGeneralBackgroundColor1
    LayoutRootBGColor2 = BackgroundGeneralBackgroundColor2
    MatrixItemTemplateBackgroundColor1 = ItemMatrixBackgroundColor1
    MatrixItemTemplateBackgroundColor1h = ItemMatrixBackgroundHoverColor1
    MatrixItemTemplateBackgroundColor2 = ItemMatrixBackgroundColor2
    MatrixItemTemplateBackgroundColor2h = ItemMatrixBackgroundHoverColor2
    ''' <summary>
    ''' The corner radius name maps to ItemMatrixGeneralRoundCorners, so its value is 147.
    ''' </summary>
    MatrixItemTemplateCornerRadius = ItemMatrixGeneralRoundCorners
    MatrixItemTemplateFontColor = ItemMatrixBackgroundForeColor
    MatrixItemTemplateFontColorh = ItemMatrixBackgroundHoverForeColor
    MatrixItemTemplateFontSize = ItemMatrixGeneralFontsize
    MatrixItemTemplateFontStyle = ItemMatrixGeneralFontstyle
    SearchFontColor = SearchLabelForeColor
    SearchFontFormat = SearchLabelFontstyle
    SearchFontSize = SearchLabelFontsize
    SearchInputFieldBackgroundColor = SearchSearchBoxBackgroundColor
    SearchInputFieldFontColor = SearchSearchBoxForeColor
    ''' <summary>
    ''' The sub-category Active names resolve to the Selected members: 139 to 141 for the gradient,
    ''' 138 for the border and 148 for the font color.
    ''' </summary>
    SubCategoryNavigationActiveBackgroundColor1 = NavigationSubCategorySelectedBackgroundColor1
    SubCategoryNavigationActiveBackgroundColor2 = NavigationSubCategorySelectedBackgroundColor2
    SubCategoryNavigationActiveBackgroundColor3 = NavigationSubCategorySelectedBackgroundColor3
    SubCategoryNavigationActiveBorderColor = NavigationSubCategorySelectedBorderColor
    SubCategoryNavigationActiveFontColor = NavigationSubCategorySelectedForeColor
    SubCategoryNavigationBackgroundColor1 = NavigationSubCategoryBackgroundColor1
    SubCategoryNavigationBackgroundColor1h = NavigationSubCategoryHoverBackgroundColor1
    SubCategoryNavigationBackgroundColor2 = NavigationSubCategoryBackgroundColor2
    SubCategoryNavigationBackgroundColor2h = NavigationSubCategoryHoverBackgroundColor2
    SubCategoryNavigationBackgroundColor3 = NavigationSubCategoryBackgroundColor3
    SubCategoryNavigationBackgroundColor3h = NavigationSubCategoryHoverBackgroundColor3
    SubCategoryNavigationBorderColor = NavigationSubCategoryBorderColor
    SubCategoryNavigationBorderColorHover = NavigationSubCategoryHoverBorderColor
    SubCategoryNavigationFontColor = NavigationSubCategoryForeColor
    SubCategoryNavigationFontColorh = NavigationSubCategoryHoverForeColor
    SubCategoryNavigationFontStyle = NavigationSubCategoryFontstyle
    SubCategoryNavigationMarginLeft = NavigationSubCategoryMargin
    SubCategoryNavigationTextSize = NavigationSubCategoryFontsize
    ''' <summary>
    ''' Only the three background gradient members of the top navigation get names here, with values
    ''' 40 to 42.
    ''' </summary>
    TopNavigationBGColor1 = TopNavigationBackgroundColor1
    TopNavigationBGColor2 = TopNavigationBackgroundColor2
    TopNavigationBGColor3 = TopNavigationBackgroundColor3

    ''' <summary>
    ''' These names have no counterpart above and get their own values from 200 to 269, clear of the
    ''' highest earlier value of 150. The explicit 200 matters: without it, AnimationBGColor would
    ''' follow TopNavigationBGColor3 as 43 and coincide with TopNavigationButtonForeColor.
    ''' </summary>
    AnimationBGColor = 200
    ArticleopenType1 = 201
    ArticleopenType2 = 202
    ArticleopenType3 = 203
    CartAdded = 204
    CartBackgroundBorderColor = 205
    CartBackgroundBorderColor1 = 206
    CartBackgroundBorderColor1h = 207
    CartBackgroundBorderColor2 = 208
    CartBackgroundBorderColor2h = 209
    ''' <summary>
    ''' CartBackgroundBorderColorH at 210 and CartBackgroundBorderColorHover at 211 are separate
    ''' values despite their similar names, so code matching one does not match the other.
    ''' </summary>
    CartBackgroundBorderColorH = 210
    CartBackgroundBorderColorHover = 211
    CartBackgroundColor1 = 212
    CartBackgroundColor1h = 213
    CartBackgroundColor2 = 214
    CartBackgroundColor2h = 215
    CartBackgroundFontColor = 216
    CartBackgroundFontColorH = 217
    CartBackgroundRadiusX = 218
    CartBackgroundStyle = 219
    CartIcon = 220
    CartRectangleBackgroundColor1 = 221
    CartRectangleBackgroundColor2 = 222
    CartRectangleBackgroundColor3 = 223
    CartRectangleStyle = 224
    Cartopen = 225
    Category = 226
    DataShee = 227
    InformationHeader = 228
    ItemDescription = 229
    ItemDescriptionTitlePictureAndlongDescriptiveRadiusX = 230
    ItemImageBig = 231
    ''' <summary>
    ''' ItemNavigationBorderColorh is 232, a setting of its own. ItemNavigationBorderColorHover
    ''' above is instead another name for NavigationItemHoverBorderColor, with value 122.
    ''' </summary>
    ItemNavigationBorderColorh = 232
    ItemNavigationCategoryBorderWidth = 233
    ItemNavigationCategoryRadiusX = 234
    ItemNavigationSubCategoryRadiusX = 235
    ItemTitel = 236
    MatrixItemTemplateBorderColor = 237
    MatrixItemTemplateBorderColorHover = 238
    ''' <summary>
    ''' MatrixItemTemplateBorderColorHover at 238 and MatrixItemTemplateBorderColorh at 239 are
    ''' likewise two distinct values.
    ''' </summary>
    MatrixItemTemplateBorderColorh = 239
    MatrixItemTemplateBorderWidth = 240
    NaviagtionActiveBorderColor1 = 241
    NaviagtionActiveRadiusX = 242
    NavigationSlideBackgroundColor1 = 243
    NavigationSlideBackgroundColor2 = 244
    NavigationSlideBackgroundColor3 = 245
    Navigation_Item = 246
    Navigation_Searchbox = 247
    Navigation_Shop = 248
    Navigation_Show = 249
    SalesForm = 250
    SearchRobot = 251
    ShopCategory = 252
    Sub_Category = 253
    TopNavigationAct1 = 254
    TopNavigationAct2 = 255
    TopNavigationAct3 = 256
    TopNavigationMOAct1 = 257
    TopNavigationMOAct2 = 258
    TopNavigationMOAct3 = 259
    TopNavigationSchriftfarbe = 260
    TopNavigationSchriftfarbeH = 261
    TopNavigationSchriftfarbeStandard = 262
    carBackgoudlColorH = 263
    carBackgoudlHeaderColor1 = 264
    carBackgoudlTitleColor1 = 265
    carBackgoudlTitleColor2 = 266
    mailBGColor1 = 267
    mailBGColor2 = 268
    ''' <summary>
    ''' This is the last member, so a new member appended without a value would get 270.
    ''' </summary>
    mailHBackgoudlColor = 269

End Enum


''' <summary>
''' Values are set explicitly, so reordering the members keeps each value.
''' </summary>
Public Enum AddressFormat
    ''' <summary>
    ''' CentralEurope is 0, which is also what an unassigned AddressFormat variable holds.
    ''' </summary>
    CentralEurope = 0
    UK = 1
    NorthAmerica = 2
    ' Names the shop client (part 032) uses.
    EU = CentralEurope
    NA = NorthAmerica
End Enum

Public Enum ServerType

    ''' <summary>
    ''' ASPNET2 at 0 is the default of an unassigned ServerType.
    ''' </summary>
    ASPNET2 = 0
    PHP = 1
    PHP4 = 2

    ' Names the shop client (part 032) uses; both PHP kinds send the same form post.
    ASPnet = ASPNET2
    ''' <summary>
    ''' PHPOpenSource is 1 and PHPLicensed is 2, so the two names remain distinct values, and a test
    ''' for PHPOpenSource does not match PHPLicensed.
    ''' </summary>
    PHPOpenSource = PHP
    PHPLicensed = PHP4
End Enum

''' <summary>
''' Every value comes from position, counting from Search at 0 up to AGBAccept at 41. Inserting
''' or removing a member renumbers everything after it, and any value kept outside this enum
''' would then point to another text.
''' </summary>
Public Enum LanguageConstant

    ''' <summary>
    ''' Search at 0 is also the value of any unassigned LanguageConstant, so a default reads as the
    ''' search text.
    ''' </summary>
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

    ' Names the shop client (part 032) uses for the same texts.
    ShoppingCart = ShoppingCard
    Cart = ShoppingCard
    Order = OrderOverview
    AddToCart = AddItemtocart
    BackToShop = Backtotheshop
    TotalPrice = Total
    VatIncluded = VATString
    Datasheet = DownloadManual
    ItemSingular = Item
    ItemPlural = Items
    Nav_NoPicture = NoPictureSmall
    NoImageAvailable = NoPicture
    OrderError = OrderFaildContactHoster
    OrderIncomplete = OrderFaildCheckEntries
    ThanksForOrderCaption = OrderSendStatusCaption
    ThanksForOrder = OrderSendStatusText
    BtnNext = ButtonNext
    ''' <summary>
    ''' ButtonNext, value 37, has four names in total: itself plus BtnNext, CTRL_NextStep and
    ''' Order_Next.
    ''' </summary>
    CTRL_NextStep = ButtonNext
    Order_Next = ButtonNext
    BtnBack = ButtonBack
    CTRL_BackStep = ButtonBack
    Order_Back = ButtonBack
    ProjectDescription = ProjectName
    Order_ProjectName = ProjectName
    LblPeriod = Period
    Order_Period = Period
    Comment = OrderComment
    LblComment = OrderComment
    Order_Comment = OrderComment
    LblService = Service
    Order_Service = Service
    LblServiceDelivery = Service_Delivery
    Order_Service_Delivery = Service_Delivery
    WORD_Delivery = Service_Delivery
    LblServiceSetup = Service_Setup
    Order_Service_Setup = Service_Setup
    WORD_Setup = Service_Setup
    Order_Service_FullService = Service_FullService
    LblPickUpStock = Stock
    Order_Stock = Stock
    LblCompany = Company
    Order_Customer_CompanyName = Company
    LblFirstname = Firstname
    Order_Customer_FirstName = Firstname
    LblLastname = Lastname
    Order_Customer_LastName = Lastname
    LblStreet = Street
    Order_Customer_Street = Street
    LblAdressSecond = Address2
    LblZipCode = ZipCode
    ''' <summary>
    ''' Zip, LblZipCode and Order_Customer_Zip all equal ZipCode, position 26.
    ''' </summary>
    Zip = ZipCode
    Order_Customer_Zip = ZipCode
    LblCity = City
    Order_Customer_City = City
    LblCountry = Country
    Order_Customer_Country = Country
    LblPhone = Phone
    Order_Customer_Phone = Phone
    LblMail = Email
    Mail = Email
    Order_Customer_Mail = Email
    LblCustomercode = CustomerCode
    Order_CustomerNumber = CustomerCode
    SupportCustomerCode = CustomerCode
    ''' <summary>
    ''' A member appended after this one without a value would take Order_AGBAccept plus one, which
    ''' is 42, one past AGBAccept at 41.
    ''' </summary>
    Order_AGBAccept = AGBAccept
End Enum
