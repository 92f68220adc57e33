Partial Public Class ProgramSettings
    ''' <summary>The scanner server's settings (property 'scanner.productid').</summary>
    Public typServerScanSettings As ServerScanSettings
End Class

''' <summary>
''' The settings of the scanner server.
''' </summary>
Public Structure ServerScanSettings
    ''' <summary>The licensed scanner product, 0 where none.</summary>
    Public intProductId As Integer
End Structure
