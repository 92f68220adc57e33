Namespace WebpartCompactFramework.DataTableSort
''' <summary>
''' Zum sortieren der Datagrid sortierung 
''' </summary>
''' <remarks></remarks>
Public Class DataTableSortigSessionObject

#Region "FIELDS_PROPERTIES"
    Private _ColKeyName As String
    Private _SortingOrder As Integer

#End Region

#Region "Properties"

    Public Property Key() As String
        Get
            Return _ColKeyName
        End Get
        Set(ByVal Value As String)
            _ColKeyName = Value
        End Set
    End Property

    Public Property SortigOrder() As Integer
        Get
            Return _SortingOrder
        End Get
        Set(ByVal Value As Integer)
            _SortingOrder = Value
        End Set
    End Property
#End Region


#Region "CONSTRUCTOR"
    ''' <summary>
    ''' Klasse Instanziieren 
    ''' </summary>
    ''' <param name="Key">Sortier Spalten Key </param>
    ''' <param name="SortingOrder">1=ASC 2=DESC</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Key As String, ByVal SortingOrder As Integer)
        _ColKeyName = Key
        _SortingOrder = SortingOrder
    End Sub
#End Region


End Class
End Namespace
