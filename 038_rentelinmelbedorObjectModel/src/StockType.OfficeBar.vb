Partial Public Class StockType
    ''' <summary>
    ''' Holds the same id as IdStockType, which is declared in the PriceCalculator part.
    ''' </summary>
    Public ID As Integer
    Public Number As String
    Public CustomNumber As String
    Public InventoryBase As Integer
    Public Inventory As Integer
    Public LeasePrice As Decimal
    Public PurchasePrice As Decimal
    Public SalesPrice As Decimal
    Public SubhirePrice As Decimal
    Public ImputedPrice As Decimal
    Public StorageLocation As String
    Public Height As Double
    Public Width As Double
    Public Depth As Double
    Public Weight As Double
    Public RealPower As Double
    Public ApparentPower As Double
    Public IdStockTypeCategory As Integer
    Public IdOwner As Integer

    ''' <summary>
    ''' Reads omGetStockType's first row; the Caption and IdStockType set here are declared in the
    ''' PriceCalculator part.
    ''' </summary>
    Public Sub New(ByVal id As Integer)
        Dim ds As DataSet = rentelin.Framework.Data.DataService.ExecuteDataSet("omGetStockType", id)
        If ds.Tables(0).Rows.Count = 0 Then Throw New ArgumentException("Unknown stock type " & id)
        Dim row As DataRow = ds.Tables(0).Rows(0)
        Me.ID = id
        Me.IdStockType = id
        Me.Caption = row("Caption").ToString
        Me.Number = row("Number").ToString
        Me.CustomNumber = row("CustomNumber").ToString
        ' Numbers pass through Num and then a conversion: NULL becomes 0, and CInt rounds a Double
        ' half to even, so 2.5 gives 2 and 3.5 gives 4.
        Me.InventoryBase = CInt(Num(row("InventoryBase")))
        Me.Inventory = CInt(Num(row("Inventory")))
        Me.LeasePrice = CDec(Num(row("LeasePrice")))
        Me.PurchasePrice = CDec(Num(row("PurchasePrice")))
        Me.SalesPrice = CDec(Num(row("SalesPrice")))
        Me.SubhirePrice = CDec(Num(row("SubHirePrice")))
        Me.ImputedPrice = CDec(Num(row("ImputedPrice")))
        Me.StorageLocation = row("StorageLocation").ToString
        Me.Height = Num(row("Height"))
        Me.Width = Num(row("Width"))
        Me.Depth = Num(row("Depth"))
        Me.Weight = Num(row("Weight"))
        Me.RealPower = Num(row("RealPower"))
        Me.ApparentPower = Num(row("ApparentPower"))
        Me.IdStockTypeCategory = CInt(Num(row("IdStockTypeCategory")))
        Me.IdOwner = CInt(Num(row("IdOwner")))
    End Sub

    ''' <summary>A number column's value, 0 where it is NULL.</summary>
    Friend Shared Function Num(ByVal value As Object) As Double
        ' Shared and Friend so Address.CountryByIdCountry can use it too; any non-NULL value goes
        ' through CDbl, so a value CDbl cannot convert throws.
        If value Is DBNull.Value Then Return 0
        Return CDbl(value)
    End Function

    Public ReadOnly Property StockTypeCategoryByIdStockTypeCategory() As StockTypeCategory
        Get
            ' Always returns a category, never Nothing: with no row it keeps default fields (ids
            ' 0, Caption Nothing), and with several rows the last row's values win.
            Dim oCategory As New StockTypeCategory
            For Each row As DataRow In rentelin.Framework.Data.DataService.ExecuteDataSet("omGetStockTypeCategory", Me.IdStockTypeCategory).Tables(0).Rows
                oCategory.IdStockTypeCategory = Me.IdStockTypeCategory
                ' A NULL parent reads as 0.
                oCategory.IdStockTypeCategoryParent = CInt(Num(row("IdStockTypeCategoryParent")))
                oCategory.Caption = row("Caption").ToString
            Next
            Return oCategory
        End Get
    End Property

    Public ReadOnly Property OwnerByIdOwner() As Owner
        Get
            ' Always returns an Owner, even for IdOwner 0; concatenating with "" turns a Nothing
            ' scalar into an empty Caption.
            Dim oOwner As New Owner
            oOwner.IdOwner = Me.IdOwner
            oOwner.Caption = CStr(rentelin.Framework.Data.DataService.ExecuteScalar("omGetOwner", Me.IdOwner) & "")
            Return oOwner
        End Get
    End Property

    ''' <summary>The article's extension rows (its custom fields); one is made where it has none.</summary>
    Public ReadOnly Property StockTypeExtensionsByIdStockType() As List(Of StockTypeExtension)
        Get
            ' Each read queries again by IdStockType; callers can always take item 0, because an
            ' article without rows gets one blank extension.
            Dim oList As New List(Of StockTypeExtension)
            For Each row As DataRow In rentelin.Framework.Data.DataService.ExecuteDataSet("omGetStockTypeExtensions", Me.IdStockType).Tables(0).Rows
                Dim oExtension As New StockTypeExtension
                oExtension.Custom1 = row("Custom1").ToString
                oExtension.Custom2 = row("Custom2").ToString
                oExtension.Custom3 = row("Custom3").ToString
                oExtension.Custom4 = row("Custom4").ToString
                oExtension.Custom5 = row("Custom5").ToString
                oList.Add(oExtension)
            Next
            If oList.Count = 0 Then oList.Add(New StockTypeExtension)
            Return oList
        End Get
    End Property
End Class

''' <summary>The custom fields of an article.</summary>
Public Class StockTypeExtension
    ''' <summary>
    ''' Initialised to "" so the blank extension added for an article without rows reads like an
    ''' empty row, not Nothing.
    ''' </summary>
    Public Custom1 As String = ""
    Public Custom2 As String = ""
    Public Custom3 As String = ""
    Public Custom4 As String = ""
    Public Custom5 As String = ""
End Class

''' <summary>A list of articles, read by their ids.</summary>
Public Class StockTypes
    Inherits List(Of StockType)

    ''' <summary>
    ''' One omGetStockType query per id, in the array's order; an unknown id throws
    ''' ArgumentException.
    ''' </summary>
    Public Sub New(ByVal ids() As Integer)
        For Each id As Integer In ids
            Me.Add(New StockType(id))
        Next
    End Sub
End Class
