Imports rentelin.Framework.Data

''' <summary>
''' The running session of the main application: its settings and its global properties (the
''' properties table).
''' </summary>
Public Class Session

    Public Shared PrgSet As New ProgramSettings

    ''' <summary>
    ''' Loads PrgSet from the database; the program does this once at its start.
    ''' </summary>
    Public Shared Sub ReadSettings()
        PrgSet.blnVatOnInvoiceItem = (GetGlobalProperty("invoice.vatoninvoiceitem") = "True")
        PrgSet.strProgrammPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar)
        PrgSet.typServerScanSettings.intProductId = CInt(Val(GetGlobalProperty("scanner.productid")))
        ReadCustomFieldCaptions()
    End Sub

    ''' <summary>
    ''' A global property's value, "" where none is set. Every call reads the database, so the
    ''' flags change nothing here.
    ''' </summary>
    Public Shared Function GetGlobalProperty(ByVal name As String, Optional ByVal blnUser As Boolean = False, Optional ByVal blnRefresh As Boolean = False) As String
        Dim value As Object = DataService.ExecuteScalar("GetGlobalProperty", name)
        If value Is Nothing OrElse value Is DBNull.Value Then Return ""
        Return CStr(value)
    End Function

    Public Shared Sub SetGlobalProperty(ByVal name As String, ByVal value As String)
        DataService.ExecuteNonQuery("SetGlobalProperty", name, value)
    End Sub

End Class
