''' <summary>
''' Combines the three messages of one stored device entry into a single result. The constructor
''' checks that the parts are the x, y and z types and share one index taken from the text before
''' ':'. The property readers split a part's body on ';' and pick a field by an enum's 1-based
''' position. Equality is by index alone, which lets Session replace an older copy of the same
''' entry.
''' </summary>
Public Class TestResult
    Public Sub New(ByVal x As Message, ByVal y As Message, ByVal z As Message)
        ' Or evaluates all three comparisons. A Nothing part raises NullReferenceException here,
        ' not ArgumentException.
        If (x.Type <> e_MessageType.XTestResult) Or _
           (y.Type <> e_MessageType.YTestResult) Or _
           (z.Type <> e_MessageType.ZTestResult) Then

            Throw New ArgumentException("Only messages of type TestResult can be used to create a TestResult.")

        End If

        Me.x = x
        Me.y = y
        Me.z = z

        ' Index is read from x, so y and z are checked against x's index.
        Dim Index As Integer = Me.Index

        If GetIndex(y) <> Index Or GetIndex(z) <> Index Then
            Throw New ArgumentException("The index of the messages do not match.")
        End If

    End Sub

    Private _x As Message
    Property x() As Message
        Get
            Return _x
        End Get
        Set(value As Message)
            _x = value
        End Set
    End Property

    Private _y As Message
    Property y() As Message
        Get
            Return _y
        End Get
        Set(value As Message)
            _y = value
        End Set
    End Property


    Private _z As Message
    Property z() As Message
        Get
            Return _z
        End Get
        Set(value As Message)
            _z = value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so t(e_XProperties.BitString) reads split index 1. For body "A;B;C", Name
    ''' returns "A", and a position past the last field throws IndexOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property XProperty(ByVal type As e_XProperties) As String
        Get
            Return MyClass.x.Body.Split(";")(CInt(type) - 1)
        End Get
    End Property

    Public ReadOnly Property YProperty(ByVal type As e_YProperties) As String
        Get
            Return MyClass.y.Body.Split(";")(CInt(type) - 1)
        End Get
    End Property

    Public ReadOnly Property ZProperty(ByVal type As e_ZProperties) As String
        Get
            Return MyClass.z.Body.Split(";")(CInt(type) - 1)
        End Get
    End Property

    Friend Shared Function GetIndex(ByVal message As Message) As Integer
        ' For text "7:..." this returns 7. Text before the first ':' that CInt cannot convert
        ' throws InvalidCastException.
        Return CInt(message.ToString.Split(":")(0))
    End Function

    Public ReadOnly Property Index() As Integer
        Get
            Return GetIndex(MyClass.x)
        End Get
    End Property


    Public ReadOnly Property BitMask() As BitMask
        Get
            ' Builds a new BitMask from X field 2 on every read.
            Return New BitMask(Me(e_XProperties.BitString))
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return x.ToString & vbNewLine & y.ToString & vbNewLine & z.ToString
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not TypeOf (obj) Is TestResult Then
            Return False
        End If

        ' Only Index is compared. For a different index the function falls through and returns the
        ' default value, False.
        If CType(obj, TestResult).Index = Index Then
            Return True
        End If
    End Function

End Class
