''' <summary>
''' Holds the codes used to read results from the test device. The enums marked Flags hold bit
''' values that are tested against a status value. e_XProperties, e_YProperties and e_ZProperties
''' give 1-based positions of ';'-separated fields in the bodies of the three messages of one
''' result, and TestResult subtracts 1 from them. e_MessageType supplies the three part types that
''' TestResult requires.
''' </summary>
<Flags()> _
Public Enum e_BewertungDerDurchgeführtenMessungen As Integer
    ''' <summary>
    ''' In a Flags enum a zero member sets no bits, so HasFlag(Bestanden) is true for every value.
    ''' Test for a pass by comparing the value to 0.
    ''' </summary>
    Bestanden = 0
    Schutzleiterwiderstand = 1
    Isolationswiderstand = 2
    Erdableitstrom701_702 = 4
    GehäuseAbleitstrom751 = 8
    Schutzkleinspannung601 = 16
    DifferenzstromImFunktionstest = 32
    Patientenhilfsstrom = 64
    GesamtePrüfungNichtBestanden = 128
End Enum

''' <summary>
''' Not a Flags enum, and its values are not powers of two: 13 is 8 Or 4 Or 1, and 29 adds 16 to
''' that. Or-ing members together would blur them, so compare them as whole values only.
''' </summary>
Public Enum e_BitMasks As Integer
    PrüfungNichtBestanden = 1
    KlassifizierungDesPrüflings = 3
    BewertungDerDurchgeführtenMessungen = 7
    Schalterstellung = 13
    Sichtprüfung = 9
    Schutzklasse = 29
End Enum

Public Enum e_Command As Integer
    GetTestCount = 0
    GetTest = 1
End Enum

<Flags()> _
Public Enum e_KlassifizierungDesPrüflings As Integer
    SchutzklasseI_0_SchutzklasseII = 1
    SchutzklasseIIIHierZZTOhneBedeutung = 2
    CF_isoliertesAnwendungsteilAmHerzenVorhanden = 4
    PatientenhilfsstromDC = 8
    PatientenhilfsstromACSLUnterbrochen = 16
    PatientenhilfsstromDCSLUnterbrochen = 32
    PatientenableitstromNetzAmAnwendungsteil = 64
    Intern = 128
End Enum

Public Enum e_MessageType As Integer
    TestCount = 0
    ''' <summary>
    ''' TestResult accepts only x, y and z messages of these three types, in that order.
    ''' </summary>
    XTestResult = 1
    YTestResult = 2
    ZTestResult = 3
    NoTestResult = 4
    MemoryEntryDeleted = 5
    KeyOff = 6
    KeyOn = 7
    DialTurned = 8
    NewTest = 9
End Enum

<Flags()> _
Public Enum e_PrüfungNichtBestanden As Integer
    ErdableitstromNUnterbrochen = 1
    GehäuseableitstromNUnterbrochen = 2
    GehäuseableitstromSLUnterbrochen = 4
    PatientenableitstromDC = 8
    PatientenableitstromNUnterbrochen = 16
    PatientenableitstromACSLUnterbrochen = 32
    FunktionstestDurchgeführt = 64
    PatientenableitstromDCSLUnterbrochen = 128
End Enum

<Flags()> _
Public Enum e_Schalterstellung As Integer
    ''' <summary>
    ''' 80 is 64 Or 16 and 48 is 32 Or 16, so both share bit 16 with VDE0701T1. HasFlag(VDE0701T1)
    ''' is therefore also true for VDE0702 and VDE0701T240, and VDE0701T240 contains VDE0701T200's
    ''' bit 32. Compare positions with equality, not HasFlag.
    ''' </summary>
    VDE0702 = 80
    VDE0701T240 = 48
    VDE0701T200 = 32
    VDE0701T1 = 16
End Enum

<Flags()> _
Public Enum e_Schutzklasse As Integer
    SKI = 32
    SKII = 64
    SKIII = 128
End Enum

<Flags()> _
Public Enum e_Sichtprüfung As Integer
    Schutzleiter = 1
    Isolierteile = 2
    Gehäuse = 4
    Anschlußleitung = 8
    Typschild = 16
    unsachgemäßenGebrauch = 32
    Frei = 64
    FunktionstestNichtBestanden = 128
End Enum

''' <summary>
''' Each value is a 1-based field position in the X message body, so Name reads split index 0 and
''' Time reads index 5. [Date] is bracketed because Date is a VB keyword.
''' </summary>
Public Enum e_XProperties As Integer
    Name = 1
    BitString = 2
    Barcode = 3
    Type = 4
    [Date] = 5
    Time = 6
End Enum

Public Enum e_YProperties As Integer
    Name = 1
    SchutzleiterwiederstandMW = 2
    SchutzleiterwiederstandGW = 3
    DifferentiellerSchutzleiterwiederstandMW = 4
    DifferentiellerSchutzleiterwiederstandGW = 5
    IsolationswiederstandMW = 6
    IsolationswiederstandGW = 7
    MessspannungIsolationswiederstandMW = 8
    MessspannungIsolationswiederstandGW = 9
    DifferenzstromMW = 10
    DifferenzstromGW = 11
    SchutzkleinspannungSkIII_ACMW = 12
    SchutzkleinspannungSkIII_ACGW = 13
    ''' <summary>
    ''' Positions 14 and 15 are skipped, so zero-based Y fields 13 and 14 have no name, and
    ''' ErsatzableitstromMW reads split index 15.
    ''' </summary>
    ErsatzableitstromMW = 16
    ErsatzableitstromGW = 17
    ErsatzplatinenableitstromMW = 18
    ErsatzplatinenableitstromGW = 19
    ErdableitstromMW = 20
    ErdableitstromGW = 21
    Erdableitstrom_SFC_MW = 22
    Erdableitstrom_SFC_GW = 23
    GehaeuseableitstromMW = 24
    GehaeuseableitstromGW = 25
End Enum

Public Enum e_ZProperties As Integer
    Name = 1
    Gehaueseableitstrom_SFC_MW = 2
    Gehaueseableitstrom_SFC_GW = 3
    Patientenableitstrom_AC_MW = 4
    Patientenableitstrom_AC_GW = 5
    ''' <summary>
    ''' Property6 to Property25 reach Z fields at split indexes 5 to 24 by position only.
    ''' </summary>
    Property6 = 6
    Property7 = 7
    Property8 = 8
    Property9 = 9
    Property10 = 10
    Property11 = 11
    Property12 = 12
    Property13 = 13
    Property14 = 14
    Property15 = 15
    Property16 = 16
    Property17 = 17
    Property18 = 18
    Property19 = 19
    Property20 = 20
    Property21 = 21
    Property22 = 22
    Property23 = 23
    Property24 = 24
    Property25 = 25
End Enum
