''' <summary>A service job (maintenance, repair) on a stock item.</summary>
Public Class StockTypeService
    Public ID As Integer
    Public IdStockTypeService As Integer
    Public Caption As String

    Public Sub New(ByVal id As Integer)
        Dim ds As DataSet = rentelin.Framework.Data.DataService.ExecuteDataSet("omGetStockTypeService", id)
        If ds.Tables(0).Rows.Count = 0 Then Throw New ArgumentException("Unknown service " & id)
        Me.ID = id
        Me.IdStockTypeService = id
        Me.Caption = ds.Tables(0).Rows(0)("Caption").ToString
    End Sub
End Class

Public Class StockTypeServices
    Inherits List(Of StockTypeService)

    Public Sub New(ByVal ids() As Integer)
        For Each id As Integer In ids
            Me.Add(New StockTypeService(id))
        Next
    End Sub
End Class

Public Class ServiceType
    Public ID As Integer
    Public IdServiceType As Integer
    Public Caption As String

    Public Overrides Function ToString() As String
        Return Caption
    End Function
End Class

''' <summary>All service types by caption.</summary>
Public Class ServiceTypes
    Inherits List(Of ServiceType)

    Public Sub New()
        For Each row As DataRow In rentelin.Framework.Data.DataService.ExecuteDataSet("SELECT IdServiceType, Caption FROM ServiceType ORDER BY Caption").Tables(0).Rows
            Dim oType As New ServiceType
            oType.ID = CInt(row("IdServiceType"))
            oType.IdServiceType = oType.ID
            oType.Caption = row("Caption").ToString
            Me.Add(oType)
        Next
    End Sub
End Class

''' <summary>The kinds of record a document can be linked to.</summary>
Public Enum e_ShortCutObjectType
    Address = 1
    StockType = 2
    Job = 3
    StockTypeService = 4
End Enum

''' <summary>Marks the constructor of a new ShortCut that takes its required fields.</summary>
Public Class ShortCutRequiredFieldsToken
End Class

''' <summary>A link from a record (IdObject of the type IdShortCutObjectType) to a file.</summary>
Public Class ShortCut
    Public IdShortCut As Integer
    Public IdObject As Integer
    Public IdShortCutObjectType As e_ShortCutObjectType
    Public FilePath As String
    Public Filename As String

    Public Sub New(ByVal idObject As Integer, ByVal token As ShortCutRequiredFieldsToken)
        Me.IdObject = idObject
    End Sub

    Public Sub Save()
        Me.IdShortCut = CInt(rentelin.Framework.Data.DataService.ExecuteScalar("omSaveShortCut", Me.IdObject, CInt(Me.IdShortCutObjectType), Me.FilePath, Me.Filename))
    End Sub
End Class
