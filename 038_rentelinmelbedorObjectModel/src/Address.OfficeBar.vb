Partial Public Class Address
    ''' <summary>
    ''' Filled only by OnRead; each string column goes through ToString, so a NULL column leaves an
    ''' empty string, not Nothing.
    ''' </summary>
    Public Number As String
    Public CustomNumber As String
    Public MiddleName As String
    Public Street As String
    Public Zip As String
    Public City As String
    Public County As String
    Public State As String
    Public Phone As String
    Public PhonePrivate As String
    Public Comment As String
    Public Custom1 As String
    Public Custom2 As String
    Public Custom3 As String
    Public Custom4 As String
    Public Custom5 As String
    ''' <summary>
    ''' These stay 0 when the column is NULL, and the lookup properties below then query with id 0.
    ''' </summary>
    Public IdCountry As Integer
    Public IdSalutation As Integer

    ''' <summary>
    ''' Body of the partial OnRead that Address.New calls last with the same row, so these fields
    ''' also come from the omGetAddress result; every column named here must be in that result, or
    ''' the row indexer throws.
    ''' </summary>
    Private Sub OnRead(ByVal row As DataRow)
        Me.Number = row("Number").ToString
        Me.CustomNumber = row("CustomNumber").ToString
        Me.MiddleName = row("MiddleName").ToString
        Me.Street = row("Street").ToString
        Me.Zip = row("Zip").ToString
        Me.City = row("City").ToString
        Me.County = row("County").ToString
        Me.State = row("State").ToString
        Me.Phone = row("Phone").ToString
        Me.PhonePrivate = row("PhonePrivate").ToString
        Me.Comment = row("Comment").ToString
        Me.Custom1 = row("Custom1").ToString
        Me.Custom2 = row("Custom2").ToString
        Me.Custom3 = row("Custom3").ToString
        Me.Custom4 = row("Custom4").ToString
        Me.Custom5 = row("Custom5").ToString
        If Not row("IdCountry") Is DBNull.Value Then Me.IdCountry = CInt(row("IdCountry"))
        If Not row("IdSalutation") Is DBNull.Value Then Me.IdSalutation = CInt(row("IdSalutation"))
    End Sub

    ''' <summary>The address's country, Nothing when it has none.</summary>
    Public ReadOnly Property CountryByIdCountry() As Country
        Get
            ' Each read of this property queries the database again and builds a new Country;
            ' Nothing comes only from an empty result, not from IdCountry being 0.
            Dim ds As DataSet = rentelin.Framework.Data.DataService.ExecuteDataSet("omGetCountry", Me.IdCountry)
            If ds.Tables(0).Rows.Count = 0 Then Return Nothing
            Dim oCountry As New Country
            oCountry.IdCountry = Me.IdCountry
            oCountry.Caption = ds.Tables(0).Rows(0)("Caption").ToString
            ' A NULL format reads as 0 through StockType.Num.
            oCountry.IdAddressFormat = CInt(StockType.Num(ds.Tables(0).Rows(0)("IdAddressFormat")))
            Return oCountry
        End Get
    End Property

    ''' <summary>The address's salutation, Nothing when it has none.</summary>
    Public ReadOnly Property SalutationByIdSalutation() As Salutation
        Get
            ' A Nothing or DBNull scalar both give Nothing, so CStr never sees a NULL value.
            Dim value As Object = rentelin.Framework.Data.DataService.ExecuteScalar("omGetSalutation", Me.IdSalutation)
            If value Is Nothing OrElse value Is DBNull.Value Then Return Nothing
            Dim oSalutation As New Salutation
            oSalutation.IdSalutation = Me.IdSalutation
            oSalutation.Caption = CStr(value)
            Return oSalutation
        End Get
    End Property
End Class

''' <summary>A list of addresses, read by their ids.</summary>
Public Class Addresses
    Inherits List(Of Address)

    ''' <summary>
    ''' One query per id, in the array's order; an unknown id throws ArgumentException from
    ''' Address.New and no list is built; duplicate ids give duplicate entries, and an empty array
    ''' gives an empty list.
    ''' </summary>
    Public Sub New(ByVal ids() As Integer)
        For Each id As Integer In ids
            Me.Add(New Address(id))
        Next
    End Sub
End Class

''' <summary>A country; IdAddressFormat is the order of an address's lines (1 zip city, 2 city county zip, 3 city state zip).</summary>
Public Class Country
    Public IdCountry As Integer
    Public Caption As String
    Public IdAddressFormat As Integer
End Class

Public Class Salutation
    Public IdSalutation As Integer
    Public Caption As String
End Class

''' <summary>A type of address (customer, supplier, ...).</summary>
Public Class AddressType
    ''' <summary>
    ''' ID and IdAddressType always hold the same value, both set from the IdAddressType column.
    ''' </summary>
    Public ID As Integer
    Public IdAddressType As Integer
    Public Caption As String

    Public Sub New(ByVal id As Integer)
        ' Takes the first row without a count check, so an id with no row makes the row indexer
        ' throw.
        Me.New(rentelin.Framework.Data.DataService.ExecuteDataSet("omGetAddressType", id).Tables(0).Rows(0))
    End Sub

    Friend Sub New(ByVal row As DataRow)
        Me.ID = CInt(row("IdAddressType"))
        Me.IdAddressType = Me.ID
        Me.Caption = row("Caption").ToString
    End Sub

    ''' <summary>
    ''' Caption is what a ComboBox or ListBox shows for the item.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Caption
    End Function
End Class

''' <summary>All address types by caption, or the given ones.</summary>
Public Class AddressTypes
    Inherits List(Of AddressType)

    Public Sub New()
        ' Each row goes through the Friend row constructor, so this needs no further query per
        ' type.
        For Each row As DataRow In rentelin.Framework.Data.DataService.ExecuteDataSet("SELECT IdAddressType, Caption FROM AddressType ORDER BY Caption").Tables(0).Rows
            Me.Add(New AddressType(row))
        Next
    End Sub

    ''' <summary>
    ''' One omGetAddressType query per id, in the array's order.
    ''' </summary>
    Public Sub New(ByVal ids() As Integer)
        For Each id As Integer In ids
            Me.Add(New AddressType(id))
        Next
    End Sub
End Class
