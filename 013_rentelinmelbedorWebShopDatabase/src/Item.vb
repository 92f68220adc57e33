''' <summary>
''' Models the catalogue below a category: subcategories hold items, and the two collection types
''' stamp each added child with its owning parent. Category creates its SubCategorys with itself as
''' parent and each SubCategory creates its Items with itself, so adding a child through Add or
''' Insert links it with no further call. An Items built without a parent leaves its items' Parent
''' untouched. Item builds relative image and manual paths from its stock-type id, returning an
''' empty string when the resource is absent.
''' </summary>
Public Class SubCategory

    Public Parent As Category
    Public Caption As String
    Public IdSubCategory As Integer
    Public Items As New Items(Me)

    Public Sub New(ByVal Caption As String, ByVal IdSubCategory As Integer)
        Me.Caption = Caption
        Me.IdSubCategory = IdSubCategory
    End Sub


End Class

Public Class SubCategorys
    Inherits System.Collections.ObjectModel.Collection(Of SubCategory)

    Public Parent As Category

    Public Sub New(ByVal Parent As Category)
        Me.Parent = Parent
    End Sub

    ''' <summary>
    ''' Collection's Add and Insert both route through InsertItem, so either call sets Parent;
    ''' replacing an entry through the indexer goes through SetItem instead and does not.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As SubCategory)
        item.Parent = Parent
        MyBase.InsertItem(index, item)
    End Sub

End Class

Public Class Items
    Inherits System.Collections.ObjectModel.Collection(Of Item)

    Public Parent As SubCategory

    Public Sub New()

    End Sub

    Public Sub New(ByVal Parent As SubCategory)
        Me.Parent = Parent
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Item)
        ' Without a parent, items keep whatever Parent they already had, for example their
        ' subcategory from another list.
        If Parent IsNot Nothing Then
            item.Parent = Parent
        End If


        MyBase.InsertItem(index, item)
    End Sub

End Class

Public Class Item
    Public Caption As String
    Public Parent As SubCategory
    Public IdStockType As Integer
    Public Image As String
    Public SingleItemPrice As Double
    Public ExistsImage As Boolean
    Public ManualExtension As String
    Public Description As String

    Public Sub New(ByVal Caption As String, ByVal IdStockType As Integer, ByVal Price As Double, ByVal ExistsImage As Boolean, ByVal ManualExtension As String, ByVal Description As String)
        Me.Caption = Caption
        Me.IdStockType = IdStockType
        SingleItemPrice = Price
        Me.ExistsImage = ExistsImage
        Me.ManualExtension = ManualExtension
        Me.Description = Description
    End Sub

    Public Overrides Function ToString() As String
        Return Caption
    End Function

    ''' <summary>
    ''' With ExistsImage True and IdStockType 42 this returns "/Images/small42.png"; otherwise it
    ''' returns an empty string.
    ''' </summary>
    Public Function GetSmallImagePath() As String
        If ExistsImage = False Then
            Return ""
        End If
        Return "/Images/small" & IdStockType & ".png"
    End Function

    Public Function GetLareImagePath() As String
        If ExistsImage = False Then
            Return ""
        End If
        Return "/Images/large" & IdStockType & ".png"
    End Function

    Public Function GetManualPath() As String
        ' In VB a Nothing string compares equal to "", so a missing extension also yields "". The
        ' extension is appended as given, so ".pdf" with id 42 gives "/Manuals/manual42.pdf".
        If ManualExtension = "" Then
            Return ""
        End If
        Return "/Manuals/manual" & IdStockType & ManualExtension
    End Function


End Class
