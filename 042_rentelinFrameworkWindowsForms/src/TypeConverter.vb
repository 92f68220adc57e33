Imports System.Globalization

''' <summary>Conversions of values typed in the user's locale into SQL literals.</summary>
Public Class TypeConverter

    ''' <summary>A number as the user's locale writes it ("1.234,50 €") as an SQL literal ("1234.50").</summary>
    Public Shared Function GetSQLNumeric(ByVal strVal As String) As String
        Dim strNew As String = strVal
        Dim objNumberFormat As NumberFormatInfo = NumberFormatInfo.CurrentInfo

        strNew = strNew.Replace(" ", "")
        strNew = strNew.Replace(objNumberFormat.PercentSymbol, "")
        strNew = strNew.Replace(objNumberFormat.PerMilleSymbol, "")
        strNew = strNew.Replace(objNumberFormat.CurrencySymbol, "")
        strNew = strNew.Replace(objNumberFormat.CurrencyGroupSeparator, "")
        Return strNew.Replace(objNumberFormat.CurrencyDecimalSeparator, ".")
    End Function

End Class
