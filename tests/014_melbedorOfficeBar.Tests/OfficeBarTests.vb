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
    Private ReadOnly strInstall As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"

    Public Sub New()
        Dim strDb As String = Path.GetTempFileName()
        DataService.ConnectionSettings = New ConnectionSettings("localhost", strDb, "", "", 0)
        DataService.ExecuteNonQuery(File.ReadAllText("Schema.sql"))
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
            "INSERT INTO StockType2Job VALUES (1, 5, 10, 1, 1, 6, 2, 8.5, 0.9)")
        Directory.CreateDirectory(strInstall)
        File.WriteAllText(strInstall & "ConnectionSettings.xml", "<configuration><Data.ConnectionSettings><XmlSerializerSection><ConnectionSettings>" &
            "<Server>localhost</Server><Database>" & strDb & "</Database><User></User><EncryptedPassword></EncryptedPassword>" &
            "</ConnectionSettings></XmlSerializerSection></Data.ConnectionSettings></configuration>")
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{F3AF139B-7845-407C-9404-0D75D37E92EB}").SetValue("InstallLocation", strInstall)
    End Sub

    ''' <summary>Starts the host with the add-in registered for it and waits for the add-in's settings thread.</summary>
    Private Shared Function StartHost(ByVal strHost As String) As HostApplication
        OfficeHost.Program.Register(strHost, GetType(Connect).Assembly.Location)
        mdlMain.strConnection = Nothing
        mdlMain.blnAdvanceDebug = True
        Dim app As New HostApplication("Microsoft " & strHost)
        app.NewFile()
        app.LoadAddIns()
        Dim intWait As Integer = 0
        While mdlMain.strConnection Is Nothing AndAlso intWait < 100
            Threading.Thread.Sleep(100)
            intWait += 1
        End While
        Return app
    End Function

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

    ''' <summary>Clicks the toolbar button; each idle turn with a dialog open takes the script's next step on it.</summary>
    Private Shared Sub Click(ByVal app As HostApplication, ByVal strCaption As String, ByVal ParamArray script() As Action(Of Form))
        Dim steps As New Queue(Of Action(Of Form))(script)
        Dim failure As Exception = Nothing
        Dim onIdle As EventHandler =
            Sub(sender, e)
                Dim frm As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso Not TypeOf f Is frmWait)
                If frm Is Nothing OrElse failure IsNot Nothing OrElse steps.Count = 0 Then Exit Sub
                Try
                    steps.Dequeue()(frm)
                Catch ex As Exception
                    failure = ex
                    frm.Close()
                End Try
            End Sub
        AddHandler Application.Idle, onIdle
        Try
            Find(app.CommandBars("melbedor").Controls, strCaption).Execute()
        Finally
            RemoveHandler Application.Idle, onIdle
        End Try
        If failure IsNot Nothing Then Throw failure
        Assert.Empty(steps)
    End Sub

    ''' <summary>A step that picks the records in a selection dialog's list and presses Ok.</summary>
    Private Shared Function Pick(ByVal ParamArray ids() As Integer) As Action(Of Form)
        Return Sub(frm)
                   Dim fgd As rentelin.Framework.Windows.Forms.CustomFlexGrid = CType(frm.Controls.Find("fgdSelect", True)(0), rentelin.Framework.Windows.Forms.CustomFlexGrid)
                   fgd.SelectedId = ids(0)
                   fgd.SelectedIds = ids
                   CType(frm.Controls.Find("cmdOk", True)(0), Button).PerformClick()
               End Sub
    End Function

    Private Shared Function SavedText(ByVal app As HostApplication) As String
        Dim strFile As String = Path.GetTempFileName() & ".docx"
        app.ActiveDocument.SaveAs(strFile)
        Dim oRead As New HostApplication("Microsoft Word")
        Return oRead.Documents.Open(strFile).DisplayText
    End Function

    <Fact>
    Public Sub WordAddressBlocksFollowTheCountrysAddressFormat()
        Dim app As HostApplication = StartHost("Word")
        Click(app, "Adressblock einfügen", Pick(1, 2, 3))
        Assert.Equal("Meier GmbH" & vbCr & "Hans Meier" & vbCr & "Hauptstr. 1" & vbCr & "80331 München" & vbCr & "Deutschland" & vbCr & vbCr &
                     "Smith Ltd" & vbCr & "John Paul Smith" & vbCr & "1 High St" & vbCr & "London" & vbCr & "Greater London" & vbCr & "SW1A 1AA" & vbCr & "England" & vbCr & vbCr &
                     "Acme Inc" & vbCr & "Jane Doe" & vbCr & "5th Ave" & vbCr & "New York NY 10001" & vbCr & "USA" & vbCr & vbCr, SavedText(app))
        app.Shutdown()
    End Sub
End Class
