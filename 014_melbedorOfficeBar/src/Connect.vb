Imports Extensibility
Imports Microsoft.Office.Core
Imports Office = Microsoft.Office.Core
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports rentelin.melbedor.ObjectModel
Imports rentelin.melbedor.Settings
Imports rentelin.Framework.Data
Imports System.Xml

<Guid("BB677D53-B97E-4f7e-B50C-89C174A96A34"), ProgId("melbedor4OfficeBar.Connect")> _
Partial Public Class Connect
    Implements Extensibility.IDTExtensibility2

    ''' <summary>
    ''' Held as a late-bound Object so the same handlers can call Excel members (ActiveWorkbook,
    ''' Range, Workbooks) and Word members (ActiveDocument, Selection) by name. Only
    ''' CustomButtonClicked checks which host is behind it. It is set in OnConnection and cleared in
    ''' OnDisconnection.
    ''' </summary>
    Public applicationObject As Object
    Public addInInstance As Object
    Dim oXml As XmlDocument
    Dim blnXmlExists As Boolean = False
    Dim oXmlRoot As XmlNode
    ''' <summary>
    ''' CustomButtonClicked resolves each button's Tag as an XPath under this node. It has to be
    ''' loaded before any such click, because SelectSingleNode on Nothing throws.
    ''' </summary>
    Dim oXmlApp As XmlNode
    Public oNewButton1 As CommandBarButton
    Public oNewButton2 As CommandBarButton
    Public oNewButton3 As CommandBarButton
    Public oNewButton4 As CommandBarButton
    Public oNewButton5 As CommandBarButton
    Public oNewButton6 As CommandBarButton
    Public oNewButton7 As CommandBarButton
    Public oNewButton8 As CommandBarButton
    Public oNewButton9 As CommandBarButton
    ''' <summary>
    ''' Joined directly to "melbedor.exe" in butWordToolmelbedor_Click, so it must end with a path
    ''' separator.
    ''' </summary>
    Public strInstallPath As String
    ''' <summary>
    ''' InsertButtonMenu compares this with "9.0" to choose how a button icon is applied. Nothing
    ''' takes the Picture/Mask path.
    ''' </summary>
    Public strVersion As String
    ''' <summary>
    ''' The Handles clauses below bind to these WithEvents fields. A click reaches its handler only
    ''' while the created control is assigned to the matching field.
    ''' </summary>
    Public WithEvents butWordToolmelbedor As Office.CommandBarButton
    Public WithEvents butWordToolAddress As Office.CommandBarButton
    Public WithEvents butWordAddress As Office.CommandBarButton
    Public WithEvents butWordAddressLine As Office.CommandBarButton
    Public WithEvents butWordAddressDoc As Office.CommandBarButton
    ''' <summary>
    ''' Popups are held without WithEvents because they only contain buttons and have no handlers of
    ''' their own.
    ''' </summary>
    Public butWordAddressPopup As Office.CommandBarPopup
    Public WithEvents butWordToolStockType As Office.CommandBarButton
    Public WithEvents butWordStockTypeLine As Office.CommandBarButton
    Public WithEvents butWordStockTypeDoc As Office.CommandBarButton
    Public butWordStockTypePopup As Office.CommandBarPopup
    Public WithEvents butWordToolJob As Office.CommandBarButton
    Public WithEvents butWordJobLine As Office.CommandBarButton
    Public WithEvents butWordJobDoc As Office.CommandBarButton
    Public butWordJobPopup As Office.CommandBarPopup
    Public WithEvents butWordMailMergeWizard As Office.CommandBarButton
    Public WithEvents butWordMailMergeFields As Office.CommandBarButton
    Public WithEvents butWordMailMergeStart As Office.CommandBarButton
    Public butWordMailMergePopup As Office.CommandBarPopup
    Public WithEvents butExcelToolAddress As Office.CommandBarButton
    Public WithEvents butExcelAddress As Office.CommandBarButton
    Public WithEvents butExcelAddressLine As Office.CommandBarButton
    Public WithEvents butExcelAddressDoc As Office.CommandBarButton
    Public butExcelAddressPopup As Office.CommandBarPopup
    Public WithEvents butExcelToolStockType As Office.CommandBarButton
    Public WithEvents butExcelStockTypeLine As Office.CommandBarButton
    Public WithEvents butExcelStockTypeDoc As Office.CommandBarButton
    Public butExcelStockTypePopup As Office.CommandBarPopup
    Public WithEvents butExcelToolJob As Office.CommandBarButton
    Public WithEvents butExcelJobLine As Office.CommandBarButton
    Public WithEvents butExcelJobDoc As Office.CommandBarButton
    Public butExcelJobPopup As Office.CommandBarPopup
    Public WithEvents butExcelToolService As Office.CommandBarButton
    Public WithEvents butExcelServiceDoc As Office.CommandBarButton
    Public butExcelServicePopup As Office.CommandBarPopup
    Public WithEvents butWordToolService As Office.CommandBarButton
    Public WithEvents butWordServiceDoc As Office.CommandBarButton
    Public butWordServicePopup As Office.CommandBarPopup
    Public WithEvents butRefresh As Office.CommandBarButton
    Public oNewMenuButton As CommandBarPopup
    ''' <summary>
    ''' InsertPopupMenu and InsertButtonMenu search this bar by name and add top-level controls to
    ''' it, so it must be set before either is called.
    ''' </summary>
    Public omelbedorBar As Office.CommandBar
    ''' <summary>
    ''' Removes every .dqy query file from the per-user folder that GetFile writes to, which clears
    ''' out the GUID-named files each mail-merge attachment leaves behind. DirectoryInfo.GetFiles
    ''' throws if that folder does not exist yet.
    ''' </summary>
    Private Sub DeleteDataFiles()
        Dim oDir As DirectoryInfo = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\rentelin software\melbedor 3.0\")
        Dim fi As FileInfo
        For Each fi In oDir.GetFiles("*.dqy")
            fi.Delete()
        Next
    End Sub
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate


    End Sub
    ''' <summary>
    ''' Generic handler for XML-configured buttons. The clicked button's Tag is an XPath relative to
    ''' oXmlApp, and the node it finds supplies the SQL, first target row, column mapping and
    ''' parameter list for FillExcel.
    ''' </summary>
    Private Sub CustomButtonClicked(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Dim strTag As String = Ctrl.Tag
        ' SelectSingleNode returns Nothing when nothing matches, so a button whose tag has no node
        ' does nothing.
        Dim oXmlButtonNode As XmlNode = oXmlApp.SelectSingleNode(strTag)
        If oXmlButtonNode Is Nothing Then Exit Sub
        Dim strApp As String = applicationObject.name.ToString

        ' The host is told apart by its Name string, and only the Excel branch has work to do.
        If strApp = "Microsoft Excel" Then
            ' StartRow goes through CInt outside any Try, so a missing or non-numeric StartRow
            ' throws before any data is read.
            FillExcel(oXmlButtonNode.SelectSingleNode("SQL").InnerText, CInt(oXmlButtonNode.SelectSingleNode("StartRow").InnerText), oXmlButtonNode.SelectSingleNode("Column_Mapping"), oXmlButtonNode.SelectSingleNode("Parameter"))
        ElseIf strApp = "Microsoft Word" Then

        ElseIf strApp = "Outlook" Then

        End If
    End Sub
    ''' <summary>
    ''' Runs a parameterised SQL text and writes each result record into the active sheet, one row
    ''' per record from intActualRow down. Field j goes to the column given by the mapping child
    ''' "Index" &amp; j (Index0, Index1, ...). Every error, including a missing mapping node, is
    ''' logged rather than raised.
    ''' </summary>
    Private Sub FillExcel(ByVal strSQL As String, ByVal intActualRow As Integer, ByVal oXmlColumnMapping As XmlNode, ByVal oXmlParams As XmlNode)

        Try

            Dim oWorkbook As Object
            Dim oSheet As Object
            oWorkbook = applicationObject.activeworkbook
            oSheet = applicationObject.activeSheet

            Dim oWait As New frmWait
            Dim i As Integer = 1

            ' Parameters are numbered by their position among the Parameter children: the first
            ' child fills %1, the second %2, and so on.
            For Each oParamNode As XmlNode In oXmlParams.ChildNodes

                ' Each parameter reads the range named by its Location text and formats that value
                ' with ConvertData according to its DataType (Date, Numeric or String).
                Dim strParamValue As String = ConvertData(applicationObject.Range(oParamNode.SelectSingleNode("Location").InnerText).Value, oParamNode.SelectSingleNode("DataType").InnerText)

                ' The lookahead (?!\d) stops %1 from matching the front of %10, so in "a=%1 AND
                ' b=%10" only the first placeholder is replaced on pass 1. Dollar signs are
                ' doubled because Regex.Replace treats $ in a replacement as a group reference.
                ' Prefixing "" turns a Nothing value into an empty string.
                strSQL = System.Text.RegularExpressions.Regex.Replace(strSQL, "%" & i & "(?!\d)", ("" & strParamValue).Replace("$", "$$"))
                i += 1
            Next

            ' The reader is opened before the inner Try. If the query itself fails, nothing is
            ' closed here and the outer Catch logs the message.
            Dim reader As IDataReader = DataService.ExecuteReader(strSQL)
            Try

                ' A data reader cannot know its row count in advance, so the wait form gets no
                ' total and is always refreshed with 0.
                oWait.intmaxValue = 0
                oWait.blnCancelButton = True
                oWait.Show()

                ' Records are streamed one at a time from the open reader, and each value is
                ' written straight to the sheet through COM.
                Do While reader.Read
                    For j As Integer = 0 To reader.FieldCount - 1
                        ' Dispatch is on the lower-cased runtime type name. A DBNull field falls
                        ' to Case Else and is written as GetSQLNumeric("") = "".
                        Select Case reader(j).GetType.FullName.ToLower
                            Case "system.int32", "system.int16"
                                oSheet.cells(intActualRow, CInt(oXmlColumnMapping.SelectSingleNode("Index" & j).InnerText)) = GetSQLNumeric(reader(j).ToString)
                            Case "system.string"
                                ' The leading apostrophe makes Excel store the text as-is, so
                                ' values such as "00123" or "1-2" are not turned into numbers or
                                ' dates.
                                oSheet.cells(intActualRow, CInt(oXmlColumnMapping.SelectSingleNode("Index" & j).InnerText)) = "'" & reader(j).ToString
                            Case "system.datetime", "system.smalldatetime"

                                ' Dates are assigned as Date values so Excel keeps them as real
                                ' dates instead of text.
                                oSheet.cells(intActualRow, CInt(oXmlColumnMapping.SelectSingleNode("Index" & j).InnerText)) = CDate(reader(j))
                            Case Else
                                ' Any other type goes through its culture-formatted text and
                                ' GetSQLNumeric. For example, a Decimal 1234.5 under de-DE is
                                ' "1234,5" and is written as "1234.5".
                                oSheet.cells(intActualRow, CInt(oXmlColumnMapping.SelectSingleNode("Index" & j).InnerText)) = GetSQLNumeric(reader(j).ToString)
                        End Select

                    Next
                    intActualRow += 1
                    If intActualRow <> 0 Then
                        oWait.RefreshValue(0)
                    End If
                    ' DoEvents lets the wait form process its Cancel click. It runs whenever the
                    ' row counter is not a multiple of ten, which is nine of every ten rows.
                    If intActualRow Mod 10 <> 0 Then
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    ' Cancel is checked after a row is written, so cancelling keeps every row
                    ' written so far.
                    If oWait.blnCanceled Then
                        Exit Do
                    End If
                Loop

                ' AutoFit covers all columns of the active sheet and also runs after a cancel.
                oSheet.Columns.AutoFit()
            Finally
                ' This runs on completion, cancel or a write error alike, so once the query has
                ' succeeded the reader and wait form are always released.
                reader.Close()
                reader.Dispose()
                oWait.Close()
                oWait.Dispose()
            End Try
        Catch ex As Exception
            ' Only the message is logged; the user sees no error.
            WriteLog(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Strips culture-specific decoration from a number's text and turns the culture's currency
    ''' decimal separator into a point. Example under de-DE: "1.234,50 €" becomes "1.234,50" once
    ''' the space and "€" are gone. Removing the group "." gives "1234,50", and replacing "," with
    ''' "." gives "1234.50".
    ''' </summary>
    Private Function GetSQLNumeric(ByVal strVal As String) As String
        Dim strNew As String = strVal
        Dim objNumberFormat As NumberFormatInfo = NumberFormatInfo.CurrentInfo

        strNew = strNew.Replace(" ", "")
        strNew = strNew.Replace(objNumberFormat.PercentSymbol, "")
        strNew = strNew.Replace(objNumberFormat.PerMilleSymbol, "")
        strNew = strNew.Replace(objNumberFormat.CurrencySymbol, "")
        ' The group separator must go before the decimal separator is replaced. In de-DE the
        ' reverse order would turn "1.234,50" into "1.234.50" and then strip every point, leaving
        ' "123450".
        strNew = strNew.Replace(objNumberFormat.CurrencyGroupSeparator, "")
        Return strNew.Replace(objNumberFormat.CurrencyDecimalSeparator, ".")
    End Function
    ''' <summary>
    ''' Formats a cell value for splicing into SQL text. Date goes through GetSqlDate, Numeric
    ''' becomes an invariant round-trip number, and String has its quotes doubled. Any other type
    ''' name yields Nothing, which FillExcel then inserts as an empty string.
    ''' </summary>
    Public Function ConvertData(ByVal strData As String, ByVal strType As String) As String
        Select Case strType
            Case "Date"
                Return GetSqlDate(CDate(strData))
            Case "Numeric"
                If String.IsNullOrEmpty(strData) Then Return strData
                ' Parses in the current culture and writes the invariant "R" format, so de-DE
                ' "1.234,5" becomes 1234.5 and then "1234.5". Text that is not a number throws and
                ' ends in FillExcel's log.
                Return Double.Parse(strData, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture).ToString("R", CultureInfo.InvariantCulture)
            Case "String"
                If strData Is Nothing Then Return strData
                ' Doubling single quotes keeps an embedded quote inside a SQL string literal: it's
                ' becomes it''s.
                Return strData.Replace("'", "''")
            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Returns the popup named strName, creating it only when the lookup fails, so repeated setup
    ''' does not add duplicates. A new popup goes under oParentPopup if one is given, otherwise on
    ''' the bar itself. The lookup only searches the bar's own top-level controls.
    ''' </summary>
    Public Function InsertPopupMenu(ByVal oPopup As CommandBarPopup, ByVal strName As String, Optional ByVal oParentPopup As CommandBarPopup = Nothing) As CommandBarPopup
        Try
            ' Controls.Item throws when no control has that name. The empty Catch turns that into
            ' "not found" and leaves oPopup as it was passed in.
            oPopup = omelbedorBar.Controls.Item(strName)
        Catch ex As Exception
        End Try
        If oPopup Is Nothing Then
            If oParentPopup Is Nothing Then
                oPopup = omelbedorBar.Controls.Add(MsoControlType.msoControlPopup)
            Else
                oPopup = oParentPopup.Controls.Add(MsoControlType.msoControlPopup)
            End If
            With oPopup
                .Caption = strName
                .Tag = strName
                .TooltipText = ""
                .Visible = True
            End With
        End If
        InsertPopupMenu = oPopup
    End Function
    ''' <summary>
    ''' Same find-or-create pattern as InsertPopupMenu, but for a button. The lookup uses strName,
    ''' and a new button gets strCaption as its caption and strName as its Tag. An existing button
    ''' is returned unchanged, without its image or tooltip being set again.
    ''' </summary>
    Public Function InsertButtonMenu(ByVal oButton As CommandBarButton, _
                                        ByVal strCaption As String, _
                                        ByVal strName As String, _
                                        ByVal strToolTip As String, _
                                        ByVal oParentPopup As CommandBarPopup, _
                                        Optional ByVal oImage As System.Drawing.Image = Nothing, _
                                        Optional ByVal oMask As System.Drawing.Image = Nothing) As CommandBarButton
        Try
            oButton = omelbedorBar.Controls.Item(strName)
        Catch ex As Exception
        End Try
        If oButton Is Nothing Then
            If oParentPopup Is Nothing Then
                oButton = omelbedorBar.Controls.Add(MsoControlType.msoControlButton)
            Else
                oButton = oParentPopup.Controls.Add(MsoControlType.msoControlButton)
            End If

            oButton.Caption = strCaption
            oButton.Tag = strName
            oButton.TooltipText = strToolTip
            oButton.Visible = True
            ' msoButtonIcon shows only the image, so a button given an image displays no caption
            ' text.
            If Not oImage Is Nothing Then

                oButton.Style = MsoButtonStyle.msoButtonIcon
                Try
                    ' For host version "9.0" the image goes through the clipboard and PasteFace.
                    ' Other versions set Picture, and Mask when one is given, through
                    ' MyAxHost.IPictureDisp. A failure only loses the icon: it is logged and the
                    ' button is still returned.
                    If Not (strVersion Is Nothing) AndAlso strVersion.Equals("9.0") Then

                        System.Windows.Forms.Clipboard.SetDataObject(oImage)

                        oButton.PasteFace()
                    Else
                        oButton.Picture = MyAxHost.IPictureDisp(oImage)
                        If Not oMask Is Nothing Then
                            oButton.Mask = MyAxHost.IPictureDisp(oMask)
                        End If
                    End If
                Catch ex As Exception
                    WriteLog(ex.Message)
                End Try
            End If
        End If
        InsertButtonMenu = oButton
    End Function
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection

        ' The host calls OnBeginShutdown itself when it shuts down. For any other disconnect, such
        ' as the add-in being unloaded by the user, it is called here so its cleanup still runs.
        If RemoveMode <> Extensibility.ext_DisconnectMode.ext_dm_HostShutdown Then OnBeginShutdown(custom)
        applicationObject = Nothing
    End Sub
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection

        applicationObject = application
        addInInstance = addInInst

        ' When the add-in is loaded after host startup, the host never raises OnStartupComplete,
        ' so it is called directly. At normal startup the host calls it later.
        If connectMode <> Extensibility.ext_ConnectMode.ext_cm_Startup Then
            Me.OnStartupComplete(custom)
        End If
    End Sub
    ''' <summary>
    ''' Inserts a postal address block at the Word selection for each address picked in the
    ''' multi-select dialog, each block followed by a blank line. The wait form is only shown when
    ''' more than one address was picked.
    ''' </summary>
    Private Sub butWordAddress_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordAddress.Click
        Try

            Dim oAddresss As Addresses = GetAddresses()
            Dim sbBuilder As New System.Text.StringBuilder
            Dim oWait As New frmWait
            Dim i As Integer = 1
            Dim blnAddresses As Boolean = oAddresss.Count > 1
            ' A Nothing result from GetAddresses throws here on Count and ends in the log.
            If oAddresss.Count = 0 Then Exit Sub
            If blnAddresses Then
                oWait.blnCancelButton = True
                oWait.intmaxValue = oAddresss.Count
                oWait.Show()
            End If
            For Each oAdress As Address In oAddresss
                sbBuilder.Length = 0
                sbBuilder.Append(oAdress.Company)
                sbBuilder.Append(System.Environment.NewLine)
                sbBuilder.Append(oAdress.FirstName)
                If oAdress.MiddleName.Length > 0 Then
                    sbBuilder.Append(" ")
                    sbBuilder.Append(oAdress.MiddleName)
                End If
                sbBuilder.Append(" ")
                sbBuilder.Append(oAdress.Surname)
                sbBuilder.Append(System.Environment.NewLine)
                sbBuilder.Append(oAdress.Street)
                sbBuilder.Append(System.Environment.NewLine)
                ' Without a country the block ends with "Zip City" and has no country line.
                If oAdress.CountryByIdCountry Is Nothing Then

                    sbBuilder.Append(oAdress.Zip)
                    sbBuilder.Append(" ")
                    sbBuilder.Append(oAdress.City)
                Else
                    ' Format 3 example: City "Springfield", State "IL", Zip "62701" gives
                    ' "Springfield IL 62701", then a line with the country caption. Format 2 puts
                    ' City, County and Zip on three lines. Any other format id adds no locality
                    ' line but still adds the country.
                    Select Case oAdress.CountryByIdCountry.IdAddressFormat
                        Case 1
                            sbBuilder.Append(oAdress.Zip)
                            sbBuilder.Append(" ")
                            sbBuilder.Append(oAdress.City)
                        Case 2
                            sbBuilder.Append(oAdress.City)
                            sbBuilder.Append(System.Environment.NewLine)
                            sbBuilder.Append(oAdress.County)
                            sbBuilder.Append(System.Environment.NewLine)
                            sbBuilder.Append(oAdress.Zip)
                        Case 3
                            sbBuilder.Append(oAdress.City)
                            sbBuilder.Append(" ")
                            sbBuilder.Append(oAdress.State)
                            sbBuilder.Append(" ")
                            sbBuilder.Append(oAdress.Zip)
                    End Select

                    sbBuilder.Append(System.Environment.NewLine)
                    sbBuilder.Append(oAdress.CountryByIdCountry.Caption)
                End If
                sbBuilder.Append(System.Environment.NewLine)
                sbBuilder.Append(System.Environment.NewLine)

                ' Text is added after the current selection rather than replacing it.
                applicationObject.Selection.Range.InsertAfter(sbBuilder.ToString)
                ' Cancel is checked after the current address is inserted, so the address being
                ' processed when Cancel is pressed still appears.
                If blnAddresses Then
                    If (oWait.blnCanceled) Then Exit For
                    oWait.RefreshValue(i)
                End If
                i += 1
            Next
            If blnAddresses Then
                oWait.Close()
                oWait.Dispose()
            End If
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
    End Sub
    Private Sub butWordToolAddress_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordToolAddress.Click
        butWordAddress_Click(Ctrl, CancelDefault)
    End Sub
    ''' <summary>
    ''' Inserts one tab-separated line per picked address at the Word selection. The order is
    ''' number, custom number, company, salutation, names, street, locality, then country, phones,
    ''' fax, e-mail, web, comment, the five custom values and debtor number. A missing salutation or
    ''' country becomes an empty field.
    ''' </summary>
    Private Sub butWordAddressLine_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordAddressLine.Click
        Try

            Dim sbBuilder As New System.Text.StringBuilder
            Dim oAddresss As Addresses = GetAddresses()
            Dim oWait As New frmWait
            Dim i As Integer = 1
            Dim blnMultiSplect As Boolean = oAddresss.Count > 1
            Dim strCountry As String
            Dim strSalutation As String
            If oAddresss.Count = 0 Then Exit Sub
            If blnMultiSplect Then
                oWait.blnCancelButton = True
                oWait.intmaxValue = oAddresss.Count
                oWait.Show()
            End If
            For Each oAddress As Address In oAddresss
                strSalutation = ""
                strCountry = ""
                If Not oAddress.SalutationByIdSalutation Is Nothing Then
                    strSalutation = oAddress.SalutationByIdSalutation.Caption
                End If
                If Not oAddress.CountryByIdCountry Is Nothing Then
                    strCountry = oAddress.CountryByIdCountry.Caption
                End If
                sbBuilder.Length = 0
                sbBuilder.Append(oAddress.Number)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.CustomNumber)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.Company)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(strSalutation)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.FirstName)
                sbBuilder.Append(ControlChars.Tab)
                ' The tab after the middle name is written even when it is empty, so the middle
                ' name keeps its own field.
                If oAddress.MiddleName.Length > 0 Then
                    sbBuilder.Append(oAddress.MiddleName)
                End If
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.Surname)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.Street)
                sbBuilder.Append(ControlChars.Tab)
                ' The locality part varies in width. It has two fields (Zip, City) for format 1 or
                ' no country, three for formats 2 and 3, and none for any other format id, so
                ' later fields shift accordingly.
                If Not oAddress.CountryByIdCountry Is Nothing Then
                    Select Case oAddress.CountryByIdCountry.IdAddressFormat
                        Case 1
                            sbBuilder.Append(oAddress.Zip)
                            sbBuilder.Append(ControlChars.Tab)
                            sbBuilder.Append(oAddress.City)
                        Case 2
                            sbBuilder.Append(oAddress.City)
                            sbBuilder.Append(ControlChars.Tab)
                            sbBuilder.Append(oAddress.County)
                            sbBuilder.Append(ControlChars.Tab)
                            sbBuilder.Append(oAddress.Zip)
                        Case 3
                            sbBuilder.Append(oAddress.City)
                            sbBuilder.Append(ControlChars.Tab)
                            sbBuilder.Append(oAddress.State)
                            sbBuilder.Append(ControlChars.Tab)
                            sbBuilder.Append(oAddress.Zip)
                    End Select
                Else
                    sbBuilder.Append(oAddress.Zip)
                    sbBuilder.Append(ControlChars.Tab)
                    sbBuilder.Append(oAddress.City)
                End If
                ' From here every address gets the same 15 fields, starting with the country
                ' caption.
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(strCountry)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.Phone)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.PhoneCompany)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.PhoneMobile)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.PhonePrivate)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.Fax)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.EMail)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.WWWAdress)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.Comment)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.Custom1)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.Custom2)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.Custom3)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.Custom4)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.Custom5)
                sbBuilder.Append(ControlChars.Tab)
                sbBuilder.Append(oAddress.Debtornumber)
                sbBuilder.Append(System.Environment.NewLine)
                applicationObject.Selection.Range.InsertAfter(sbBuilder.ToString)
                If blnMultiSplect Then
                    If (oWait.blnCanceled) Then Exit For
                    oWait.RefreshValue(i)
                End If
                i += 1
            Next
            If blnMultiSplect Then
                oWait.Close()
                oWait.Dispose()
            End If
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the single-select address dialog modally and returns its selection. If anything
    ''' throws, the error is logged and Nothing is returned. Exit Function keeps a successful result
    ''' from being overwritten by the closing Nothing.
    ''' </summary>
    Function GetAddress() As Address
        Try
            Dim frm As New frmAddressManSel2
            frm.intUserRight = enmUserRight.enmAll
            frm.ShowDialog()
            GetAddress = frm.SelectedAddress
            Exit Function
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        GetAddress = Nothing

    End Function
    ''' <summary>
    ''' Multi-select counterpart of GetAddress. Callers read Count straight away, so the Nothing
    ''' returned after an error makes them throw into their own log.
    ''' </summary>
    Function GetAddresses() As Addresses
        Try
            Dim frm As New frmAddressManSel2
            frm.intUserRight = enmUserRight.enmAll
            frm.blnMultiSelect = True
            frm.ShowDialog()
            GetAddresses = frm.SelectedAddresss
            Exit Function
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        GetAddresses = Nothing

    End Function
    ''' <summary>
    ''' Single-select stock type dialog with the same log-and-return-Nothing handling as GetAddress.
    ''' </summary>
    Function GetStockType() As StockType
        Try
            Dim frm As New frmStockTypeManSel2
            frm.intUserRight = enmUserRight.enmAll
            frm.ShowDialog()
            GetStockType = frm.SelectedStockType
            Exit Function
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        GetStockType = Nothing

    End Function
    ''' <summary>
    ''' Multi-select stock type dialog, returning the selected collection or Nothing after a logged
    ''' error.
    ''' </summary>
    Function GetStockTypes() As StockTypes
        Try
            Dim frm As New frmStockTypeManSel2
            frm.intUserRight = enmUserRight.enmAll
            frm.blnMultiSelect = True
            frm.ShowDialog()
            GetStockTypes = frm.SelectedStockTypes
            Exit Function
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        GetStockTypes = Nothing

    End Function
    ''' <summary>
    ''' Single-select job dialog, following the same pattern.
    ''' </summary>
    Function GetJob() As Job
        Try
            Dim frm As New frmJobManSel2
            frm.intUserRight = enmUserRight.enmAll
            frm.ShowDialog()
            GetJob = frm.SelectedJob
            Exit Function
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        GetJob = Nothing

    End Function
    Function GetJobs() As Jobs
        Try
            Dim frm As New frmJobManSel2
            frm.intUserRight = enmUserRight.enmAll
            frm.blnMultiSelect = True
            frm.ShowDialog()
            GetJobs = frm.SelectedJobs
            Exit Function
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        GetJobs = Nothing

    End Function
    ''' <summary>
    ''' Single-select project dialog. AddWordShortCut and AddExcelShortCut use it for the Job
    ''' shortcut type.
    ''' </summary>
    Function GetProject() As Project
        Try
            Dim frm As New frmProjectManSel2
            frm.intUserRight = enmUserRight.enmAll
            frm.ShowDialog()
            GetProject = frm.SelectedProject
            Exit Function
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        GetProject = Nothing

    End Function
    Function GetProjects() As Projects
        Try
            Dim frm As New frmProjectManSel2
            frm.intUserRight = enmUserRight.enmAll
            frm.blnMultiSelect = True
            frm.ShowDialog()
            GetProjects = frm.SelectedProjects
            Exit Function
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        GetProjects = Nothing

    End Function
    ''' <summary>
    ''' Single-select service dialog used for StockTypeService shortcuts.
    ''' </summary>
    Function GetService() As StockTypeService
        Try
            Dim frm As New frmStockTypeServiceManSel2
            frm.intUserRight = enmUserRight.enmAll
            frm.ShowDialog()
            GetService = frm.SelectedStockTypeService
            Exit Function
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        GetService = Nothing

    End Function
    Function GetServices() As StockTypeServices
        Try
            Dim frm As New frmStockTypeServiceManSel2
            frm.intUserRight = enmUserRight.enmAll
            frm.blnMultiSelect = True
            frm.ShowDialog()
            GetServices = frm.SelectedStockTypeServices
            Exit Function
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
        GetServices = Nothing

    End Function
    ''' <summary>
    ''' Records a shortcut linking the active Word document's full path to one picked record. A
    ''' never-saved document is saved first, which prompts for a name. If it still has no path
    ''' afterwards, nothing is recorded.
    ''' </summary>
    Sub AddWordShortCut(ByVal e_Type As e_ShortCutObjectType)

        Try
            Dim intID As Integer
            If applicationObject.ActiveDocument.path = "" Then applicationObject.ActiveDocument.save()
            If applicationObject.ActiveDocument.path = "" Then Exit Sub
            ' The Job type is picked through the project dialog and stores the project's id.
            ' Cancelling any dialog (Nothing) ends the method without saving. A type not listed
            ' here leaves the id at 0.
            Select Case e_Type
                Case e_ShortCutObjectType.Address
                    Dim oItem As rentelin.melbedor.ObjectModel.Address = Me.GetAddress
                    If oItem Is Nothing Then Exit Sub
                    intID = oItem.IdAddress
                Case e_ShortCutObjectType.StockType
                    Dim oItem As rentelin.melbedor.ObjectModel.StockType = Me.GetStockType
                    If oItem Is Nothing Then Exit Sub
                    intID = oItem.IdStockType
                Case e_ShortCutObjectType.Job
                    Dim oItem As rentelin.melbedor.ObjectModel.Project = Me.GetProject
                    If oItem Is Nothing Then Exit Sub
                    intID = oItem.IdProject
                Case e_ShortCutObjectType.StockTypeService
                    Dim oItem As rentelin.melbedor.ObjectModel.StockTypeService = Me.GetService
                    If oItem Is Nothing Then Exit Sub
                    intID = oItem.IdStockTypeService

            End Select

            ' The stored path is the folder, a backslash and the file name. For example, C:\Docs
            ' and Offer.doc give C:\Docs\Offer.doc.
            Dim oShortCut As New ShortCut(intID, New ShortCutRequiredFieldsToken)
            oShortCut.IdShortCutObjectType = e_Type
            oShortCut.FilePath = applicationObject.ActiveDocument.path & "\" & applicationObject.ActiveDocument.name
            oShortCut.Filename = applicationObject.ActiveDocument.name
            oShortCut.Save()
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Excel counterpart of AddWordShortCut. An unsaved workbook is first saved under a name chosen
    ''' through a Save As prompt filtered to *.xls.
    ''' </summary>
    Sub AddExcelShortCut(ByVal e_Type As e_ShortCutObjectType)

        Try
            Dim intID As Integer
            If applicationObject.ActiveWorkbook.Path = "" Then
                Dim strFileName As Object = applicationObject.GetSaveAsFilename(, "(*.xls), *.xls")
                ' GetSaveAsFilename returns the Boolean False on cancel and the chosen path as a
                ' string otherwise. That is why the result is held in an Object and tested by
                ' type.
                If TypeOf strFileName Is Boolean Then Exit Sub
                applicationObject.ActiveWorkbook.saveas(strFileName)
            End If
            Select Case e_Type
                Case e_ShortCutObjectType.Address
                    Dim oItem As rentelin.melbedor.ObjectModel.Address = Me.GetAddress
                    If oItem Is Nothing Then Exit Sub
                    intID = oItem.IdAddress
                Case e_ShortCutObjectType.StockType
                    Dim oItem As rentelin.melbedor.ObjectModel.StockType = Me.GetStockType
                    If oItem Is Nothing Then Exit Sub
                    intID = oItem.IdStockType
                Case e_ShortCutObjectType.Job
                    Dim oItem As rentelin.melbedor.ObjectModel.Project = Me.GetProject
                    If oItem Is Nothing Then Exit Sub
                    intID = oItem.IdProject
                Case e_ShortCutObjectType.StockTypeService
                    Dim oItem As rentelin.melbedor.ObjectModel.StockTypeService = Me.GetService
                    If oItem Is Nothing Then Exit Sub
                    intID = oItem.IdStockTypeService


            End Select
            ' Same record layout as the Word shortcut, taken from the workbook's Path and Name.
            Dim oShortCut As New ShortCut(intID, New ShortCutRequiredFieldsToken)
            oShortCut.IdShortCutObjectType = e_Type
            oShortCut.FilePath = applicationObject.ActiveWorkbook.Path & "\" & applicationObject.ActiveWorkbook.Name
            oShortCut.Filename = applicationObject.ActiveWorkbook.Name
            oShortCut.Save()
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' The document buttons only record a shortcut; they insert nothing into the document.
    ''' </summary>
    Private Sub butWordAddressDoc_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordAddressDoc.Click

        AddWordShortCut(e_ShortCutObjectType.Address)

    End Sub
    Private Sub butWordStockTypeDoc_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordStockTypeDoc.Click

        AddWordShortCut(e_ShortCutObjectType.StockType)

    End Sub
    ''' <summary>
    ''' Inserts one tab-separated line per picked stock type at the Word selection. Each line holds
    ''' identification, inventory, category, five prices, the five custom values of the first
    ''' extension record, storage location, owner, and the size, weight and power figures.
    ''' </summary>
    Private Sub butWordStockTypeLine_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordStockTypeLine.Click
        Try
            Dim oStockTypes As StockTypes = GetStockTypes()
            Dim oWait As New frmWait
            Dim i As Integer = 1
            Dim oStockTypeExtension As StockTypeExtension
            Dim strLine As String
            If oStockTypes.Count = 0 Then Exit Sub
            oWait.blnCancelButton = True
            oWait.intmaxValue = oStockTypes.Count
            oWait.Show()
            For Each oStockType As StockType In oStockTypes
                ' A stock type without an extension record, category or owner throws here or in
                ' the next statement. That ends the loop and is logged, and lines already inserted
                ' remain.
                oStockTypeExtension = oStockType.StockTypeExtensionsByIdStockType.Item(0)
                strLine = oStockType.Number & ControlChars.Tab & _
                oStockType.CustomNumber & ControlChars.Tab & _
                oStockType.Caption & ControlChars.Tab & _
                oStockType.InventoryBase & ControlChars.Tab & _
                oStockType.Inventory & ControlChars.Tab & _
                oStockType.StockTypeCategoryByIdStockTypeCategory.Caption & ControlChars.Tab & _
                oStockType.LeasePrice & ControlChars.Tab & _
                oStockType.PurchasePrice & ControlChars.Tab & _
                oStockType.SalesPrice & ControlChars.Tab & _
                oStockType.SubhirePrice & ControlChars.Tab & _
                oStockType.ImputedPrice & ControlChars.Tab & _
                oStockTypeExtension.Custom1 & ControlChars.Tab & _
                oStockTypeExtension.Custom2 & ControlChars.Tab & _
                oStockTypeExtension.Custom3 & ControlChars.Tab & _
                oStockTypeExtension.Custom4 & ControlChars.Tab & _
                oStockTypeExtension.Custom5 & ControlChars.Tab & _
                oStockType.StorageLocation & ControlChars.Tab & _
                oStockType.OwnerByIdOwner.Caption & ControlChars.Tab & _
                oStockType.Height & ControlChars.Tab & _
                oStockType.Width & ControlChars.Tab & _
                oStockType.Depth & ControlChars.Tab & _
                oStockType.Weight & ControlChars.Tab & _
                oStockType.RealPower & ControlChars.Tab & _
                oStockType.ApparentPower & System.Environment.NewLine
                applicationObject.Selection.Range.InsertAfter(strLine)
                If (oWait.blnCanceled) Then Exit For
                oWait.RefreshValue(i)
                i += 1
            Next
            oWait.Close()
            oWait.Dispose()
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
    End Sub
    Private Sub butWordToolStockType_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordToolStockType.Click
        butWordStockTypeLine_Click(Ctrl, CancelDefault)
    End Sub
    Private Sub butWordJobDoc_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordJobDoc.Click
        AddWordShortCut(e_ShortCutObjectType.Job)

    End Sub
    ''' <summary>
    ''' Inserts the planned items of one picked job at the Word selection, one line per query row.
    ''' </summary>
    Private Sub butWordJobLine_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordJobLine.Click
        Try
            Dim oJob As Job = GetJob()
            If oJob Is Nothing Then Exit Sub
            Dim dsValue As New DataSet
            Dim oWait As New frmWait
            Dim oRow As DataRow
            Dim oCol As DataColumn
            Dim i As Integer = 1

            ' The query returns ten columns for each job item of type 1, ordered by group, parent
            ' category, category and caption. The right outer join keeps items without a group,
            ' with an empty group caption. The job id is concatenated into the text.
            dsValue = DataService.ExecuteDataSet("SELECT StockType2JobGroup.Caption AS [Gruppe], StockTypeCategoryParent.Caption AS [Mutterwarengruppe], StockTypeCategory.Caption AS [Warengruppe], " & _
                "StockType2Job.Factor AS [Anzahl Geplant], StockType.Caption AS [Bezeichnung], StockType.Number AS [Nummer], StockType.CustomNumber AS [Benutzernummer], (CASE WHEN ISNULL(StockType.LeasePrice,0) = 0 THEN StockType2Job.RentalPrice ELSE StockType.LeasePrice END) AS [Vermietpreis], " & _
                "((1 - (dbo.StockType2Job.AllowanceFactor)) * 100) AS [Rabatt], StockType2job.Factor * StockType2job.CommitmentDays * StockType2Job.RentalPrice * StockType2Job.AllowanceFactor AS [Gesamt] " & _
                "FROM          StockType2JobGroup RIGHT OUTER JOIN " & _
                        "StockType INNER JOIN " & _
                        "StockType2Job ON StockType.IdStockType = StockType2Job.IdStockType INNER JOIN " & _
                            "StockTypeCategoryParent INNER JOIN " & _
                            "StockTypeCategory ON StockTypeCategoryParent.IdStockTypeCategoryParent = StockTypeCategory.IdStockTypeCategoryParent ON " & _
                        "StockType.IdStockTypeCategory = StockTypeCategory.IdStockTypeCategory ON " & _
                        "StockType2JobGroup.IdStockType2JobGroup = StockType2Job.IdStockType2JobGroup " & _
                    "WHERE (StockType2Job.IdJob = " & oJob.ID & ")  AND (StockType2Job.IdStockType2JobType = 1) " & _
                    "ORDER BY StockType2JobGroup.SortOrder, StockTypeCategoryParent.SortPosition, StockTypeCategory.SortPosition, StockType.Caption")
            oWait.blnCancelButton = True
            oWait.intmaxValue = dsValue.Tables(0).Rows.Count
            oWait.Show()
            For Each oRow In dsValue.Tables(0).Rows
                For Each oCol In dsValue.Tables(0).Columns
                    ' Each value is a separate InsertAfter followed by a tab, so every line ends
                    ' with a trailing tab before its newline.
                    applicationObject.Selection.Range.InsertAfter(oRow(oCol.Ordinal).ToString & ControlChars.Tab)

                Next
                applicationObject.Selection.Range.InsertAfter(System.Environment.NewLine)
                If (oWait.blnCanceled) Then Exit For
                oWait.RefreshValue(i)
                i += 1

            Next
            oWait.Close()
            oWait.Dispose()
            dsValue.Dispose()
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
    End Sub

    Private Sub butWordToolJob_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordToolJob.Click
        butWordJobLine_Click(Ctrl, CancelDefault)
    End Sub
    ''' <summary>
    ''' Starts the main program with strInstallPath as its working directory, or shows a message box
    ''' instead when the executable is missing.
    ''' </summary>
    Private Sub butWordToolmelbedor_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordToolmelbedor.Click

        Try
            ' The executable path is plain concatenation of strInstallPath and the file name.
            If Not System.IO.File.Exists(strInstallPath & "melbedor.exe") Then
                MsgBox("Die Datei melbedor.exe wurde nicht gefunden.")
                Exit Sub
            End If
            Dim st As New System.Diagnostics.ProcessStartInfo(strInstallPath & "melbedor.exe")
            st.WorkingDirectory = strInstallPath
            System.Diagnostics.Process.Start(st)
        Catch ex As Exception
            WriteLog(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Writes each picked address into column A of a new workbook as a four-row block: company,
    ''' full name, street, then "Zip City". An empty row follows each block, so address n starts on
    ''' row 5n-4; the second starts on row 6. The locality row ignores the country's address format.
    ''' </summary>
    Private Sub butExcelAddress_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butExcelAddress.Click
        Try
            Dim oAddresss As Addresses = GetAddresses()
            Dim oWait As New frmWait
            Dim i As Integer = 1

            If oAddresss.Count = 0 Then Exit Sub
            oWait.blnCancelButton = True
            oWait.intmaxValue = oAddresss.Count
            oWait.Show()
            ' Workbooks.Add makes the new workbook active, so activeSheet on the next line is a
            ' sheet of that new workbook.
            Dim oWb As Object = applicationObject.Workbooks.Add
            Dim oSheet As Object = applicationObject.activeSheet
            Dim intRow As Integer = 1
            For Each oAddress As Address In oAddresss
                oSheet.cells(intRow, 1) = oAddress.Company
                intRow += 1
                Dim strName As String = oAddress.FirstName
                If oAddress.MiddleName.Length > 0 Then
                    strName = strName & " " & oAddress.MiddleName
                End If
                oSheet.cells(intRow, 1) = strName & " " & oAddress.Surname
                intRow += 1
                oSheet.cells(intRow, 1) = oAddress.Street
                intRow += 1
                oSheet.cells(intRow, 1) = oAddress.Zip & " " & oAddress.City
                intRow += 1
                intRow += 1
                If (oWait.blnCanceled) Then Exit For
                oWait.RefreshValue(i)
                i += 1

            Next
            oWait.Close()
            oWait.Dispose()
            oSheet.Columns.AutoFit()
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
    End Sub

    Private Sub butExcelAddressDoc_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butExcelAddressDoc.Click

        AddExcelShortCut(e_ShortCutObjectType.Address)

    End Sub

    ''' <summary>
    ''' Writes a header row and then one row per picked address into a new workbook. Every address
    ''' part has its own fixed column, whatever the address format.
    ''' </summary>
    Private Sub butExcelAddressLine_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butExcelAddressLine.Click

        Try
            Dim oAddresss As Addresses = GetAddresses()
            If oAddresss.Count = 0 Then Exit Sub
            Dim oWb As Object = applicationObject.Workbooks.Add
            Dim oSheet As Object = applicationObject.activeSheet
            Dim intRow As Integer = 1
            Dim strSalutation As String = ""
            Dim strCountry As String = ""
            Dim oWait As New frmWait
            Dim i As Integer = 1
            oWait.blnCancelButton = True
            oWait.intmaxValue = oAddresss.Count
            oWait.Show()
            oSheet.cells(intRow, 1) = "Nummer"
            oSheet.cells(intRow, 2) = "Benutzernummer"
            oSheet.cells(intRow, 3) = "Firma"
            oSheet.cells(intRow, 4) = "Anrede"
            oSheet.cells(intRow, 5) = "Vorname"
            oSheet.cells(intRow, 6) = "Weiterer Vorname"
            oSheet.cells(intRow, 7) = "Nachname"
            oSheet.cells(intRow, 8) = "Straße"
            oSheet.cells(intRow, 9) = "Postleitzahl"
            oSheet.cells(intRow, 10) = "Region"
            oSheet.cells(intRow, 11) = "Staat"
            oSheet.cells(intRow, 12) = "Ort"
            oSheet.cells(intRow, 13) = "Land"
            oSheet.cells(intRow, 14) = "Telefon"
            oSheet.cells(intRow, 15) = "Telefon Firma"
            oSheet.cells(intRow, 16) = "Telefon Mobil"
            oSheet.cells(intRow, 17) = "Telefon Privat"
            oSheet.cells(intRow, 18) = "Fax"
            oSheet.cells(intRow, 19) = "E-Mail"
            oSheet.cells(intRow, 20) = "WWW"
            oSheet.cells(intRow, 21) = "Kommentar"
            ' Columns 22 to 26 take their captions from Session.PrgSet custom labels 0 to 4. They
            ' match Custom1 to Custom5 in the data rows.
            oSheet.cells(intRow, 22) = Session.PrgSet.strAdress_Custom(0)
            oSheet.cells(intRow, 23) = Session.PrgSet.strAdress_Custom(1)
            oSheet.cells(intRow, 24) = Session.PrgSet.strAdress_Custom(2)
            oSheet.cells(intRow, 25) = Session.PrgSet.strAdress_Custom(3)
            oSheet.cells(intRow, 26) = Session.PrgSet.strAdress_Custom(4)
            oSheet.cells(intRow, 27) = "Debitornummer"

            intRow += 1
            For Each oAdress As Address In oAddresss
                strSalutation = ""
                strCountry = ""
                If Not oAdress.SalutationByIdSalutation Is Nothing Then
                    strSalutation = oAdress.SalutationByIdSalutation.Caption
                End If
                If Not oAdress.CountryByIdCountry Is Nothing Then
                    strCountry = oAdress.CountryByIdCountry.Caption
                End If

                oSheet.cells(intRow, 1) = oAdress.Number
                oSheet.cells(intRow, 2) = oAdress.CustomNumber
                oSheet.cells(intRow, 3) = oAdress.Company
                oSheet.cells(intRow, 4) = strSalutation
                oSheet.cells(intRow, 5) = oAdress.FirstName
                oSheet.cells(intRow, 6) = oAdress.MiddleName
                oSheet.cells(intRow, 7) = oAdress.Surname
                oSheet.cells(intRow, 8) = oAdress.Street
                oSheet.cells(intRow, 9) = oAdress.Zip
                oSheet.cells(intRow, 10) = oAdress.County
                oSheet.cells(intRow, 11) = oAdress.State
                oSheet.cells(intRow, 12) = oAdress.City
                oSheet.cells(intRow, 13) = strCountry
                oSheet.cells(intRow, 14) = oAdress.Phone
                oSheet.cells(intRow, 15) = oAdress.PhoneCompany
                oSheet.cells(intRow, 16) = oAdress.PhoneMobile
                oSheet.cells(intRow, 17) = oAdress.PhonePrivate
                oSheet.cells(intRow, 18) = oAdress.Fax
                oSheet.cells(intRow, 19) = oAdress.EMail
                oSheet.cells(intRow, 20) = oAdress.WWWAdress
                oSheet.cells(intRow, 21) = oAdress.Comment
                oSheet.cells(intRow, 22) = oAdress.Custom1
                oSheet.cells(intRow, 23) = oAdress.Custom2
                oSheet.cells(intRow, 24) = oAdress.Custom3
                oSheet.cells(intRow, 25) = oAdress.Custom4
                oSheet.cells(intRow, 26) = oAdress.Custom5
                oSheet.cells(intRow, 27) = oAdress.Debtornumber

                intRow += 1
                If (oWait.blnCanceled) Then Exit For
                oWait.RefreshValue(i)
                i += 1

            Next
            oWait.Close()
            oWait.Dispose()
            oSheet.Columns.AutoFit()
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try

    End Sub

    Private Sub butExcelJobDoc_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butExcelJobDoc.Click
        AddExcelShortCut(e_ShortCutObjectType.Job)
    End Sub

    ''' <summary>
    ''' Excel counterpart of butWordJobLine_Click. It runs the same query, writes a header row from
    ''' the column aliases, then writes one row per item, with sheet column = column ordinal + 1.
    ''' </summary>
    Private Sub butExcelJobLine_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butExcelJobLine.Click
        Try
            Dim oJob As Job = GetJob()
            If oJob Is Nothing Then Exit Sub
            Dim dsValue As New DataSet

            Dim oWb As Object = applicationObject.Workbooks.Add
            Dim oSheet As Object = applicationObject.activeSheet
            Dim intRow As Integer = 1
            Dim oWait As New frmWait
            Dim i As Integer = 1
            ' Vermietpreis is StockType.LeasePrice unless that is NULL or 0, in which case it is
            ' the job line's RentalPrice. Rabatt is (1 - AllowanceFactor) * 100, so 0.85 gives 15.
            ' Gesamt is Factor * CommitmentDays * RentalPrice * AllowanceFactor, so 2 * 3 * 50 *
            ' 0.9 gives 270.
            dsValue = DataService.ExecuteDataSet("SELECT StockType2JobGroup.Caption AS [Gruppe], StockTypeCategoryParent.Caption AS [Mutterwarengruppe], StockTypeCategory.Caption AS [Warengruppe], " & _
                "StockType2Job.Factor AS [Anzahl Geplant], StockType.Caption AS [Bezeichnung], StockType.Number AS [Nummer], StockType.CustomNumber AS [Benutzernummer], (CASE WHEN ISNULL(StockType.LeasePrice,0) = 0 THEN StockType2Job.RentalPrice ELSE StockType.LeasePrice END) AS [Vermietpreis], " & _
                "((1 - (dbo.StockType2Job.AllowanceFactor)) * 100) AS [Rabatt], StockType2job.Factor * StockType2job.CommitmentDays * StockType2Job.RentalPrice * StockType2Job.AllowanceFactor AS [Gesamt] " & _
                "FROM          StockType2JobGroup RIGHT OUTER JOIN " & _
                        "StockType INNER JOIN " & _
                        "StockType2Job ON StockType.IdStockType = StockType2Job.IdStockType INNER JOIN " & _
                            "StockTypeCategoryParent INNER JOIN " & _
                            "StockTypeCategory ON StockTypeCategoryParent.IdStockTypeCategoryParent = StockTypeCategory.IdStockTypeCategoryParent ON " & _
                        "StockType.IdStockTypeCategory = StockTypeCategory.IdStockTypeCategory ON " & _
                        "StockType2JobGroup.IdStockType2JobGroup = StockType2Job.IdStockType2JobGroup " & _
                    "WHERE (StockType2Job.IdJob = " & oJob.ID & ")  AND (StockType2Job.IdStockType2JobType = 1) " & _
                    "ORDER BY StockType2JobGroup.SortOrder, StockTypeCategoryParent.SortPosition, StockTypeCategory.SortPosition, StockType.Caption")

            For Each oColumn As DataColumn In dsValue.Tables(0).Columns
                oSheet.cells(intRow, oColumn.Ordinal + 1) = oColumn.ColumnName
            Next
            intRow += 1
            oWait.blnCancelButton = True
            oWait.intmaxValue = dsValue.Tables(0).Rows.Count
            oWait.Show()
            For Each oRow As DataRow In dsValue.Tables(0).Rows
                For Each oColumn As DataColumn In dsValue.Tables(0).Columns
                    ' Values are written as ToString text: NULL becomes an empty string, and
                    ' numbers are formatted in the current culture before Excel reads them.
                    oSheet.cells(intRow, oColumn.Ordinal + 1) = oRow(oColumn.Ordinal).ToString
                Next
                intRow += 1
                If (oWait.blnCanceled) Then Exit For
                oWait.RefreshValue(i)
                i += 1
            Next
            oWait.Close()
            oWait.Dispose()
            oSheet.Columns.AutoFit()
            dsValue.Dispose()
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try

    End Sub

    Private Sub butExcelStockTypeDoc_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butExcelStockTypeDoc.Click

        AddExcelShortCut(e_ShortCutObjectType.StockType)

    End Sub

    ''' <summary>
    ''' Exports the picked stock types into a new workbook with a header row. Header and data use
    ''' the same explicit column numbers, so a column added to one must be added at the same index
    ''' in the other.
    ''' </summary>
    Private Sub butExcelStockTypeLine_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butExcelStockTypeLine.Click
        Try
            Dim oStockTypes As StockTypes = GetStockTypes()
            Dim oWait As New frmWait
            Dim i As Integer = 1

            If oStockTypes.Count = 0 Then Exit Sub
            oWait.blnCancelButton = True
            oWait.intmaxValue = oStockTypes.Count
            oWait.Show()

            Dim oWb As Object = applicationObject.Workbooks.Add
            Dim oSheet As Object = applicationObject.activeSheet
            Dim intRow As Integer = 1
            oSheet.cells(intRow, 1) = "Nummer"
            oSheet.cells(intRow, 2) = "Benutzernummer"
            oSheet.cells(intRow, 3) = "Bezeichnung"
            oSheet.cells(intRow, 4) = "Inventar"
            oSheet.cells(intRow, 5) = "Vermietinventar"
            oSheet.cells(intRow, 6) = "Warengruppe"
            oSheet.cells(intRow, 7) = "Vermietpreis"
            oSheet.cells(intRow, 9) = "Einkaufspreis"
            oSheet.cells(intRow, 10) = "Verkaufspreis"
            oSheet.cells(intRow, 11) = "Anmietpreis"
            oSheet.cells(intRow, 12) = "Mindestmietpreis"
            ' Columns 13 to 17 are captioned from Session.PrgSet custom stock type labels 0 to 4.
            ' They match Custom1 to Custom5 of the first extension record.
            oSheet.cells(intRow, 13) = Session.PrgSet.strStockType_Custom(0)
            oSheet.cells(intRow, 14) = Session.PrgSet.strStockType_Custom(1)
            oSheet.cells(intRow, 15) = Session.PrgSet.strStockType_Custom(2)
            oSheet.cells(intRow, 16) = Session.PrgSet.strStockType_Custom(3)
            oSheet.cells(intRow, 17) = Session.PrgSet.strStockType_Custom(4)
            oSheet.cells(intRow, 18) = "Lagerort"
            oSheet.cells(intRow, 19) = "Eigentümer"
            oSheet.cells(intRow, 20) = "Höhe"
            oSheet.cells(intRow, 21) = "Breite"
            oSheet.cells(intRow, 22) = "Tiefe"
            oSheet.cells(intRow, 23) = "Gewicht"
            oSheet.cells(intRow, 24) = "Wirkleistung"
            oSheet.cells(intRow, 25) = "Scheinleistung"
            intRow += 1
            Dim oStockTypeExtension As StockTypeExtension
            For Each oStockType As StockType In oStockTypes
                oSheet.cells(intRow, 1) = oStockType.Number
                oSheet.cells(intRow, 2) = oStockType.CustomNumber
                oSheet.cells(intRow, 3) = oStockType.Caption
                oSheet.cells(intRow, 4) = oStockType.InventoryBase
                oSheet.cells(intRow, 5) = oStockType.Inventory
                oSheet.cells(intRow, 6) = oStockType.StockTypeCategoryByIdStockTypeCategory.Caption
                oSheet.cells(intRow, 7) = oStockType.LeasePrice
                oSheet.cells(intRow, 9) = oStockType.PurchasePrice
                oSheet.cells(intRow, 10) = oStockType.SalesPrice
                oSheet.cells(intRow, 11) = oStockType.SubhirePrice
                oSheet.cells(intRow, 12) = oStockType.ImputedPrice
                ' As in the Word export, the first extension record supplies the custom values. If
                ' it is missing, this throws and ends the export with a log entry.
                oStockTypeExtension = oStockType.StockTypeExtensionsByIdStockType.Item(0)
                oSheet.cells(intRow, 13) = oStockTypeExtension.Custom1
                oSheet.cells(intRow, 14) = oStockTypeExtension.Custom2
                oSheet.cells(intRow, 15) = oStockTypeExtension.Custom3
                oSheet.cells(intRow, 16) = oStockTypeExtension.Custom4
                oSheet.cells(intRow, 17) = oStockTypeExtension.Custom5
                oSheet.cells(intRow, 18) = oStockType.StorageLocation
                oSheet.cells(intRow, 19) = oStockType.OwnerByIdOwner.Caption
                oSheet.cells(intRow, 20) = oStockType.Height
                oSheet.cells(intRow, 21) = oStockType.Width
                oSheet.cells(intRow, 22) = oStockType.Depth
                oSheet.cells(intRow, 23) = oStockType.Weight
                oSheet.cells(intRow, 24) = oStockType.RealPower
                oSheet.cells(intRow, 25) = oStockType.ApparentPower
                intRow += 1
                If (oWait.blnCanceled) Then Exit For
                oWait.RefreshValue(i)
                i += 1

            Next
            oWait.Close()
            oWait.Dispose()
            oSheet.Columns.AutoFit()
        Catch ex As Exception
            WriteLog(ex.Message)
        End Try
    End Sub

    Private Sub butExcelToolAddress_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butExcelToolAddress.Click
        butExcelAddressLine_Click(Ctrl, CancelDefault)
    End Sub

    Private Sub butExcelToolJob_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butExcelToolJob.Click
        butExcelJobLine_Click(Ctrl, CancelDefault)
    End Sub

    Private Sub butExcelToolStockType_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butExcelToolStockType.Click
        butExcelStockTypeLine_Click(Ctrl, CancelDefault)
    End Sub
    Private Sub butRefresh_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butRefresh.Click
        Me.Refresh()
    End Sub

    Private Sub butExcelServiceDoc_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butExcelServiceDoc.Click
        AddExcelShortCut(e_ShortCutObjectType.StockTypeService)
    End Sub

    Private Sub butWordServiceDoc_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordServiceDoc.Click
        AddWordShortCut(e_ShortCutObjectType.StockTypeService)
    End Sub

    ''' <summary>
    ''' The service tool buttons record a shortcut just like the service document buttons; no line
    ''' insertion exists for services.
    ''' </summary>
    Private Sub butWordToolService_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordToolService.Click
        butWordServiceDoc_Click(Ctrl, CancelDefault)
    End Sub

    Private Sub butExcelToolService_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butExcelToolService.Click
        butExcelServiceDoc_Click(Ctrl, CancelDefault)
    End Sub

    ''' <summary>
    ''' Opens the mail merge wizard. A non-empty select text is attached as the active document's
    ''' data source. The field and merge buttons are then enabled according to whether that source
    ''' delivers any fields.
    ''' </summary>
    Private Sub butWordMailMergeWizard_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordMailMergeWizard.Click
        Dim ofrm As New frmMailMergeWizard
        ofrm.ShowDialog()
        ' An empty strSelect means the wizard produced nothing to attach.
        If ofrm.strSelect.Length > 0 Then
            InitMailMerge(ofrm.strSelect)
            EnableWordMailMerge()
        End If

    End Sub
    ''' <summary>
    ''' Passes the class's strServer, strDatabase, strUser and strPassword values through to
    ''' AttachDataSource. Without an active document nothing happens.
    ''' </summary>
    Private Sub InitMailMerge(ByVal cmd As String)

        If applicationObject.ActiveDocument Is Nothing Then Exit Sub
        AttachDataSource(applicationObject.ActiveDocument, strServer, strDatabase, strUser, strPassword, cmd)

    End Sub
    ''' <summary>
    ''' Attaches Command as the mail merge source. It writes Command into a fresh GUID-named .dqy
    ''' file in the user's application data folder and opens that file with
    ''' MailMerge.OpenDataSource.
    ''' </summary>
    Private Sub AttachDataSource(ByVal Doc As Object, ByVal Server As String, ByVal Database As String, ByVal User As String, ByVal Psw As String, ByVal Command As String)

        Dim oFile As FileInfo

        Dim strConnection As String = GetOfficeConnectionSettings(Server, Database, User, Psw)

        ' GetFile only picks the path; GetDataQueryFile writes the content there and returns the
        ' same FileInfo.
        oFile = GetFile(Database, Server)
        oFile = GetDataQueryFile(Database, Server, User, Psw, Command, oFile)
        ' Word takes both the connection details and the query from the file at this path.
        Doc.MailMerge.OpenDataSource(oFile.FullName)

    End Sub
    ''' <summary>
    ''' Returns a new unique .dqy path in the per-user folder that DeleteDataFiles clears, named by
    ''' a fresh GUID.
    ''' </summary>
    Private Function GetFile(ByVal Database As String, ByVal Server As String) As FileInfo
        Dim oFile As New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\rentelin software\melbedor 3.0\" & System.Guid.NewGuid.ToString & ".dqy")
        ' Directory.Create makes the folder when it is absent and does nothing when it already
        ' exists.
        oFile.Directory.Create()
        Return oFile
    End Function
    ''' <summary>
    ''' Builds the query file text line by line. It starts with a header line and a line "1", then a
    ''' line with server, user, password and database, then the SQL command. Two empty lines follow,
    ''' and the file ends with a tab-separated line of column captions.
    ''' </summary>
    Private Function GetDataQueryFile(ByVal Database As String, ByVal Server As String, ByVal User As String, ByVal Psw As String, ByVal Command As String, Optional ByVal File As FileInfo = Nothing) As FileInfo
        Dim strDQY As New System.Text.StringBuilder
        strDQY.Append("XLODBC")
        strDQY.Append(System.Environment.NewLine)
        strDQY.Append("1")
        strDQY.Append(System.Environment.NewLine)
        ' Server, user, password and database are inserted verbatim into a single
        ' semicolon-separated line.
        strDQY.Append("DRIVER=SQL Server;SERVER=")
        strDQY.Append(Server)
        strDQY.Append(";UID=")
        strDQY.Append(User)
        strDQY.Append(";PWD=")
        strDQY.Append(Psw)
        strDQY.Append(";APP=Microsoft Office 2003;WSID=workstation.example;DATABASE=")
        strDQY.Append(Database)
        strDQY.Append(System.Environment.NewLine)
        strDQY.Append(Command)
        strDQY.Append(System.Environment.NewLine)
        strDQY.Append(System.Environment.NewLine)
        strDQY.Append(System.Environment.NewLine)
        ' These column captions are fixed and are written whatever columns Command actually
        ' returns.
        strDQY.Append("Firma")
        strDQY.Append(ControlChars.Tab)
        strDQY.Append("FirmaZusatz")
        strDQY.Append(ControlChars.Tab)
        strDQY.Append("Nachname")
        strDQY.Append(ControlChars.Tab)
        strDQY.Append("Vorname")
        strDQY.Append(ControlChars.Tab)
        strDQY.Append("Straße")
        strDQY.Append(ControlChars.Tab)
        strDQY.Append("Plz")
        strDQY.Append(ControlChars.Tab)
        strDQY.Append("Stadt")
        strDQY.Append(ControlChars.Tab)
        strDQY.Append("Email")
        strDQY.Append(ControlChars.Tab)
        strDQY.Append("Fax")
        strDQY.Append(ControlChars.Tab)
        strDQY.Append("Geburtstag")
        strDQY.Append(ControlChars.Tab)
        strDQY.Append("Staat")
        strDQY.Append(ControlChars.Tab)
        strDQY.Append("Anrede")
        strDQY.Append(ControlChars.Tab)
        strDQY.Append("Land")
        strDQY.Append(System.Environment.NewLine)
        Dim oFile As FileInfo
        ' Only when no FileInfo is passed does it build its own name from the current tick count.
        ' AttachDataSource always passes one.
        If File Is Nothing Then
            oFile = New FileInfo("c:\testselect" & CStr(Date.Now.Ticks) & ".dqy")
        Else
            oFile = File
        End If
        ' Encoding.Default writes in the system ANSI code page rather than UTF-8, and False
        ' overwrites any existing file with that name.
        Dim strWriter As New System.IO.StreamWriter(oFile.FullName, False, System.Text.Encoding.Default)
        strWriter.Write(strDQY.ToString)
        strWriter.Close()
        Return oFile
    End Function
    ''' <summary>
    ''' Replaces each double quote with &amp;quot;, so say "hi" becomes say &amp;quot;hi&amp;quot;.
    ''' </summary>
    Private Function Convert(ByVal Expre As String) As String
        Convert = Expre.Replace("""", "&quot;")
    End Function

    ''' <summary>
    ''' Assembles an OLE DB connection string for the SQLOLEDB provider from the four values,
    ''' inserted as given.
    ''' </summary>
    Private Function GetOfficeConnectionSettings(ByVal Server As String, ByVal Database As String, ByVal User As String, ByVal Psw As String) As String

        Return "Provider=SQLOLEDB.1;Password=" & Psw & ";Persist Security Info=True;User ID=" & User & ";Initial Catalog=" & Database & ";Data Source=" & Server & ";Use Procedure for Prepare=1;Auto Translate=True;Packet Size=4096;Workstation ID=workstation.example;Use Encryption for Data=False"

    End Function
    ''' <summary>
    ''' Enables the field button only when a document is open and its merge source has at least one
    ''' field. AndAlso keeps MailMerge from being touched when there is no document. The start
    ''' button always mirrors the field button.
    ''' </summary>
    Private Sub EnableWordMailMerge()
        butWordMailMergeFields.Enabled = Not (applicationObject.activedocument Is Nothing) AndAlso applicationObject.activedocument.MailMerge.DataSource.DataFields.Count > 0
        butWordMailMergeStart.Enabled = butWordMailMergeFields.Enabled
    End Sub

    ''' <summary>
    ''' Lets the user pick one of the data source's field names and inserts a field of type 59 with
    ''' that name at the selection. A cancelled dialog returns an empty name and inserts nothing.
    ''' </summary>
    Private Sub butWordMailMergeFields_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordMailMergeFields.Click
        Dim ofrm As New frmSelectMailMergeFields
        ofrm.oFields = applicationObject.activedocument.MailMerge.DataSource.FieldNames
        ofrm.ShowDialog()
        If ofrm.strFieldName.Length = 0 Then Exit Sub
        ' The quotes keep a field name containing spaces together as a single argument in the
        ' field code.
        Dim strMergeCode As String = """" & ofrm.strFieldName & """"
        applicationObject.activedocument.Fields.Add(applicationObject.Selection.Range, 59, strMergeCode)
    End Sub

    ''' <summary>
    ''' Runs the merge on the active document with destination 1 and blank lines suppressed.
    ''' Pause:=False means the merge does not stop to report errors.
    ''' </summary>
    Private Sub butWordMailMergeStart_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles butWordMailMergeStart.Click
        If applicationObject.activedocument Is Nothing Then Exit Sub
        applicationObject.activedocument.MailMerge.Destination = 1
        applicationObject.activedocument.MailMerge.SuppressBlankLines = True
        applicationObject.activedocument.MailMerge.Execute(Pause:=False)


    End Sub
End Class
