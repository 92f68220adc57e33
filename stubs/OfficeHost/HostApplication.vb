' Stands in for the Word and Excel Application objects that an add-in calls late-bound: the
' members the callers use, over real documents (Document, docx) and workbooks (Workbook, xlsx).
Imports Microsoft.Office.Core
Imports Microsoft.Win32

Public Class HostApplication
    Public ReadOnly Property Name As String
    ''' <summary>
    ''' Fixed value; the Application.Version of Excel and Word reports the running Office version.
    ''' </summary>
    Public ReadOnly Property Version As String = "11.0"
    Public ReadOnly Property CommandBars As New CommandBars
    Public ReadOnly Property Documents As New Documents(Me)
    Public ReadOnly Property Workbooks As New Workbooks(Me)
    ''' <summary>The folder the printer stand-in writes printed documents to (OFFICEHOST_PRINTER, else the temp folder).</summary>
    Public Property PrinterFolder As String = If(Environment.GetEnvironmentVariable("OFFICEHOST_PRINTER"), IO.Path.Combine(IO.Path.GetTempPath(), "OfficeHostPrinter"))
    Public ReadOnly AddIns As New List(Of Extensibility.IDTExtensibility2)

    Public Sub New(ByVal strName As String)
        Name = strName
    End Sub

    Public ReadOnly Property IsWord As Boolean
        Get
            Return Name = "Microsoft Word"
        End Get
    End Property

    ' --- Word ---
    Public Property ActiveDocument As Document
    Public ReadOnly Property Selection As Selection
        Get
            If ActiveDocument Is Nothing Then Return Nothing
            Return ActiveDocument.Selection
        End Get
    End Property

    ' --- Excel ---
    Public Property ActiveWorkbook As Workbook
    Public ReadOnly Property ActiveSheet As Worksheet
        Get
            If ActiveWorkbook Is Nothing Then Return Nothing
            Return ActiveWorkbook.ActiveSheet
        End Get
    End Property

    Public Function Range(ByVal Cell1 As String) As CellRange
        Return ActiveSheet.Range(Cell1)
    End Function

    ''' <summary>Asks for a file name to save under; False when the user cancels.</summary>
    Public Function GetSaveAsFilename(Optional ByVal InitialFilename As Object = Nothing, Optional ByVal FileFilter As Object = Nothing) As Object
        Using dlg As New SaveFileDialog
            If FileFilter IsNot Nothing Then
                Dim strParts() As String = CStr(FileFilter).Split(","c)
                ' Only the first description and the last pattern are kept, so a filter listing
                ' several pairs shows one entry, where Excel offers each pair.
                dlg.Filter = strParts(0).Trim() & "|" & strParts(strParts.Length - 1).Trim()
            End If
            If InitialFilename IsNot Nothing Then dlg.FileName = CStr(InitialFilename)
            If dlg.ShowDialog() <> DialogResult.OK Then Return False
            Return dlg.FileName
        End Using
    End Function

    Public Sub NewFile()
        If IsWord Then Documents.Add() Else Workbooks.Add()
    End Sub

    Public Sub OpenFile(ByVal strFile As String)
        If IsWord Then Documents.Open(strFile) Else Workbooks.Open(strFile)
    End Sub

    ''' <summary>Loads the add-ins registered for this host with LoadBehavior 3, as Office does at its start.</summary>
    Public Sub LoadAddIns()
        ' Only the machine-wide key is read; Office also loads add-ins registered under
        ' HKEY_CURRENT_USER.
        Dim oAddIns As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\" & Name.Replace("Microsoft ", "") & "\Addins")
        If oAddIns Is Nothing Then Exit Sub
        Dim custom As Array = New Object() {}
        For Each strProgId As String In oAddIns.GetSubKeyNames()
            ' Only bit 1 is tested, so a LoadBehavior of 1 or 9 also loads here at start, where
            ' Office loads at startup only those that also have bit 2 set.
            If (CInt(oAddIns.OpenSubKey(strProgId).GetValue("LoadBehavior", 0)) And 1) = 0 Then Continue For
            Dim strClsid As String = CStr(Registry.ClassesRoot.OpenSubKey(strProgId & "\CLSID").GetValue(""))
            Dim oServer As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & strClsid & "\InprocServer32")
            Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(New Uri(CStr(oServer.GetValue("CodeBase"))).LocalPath)
            Dim oAddIn As Extensibility.IDTExtensibility2 = CType(Activator.CreateInstance(asm.GetType(CStr(oServer.GetValue("Class")), True)), Extensibility.IDTExtensibility2)
            Dim oInst As New COMAddIn(strProgId)
            oInst.Object = oAddIn
            oAddIn.OnConnection(Me, Extensibility.ext_ConnectMode.ext_cm_Startup, oInst, custom)
            AddIns.Add(oAddIn)
        Next
        For Each oAddIn As Extensibility.IDTExtensibility2 In AddIns
            oAddIn.OnStartupComplete(custom)
        Next
    End Sub

    Public Sub Shutdown()
        Dim custom As Array = New Object() {}
        For Each oAddIn As Extensibility.IDTExtensibility2 In AddIns
            oAddIn.OnBeginShutdown(custom)
        Next
        For Each oAddIn As Extensibility.IDTExtensibility2 In AddIns
            oAddIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
        Next
        AddIns.Clear()
    End Sub
