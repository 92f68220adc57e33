Imports System.Windows.Controls

Partial Public Class Page
    Inherits UserControl

    '''<summary>
    '''txtQunatityToCart control.
    '''</summary>
    Friend WithEvents txtQunatityToCart As Global.System.Windows.Controls.TextBox

    '''<summary>
    '''ItemDescription1 control.
    '''</summary>
    Friend WithEvents ItemDescription1 As Global.System.Windows.Controls.Grid

    '''<summary>
    '''canvas4 control.
    '''</summary>
    Friend WithEvents canvas4 As Global.System.Windows.Controls.Grid

    '''<summary>
    '''rcItemDescriptionTitleBG1 control.
    '''</summary>
    Friend WithEvents rcItemDescriptionTitleBG1 As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''ItemTitle1 control.
    '''</summary>
    Friend WithEvents ItemTitle1 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''canvas5 control.
    '''</summary>
    Friend WithEvents canvas5 As Global.System.Windows.Controls.Grid

    '''<summary>
    '''rcItemDescriptionLongBG1 control.
    '''</summary>
    Friend WithEvents rcItemDescriptionLongBG1 As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''ItemLongDescription1 control.
    '''</summary>
    Friend WithEvents ItemLongDescription1 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''canvas6 control.
    '''</summary>
    Friend WithEvents canvas6 As Global.System.Windows.Controls.Grid

    '''<summary>
    '''rcItemDescriptionImage1 control.
    '''</summary>
    Friend WithEvents rcItemDescriptionImage1 As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''imgItemLarge1 control.
    '''</summary>
    Friend WithEvents imgItemLarge1 As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''txtNoPicture1 control.
    '''</summary>
    Friend WithEvents txtNoPicture1 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''canvas7 control.
    '''</summary>
    Friend WithEvents canvas7 As Global.System.Windows.Controls.Grid

    '''<summary>
    '''txtQunatityToCart1 control.
    '''</summary>
    Friend WithEvents txtQunatityToCart1 As Global.System.Windows.Controls.TextBox

    '''<summary>
    '''ItemToCart1 control.
    '''</summary>
    Friend WithEvents ItemToCart1 As Global.System.Windows.Controls.Button

    '''<summary>
    '''DataseetLoad1 control.
    '''</summary>
    Friend WithEvents DataseetLoad1 As Global.System.Windows.Controls.Button

    '''<summary>
    '''cItemDescPrice1 control.
    '''</summary>
    Friend WithEvents cItemDescPrice1 As Global.System.Windows.Controls.Canvas

    '''<summary>
    '''rcItemDescriptionPriceBox1 control.
    '''</summary>
    Friend WithEvents rcItemDescriptionPriceBox1 As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''lblPriceText1 control.
    '''</summary>
    Friend WithEvents lblPriceText1 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''ItemPriceDesc1 control.
    '''</summary>
    Friend WithEvents ItemPriceDesc1 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''lblItemVat2 control.
    '''</summary>
    Friend WithEvents lblItemVat2 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''ItemMatrix control.
    '''</summary>
    Friend WithEvents ItemMatrix As Global.System.Windows.Controls.Grid

    '''<summary>
    '''ItemMatrixScrollViewer control.
    '''</summary>
    Friend WithEvents ItemMatrixScrollViewer As Global.System.Windows.Controls.ScrollViewer

    '''<summary>
    '''ItemMatixWrapPanel control.
    '''</summary>
    Friend WithEvents ItemMatixWrapPanel As Global.System.Windows.Controls.WrapPanel

    '''<summary>
    '''ShopSplash control.
    '''</summary>
    Friend WithEvents ShopSplash As Global.System.Windows.Controls.Grid

    '''<summary>
    '''image control.
    '''</summary>
    Friend WithEvents image As Global.System.Windows.Controls.Image

    '''<summary>
    '''imgShopSplash control.
    '''</summary>
    Friend WithEvents imgShopSplash As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''CartBasket control.
    '''</summary>
    Friend WithEvents CartBasket As Global.System.Windows.Controls.Grid

    '''<summary>
    '''rcCartBackground control.
    '''</summary>
    Friend WithEvents rcCartBackground As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''rcCartHeader control.
    '''</summary>
    Friend WithEvents rcCartHeader As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''rcCartFooter control.
    '''</summary>
    Friend WithEvents rcCartFooter As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''lblCartTitle control.
    '''</summary>
    Friend WithEvents lblCartTitle As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''btnOrderNow control.
    '''</summary>
    Friend WithEvents btnOrderNow As Global.System.Windows.Controls.Button

    '''<summary>
    '''CartBox control.
    '''</summary>
    Friend WithEvents CartBox As Global.System.Windows.Controls.StackPanel

    '''<summary>
    '''lblItems control.
    '''</summary>
    Friend WithEvents lblItems As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''txtItemCount control.
    '''</summary>
    Friend WithEvents txtItemCount As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''txtPriceTotalCaption control.
    '''</summary>
    Friend WithEvents txtPriceTotalCaption As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''txtPriceTotal control.
    '''</summary>
    Friend WithEvents txtPriceTotal As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''lblBasketVat control.
    '''</summary>
    Friend WithEvents lblBasketVat As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''OrderForm control.
    '''</summary>
    Friend WithEvents OrderForm As Global.System.Windows.Controls.Grid

    '''<summary>
    '''rcOrderBackground control.
    '''</summary>
    Friend WithEvents rcOrderBackground As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''rcOderHeader control.
    '''</summary>
    Friend WithEvents rcOderHeader As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''rcOrderFooter control.
    '''</summary>
    Friend WithEvents rcOrderFooter As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''lblOrderTitle control.
    '''</summary>
    Friend WithEvents lblOrderTitle As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''btnSendOrder control.
    '''</summary>
    Friend WithEvents btnSendOrder As Global.System.Windows.Controls.Button

    '''<summary>
    '''chOrderForm control.
    '''</summary>
    Friend WithEvents chOrderForm As Global.System.Windows.Controls.Grid

    '''<summary>
    '''lblFaildOrderSend control.
    '''</summary>
    Friend WithEvents lblFaildOrderSend As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''lblConditionsLink control.
    '''</summary>
    Friend WithEvents lblConditionsLink As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''ShopNavigation control.
    '''</summary>
    Friend WithEvents ShopNavigation As Global.System.Windows.Controls.Canvas

    '''<summary>
    '''rcTopNavBG control.
    '''</summary>
    Friend WithEvents rcTopNavBG As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''ShopActive control.
    '''</summary>
    Friend WithEvents ShopActive As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''CartActive control.
    '''</summary>
    Friend WithEvents CartActive As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''OrderActive control.
    '''</summary>
    Friend WithEvents OrderActive As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''ShopActiveMOC control.
    '''</summary>
    Friend WithEvents ShopActiveMOC As Global.System.Windows.Controls.Canvas

    '''<summary>
    '''ShopActiveMO control.
    '''</summary>
    Friend WithEvents ShopActiveMO As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''ShopText control.
    '''</summary>
    Friend WithEvents ShopText As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''CartActiveMOC control.
    '''</summary>
    Friend WithEvents CartActiveMOC As Global.System.Windows.Controls.Canvas

    '''<summary>
    '''CartActiveMO control.
    '''</summary>
    Friend WithEvents CartActiveMO As Global.System.Windows.Shapes.Rectangle

    '''<summary>
    '''CartText control.
    '''</summary>
    Friend WithEvents CartText As Global.System.Windows.Controls.TextBlock

End Class
