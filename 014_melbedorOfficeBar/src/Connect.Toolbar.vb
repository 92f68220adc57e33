Partial Public Class Connect

    ''' <summary>
    ''' The host has loaded: starts reading the settings (mdlMain), finds the install folder and
    ''' builds the toolbar for Word or Excel as the host's name says.
    ''' </summary>
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
        ' All of startup runs in one Try. If any step throws, the rest is skipped and only
        ' WriteLog records it, so the bar can be left with just the buttons created before the
        ' failure.
        Try
            mdlMain.Main()
            ' Refresh appends "settings\melbedorOfficeBar.xml" to strInstallPath directly, so this
            ' must be set before the Refresh call below and must end with a path separator.
            strInstallPath = GetInstallPath()
            strVersion = CStr(applicationObject.Version)
            ' The bar is added as temporary (last argument True), so the host does not keep it
            ' between sessions. OnBeginShutdown deletes it explicitly as well.
            omelbedorBar = applicationObject.CommandBars.Add("melbedor", Microsoft.Office.Core.MsoBarPosition.msoBarTop, , True)
            omelbedorBar.Visible = True

            ' The host is chosen by its exact Application.Name. Any other host gets neither block
            ' and ends up with only the Aktualisieren button and the custom menu.
            Select Case CStr(applicationObject.Name)
                Case "Microsoft Word"
                    ' Each button is assigned back to its own field, so the object stays
                    ' referenced for the add-in's lifetime; a CommandBarButton held only by a
                    ' local variable can be collected and stop raising its events.
                    butWordToolmelbedor = InsertButtonMenu(butWordToolmelbedor, "melbedor", "melbedor", "melbedor starten", Nothing)
                    butWordToolAddress = InsertButtonMenu(butWordToolAddress, "Adresse", "WordToolAddress", "Adressblock einfügen", Nothing)
                    butWordToolStockType = InsertButtonMenu(butWordToolStockType, "Artikel", "WordToolStockType", "Artikelzeilen einfügen", Nothing)
                    butWordToolJob = InsertButtonMenu(butWordToolJob, "Auftrag", "WordToolJob", "Auftragsmaterial einfügen", Nothing)
                    butWordToolService = InsertButtonMenu(butWordToolService, "Service", "WordToolService", "Dokument mit Service verknüpfen", Nothing)
                    ' Each popup is created before the buttons that receive it as their last
                    ' argument, so it must exist when they are inserted. Top-level tool buttons
                    ' get Nothing instead.
                    butWordAddressPopup = InsertPopupMenu(butWordAddressPopup, "Adressen")
                    butWordAddress = InsertButtonMenu(butWordAddress, "Adressblock einfügen", "WordAddress", "", butWordAddressPopup)
                    butWordAddressLine = InsertButtonMenu(butWordAddressLine, "Adresszeile einfügen", "WordAddressLine", "", butWordAddressPopup)
                    butWordAddressDoc = InsertButtonMenu(butWordAddressDoc, "Dokument mit Adresse verknüpfen", "WordAddressDoc", "", butWordAddressPopup)
                    butWordStockTypePopup = InsertPopupMenu(butWordStockTypePopup, "Artikelstamm")
                    butWordStockTypeLine = InsertButtonMenu(butWordStockTypeLine, "Artikelzeile einfügen", "WordStockTypeLine", "", butWordStockTypePopup)
                    butWordStockTypeDoc = InsertButtonMenu(butWordStockTypeDoc, "Dokument mit Artikel verknüpfen", "WordStockTypeDoc", "", butWordStockTypePopup)
                    butWordJobPopup = InsertPopupMenu(butWordJobPopup, "Aufträge")
                    butWordJobLine = InsertButtonMenu(butWordJobLine, "Auftragsmaterial einfügen", "WordJobLine", "", butWordJobPopup)
                    butWordJobDoc = InsertButtonMenu(butWordJobDoc, "Dokument mit Projekt verknüpfen", "WordJobDoc", "", butWordJobPopup)
                    butWordServicePopup = InsertPopupMenu(butWordServicePopup, "Serviceaufträge")
                    butWordServiceDoc = InsertButtonMenu(butWordServiceDoc, "Dokument mit Service verknüpfen", "WordServiceDoc", "", butWordServicePopup)
                    butWordMailMergePopup = InsertPopupMenu(butWordMailMergePopup, "Serienbrief")
                    butWordMailMergeWizard = InsertButtonMenu(butWordMailMergeWizard, "Empfänger auswählen", "WordMailMergeWizard", "", butWordMailMergePopup)
                    butWordMailMergeFields = InsertButtonMenu(butWordMailMergeFields, "Seriendruckfeld einfügen", "WordMailMergeFields", "", butWordMailMergePopup)
                    butWordMailMergeStart = InsertButtonMenu(butWordMailMergeStart, "Serienbrief drucken", "WordMailMergeStart", "", butWordMailMergePopup)
                    ' Of the three mail merge entries, only Empfänger auswählen starts enabled;
                    ' the field and print entries begin disabled.
                    butWordMailMergeFields.Enabled = False
                    butWordMailMergeStart.Enabled = False
                ' Excel gets the same four menu groups as Word, but there is no melbedor start
                ' button and no mail merge popup.
                Case "Microsoft Excel"
                    butExcelToolAddress = InsertButtonMenu(butExcelToolAddress, "Adresse", "ExcelToolAddress", "Adresstabelle einfügen", Nothing)
                    butExcelToolStockType = InsertButtonMenu(butExcelToolStockType, "Artikel", "ExcelToolStockType", "Artikeltabelle einfügen", Nothing)
                    butExcelToolJob = InsertButtonMenu(butExcelToolJob, "Auftrag", "ExcelToolJob", "Auftragsmaterial einfügen", Nothing)
                    butExcelToolService = InsertButtonMenu(butExcelToolService, "Service", "ExcelToolService", "Mappe mit Service verknüpfen", Nothing)
                    butExcelAddressPopup = InsertPopupMenu(butExcelAddressPopup, "Adressen")
                    butExcelAddress = InsertButtonMenu(butExcelAddress, "Adressblöcke einfügen", "ExcelAddress", "", butExcelAddressPopup)
                    butExcelAddressLine = InsertButtonMenu(butExcelAddressLine, "Adresstabelle einfügen", "ExcelAddressLine", "", butExcelAddressPopup)
                    butExcelAddressDoc = InsertButtonMenu(butExcelAddressDoc, "Mappe mit Adresse verknüpfen", "ExcelAddressDoc", "", butExcelAddressPopup)
                    butExcelStockTypePopup = InsertPopupMenu(butExcelStockTypePopup, "Artikelstamm")
                    butExcelStockTypeLine = InsertButtonMenu(butExcelStockTypeLine, "Artikeltabelle einfügen", "ExcelStockTypeLine", "", butExcelStockTypePopup)
                    butExcelStockTypeDoc = InsertButtonMenu(butExcelStockTypeDoc, "Mappe mit Artikel verknüpfen", "ExcelStockTypeDoc", "", butExcelStockTypePopup)
                    butExcelJobPopup = InsertPopupMenu(butExcelJobPopup, "Aufträge")
                    butExcelJobLine = InsertButtonMenu(butExcelJobLine, "Auftragsmaterial einfügen", "ExcelJobLine", "", butExcelJobPopup)
                    butExcelJobDoc = InsertButtonMenu(butExcelJobDoc, "Mappe mit Projekt verknüpfen", "ExcelJobDoc", "", butExcelJobPopup)
                    butExcelServicePopup = InsertPopupMenu(butExcelServicePopup, "Serviceaufträge")
                    butExcelServiceDoc = InsertButtonMenu(butExcelServiceDoc, "Mappe mit Service verknüpfen", "ExcelServiceDoc", "", butExcelServicePopup)
            End Select
            ' Added for every host, after the host-specific controls, so it follows them on the
            ' bar.
            butRefresh = InsertButtonMenu(butRefresh, "Aktualisieren", "Refresh", "Eigene Schaltflächen neu laden", Nothing)
            ' Runs last, so the Eigene popup from the settings file appears after every fixed
            ' control.
            Me.Refresh()
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deleting the bar also removes the controls it holds. Because DeleteDataFiles shares the Try,
    ''' a failure in Delete skips the file cleanup and is only logged.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        Try
            If Not omelbedorBar Is Nothing Then omelbedorBar.Delete()
            omelbedorBar = Nothing
            DeleteDataFiles()
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' (Re)builds the custom buttons of the host's application node (Word, Excel) that
    ''' settings\melbedorOfficeBar.xml in the install folder holds, at most nine.
    ''' </summary>
    Public Sub Refresh()
        ' Removes the previous Eigene popup together with its buttons before rebuilding, so
        ' repeated Refresh calls do not stack menus.
        If Not oNewMenuButton Is Nothing Then oNewMenuButton.Delete()
        oNewMenuButton = Nothing
        oXmlApp = Nothing
        blnXmlExists = IO.File.Exists(strInstallPath & "settings\melbedorOfficeBar.xml")
        ' Without the settings file, Refresh ends with no custom popup at all.
        If Not blnXmlExists Then Exit Sub
        oXml = New System.Xml.XmlDocument
        oXml.Load(strInstallPath & "settings\melbedorOfficeBar.xml")
        oXmlRoot = oXml.DocumentElement
        ' The node name is the host name without its prefix: "Microsoft Word" becomes "Word", so
        ' the file's root needs child elements such as Word and Excel. When the element for this
        ' host is missing, no popup is created.
        oXmlApp = oXmlRoot.SelectSingleNode(CStr(applicationObject.Name).Replace("Microsoft ", ""))
        If oXmlApp Is Nothing Then Exit Sub
        oNewMenuButton = InsertPopupMenu(oNewMenuButton, "Eigene")
        Dim i As Integer = 0
        ' "*[Caption]" selects each child element that has a Caption child. The element's name
        ' becomes the button's second argument and the Caption text its label. Elements without a
        ' Caption are skipped and do not count toward the limit.
        For Each oNode As System.Xml.XmlNode In oXmlApp.SelectNodes("*[Caption]")
            i += 1
            ' i is raised before the test, so the tenth matching node stops the loop and at most
            ' nine buttons are built.
            If i > 9 Then Exit For
            Dim oButton As Microsoft.Office.Core.CommandBarButton = InsertButtonMenu(Nothing, oNode.SelectSingleNode("Caption").InnerText, oNode.Name, "", oNewMenuButton)
            ' All custom buttons share CustomButtonClicked.
            AddHandler oButton.Click, AddressOf CustomButtonClicked
            ' The button goes into the field oNewButton1 to oNewButton9 that matches its position.
            ' Without this field reference, the Click handler can stop firing once the local
            ' reference is gone.
            Select Case i
                Case 1 : oNewButton1 = oButton
                Case 2 : oNewButton2 = oButton
                Case 3 : oNewButton3 = oButton
                Case 4 : oNewButton4 = oButton
                Case 5 : oNewButton5 = oButton
                Case 6 : oNewButton6 = oButton
                Case 7 : oNewButton7 = oButton
                Case 8 : oNewButton8 = oButton
                Case 9 : oNewButton9 = oButton
            End Select
        Next
    End Sub
End Class
