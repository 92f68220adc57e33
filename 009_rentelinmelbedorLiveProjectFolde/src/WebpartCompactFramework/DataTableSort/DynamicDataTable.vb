Imports System.Data

Namespace WebpartCompactFramework.DataTableSort
''' <summary>
''' DynamicTable
''' </summary>
''' <remarks></remarks>
Public Class DynamicDataTable

#Region "PUBLIC_CLASS_VARIABLES"
    Private oDataTable As DataTable
#End Region


#Region "CONSTRUCTORS"
    ''' <summary>
    ''' Construktor mit der Anzahl der Table Columns als Parameter
    ''' </summary>
    ''' <param name="TableHeadCollection">Collection with TableHead Names</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal TableHeadCollection As System.Collections.Generic.ICollection(Of DataTableColumn))
        Dim oDC As DataColumn
        oDataTable = New DataTable()

        For Each tblColumn As DataTableColumn In TableHeadCollection
            oDC = New DataColumn
            oDC.DataType = tblColumn.Type
            oDC.ColumnName = tblColumn.Title
            oDataTable.Columns.Add(oDC)
        Next

    End Sub
#End Region

#Region "PUBLIC_FUNCTIONS"
    ''' <summary>
    ''' Fügt der DataTable eine Row hinzu
    ''' </summary>
    ''' <param name="ContentCollection">Die zu befüllende Row als Array</param>
    ''' <remarks>Fehlermeldungen und Exceptionhandling</remarks>
    Public Sub AddRowToTable(ByVal ContentCollection As Microsoft.VisualBasic.Collection)
        Dim index As Integer = 1
        Dim row As DataRow = oDataTable.NewRow()

        For Each column As System.Data.DataColumn In oDataTable.Columns

            row(column.Caption) = ContentCollection(index)
            index += 1
        Next
        index = 0
        oDataTable.Rows.Add(row)

    End Sub

    ''' <summary>
    ''' Sortiert die DataTable alphabetisch 
    ''' </summary>
    ''' <param name="columnKeyName">Der Keyname der Sortieren Colums ( Bezeichnung in der ersten Zeile )</param>
    ''' <param name="sortOrder">1=ASC| 2=DESC | ohne Angabe= ASC</param>
    ''' <returns>Ein DataTable Objekt mit den Sortierten Daten </returns>
    ''' <remarks></remarks>
    Public Function AlphabeticSort(ByVal columnKeyName As String, Optional ByVal sortOrder As Integer = 1) As DataTable

        Dim strSortOrder As String = "" 

        Select Case sortOrder
            Case 1
                strSortOrder = "ASC"
            Case 2
                strSortOrder = "DESC"
            Case Else
                strSortOrder = "ASC"
        End Select

        oDataTable.DefaultView.Sort = String.Format("{0} {1}", columnKeyName, strSortOrder)

        Return oDataTable.DefaultView.Table


    End Function

    ''' <summary>
    ''' Setze eine andere DataTable als die ursprüngliche
    ''' </summary>
    ''' <param name="dataTable">Die zu setzende Datatable</param>
    ''' <returns>Erfolgsmeldung und Exceptionhandling</returns>
    ''' <remarks></remarks>
    Public Function SetDataTable(ByVal dataTable As DataTable) As Boolean
        oDataTable = dataTable
        Return True
    End Function
    ''' <summary>
    ''' Gibt die DataTable aus
    ''' </summary>
    ''' <returns>Die Bearbeitete DataTable Exceptionhandling</returns>
    ''' <remarks></remarks>
    Public Function GetDataTable() As DataTable
        Return oDataTable
    End Function

#End Region

End Class 'DynamicTable
End Namespace
