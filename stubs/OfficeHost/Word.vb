' Stands in for Word's documents as an add-in calls them late-bound: text and merge fields at the
' selection, saving as and opening .docx (DocumentFormat.OpenXml), and the mail merge over an
' ODBC query file (.dqy) run on the SQL Server stand-in (stubs/SqlHelper).
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Public Class Documents
    Inherits List(Of Document)
    Private ReadOnly app As HostApplication

    Friend Sub New(ByVal app As HostApplication)
        Me.app = app
    End Sub

    Public Overloads Function Add() As Document
        Dim doc As New Document(app, "Dokument" & (Count + 1))
        MyBase.Add(doc)
        app.ActiveDocument = doc
        Return doc
    End Function

    Public Function Open(ByVal FileName As String) As Document
        Dim doc As New Document(app, IO.Path.GetFileName(FileName))
        doc.Load(IO.Path.GetFullPath(FileName))
        MyBase.Add(doc)
        app.ActiveDocument = doc
        Return doc
    End Function
End Class

''' <summary>
''' A document: its text (paragraphs end in vbCr, a page break is vbFormFeed) in which each merge
''' field stands as one character FieldMark, their codes in order in FieldCodes.
''' </summary>
Public Class Document
    Public Const FieldMark As Char = ChrW(&HE000)
    Private ReadOnly app As HostApplication
    Private strName As String
    Public Property FullName As String = ""
    Public Property Text As String = ""
    Public ReadOnly FieldCodes As New List(Of String)
    Public ReadOnly Property Selection As Selection
    Public ReadOnly Property Fields As Fields
    Public ReadOnly Property MailMerge As MailMerge

    Friend Sub New(ByVal app As HostApplication, ByVal strName As String)
        Me.app = app
        Me.strName = strName
        Selection = New Selection(Me)
        Fields = New Fields(Me)
        MailMerge = New MailMerge(app, Me)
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

    ''' <summary>The text with each field shown as «name».</summary>
    Public ReadOnly Property DisplayText As String
        Get
            Dim sb As New System.Text.StringBuilder
            Dim i As Integer = 0
            For Each c As Char In Text
                If c = FieldMark Then
                    sb.Append("«" & Field.MergeName(FieldCodes(i)) & "»")
                    i += 1
                Else
                    sb.Append(c)
                End If
            Next
            Return sb.ToString
        End Get
    End Property

    ''' <summary>Puts text (and the codes of the fields it holds) in place of the characters start to end.</summary>
    Friend Sub Replace(ByVal intStart As Integer, ByVal intEnd As Integer, ByVal strNew As String, ByVal lstCodes As IEnumerable(Of String))
        Dim intFirst As Integer = Text.Substring(0, intStart).Split(FieldMark).Length - 1
        FieldCodes.RemoveRange(intFirst, Text.Substring(intStart, intEnd - intStart).Split(FieldMark).Length - 1)
        FieldCodes.InsertRange(intFirst, lstCodes)
        Text = Text.Substring(0, intStart) & strNew & Text.Substring(intEnd)
    End Sub

    ''' <summary>Saves to its file; a new document asks for a name as Word does.</summary>
    Public Sub Save()
        If FullName = "" Then
            Dim oName As Object = app.GetSaveAsFilename(strName & ".docx", "Word (*.docx), *.docx")
            If TypeOf oName Is Boolean Then Exit Sub
            FullName = IO.Path.GetFullPath(CStr(oName))
        End If
        Using pkg As WordprocessingDocument = WordprocessingDocument.Create(FullName, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            Dim oBody As New W.Body
            Dim i As Integer = 0
            For Each strParagraph As String In Text.Split(ControlChars.Cr)
                Dim oPara As New W.Paragraph
                Dim sb As New System.Text.StringBuilder
                For Each c As Char In strParagraph & ControlChars.Lf
                    If c = FieldMark OrElse c = ControlChars.Tab OrElse c = ControlChars.FormFeed OrElse c = ControlChars.Lf Then
                        If sb.Length > 0 Then oPara.Append(New W.Run(New W.Text(sb.ToString) With {.Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve}))
                        sb.Length = 0
                        If c = FieldMark Then
                            oPara.Append(New W.SimpleField(New W.Run(New W.Text("«" & Field.MergeName(FieldCodes(i)) & "»"))) With {.Instruction = FieldCodes(i)})
                            i += 1
                        ElseIf c = ControlChars.Tab Then
                            oPara.Append(New W.Run(New W.TabChar))
                        ElseIf c = ControlChars.FormFeed Then
                            oPara.Append(New W.Run(New W.Break With {.Type = W.BreakValues.Page}))
                        End If
                    Else
                        sb.Append(c)
                    End If
                Next
                oBody.Append(oPara)
            Next
            pkg.AddMainDocumentPart().Document = New W.Document(oBody)
        End Using
    End Sub

    Public Sub SaveAs(ByVal FileName As String)
        FullName = IO.Path.GetFullPath(FileName)
        Save()
    End Sub

    ''' <summary>Reads a .docx: paragraphs, text, tabs, page breaks and simple fields.</summary>
    Friend Sub Load(ByVal strFile As String)
        FullName = strFile
        Dim sb As New System.Text.StringBuilder
        Using pkg As WordprocessingDocument = WordprocessingDocument.Open(strFile, False)
            For Each oPara As W.Paragraph In pkg.MainDocumentPart.Document.Body.Elements(Of W.Paragraph)()
                If sb.Length > 0 Then sb.Append(ControlChars.Cr)
                For Each oElement As DocumentFormat.OpenXml.OpenXmlElement In oPara.Descendants()
                    If TypeOf oElement Is W.SimpleField Then
                        sb.Append(FieldMark)
                        FieldCodes.Add(CType(oElement, W.SimpleField).Instruction.Value)
                    ElseIf oElement.Ancestors(Of W.SimpleField)().Any() Then
                    ElseIf TypeOf oElement Is W.Text Then
                        sb.Append(oElement.InnerText)
                    ElseIf TypeOf oElement Is W.TabChar Then
                        sb.Append(ControlChars.Tab)
                    ElseIf TypeOf oElement Is W.Break Then
                        sb.Append(ControlChars.FormFeed)
                    End If
                Next
            Next
        End Using
        Text = sb.ToString
    End Sub
