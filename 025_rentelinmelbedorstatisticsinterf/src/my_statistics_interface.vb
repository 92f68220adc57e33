''' <summary>
''' Loads statistics plug-ins from assembly files by reflection and returns them as the Statistics
''' interface. The host passes context objects in through its Set methods and receives events before
''' and after a calculation.
''' </summary>
Public Class Session

    Public Function GetInstance(ByVal oFileInfo As System.IO.FileInfo, ByVal strNameSpace As String) As Statistics
        Dim oAssembly As System.Reflection.Assembly


        oAssembly = System.Reflection.Assembly.LoadFrom(oFileInfo.FullName)


        Dim strClassName As String

        ' Replace is case-sensitive. For example, "mynssales.dll" with namespace "MyNs" becomes
        ' "mynssales" and then "sales", and the type requested is "MyNssales.sales".
        strClassName = oFileInfo.Name.Replace(oFileInfo.Extension, "").Replace(strNameSpace.ToLower, "")

        ' If the type is not found, CreateInstance yields Nothing and so does this method. If the
        ' type exists but does not implement Statistics, it throws InvalidCastException.
        Return CType(oAssembly.CreateInstance(strNameSpace & strClassName & "." & strClassName), Statistics)

    End Function


End Class
Public Interface Statistics

    Event GetAddress(ByRef oAddress As ObjectModel.Address)




    ReadOnly Property Version() As String
    ReadOnly Property Description() As String
    ReadOnly Property Name() As String
    ReadOnly Property Category() As String
    Event GetStockType(ByRef oStockType As ObjectModel.StockType)
    ReadOnly Property oDataset() As DataSet
    Sub SetAddress(ByVal othisAddress As ObjectModel.Address)
    Sub SetStockType(ByVal othisStockType As ObjectModel.StockType)
    Sub SetJob(ByVal othisJob As ObjectModel.Job)
    Sub SetProject(ByVal othisProject As ObjectModel.Project)
    Event AfterStatisticCalculate(ByVal oDataset As DataSet)
    Event BeforeStatisticCalculate()
    Sub RefreshMe()
End Interface
