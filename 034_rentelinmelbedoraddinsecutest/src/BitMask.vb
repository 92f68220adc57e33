''' <summary>
''' Decodes a string of hex digits into enum values: each property asks GetBitMask for the byte at a
''' position named by an e_BitMasks value and casts it to its own enum type, and only
''' Schalterstellung masks the byte first.
''' </summary>
Public Class BitMask
    Public a As String

    Public Sub New(ByVal bitMask As String)
        a = bitMask
    End Sub

    Public ReadOnly Property PrüfungNichtBestanden() As e_PrüfungNichtBestanden
        Get
            Return CType(GetBitMask(e_BitMasks.PrüfungNichtBestanden), e_PrüfungNichtBestanden)
        End Get
    End Property

    Public ReadOnly Property KlassifizierungDesPrüflings() As e_KlassifizierungDesPrüflings
        Get
            Return CType(GetBitMask(e_BitMasks.KlassifizierungDesPrüflings), e_KlassifizierungDesPrüflings)
        End Get
    End Property

    Public ReadOnly Property BewertungDerDurchgeführtenMessungen() As e_BewertungDerDurchgeführtenMessungen
        Get
            Return CType(GetBitMask(e_BitMasks.BewertungDerDurchgeführtenMessungen), e_BewertungDerDurchgeführtenMessungen)
        End Get
    End Property

    Public ReadOnly Property Sichtprüfung() As e_Sichtprüfung
        Get
            Return CType(GetBitMask(e_BitMasks.Sichtprüfung), e_Sichtprüfung)
        End Get
    End Property

    Public ReadOnly Property Schalterstellung() As e_Schalterstellung
        Get
            ' Keeps bits 4 to 6 only: the digits 7F parse to 127 and give 112 (&H70), while 8C
            ' gives 0.
            Return CType((GetBitMask(e_BitMasks.Schalterstellung) And &H70), e_Schalterstellung)
        End Get
    End Property

    Public ReadOnly Property Schutzklasse() As e_Schutzklasse
        Get
            Return CType(GetBitMask(e_BitMasks.Schutzklasse), e_Schutzklasse)
        End Get
    End Property

    ''' <summary>
    ''' The e_BitMasks value is used as the 1-based Mid start of two hex digits; a start past the
    ''' end of a yields an empty string, and Integer.Parse then throws a FormatException.
    ''' </summary>
    Private Function GetBitMask(ByVal bitMask As e_BitMasks) As Integer
        ' Es werden je zwei Hex-Stellen (= 1 Byte) für die Bitmaske benötigt.
        Return Integer.Parse(Mid(a, CInt(bitMask), 2), System.Globalization.NumberStyles.AllowHexSpecifier)
    End Function
End Class