End Class

''' <summary>The host's window: its toolbars (the add-ins' command bars, rebuilt when they change) over the active document or sheet.</summary>
Public Class HostWindow
    Inherits Form

    Private ReadOnly app As HostApplication
    Private ReadOnly txtDocument As New TextBox
    Private ReadOnly grdSheet As New DataGridView
    Private ReadOnly lstStrips As New List(Of ToolStrip)
    Private blnBarsChanged As Boolean

    Public Sub New(ByVal app As HostApplication)
        Me.app = app
        Me.Size = New Size(900, 600)
        txtDocument.Multiline = True
        txtDocument.ReadOnly = True
        txtDocument.ScrollBars = ScrollBars.Both
        txtDocument.Dock = DockStyle.Fill
        grdSheet.Dock = DockStyle.Fill
        grdSheet.ReadOnly = True
        Me.Controls.Add(If(app.IsWord, CType(txtDocument, Control), grdSheet))
        Dim oFile As New ToolStrip
        Dim oSaveAs As New ToolStripButton("Speichern unter...")
        AddHandler oSaveAs.Click, AddressOf SaveAs
        oFile.Items.Add(oSaveAs)
        Me.Controls.Add(oFile)
        ShowBars()
        AddHandler app.CommandBars.Changed,
            Sub()
                If blnBarsChanged OrElse Not IsHandleCreated Then Exit Sub
                blnBarsChanged = True
                BeginInvoke(New MethodInvoker(AddressOf ShowBars))
            End Sub
        ShowContent()
    End Sub

    ''' <summary>(Re)builds a tool strip per command bar.</summary>
    Private Sub ShowBars()
        blnBarsChanged = False
        For Each oStrip As ToolStrip In lstStrips
            Me.Controls.Remove(oStrip)
            oStrip.Dispose()
        Next
        lstStrips.Clear()
        For Each oBar As CommandBar In app.CommandBars
            Dim oStrip As New ToolStrip
            AddItems(oBar.Controls, oStrip.Items, False)
            lstStrips.Add(oStrip)
            Me.Controls.Add(oStrip)
        Next
    End Sub

    Private Sub AddItems(ByVal oControls As CommandBarControls, ByVal oItems As ToolStripItemCollection, ByVal blnMenu As Boolean)
        For Each oControl As CommandBarControl In oControls
            Dim ctl As CommandBarControl = oControl
            If TypeOf ctl Is CommandBarPopup Then
                Dim oDrop As New ToolStripDropDownButton(ctl.Caption)
                AddItems(CType(ctl, CommandBarPopup).Controls, oDrop.DropDownItems, True)
                AddHandler oDrop.DropDownOpening, Sub() RefreshItems(oDrop.DropDownItems)
                oItems.Add(oDrop)
            Else
                Dim oItem As ToolStripItem = If(blnMenu, CType(New ToolStripMenuItem(ctl.Caption), ToolStripItem), New ToolStripButton(ctl.Caption))
                oItem.ToolTipText = ctl.TooltipText
                oItem.Tag = ctl
                AddHandler oItem.Click, Sub()
                                            ctl.Execute()
                                            ShowContent()
                                        End Sub
                oItems.Add(oItem)
            End If
        Next
    End Sub

    Private Shared Sub RefreshItems(ByVal oItems As ToolStripItemCollection)
        For Each oItem As ToolStripItem In oItems
            If TypeOf oItem.Tag Is CommandBarControl Then oItem.Enabled = CType(oItem.Tag, CommandBarControl).Enabled
        Next
    End Sub

    ''' <summary>Shows the active document's text or the active sheet's cells.</summary>
    Private Sub ShowContent()
        If app.IsWord Then
            Me.Text = app.ActiveDocument.Name & " - " & app.Name
            txtDocument.Text = app.ActiveDocument.DisplayText.Replace(vbCr, vbCrLf)
        Else
            Me.Text = app.ActiveWorkbook.Name & " - " & app.Name
            Dim tbl As New DataTable
            Dim oSheet As Worksheet = app.ActiveSheet
            For intCol As Integer = 1 To oSheet.ColumnCount
                tbl.Columns.Add(Worksheet.ColumnName(intCol))
            Next
            For intRow As Integer = 1 To oSheet.RowCount
                Dim oRow As DataRow = tbl.NewRow()
                For intCol As Integer = 1 To oSheet.ColumnCount
                    oRow(intCol - 1) = oSheet.Range(intRow, intCol).Text
                Next
                tbl.Rows.Add(oRow)
            Next
            grdSheet.DataSource = tbl
        End If
    End Sub

    Private Sub SaveAs(ByVal sender As Object, ByVal e As EventArgs)
        Dim oName As Object = app.GetSaveAsFilename(Nothing, If(app.IsWord, "Word (*.docx), *.docx", "Excel (*.xlsx), *.xlsx"))
        If TypeOf oName Is Boolean Then Exit Sub
        If app.IsWord Then app.ActiveDocument.SaveAs(CStr(oName)) Else app.ActiveWorkbook.SaveAs(CStr(oName))
        ShowContent()
    End Sub
End Class