End Class

''' <summary>The insertion point or selected text; starts at the document's start.</summary>
Public Class Selection
    Private ReadOnly doc As Document
    Public Property Start As Integer
    Public Property [End] As Integer

    Friend Sub New(ByVal doc As Document)
        Me.doc = doc
    End Sub

    ''' <summary>The selection's range: text inserted after it widens the selection too.</summary>
    Public ReadOnly Property Range As WordRange
        Get
            Return New WordRange(doc, Me)
        End Get
    End Property
End Class

Public Class WordRange
    Private ReadOnly doc As Document
    Private ReadOnly sel As Selection
    Public Property Start As Integer
    Public Property [End] As Integer

    Friend Sub New(ByVal doc As Document, ByVal sel As Selection)
        Me.doc = doc
        Me.sel = sel
        Start = sel.Start
        [End] = sel.End
    End Sub

    Public ReadOnly Property Text As String
        Get
            Return doc.Text.Substring(Start, [End] - Start)
        End Get
    End Property

    ''' <summary>Inserts the text at the range's end and widens the range over it (Word's paragraph mark is vbCr).</summary>
    Public Sub InsertAfter(ByVal Text As String)
        Text = Text.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
        doc.Replace([End], [End], Text, New String() {})
        [End] += Text.Length
        sel.End = [End]
    End Sub

    ''' <summary>Puts a field in place of the range; the selection then stands after it.</summary>
    Friend Sub SetField(ByVal strCode As String)
        doc.Replace(Start, [End], Document.FieldMark, New String() {strCode})
        [End] = Start + 1
        sel.Start = [End]
        sel.End = [End]
    End Sub
End Class

