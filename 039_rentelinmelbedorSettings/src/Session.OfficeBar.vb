Partial Public Class ProgramSettings
    ''' <summary>The captions the user gave the address's custom fields 1 to 5.</summary>
    Public strAdress_Custom(4) As String
    ''' <summary>The captions the user gave the article's custom fields 1 to 5.</summary>
    Public strStockType_Custom(4) As String
End Class

Partial Public Class Session

    ''' <summary>Fills the custom field captions (GetCustomFieldName of Address.CustomN, StockType.CustomN; the field's name where none).</summary>
    Private Shared Sub ReadCustomFieldCaptions()
        For i As Integer = 0 To 4
            PrgSet.strAdress_Custom(i) = GetCustomFieldName("Address.Custom" & (i + 1))
            If PrgSet.strAdress_Custom(i) = "" Then PrgSet.strAdress_Custom(i) = "Custom" & (i + 1)
            PrgSet.strStockType_Custom(i) = GetCustomFieldName("StockType.Custom" & (i + 1))
            If PrgSet.strStockType_Custom(i) = "" Then PrgSet.strStockType_Custom(i) = "Custom" & (i + 1)
        Next
    End Sub

    ''' <summary>Opens the program's help (melbedor.chm in the program folder) for the form.</summary>
    Public Shared Sub ShowHelp(ByVal oForm As System.Windows.Forms.Control)
        System.Windows.Forms.Help.ShowHelp(oForm, PrgSet.strProgrammPath & "\melbedor.chm")
    End Sub

End Class
