' Stands in for Excel's workbooks as an add-in calls them late-bound: cells by row and column or
' address, Columns.AutoFit, saving as and opening .xlsx (DocumentFormat.OpenXml).
Imports DocumentFormat.OpenXml.Packaging
Imports S = DocumentFormat.OpenXml.Spreadsheet

Public Class Workbooks
    Inherits List(Of Workbook)
    Private ReadOnly app As HostApplication
    Private intCreated As Integer

    Friend Sub New(ByVal app As HostApplication)
        Me.app = app
    End Sub

    Public Overloads Function Add() As Workbook
        intCreated += 1
        Dim wb As New Workbook("Mappe" & intCreated)
        wb.Sheets.Add(New Worksheet("Tabelle1"))
        MyBase.Add(wb)
        app.ActiveWorkbook = wb
        Return wb
    End Function

    Public Function Open(ByVal Filename As String) As Workbook
        Dim wb As New Workbook(IO.Path.GetFileName(Filename))
        wb.Load(IO.Path.GetFullPath(Filename))
        MyBase.Add(wb)
        app.ActiveWorkbook = wb
        Return wb
    End Function
End Class

Public Class Workbook
    Private ReadOnly strName As String
    Public Property FullName As String = ""
    Public ReadOnly Property Sheets As New List(Of Worksheet)

    Friend Sub New(ByVal strName As String)
        Me.strName = strName
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return If(FullName = "", strName, IO.Path.GetFileName(FullName))
        End Get
    End Property

    Public ReadOnly Property Path As String
        Get
            Return If(FullName = "", "", IO.Path.GetDirectoryName(FullName))
        End Get
    End Property

    Public ReadOnly Property ActiveSheet As Worksheet
        Get
            ' Always the first sheet, whereas Excel returns whichever sheet is currently active.
            Return Sheets(0)
        End Get
    End Property

    Public Sub SaveAs(ByVal Filename As Object)
        FullName = IO.Path.GetFullPath(CStr(Filename))
        Save()
    End Sub

    ''' <summary>Writes the sheets as an .xlsx package (numbers and dates as numbers, the rest as text; column widths).</summary>
    Public Sub Save()
        Using pkg As SpreadsheetDocument = SpreadsheetDocument.Create(FullName, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
            Dim oPart As WorkbookPart = pkg.AddWorkbookPart()
            Dim oSheets As New S.Sheets
            oPart.Workbook = New S.Workbook(oSheets)
            Dim intSheet As UInteger = 0
            For Each oSheet As Worksheet In Sheets
                intSheet += 1UI
                Dim oSheetPart As WorksheetPart = oPart.AddNewPart(Of WorksheetPart)()
                Dim oData As New S.SheetData
                For intRow As Integer = 1 To oSheet.RowCount
                    Dim oRow As New S.Row With {.RowIndex = CUInt(intRow)}
                    For intCol As Integer = 1 To oSheet.ColumnCount
                        Dim oValue As Object = oSheet.Range(intRow, intCol).Value
                        If oValue Is Nothing Then Continue For
                        Dim oCell As New S.Cell With {.CellReference = Worksheet.ColumnName(intCol) & intRow}
                        If TypeOf oValue Is Date Then oValue = CDate(oValue).ToOADate()
                        If TypeOf oValue Is String Then
                            oCell.DataType = S.CellValues.InlineString
                            oCell.InlineString = New S.InlineString(New S.Text(CStr(oValue)))
                        Else
                            ' A Boolean passes through CDbl and is written as the number -1 or 0,
                            ' where Excel stores TRUE and FALSE as boolean cells; dates are
                            ' written as plain serial numbers with no date format.
                            oCell.CellValue = New S.CellValue(CDbl(oValue).ToString("R", Globalization.CultureInfo.InvariantCulture))
                        End If
                        oRow.Append(oCell)
                    Next
                    oData.Append(oRow)
                Next
                Dim oWorksheet As New S.Worksheet
                If oSheet.Widths.Count > 0 Then
                    Dim oCols As New S.Columns
                    For Each intCol As Integer In oSheet.Widths.Keys
                        oCols.Append(New S.Column With {.Min = CUInt(intCol), .Max = CUInt(intCol), .Width = oSheet.Widths(intCol), .CustomWidth = True})
                    Next
                    oWorksheet.Append(oCols)
                End If
                oWorksheet.Append(oData)
                oSheetPart.Worksheet = oWorksheet
                oSheets.Append(New S.Sheet With {.Id = oPart.GetIdOfPart(oSheetPart), .SheetId = intSheet, .Name = oSheet.Name})
            Next
        End Using
    End Sub

    Friend Sub Load(ByVal strFile As String)
        FullName = strFile
        Using pkg As SpreadsheetDocument = SpreadsheetDocument.Open(strFile, False)
            Dim oShared As S.SharedStringTable = If(pkg.WorkbookPart.SharedStringTablePart Is Nothing, Nothing, pkg.WorkbookPart.SharedStringTablePart.SharedStringTable)
            For Each oSheetRef As S.Sheet In pkg.WorkbookPart.Workbook.Sheets.Elements(Of S.Sheet)()
                Dim oSheet As New Worksheet(oSheetRef.Name)
                Dim oPart As WorksheetPart = CType(pkg.WorkbookPart.GetPartById(oSheetRef.Id), WorksheetPart)
                For Each oCell As S.Cell In oPart.Worksheet.Descendants(Of S.Cell)()
                    Dim oValue As Object
                    If oCell.DataType IsNot Nothing AndAlso oCell.DataType.Value = S.CellValues.InlineString Then
                        oValue = oCell.InlineString.InnerText
                    ElseIf oCell.DataType IsNot Nothing AndAlso oCell.DataType.Value = S.CellValues.SharedString Then
                        oValue = oShared.ElementAt(CInt(oCell.CellValue.Text)).InnerText
                    ElseIf oCell.DataType IsNot Nothing AndAlso oCell.DataType.Value = S.CellValues.String Then
                        oValue = oCell.CellValue.Text
                    Else
                        ' Boolean and error cells land here too: a boolean comes back as the
                        ' Double 0 or 1 and an error value makes Double.Parse throw, where Excel
                        ' reads TRUE/FALSE and error values; dates also come back as Doubles,
                        ' since no cell formats are read.
                        oValue = Double.Parse(oCell.CellValue.Text, Globalization.CultureInfo.InvariantCulture)
                    End If
                    ' Going through the Value setter, a text cell whose text reads as a number
                    ' becomes a Double, whereas Excel keeps a cell stored as text as text.
                    oSheet.Range(CStr(oCell.CellReference)).Value = oValue
                Next
                Sheets.Add(oSheet)
            Next
        End Using
    End Sub
End Class

Public Class Worksheet
    Public ReadOnly Property Name As String
    Friend ReadOnly Values As New Dictionary(Of Point, Object)
    Friend ReadOnly Widths As New SortedDictionary(Of Integer, Double)

    Friend Sub New(ByVal strName As String)
        Name = strName
    End Sub

    ''' <summary>The cell at row and column (1-based); setting it sets its value.</summary>
    Public Property Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Object
        Get
            Return Range(RowIndex, ColumnIndex)
        End Get
        Set(ByVal value As Object)
            Range(RowIndex, ColumnIndex).Value = value
        End Set
    End Property

    Public Function Range(ByVal intRow As Integer, ByVal intCol As Integer) As CellRange
        Return New CellRange(Me, intRow, intCol)
    End Function

    ''' <summary>A cell by its address (e.g. B3).</summary>
    Public Function Range(ByVal Cell1 As String) As CellRange
        Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Cell1.Replace("$", "").ToUpperInvariant(), "^([A-Z]+)([0-9]+)$")
        ' Only single-cell addresses are accepted; an area such as A1:B2 or a named range throws
        ' here, where Excel's Range takes both.
        If Not m.Success Then Throw New ArgumentException("No cell address: " & Cell1)
        Dim intCol As Integer = 0
        For Each c As Char In m.Groups(1).Value
            intCol = intCol * 26 + (AscW(c) - AscW("A"c) + 1)
        Next
        Return New CellRange(Me, CInt(m.Groups(2).Value), intCol)
    End Function

    Public ReadOnly Property Columns As SheetColumns
        Get
            Return New SheetColumns(Me)
        End Get
    End Property

    Public ReadOnly Property RowCount As Integer
        Get
            Return If(Values.Count = 0, 0, Values.Keys.Max(Function(p) p.Y))
        End Get
    End Property

    Public ReadOnly Property ColumnCount As Integer
        Get
            Return If(Values.Count = 0, 0, Values.Keys.Max(Function(p) p.X))
        End Get
    End Property

    Public Shared Function ColumnName(ByVal intCol As Integer) As String
        Dim strName As String = ""
        While intCol > 0
            strName = ChrW(AscW("A"c) + (intCol - 1) Mod 26) & strName
            intCol = (intCol - 1) \ 26
        End While
        Return strName
    End Function
End Class

''' <summary>One cell: a value set as text with a leading apostrophe stays text, a text that is a number becomes the number, as Excel takes input.</summary>
Public Class CellRange
    Private ReadOnly oSheet As Worksheet
    Private ReadOnly p As Point

    Friend Sub New(ByVal oSheet As Worksheet, ByVal intRow As Integer, ByVal intCol As Integer)
        Me.oSheet = oSheet
        p = New Point(intCol, intRow)
    End Sub

    Public Property Value As Object
        Get
            Dim oValue As Object = Nothing
            oSheet.Values.TryGetValue(p, oValue)
            Return oValue
        End Get
        Set(ByVal v As Object)
            Dim dbl As Double
            If TypeOf v Is String AndAlso CStr(v).StartsWith("'") Then
                v = CStr(v).Substring(1)
            ElseIf TypeOf v Is String AndAlso Double.TryParse(CStr(v), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dbl) Then
                v = dbl
            ElseIf v IsNot Nothing AndAlso Not TypeOf v Is String AndAlso Not TypeOf v Is Date AndAlso Not TypeOf v Is Boolean Then
                v = Convert.ToDouble(v)
            End If
            If v Is Nothing OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then oSheet.Values.Remove(p) Else oSheet.Values(p) = v
        End Set
    End Property

    Public ReadOnly Property Text As String
        Get
            Return If(Value Is Nothing, "", Convert.ToString(Value, Globalization.CultureInfo.CurrentCulture))
        End Get
    End Property
End Class

Public Class SheetColumns
    Private ReadOnly oSheet As Worksheet

    Friend Sub New(ByVal oSheet As Worksheet)
        Me.oSheet = oSheet
    End Sub

    ''' <summary>Sets each used column's width to its longest text (in characters, plus a margin).</summary>
    Public Sub AutoFit()
        For Each oGroup In oSheet.Values.GroupBy(Function(kv) kv.Key.X)
            oSheet.Widths(oGroup.Key) = oGroup.Max(Function(kv) oSheet.Range(kv.Key.Y, kv.Key.X).Text.Length) + 2
        Next
    End Sub
End Class
