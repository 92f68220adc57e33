''' <summary>
''' Holds per-culture display settings: sizes and custom date/time format strings for text boxes,
''' date-time pickers and labels, an SQL date conversion number, address format options, a country
''' id and measurement unit abbreviations. Most values are plain get/set fields that callers fill
''' in. The unit properties are read-only and are written only by SetMeasurement, which picks a unit
''' system and sets all five unit fields at once. Until it has been called, Measurement and every
''' unit property return Nothing.
''' </summary>
Public Class CultureSettings
    ''' <summary>
    ''' Pairs a control kind's sizes with its date/time format strings; the class keeps one of these
    ''' for each of the three control kinds.
    ''' </summary>
    Public Structure CultureObjectSize
        Public Size As Size
        Public CustomFormat As CustomFormat
    End Structure
    ''' <summary>
    ''' Holds one size per display format. ShortDateWithCheckbox and MaskTime have no matching
    ''' string in CustomFormat.
    ''' </summary>
    Public Structure Size

        Public LongDate As System.Drawing.Size
        Public ShortDate As System.Drawing.Size
        Public Time As System.Drawing.Size
        Public ShortTime As System.Drawing.Size
        Public ShortDateTime As System.Drawing.Size
        Public WeekDayShortDate As System.Drawing.Size

        Public ShortDateWithCheckbox As System.Drawing.Size
        Public MaskTime As System.Drawing.Size

    End Structure
    Public Structure CustomFormat

        Public LongDate As String
        Public ShortDate As String
        Public Time As String
        Public ShortTime As String
        Public ShortDateTime As String
        Public WeekDayShortDate As String

    End Structure
    Private pTextbox As CultureObjectSize
    Private pDateTimePicker As CultureObjectSize
    Private pLabel As CultureObjectSize
    ''' <summary>
    ''' Stored and returned as given; nothing in this class reads or checks it.
    ''' </summary>
    Private pintSQLConvertDate As Integer
    Private pAddressFormatProvider As String
    Private pstrAddressFormatCaption As String
    Private pintIdCountry As Integer
    Private pMassUnitShort As String
    Private pMassUnitLong As String
    Private pCapacityUnitShort As String
    Private pLengthUnitShort As String
    Private pLengthUnitLong As String
    Private pMeasurement As String

    Public ReadOnly Property Measurement() As String
        Get
            Return pMeasurement
        End Get
    End Property
    Public ReadOnly Property MassUnitShort() As String
        Get
            Return pMassUnitShort
        End Get
    End Property
    Public ReadOnly Property MassUnitLong() As String
        Get
            Return pMassUnitLong
        End Get
    End Property
    Public ReadOnly Property CapacityUnitShort() As String
        Get
            Return pCapacityUnitShort
        End Get
    End Property
    Public ReadOnly Property LengthUnitShort() As String
        Get
            Return pLengthUnitShort
        End Get
    End Property
    Public ReadOnly Property LengthUnitLong() As String
        Get
            Return pLengthUnitLong
        End Get
    End Property
    Public Property intIdCountry() As Integer
        Get
            Return pintIdCountry
        End Get
        Set(ByVal value As Integer)
            pintIdCountry = value
        End Set
    End Property
    ''' <summary>
    ''' In VB, Nothing compares equal to "", so both Nothing and an empty string fall back to "ISO".
    ''' </summary>
    Public Sub SetMeasurement(ByVal Unit As String)


        If Unit = "" Then
            pMeasurement = "ISO"
        Else
            pMeasurement = Unit
        End If


        ' Only the compared copy is lowered, so "u.s." and "U.S." both pick US units, while
        ' Measurement keeps the caller's casing. Any other name, such as "Imperial", is stored in
        ' Measurement but leaves the five unit fields as they were: Nothing on a first call, or
        ' the previous system's units after an earlier call.
        Select Case pMeasurement.ToLower
            Case "ISO".ToLower
                pCapacityUnitShort = "m³"
                pLengthUnitShort = "m"
                pLengthUnitLong = "Km"
                pMassUnitShort = "Kg"
                pMassUnitLong = "T"

            Case "U.S.".ToLower
                pCapacityUnitShort = "cu ft"
                pLengthUnitShort = "ft"
                pLengthUnitLong = "mi"
                pMassUnitShort = "lb"
                pMassUnitLong = "ton"
        End Select

    End Sub
    Public Property AddressFormatProvider() As String
        Get
            Return pAddressFormatProvider
        End Get
        Set(ByVal Value As String)
            pAddressFormatProvider = Value
        End Set

    End Property
    Public Property strAddressFormatCaption() As String
        Get
            Return pstrAddressFormatCaption
        End Get
        Set(ByVal Value As String)
            pstrAddressFormatCaption = Value
        End Set

    End Property

    Public Property intSQLConvertDate() As Integer
        Get
            Return pintSQLConvertDate
        End Get
        Set(ByVal Value As Integer)
            pintSQLConvertDate = Value
        End Set

    End Property

    Public Property Textbox() As CultureObjectSize
        Get
            Return pTextbox
        End Get
        Set(ByVal Value As CultureObjectSize)
            pTextbox = Value
        End Set

    End Property
    Public Property DateTimePicker() As CultureObjectSize
        Get
            Return pDateTimePicker
        End Get
        Set(ByVal Value As CultureObjectSize)
            pDateTimePicker = Value
        End Set

    End Property
    Public Property Label() As CultureObjectSize
        Get
            Return pLabel
        End Get
        Set(ByVal Value As CultureObjectSize)
            pLabel = Value
        End Set

    End Property

End Class