Public Class Fields
    Private ReadOnly doc As Document

    Friend Sub New(ByVal doc As Document)
        Me.doc = doc
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return doc.FieldCodes.Count
        End Get
    End Property

    ''' <summary>Adds a field of the type (59 wdFieldMergeField) with the text in place of the range.</summary>
    Public Function Add(ByVal Range As WordRange, Optional ByVal Type As Integer = -1, Optional ByVal Text As String = "", Optional ByVal PreserveFormatting As Boolean = True) As Field
        If Type <> 59 Then Throw New NotSupportedException("Field type " & Type)
        Range.SetField("MERGEFIELD " & Text)
        Return New Field("MERGEFIELD " & Text)
    End Function
End Class

Public Class Field
    Public ReadOnly Property Code As String

    Friend Sub New(ByVal strCode As String)
        Code = strCode
    End Sub

    ''' <summary>The data field a MERGEFIELD code names.</summary>
    Public Shared Function MergeName(ByVal strCode As String) As String
        Return strCode.Trim().Substring("MERGEFIELD".Length).Trim().Split(New String() {"\"}, StringSplitOptions.None)(0).Trim().Trim(""""c)
    End Function
End Class

''' <summary>A data field's name (the DataFields and FieldNames of a data source).</summary>
Public Class MailMergeFieldName
    Public ReadOnly Property Name As String

    Friend Sub New(ByVal strName As String)
        Name = strName
    End Sub
End Class

Public Class MailMergeDataSource
    Public ReadOnly Property Name As String = ""
    Public ReadOnly Property FieldNames As New List(Of MailMergeFieldName)
    Public ReadOnly Property Records As DataTable

    Public ReadOnly Property DataFields As List(Of MailMergeFieldName)
        Get
            Return FieldNames
        End Get
    End Property

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Runs an ODBC query file (XLODBC, 1, the connection string, the SQL) on the SQL Server
    ''' stand-in: SERVER, DATABASE, UID and PWD become its connection string.
    ''' </summary>
    Friend Sub New(ByVal strFile As String)
        Name = strFile
        Dim strLines() As String = IO.File.ReadAllLines(strFile, System.Text.Encoding.Default)
        If strLines.Length < 4 OrElse strLines(0) <> "XLODBC" Then Throw New IO.InvalidDataException("No ODBC query file: " & strFile)
        Dim oOdbc As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each strPair As String In strLines(2).Split(";"c)
            Dim intEq As Integer = strPair.IndexOf("="c)
            If intEq > 0 Then oOdbc(strPair.Substring(0, intEq)) = strPair.Substring(intEq + 1)
        Next
        Dim strConnection As String = "data source=" & oOdbc("SERVER") & ";initial catalog=" & oOdbc("DATABASE") & ";user id=" & oOdbc("UID") & ";password=" & oOdbc("PWD")
        Records = Microsoft.ApplicationBlocks.Data.SqlHelper.ExecuteDataset(strConnection, CommandType.Text, strLines(3)).Tables(0)
        For Each oColumn As DataColumn In Records.Columns
            FieldNames.Add(New MailMergeFieldName(oColumn.ColumnName))
        Next
    End Sub
End Class

''' <summary>The document's mail merge: its data source, and Execute, which merges every record.</summary>
Public Class MailMerge
    Private ReadOnly app As HostApplication
    Private ReadOnly doc As Document
    Public Property DataSource As New MailMergeDataSource
    ''' <summary>0 a new document, 1 the printer (stand-in: a .docx in the host's PrinterFolder).</summary>
    Public Property Destination As Integer
    Public Property SuppressBlankLines As Boolean

    Friend Sub New(ByVal app As HostApplication, ByVal doc As Document)
        Me.app = app
        Me.doc = doc
    End Sub

    Public Sub OpenDataSource(ByVal Name As String)
        DataSource = New MailMergeDataSource(Name)
    End Sub

    Public Sub Execute(Optional ByVal Pause As Boolean = True)
        If DataSource.Records Is Nothing Then Throw New InvalidOperationException("The document has no data source")
        Dim lstRecords As New List(Of String)
        For Each oRow As DataRow In DataSource.Records.Rows
            Dim lstLines As New List(Of String)
            Dim i As Integer = 0
            For Each strLine As String In doc.Text.Split(ControlChars.Cr)
                Dim sb As New System.Text.StringBuilder
                For Each c As Char In strLine
                    If c = Document.FieldMark Then
                        Dim strField As String = Field.MergeName(doc.FieldCodes(i))
                        If oRow.Table.Columns.Contains(strField) Then sb.Append(oRow(strField).ToString.TrimEnd())
                        i += 1
                    Else
                        sb.Append(c)
                    End If
                Next
                If Not (SuppressBlankLines AndAlso strLine.Contains(Document.FieldMark) AndAlso sb.ToString.Trim() = "") Then lstLines.Add(sb.ToString)
            Next
            lstRecords.Add(String.Join(ControlChars.Cr, lstLines.ToArray()))
        Next
        Dim oResult As Document
        Select Case Destination
            Case 0
                oResult = app.Documents.Add()
                oResult.Text = String.Join(ControlChars.FormFeed, lstRecords.ToArray())
            Case 1
                oResult = New Document(app, "")
                oResult.Text = String.Join(ControlChars.FormFeed, lstRecords.ToArray())
                IO.Directory.CreateDirectory(app.PrinterFolder)
                oResult.SaveAs(IO.Path.Combine(app.PrinterFolder, IO.Path.GetFileNameWithoutExtension(doc.Name) & "-" & DateTime.Now.Ticks & ".docx"))
            Case Else
                Throw New NotSupportedException("Mail merge destination " & Destination)
        End Select
    End Sub
End Class
