Namespace WebpartCompactFramework.DataTableSort
''' <summary>
''' Holds the title, value type and width of one table column as plain get/set properties. The
''' single constructor sets all three, so the field defaults are replaced at creation. Those
''' defaults are an empty title, String and width 100.
''' </summary>
Public Class DataTableColumn

#Region "CLASS_VARIABLES"
    Private _Title As String = ""
    ''' <summary>
    ''' GetType by name resolves here without an assembly name because String lives in the core
    ''' library.
    ''' </summary>
    Private _Type As Type = System.Type.GetType("System.String")
    Private _Width As Double = 100
#End Region

#Region "PROPERTIES"
    'Der SpaltenTitel
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            _Title = Value
        End Set
    End Property
    'Der Spaltentype
    Public Property Type() As Type
        Get
            Return _Type
        End Get
        Set(ByVal Value As Type)
            _Type = Value
        End Set
    End Property
    'Die Spaltenbreite
    Public Property Width() As Double
        Get
            Return _Width
        End Get
        Set(ByVal Value As Double)
            _Width = Value
        End Set
    End Property

#End Region

#Region "CONSTRUCTOR"
    Public Sub New(ByVal Title As String, ByVal Type As System.Type, ByVal Width As Double)
        _Title = Title
        _Type = Type
        _Width = Width
    End Sub
#End Region


End Class
End Namespace
