Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Win32
Imports OfficeHost
Imports rentelin.Framework.Data
Imports Xunit

' The add-in keeps its settings in shared fields (mdlMain, Session), so its tests stay in this one
' class. Each starts on a fresh database and install folder, loads the add-in in the Word or Excel
' stand-in as Office does, clicks a toolbar button and drives the dialogs it opens from the idle
' turns of their message loops.
Public Class OfficeBarTests
    ''' <summary>
    ''' Each test instance gets its own random install folder. The trailing "/" lets file paths be
    ''' built by plain concatenation.
    ''' </summary>
    Private ReadOnly strInstall As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"

    Public Sub New()
        ' A new database file per test keeps the seeded rows identical from test to test. The same
        ' path goes into ConnectionSettings.xml below so the add-in opens this database, not a
        ' default one.
        Dim strDb As String = Path.GetTempFileName()
        DataService.ConnectionSettings = New ConnectionSettings("localhost", strDb, "", "", 0)
        ' Schema.sql is read from the working directory and must create every table the inserts
        ' below use.
        DataService.ExecuteNonQuery(File.ReadAllText("Schema.sql"))
        ' The seed holds three addresses in three countries for the country address formats, and a
        ' caption for Address.Custom1 that shows up as a column header. It also holds one article
        ' with its custom field, owner and job line, and a service due today, which falls inside
        ' the service picker's 30-day window.
        DataService.ExecuteNonQuery("INSERT INTO Country VALUES (1, 'Deutschland', 1), (2, 'England', 2), (3, 'USA', 3);" &
            "INSERT INTO Salutation VALUES (1, 'Herr');" &
            "INSERT INTO Address (IdAddress, Number, Company, IdSalutation, Firstname, MiddleName, Surname, Street, Zip, City, County, State, IdCountry, EMail, Custom1) VALUES " &
            "(1, 'A-1', 'Meier GmbH', 1, 'Hans', '', 'Meier', 'Hauptstr. 1', '80331', 'München', NULL, NULL, 1, 'meier@example.org', 'Gold')," &
            "(2, 'A-2', 'Smith Ltd', NULL, 'John', 'Paul', 'Smith', '1 High St', 'SW1A 1AA', 'London', 'Greater London', NULL, 2, NULL, NULL)," &
            "(3, 'A-3', 'Acme Inc', NULL, 'Jane', '', 'Doe', '5th Ave', '10001', 'New York', NULL, 'NY', 3, NULL, NULL);" &
            "INSERT INTO AddressType VALUES (1, 'Kunde'), (2, 'Lieferant');" &
            "INSERT INTO Address2AddressType VALUES (1, 1, 1), (2, 2, 1), (3, 3, 2);" &
            "INSERT INTO properties VALUES ('customfield.Address.Custom1', 'Kundengruppe');" &
            "INSERT INTO Owner VALUES (1, 'Eigen');" &
            "INSERT INTO StockTypeCategoryParent VALUES (1, 'Licht', 1);" &
            "INSERT INTO StockTypeCategory VALUES (1, 1, 'Scheinwerfer', 1);" &
            "INSERT INTO StockType (IdStockType, Number, Caption, IdStockTypeCategory, IdOwner, LeasePrice, InventoryBase, Inventory) VALUES (10, 'ST-10', 'PAR 64', 1, 1, 8.5, 4, 3);" &
            "INSERT INTO StockTypeExtension (IdStockType, Custom1) VALUES (10, 'rot');" &
            "INSERT INTO Project VALUES (1, 'P-1', 'Sommerfest', NULL, NULL);" &
            "INSERT INTO Job (IdJob, IdProject, Number, Caption) VALUES (5, 1, 'J-5', 'Aufbau');" &
            "INSERT INTO StockType2JobGroup VALUES (1, 5, 'Bühne', 1);" &
            "INSERT INTO StockType2Job VALUES (1, 5, 10, 1, 1, 6, 2, 8.5, 0.5);" &
            "INSERT INTO ServiceType VALUES (1, 'Wartung');" &
            "INSERT INTO StockItem VALUES (1, 10, NULL, 'SN-1', NULL);" &
            "INSERT INTO StockTypeService VALUES (7, 1, 'Lampe tauschen', '" & Today.ToString("yyyy-MM-dd") & " 00:00:00', 0, 15);" &
            "INSERT INTO ServiceType2StockTypeService VALUES (1, 1, 7)")
        Directory.CreateDirectory(strInstall)
        ' The add-in finds its connection through this file in the install folder. User and
        ' password stay empty.
        File.WriteAllText(strInstall & "ConnectionSettings.xml", "<configuration><Data.ConnectionSettings><XmlSerializerSection><ConnectionSettings>" &
            "<Server>localhost</Server><Database>" & strDb & "</Database><User></User><EncryptedPassword></EncryptedPassword>" &
            "</ConnectionSettings></XmlSerializerSection></Data.ConnectionSettings></configuration>")
        ' With throwOnMissingSubKey False this succeeds even without an installer key. The install
        ' folder is then found only through the uninstall key's InstallLocation, which points at
        ' strInstall.
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\71180C6F9A8ED104FBF1F7996D4BD895", False)
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{F3AF139B-7845-407C-9404-0D75D37E92EB}").SetValue("InstallLocation", strInstall)
    End Sub

    ''' <summary>Starts the host with the add-in registered for it and waits for the add-in's settings thread to finish.</summary>
    Private Shared Function StartHost(ByVal strHost As String) As HostApplication
        OfficeHost.Program.Register(strHost, GetType(Connect).Assembly.Location)
        ' These fields are shared, so values from the previous test would survive. The custom
        ' caption is cleared so the wait loop below sees when this host's settings read has
        ' finished.
        mdlMain.strConnection = Nothing
        rentelin.melbedor.Settings.Session.PrgSet.strStockType_Custom(4) = Nothing
        Dim app As New HostApplication("Microsoft " & strHost)
        app.NewFile()
        app.LoadAddIns()
        ' The loop waits up to 300 × 100 ms, 30 seconds. After that it returns anyway and later
        ' asserts fail instead.
        Dim intWait As Integer = 0
        ' ReadSettings writes the last custom field caption last.
        While rentelin.melbedor.Settings.Session.PrgSet.strStockType_Custom(4) Is Nothing AndAlso intWait < 300
            Threading.Thread.Sleep(100)
            intWait += 1
        End While
        Return app
    End Function

    ''' <summary>
    ''' Find searches depth-first through nested popups and returns the first control with that
    ''' caption. It returns Nothing if none matches, and the Execute call in Click then throws.
    ''' </summary>
    Private Shared Function Find(ByVal oControls As CommandBarControls, ByVal strCaption As String) As CommandBarControl
        For Each ctl As CommandBarControl In oControls
            If ctl.Caption = strCaption Then Return ctl
            If TypeOf ctl Is CommandBarPopup Then
                Dim oFound As CommandBarControl = Find(CType(ctl, CommandBarPopup).Controls, strCaption)
                If oFound IsNot Nothing Then Return oFound
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Clicks the toolbar button; each timer tick with a dialog open takes the script's next step on it.</summary>
    Private Shared Sub Click(ByVal app As HostApplication, ByVal strCaption As String, ByVal ParamArray script() As Action(Of Form))
        ' The steps are consumed in the order the dialogs appear.
        Dim steps As New Queue(Of Action(Of Form))(script)
        Dim failure As Exception = Nothing
        Dim onIdle As EventHandler =
            Sub(sender, e)
                ' The last visible form is the newest dialog. frmWait is skipped so a progress
                ' window never consumes a step.
                Dim frm As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso Not TypeOf f Is frmWait)
                ' Once a step has failed, later ticks do nothing, so the first exception is the
                ' one rethrown.
                If frm Is Nothing OrElse failure IsNot Nothing Then Exit Sub
                Try
                    ' A dialog appearing with no step left counts as a failure.
                    If steps.Count = 0 Then Throw New InvalidOperationException("unexpected form " & frm.Text)
                    steps.Dequeue()(frm)
                Catch ex As Exception
                    failure = ex
                    ' Closing the dialog ends its modal loop, so Execute can return and the
                    ' failure can be rethrown.
                    frm.Close()
                End Try
            End Sub
        ' Execute blocks while a dialog is open. A Windows Forms Timer ticks on the UI thread from
        ' inside that dialog's message loop, so it can act on the dialog.
        Dim tick As New Timer With {.Interval = 100}
        AddHandler tick.Tick, onIdle
        tick.Start()
        Try
            Find(app.CommandBars("melbedor").Controls, strCaption).Execute()
        Finally
            ' Disposing stops the timer so it never acts on dialogs after this call returns.
            tick.Dispose()
        End Try
        ' Exceptions, including failed asserts inside a step, are rethrown here on the test's own
        ' call path.
        If failure IsNot Nothing Then Throw failure
        ' Every scripted step must have been used. A dialog that never opened fails the test.
        Assert.Empty(steps)
    End Sub

    ''' <summary>A step that picks the records in a selection dialog's list and presses Ok.</summary>
    Private Shared Function Pick(ByVal ParamArray ids() As Integer) As Action(Of Form)
        Return Sub(frm)
                   Dim fgd As rentelin.Framework.Windows.Forms.CustomFlexGrid = CType(frm.Controls.Find("fgdSelect", True)(0), rentelin.Framework.Windows.Forms.CustomFlexGrid)
                   ' Both the single selection (the first id) and the full list are set, so
                   ' commands that take one record and commands that take several both see the
                   ' picked records.
                   fgd.SelectedId = ids(0)
                   fgd.SelectedIds = ids
                   CType(frm.Controls.Find("cmdOk", True)(0), Button).PerformClick()
               End Sub
    End Function

    Private Shared Function Press(ByVal strButton As String) As Action(Of Form)
        ' searchAll True also finds buttons in nested containers. A missing button throws at index
        ' 0.
        Return Sub(frm) CType(frm.Controls.Find(strButton, True)(0), Button).PerformClick()
    End Function

    Private Shared Function SavedSheet(ByVal app As HostApplication) As Worksheet
        ' The workbook is saved under a new name and reopened in a fresh Excel host, so the
        ' assertion checks what reached the file, not the live workbook.
        Dim strFile As String = Path.GetTempFileName() & ".xlsx"
        app.ActiveWorkbook.SaveAs(strFile)
        Return New HostApplication("Microsoft Excel").Workbooks.Open(strFile).ActiveSheet
    End Function

    Private Shared Function SavedText(ByVal app As HostApplication) As String
        Dim strFile As String = Path.GetTempFileName() & ".docx"
        app.ActiveDocument.SaveAs(strFile)
        ' Reopening in a separate Word host reads the text that was actually saved.
        Dim oRead As New HostApplication("Microsoft Word")
        Return oRead.Documents.Open(strFile).DisplayText
    End Function

    <Fact>
    Public Sub WordAddressBlocksFollowTheCountrysAddressFormat()
        Dim app As HostApplication = StartHost("Word")
        Click(app, "Adressblock einfügen", Pick(1, 2, 3))
        ' The blocks come out as Acme, Meier, Smith rather than in id order, separated by an empty
        ' paragraph. Each block follows its country's layout: zip before city for Germany, city,
        ' state and zip on one line for the USA, and city, county and postcode on separate lines
        ' for England.
        Assert.Equal("Acme Inc" & vbCr & "Jane Doe" & vbCr & "5th Ave" & vbCr & "New York NY 10001" & vbCr & "USA" & vbCr & vbCr &
                     "Meier GmbH" & vbCr & "Hans Meier" & vbCr & "Hauptstr. 1" & vbCr & "80331 München" & vbCr & "Deutschland" & vbCr & vbCr &
                     "Smith Ltd" & vbCr & "John Paul Smith" & vbCr & "1 High St" & vbCr & "London" & vbCr & "Greater London" & vbCr & "SW1A 1AA" & vbCr & "England" & vbCr & vbCr, SavedText(app))
        app.Shutdown()
    End Sub

    <Fact>
    Public Sub WordAddressLineIsTabSeparated()
        Dim app As HostApplication = StartHost("Word")
        Click(app, "Adresszeile einfügen", Pick(2, 3))
        ' Each address becomes one line of 26 tab-separated fields: 12 filled and 14 empty. Empty
        ' salutation and middle name still take a field.
        Assert.Equal(String.Join(vbTab, New String() {"A-3", "", "Acme Inc", "", "Jane", "", "Doe", "5th Ave", "New York", "NY", "10001", "USA"}.Concat(Enumerable.Repeat("", 14))) & vbCr &
                     String.Join(vbTab, New String() {"A-2", "", "Smith Ltd", "", "John", "Paul", "Smith", "1 High St", "London", "Greater London", "SW1A 1AA", "England"}.Concat(Enumerable.Repeat("", 14))) & vbCr, SavedText(app))
        app.Shutdown()
    End Sub

    <Fact>
    Public Sub WordArticleLineHasTheCustomFieldsAndOwner()
        Dim app As HostApplication = StartHost("Word")
        Click(app, "Artikelzeile einfügen", Pick(10))
        ' CStr(8.5D) follows the current culture, so the expectation matches whatever decimal
        ' separator the add-in writes.
        Assert.Equal(String.Join(vbTab, New String() {"ST-10", "", "PAR 64", "4", "3", "Scheinwerfer", CStr(8.5D), "0", "0", "0", "0", "rot", "", "", "", "", "", "Eigen", "0", "0", "0", "0", "0", "0"}) & vbCr, SavedText(app))
        app.Shutdown()
    End Sub

    <Fact>
    Public Sub WordJobMaterialList()
        Dim app As HostApplication = StartHost("Word")
        Click(app, "Auftragsmaterial einfügen", Pick(5))
        ' The trailing vbCr is the last joined element, so the line ends with a tab before the
        ' paragraph mark. The total 51 is 6 × 8.5.
        Assert.Equal(String.Join(vbTab, New String() {"Bühne", "Licht", "Scheinwerfer", "6", "PAR 64", "ST-10", "", CStr(8.5), "50", "51", vbCr}), SavedText(app))
        app.Shutdown()
    End Sub

    <Fact>
    Public Sub ExcelAddressTableHasTheCustomFieldHeaders()
        Dim app As HostApplication = StartHost("Excel")
        Click(app, "Adresstabelle einfügen", Pick(1))
        ' The table goes into a new workbook, named Mappe2 after the one NewFile created.
        Assert.Equal("Mappe2", app.ActiveWorkbook.Name)
        Dim oSheet As Worksheet = SavedSheet(app)
        ' Column V is the address custom field. Its header comes from the properties table
        ' ("Kundengruppe") and its value from Custom1.
        Assert.Equal({"Nummer", "Kundengruppe", "Debitornummer", "A-1", "Herr", "Deutschland", "Gold"},
                     {oSheet.Range("A1").Text, oSheet.Range("V1").Text, oSheet.Range("AA1").Text, oSheet.Range("A2").Text, oSheet.Range("D2").Text, oSheet.Range("M2").Text, oSheet.Range("V2").Text})
        app.Shutdown()
    End Sub

    <Fact>
    Public Sub ExcelAddressBlocks()
        Dim app As HostApplication = StartHost("Excel")
        Click(app, "Adressblöcke einfügen", Pick(1))
        Dim oSheet As Worksheet = SavedSheet(app)
        Assert.Equal({"Meier GmbH", "Hans Meier", "Hauptstr. 1", "80331 München"}, {oSheet.Range("A1").Text, oSheet.Range("A2").Text, oSheet.Range("A3").Text, oSheet.Range("A4").Text})
        app.Shutdown()
    End Sub

    <Fact>
    Public Sub ExcelArticleAndJobTables()
        Dim app As HostApplication = StartHost("Excel")
        Click(app, "Artikeltabelle einfügen", Pick(10))
        Dim oSheet As Worksheet = SavedSheet(app)
        ' The article custom field has no caption in properties, so its header shows the raw field
        ' name. The price is stored as a number, not text.
        Assert.Equal(New Object() {"Custom1", "PAR 64", 8.5, "rot", "Eigen"}, {oSheet.Range("M1").Value, oSheet.Range("C2").Value, oSheet.Range("G2").Value, oSheet.Range("M2").Value, oSheet.Range("S2").Value})
        Click(app, "Auftragsmaterial einfügen", Pick(5))
        oSheet = SavedSheet(app)
        ' Quantity and total are numeric cells: 6 and 6 × 8.5 = 51.
        Assert.Equal(New Object() {"Gruppe", "Gesamt", "Bühne", 6.0, 51.0}, {oSheet.Range("A1").Value, oSheet.Range("J1").Value, oSheet.Range("A2").Value, oSheet.Range("D2").Value, oSheet.Range("J2").Value})
        app.Shutdown()
    End Sub

    <Fact>
    Public Sub DocumentsAreLinkedToTheChosenRecords()
        Dim app As HostApplication = StartHost("Word")
        Click(app, "Dokument mit Adresse verknüpfen", Sub(frm) frm.Close())   ' cancels saving the new document
        ' A saved file is needed before linking. The second click therefore reaches the selection
        ' dialog.
        app.ActiveDocument.SaveAs(Path.GetTempFileName() & ".docx")
        Click(app, "Dokument mit Adresse verknüpfen", Pick(2))
        Click(app, "Dokument mit Service verknüpfen", Pick(7))
        app.Shutdown()
        app = StartHost("Excel")
        Click(app, "Mappe mit Projekt verknüpfen", Sub(frm) frm.Close())
        app.ActiveWorkbook.SaveAs(Path.GetTempFileName() & ".xlsx")
        Click(app, "Mappe mit Projekt verknüpfen", Pick(1))
        app.Shutdown()
        ' Only the three completed links create rows: address 2, service 7 and project 1, each
        ' with its object type. The cancelled attempts add nothing.
        Dim tbl As DataTable = DataService.ExecuteDataSet("SELECT IdObject, IdShortCutObjectType, Filename, FilePath FROM ShortCut ORDER BY IdShortCut").Tables(0)
        Assert.Equal({"2 1", "7 4", "1 3"}, tbl.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & " " & r(1).ToString))
        ' FilePath holds the full path, ending in the stored file name.
        Assert.EndsWith("\" & tbl.Rows(2)("Filename").ToString, tbl.Rows(2)("FilePath").ToString)
        Assert.EndsWith(".xlsx", tbl.Rows(2)("Filename").ToString)
    End Sub

    <Fact>
    Public Sub MailMergeOverTheFilteredAddresses()
        ' This file adds a filter field over AddressType.Caption, which the wizard's filter dialog
        ' offers as the first entry.
        Directory.CreateDirectory(strInstall & "settings")
        File.WriteAllText(strInstall & "settings/CustomSelectOptions.xml", "<CustomSelectOptions><Object name=""AddressType"">" &
            "<Field caption=""Adresstyp"" field=""AddressType.Caption"" type=""String"" /></Object></CustomSelectOptions>")
        Dim app As HostApplication = StartHost("Word")
        ' Printing writes its output as files into this folder instead of sending it to a printer.
        app.PrinterFolder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Click(app, "Empfänger auswählen",
              Sub(frm)
                  Press("cmdNext")(frm)
                  ' The preview grid counts its header row as well: three addresses plus one.
                  Assert.Equal(4, CType(frm, frmMailMergeWizard).fgdPreview.Rows.Count)
                  Press("cmdBack")(frm)
                  ' BeginInvoke posts the click, so this step returns before the filter dialog's
                  ' modal loop starts. The timer then hands that dialog the next step.
                  frm.BeginInvoke(New MethodInvoker(Sub() Press("cmdFilter")(frm)))   ' the filter dialog gets the next step
              End Sub,
              Sub(frm)
                  ' searchAll False looks only at the form's direct controls.
                  CType(frm.Controls.Find("cboField", False)(0), ComboBox).SelectedIndex = 0
                  frm.Controls.Find("txtValue", False)(0).Text = "Kunde"
                  Press("cmdAdd")(frm)
                  Press("cmdOK")(frm)
              End Sub,
              Sub(frm)
                  Press("cmdNext")(frm)
                  ' With the filter on address type "Kunde", two addresses plus the header row
                  ' remain.
                  Assert.Equal(3, CType(frm, frmMailMergeWizard).fgdPreview.Rows.Count)
                  Press("cmdOk")(frm)
              End Sub)
        Click(app, "Seriendruckfeld einfügen",
              Sub(frm)
                  CType(frm, frmSelectMailMergeFields).lstFields.SelectedItem = "Firma"
                  Press("cmdOk")(frm)
              End Sub)
        ' A paragraph mark after the merge field makes each printed letter end with vbCr.
        app.Selection.Range.InsertAfter(vbCr)
        Click(app, "Serienbrief drucken")
        Dim strPrinted As String = New HostApplication("Microsoft Word").Documents.Open(Directory.GetFiles(app.PrinterFolder).Single()).DisplayText
        ' Printing writes one file. The two filtered letters are separated by a form feed.
        Assert.Equal("Meier GmbH" & vbCr & vbFormFeed & "Smith Ltd" & vbCr, strPrinted)
        app.Shutdown()
    End Sub

    <Fact>
    Public Sub CustomButtonFillsCellsFromItsSql()
        Directory.CreateDirectory(strInstall & "settings")
        ' P1 to P9 read B1 and P10 reads B2. Job 5 from B1 and factor 6 from B2 must both reach
        ' the query. If "%1" were substituted inside "%10", the condition would read Factor = 50
        ' and no row would match. Result rows start at row 3, and the mapping puts query column 0
        ' in column 1 (A) and column 1 in column 3 (C).
        File.WriteAllText(strInstall & "settings/melbedorOfficeBar.xml", "<melbedorOfficeBar><Excel><Material><Caption>Material</Caption>" &
            "<SQL>SELECT StockType.Number, StockType2Job.Factor FROM StockType2Job INNER JOIN StockType ON StockType.IdStockType = StockType2Job.IdStockType WHERE StockType2Job.IdJob = %1 AND StockType2Job.Factor = %10</SQL>" &
            "<StartRow>3</StartRow><Parameter>" & String.Concat(Enumerable.Range(1, 10).Select(Function(i) String.Format("<P{0}><Location>B{1}</Location><DataType>Numeric</DataType></P{0}>", i, If(i = 10, 2, 1)))) & "</Parameter>" &
            "<Column_Mapping><Index0>1</Index0><Index1>3</Index1></Column_Mapping></Material></Excel></melbedorOfficeBar>")
        Dim app As HostApplication = StartHost("Excel")
        app.Range("B1").Value = 5
        app.Range("B2").Value = 6
        Click(app, "Material")
        Assert.Equal(New Object() {"ST-10", 6.0}, {app.Range("A3").Value, app.Range("C3").Value})
        app.Shutdown()
    End Sub

    <Fact>
    Public Sub RefreshRebuildsTheCustomButtonsFromTheChangedSettings()
        Directory.CreateDirectory(strInstall & "settings")
        ' {0} is filled with a second button definition only after the host has started.
        Dim strXml As String = "<melbedorOfficeBar><Excel><A><Caption>Eins</Caption></A>{0}</Excel></melbedorOfficeBar>"
        File.WriteAllText(strInstall & "settings/melbedorOfficeBar.xml", String.Format(strXml, ""))
        Dim app As HostApplication = StartHost("Excel")
        ' The file changes after the add-in has built its toolbar, so only a reload can show
        ' "Zwei".
        File.WriteAllText(strInstall & "settings/melbedorOfficeBar.xml", String.Format(strXml, "<B><Caption>Zwei</Caption></B>"))
        Click(app, "Aktualisieren")
        ' The "Eigene" popup holds the custom buttons in file order, with "Eins" not duplicated by
        ' the rebuild.
        Assert.Equal({"Eins", "Zwei"}, CType(app.CommandBars("melbedor").Controls("Eigene"), CommandBarPopup).Controls.Select(Function(c) c.Caption))
        app.Shutdown()
    End Sub

    <Fact>
    Public Sub ToolbarStartsTheMainProgramFromTheInstallFolder()
        ' The script writes its working directory to a temp name and renames it. The wait loop
        ' therefore never reads a half-written file.
        File.WriteAllText(strInstall & "melbedor.exe", "#!/bin/sh" & vbLf & "pwd > started.tmp && mv started.tmp started.txt" & vbLf)
        Process.Start("chmod", "+x " & strInstall & "melbedor.exe").WaitForExit()
        ' an installer key without InstallLocation leaves the search to the uninstall key
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\71180C6F9A8ED104FBF1F7996D4BD895\InstallProperties").Close()
        Dim app As HostApplication = StartHost("Word")
        Click(app, "melbedor")
        Dim intWait As Integer = 0
        ' The loop waits up to 50 × 100 ms, 5 seconds, for the started program.
        While Not File.Exists(strInstall & "started.txt") AndAlso intWait < 50
            Threading.Thread.Sleep(100)
            intWait += 1
        End While
        ' The program must run with the install folder as its working directory. pwd prints no
        ' trailing slash, so it is trimmed from the expectation.
        Assert.Equal(strInstall.TrimEnd("/"c), File.ReadAllText(strInstall & "started.txt").Trim())
        app.Shutdown()
    End Sub

    <Fact>
    Public Sub NewAndDeleteStayBehindTheUsersRights()
        ' User 1 gets the AddressEditing right.
        DataService.ExecuteNonQuery("INSERT INTO [User] VALUES (1, NULL, 'anna', 'A', 'Anna'); INSERT INTO UserRight VALUES (1, 1, 'AddressEditing')")
        Dim app As HostApplication = StartHost("Word")
        ' Nothing stands for no logged-in user. New is enabled only with a user who holds the
        ' right, and Delete stays disabled in both cases.
        For Each oUser As rentelin.melbedor.ObjectModel.User In {Nothing, New rentelin.melbedor.ObjectModel.User(1)}
            rentelin.melbedor.Settings.Session.PrgSet.oejLoggedUser = oUser
            Click(app, "Adressblock einfügen",
                  Sub(frm)
                      CType(frm, frmAddressManSel2).fgdSelect.SelectedId = 1
                      Assert.Equal({oUser IsNot Nothing, False}, {CType(frm, frmAddressManSel2).cmdNew.Enabled, CType(frm, frmAddressManSel2).cmdDelete.Enabled})
                      Press("cmdCancel")(frm)
                  End Sub)
        Next
        ' The logged-in user is a shared field, so it is reset for the tests that follow.
        rentelin.melbedor.Settings.Session.PrgSet.oejLoggedUser = Nothing
        ' Cancelling the selection inserts nothing into the document.
        Assert.Equal("", app.ActiveDocument.Text)
        app.Shutdown()
    End Sub

    <Fact>
    Public Sub ServicePickerListsTheNext30Days()
        ' Service 8 is due in 40 days, outside the 30-day window, while service 7 is due today.
        DataService.ExecuteNonQuery("INSERT INTO StockTypeService VALUES (8, 1, 'Prüfung', '" & Today.AddDays(40).ToString("yyyy-MM-dd") & " 00:00:00', 0, 20)")
        Dim app As HostApplication = StartHost("Word")
        app.ActiveDocument.SaveAs(Path.GetTempFileName() & ".docx")
        Click(app, "Dokument mit Service verknüpfen",
              Sub(frm)
                  Dim fgd As C1.Win.C1FlexGrid.C1FlexGrid = CType(frm, frmStockTypeServiceManSel2).fgdSelect
                  ' The loop reads column 2 of every data row below the fixed rows. Only the
                  ' service due today may be listed.
                  Assert.Equal({"Lampe tauschen"}, Enumerable.Range(fgd.Rows.Fixed, fgd.Rows.Count - fgd.Rows.Fixed).Select(Function(r) CStr(fgd(r, 2))))
                  Press("cmdCancel")(frm)
              End Sub)
        app.Shutdown()
    End Sub
End Class
