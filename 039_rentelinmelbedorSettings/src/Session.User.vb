Partial Public Class Session

    ''' <summary>
    ''' Whether the signed-in user holds the right; without a signed-in user, no right is held.
    ''' </summary>
    Public Shared Function AllowAccess(ByVal enmRight As rentelin.melbedor.ObjectModel.e_UserRight, ByVal oObject1 As Object, ByVal oObject2 As Object, Optional ByVal oObject3 As Object = Nothing) As Boolean
        If PrgSet.oejLoggedUser Is Nothing Then Return False
        Return PrgSet.oejLoggedUser.HasRight(enmRight)
    End Function

    ''' <summary>The name the user gave a custom field (property 'customfield.&lt;name&gt;'), "" where none.</summary>
    Public Shared Function GetCustomFieldName(ByVal strFieldname As String) As String
        Return GetGlobalProperty("customfield." & strFieldname)
    End Function

End Class

''' <summary>
''' The main application's pickers, which its main window (PrgSet.oMdiMain) offers to plug-ins.
''' </summary>
Public Interface IejApp
    Sub SelectStockType(ByRef oStockType As rentelin.melbedor.ObjectModel.StockType, ByVal blnMultiSelect As Boolean, ByVal strWhere As String, ByVal strCaption As String)
    Sub SelectStockTypeCategory(ByRef oStockTypeCategory As rentelin.melbedor.ObjectModel.StockTypeCategory)
    Sub SelectOwner(ByRef oOwner As rentelin.melbedor.ObjectModel.Owner)
End Interface
