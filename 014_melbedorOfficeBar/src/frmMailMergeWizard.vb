Imports System.IO
Imports System.Windows.Forms
Imports rentelin.Framework.Data
Imports rentelin.melbedor.Settings
Imports System.Data

Public Class frmMailMergeWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Current wizard step: 1 is the filter panel and 2 is the preview panel. cmdNext and cmdBack
    ''' move it by one, and EnableControls keeps it within 1..2 by disabling the button at each end.
    ''' </summary>
    Private intSelectedPanelIndex As Integer = 1
    ''' <summary>
    ''' Stays True until the load handler finishes, so ActivateChanged events raised while the
    ''' search control initialises do not run a preview query.
    ''' </summary>
    Private blnIsLoading As Boolean = True
    ''' <summary>
    ''' Holds the SQL from the last FillfgdPreview call. The caller reads it through strSelect after
    ''' the form closes, and Cancel resets it to an empty string.
    ''' </summary>
    Private pstrSelect As String = ""

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property strSelect() As String
        Get
            Return pstrSelect
        End Get
        Set(ByVal Value As String)
            pstrSelect = Value
        End Set
    End Property


    ''' <summary>
    ''' Positions the panels first, then points the search control at its option file and settings
    ''' file before calling Init. blnIsLoading is cleared only after that.
    ''' </summary>
    Private Sub frmMailMergeWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        PreLoadForm()

        CtlCustomSearch1.strXMLConfigPath = GetInstallPath() & "\settings\CustomSelectOptions.xml"
        CtlCustomSearch1.strXMLSettingsFileName = "OfficeWindowSettings.xml"
        CtlCustomSearch1.Init(Nothing)

        EnableControls()

        blnIsLoading = False
    End Sub

    ''' <summary>
    ''' Button states follow the step: at step 1 only Next is enabled and OK is hidden. At step 2
    ''' Back and OK are enabled, Next is disabled, and OK's z-order follows its visibility.
    ''' </summary>
    Private Sub EnableControls()
        cmdBack.Enabled = intSelectedPanelIndex > 1
        cmdNext.Enabled = intSelectedPanelIndex < 2
        cmdOk.Enabled = intSelectedPanelIndex = 2

        cmdOk.Visible = intSelectedPanelIndex = 2

        If intSelectedPanelIndex = 2 Then
            cmdOk.BringToFront()
        Else
            cmdOk.SendToBack()
        End If
    End Sub

    Private Sub PreLoadForm()

        Me.Size = New Size(486, 362)
        ' Both panels share one location, so z-order alone decides which one shows; ShowPanel
        ' switches them with BringToFront.
        pnlFilter.Location = New Point(4, 64)

        pnlPreview.Location = New Point(4, 64)

    End Sub

    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        Select Case intSelectedPanelIndex
            Case 1
            Case 2
                FillfgdPreview(CtlCustomSearch1.strActWhereClause)
        End Select
        ' Next always raises the step by one, and EnableControls then disables Next at step 2, so
        ' the index cannot pass 2 this way.
        intSelectedPanelIndex = intSelectedPanelIndex + 1
        ShowPanel(intSelectedPanelIndex)
        EnableControls()

    End Sub

    Private Sub cmdBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        ' cmdBack is disabled at step 1, so this button cannot push the index below 1.
        intSelectedPanelIndex = intSelectedPanelIndex - 1
        ShowPanel(intSelectedPanelIndex)
        EnableControls()

    End Sub

    Private Sub ShowPanel(ByVal intPanelIndex As Integer)
        ' The header text is set before the panel is raised. Showing step 2 reruns the preview
        ' with the search control's current clause, so going back, changing the filter and moving
        ' on shows fresh rows.
        FilllblHeadInfo(intPanelIndex)
        Select Case intPanelIndex
            Case 1
                pnlFilter.BringToFront()
            Case 2
                pnlPreview.BringToFront()
                FillfgdPreview(CtlCustomSearch1.strActWhereClause)
        End Select

    End Sub

    ''' <summary>
    ''' Builds the recipient query into pstrSelect, runs it and binds the first result table to the
    ''' grid. The Finally block restores redraw and the cursor even when the query throws, and the
    ''' exception still reaches the caller.
    ''' </summary>
    Private Sub FillfgdPreview(ByVal strWhere As String)
        Cursor.Current = Cursors.WaitCursor
        fgdPreview.Redraw = False

        ' Address-only query. The inner joins drop addresses without an address type, and an
        ' address with two types appears twice. A missing country or salutation only yields nulls.
        If chkContacts.Checked = False Then
            pstrSelect = "SELECT CAST(Address.Company as CHAR(50)) AS [Firma], CAST(Address.Name2 as CHAR(100)) AS [FirmaZusatz], CAST(Address.Surname as CHAR(50)) AS [Nachname], CAST(Address.FirstName as CHAR(50)) AS [Vorname], CAST(Address.Street as CHAR(50)) AS [Straße], " & _
                "CAST(Address.Zip as CHAR(10)) AS [Plz], CAST(Address.City as CHAR(50)) AS [Stadt], CAST(Address.EMail as CHAR(50)) AS [eMail], CAST(Address.Fax as CHAR(50)) AS [Fax], Address.Birthdate AS [Geburtstag],  " & _
                "CAST(Address.State as CHAR(50)) AS [Staat], CAST(Salutation.Caption as CHAR(50)) AS [Anrede], CAST(Country.Caption as CHAR(50)) AS [Land] " & _
                "FROM Address INNER JOIN " & _
                "Address2AddressType ON Address.IdAddress = Address2AddressType.IdAddress INNER JOIN " & _
                "AddressType ON Address2AddressType.IdAddressType = AddressType.IdAddressType LEFT OUTER JOIN " & _
                "Country ON Address.IdCountry = Country.IdCountry LEFT OUTER JOIN " & _
                "Salutation ON Address.IdSalutation = Salutation.IdSalutation " & _
                ""
        Else
            ' Contacts query, whose first part tags address rows 'Adresse' in Typ. Both parts
            ' select the same 14 columns in the same order, as UNION requires.
            pstrSelect = "SELECT CAST('Adresse' as CHAR) AS [Typ], CAST(Address.Company as CHAR(50)) AS [Firma], CAST(Address.Name2 as CHAR(100)) AS [FirmaZusatz], CAST(Address.Surname as CHAR(50)) AS [Nachname], CAST(Address.FirstName as CHAR(50)) AS [Vorname], CAST(Address.Street as CHAR(50)) AS [Straße], " & _
                "CAST(Address.Zip as CHAR(10)) AS [Plz], CAST(Address.City as CHAR(50)) AS [Stadt], CAST(Address.EMail as CHAR(50)) AS [eMail], CAST(Address.Fax as CHAR(50)) AS [Fax], Address.Birthdate AS [Geburtstag],  " & _
                "CAST(Address.State as CHAR(50)) AS [Staat], CAST(Salutation.Caption as CHAR(50)) AS [Anrede], CAST(Country.Caption as CHAR(50)) AS [Land] " & _
                "FROM         Address INNER JOIN " & _
                "Address2AddressType ON Address.IdAddress = Address2AddressType.IdAddress INNER JOIN " & _
                "AddressType ON Address2AddressType.IdAddressType = AddressType.IdAddressType LEFT OUTER JOIN " & _
                "Country ON Address.IdCountry = Country.IdCountry LEFT OUTER JOIN " & _
                "Salutation ON Address.IdSalutation = Salutation.IdSalutation "

            ' The filter is applied here to the address part and again below to the contact part,
            ' so both halves of the UNION use the same clause.
            If strWhere.Length > 0 Then
                pstrSelect = pstrSelect & " WHERE " & strWhere
            End If

            ' The contact part takes names, e-mail, fax and salutation from Contact, and company
            ' and postal data from the parent address. Because of the LEFT OUTER JOIN, an address
            ' without contacts still gives a 'Kontakt' row with null names. UNION removes
            ' duplicate rows.
            pstrSelect &= " UNION " & _
            "SELECT CAST('Kontakt' as CHAR) AS [Typ], CAST(Address.Company as CHAR(50)) AS [Firma], CAST(Address.Name2 as CHAR(100)) AS [FirmaZusatz], CAST(Contact.Surname as CHAR(50)) AS [Nachname], CAST(Contact.FirstName as CHAR(50)) AS [Vorname], CAST(Address.Street as CHAR(50)) AS [Straße], " & _
                "CAST(Address.Zip as CHAR(10)) AS [Plz], CAST(Address.City as CHAR(50)) AS [Stadt], CAST(Contact.EMail as CHAR(50)) AS [eMail], CAST(Contact.Fax as CHAR(50)) AS [Fax], Address.Birthdate AS [Geburtstag], " & _
                "CAST(Address.State as CHAR(50)) AS [Staat], CAST(Salutation.Caption as CHAR(50)) AS [Anrede], CAST(Country.Caption as CHAR(50)) AS [Land] " & _
                "FROM Address INNER JOIN " & _
                "Address2AddressType ON Address.IdAddress = Address2AddressType.IdAddress INNER JOIN " & _
                "AddressType ON Address2AddressType.IdAddressType = AddressType.IdAddressType LEFT OUTER JOIN " & _
                "Contact ON Address.IdAddress = Contact.IdAddress LEFT OUTER JOIN " & _
                "Country ON Address.IdCountry = Country.IdCountry LEFT OUTER JOIN " & _
                "Salutation ON Contact.IdSalutation = Salutation.IdSalutation " & _
                ""
        End If
        ' In the contacts case this WHERE belongs to the second SELECT. An empty strWhere leaves
        ' the query unfiltered, so every address with at least one address type is returned.
        If strWhere.Length > 0 Then
            pstrSelect = pstrSelect & " WHERE " & strWhere
        End If

        Try
            fgdPreview.DataSource = DataService.ExecuteDataSet(pstrSelect).Tables(0)

            fgdPreview.AutoSizeCols()
        Finally
            fgdPreview.Redraw = True
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Sub FilllblHeadInfo(ByVal intIndex As Integer)
        Select Case intIndex
            Case 1
                ' Header text per step; any other index leaves the label unchanged.
                Me.lblHeadInfo.Text = "Der Assistent hilft Empfänger aus der melbedor Datenbank auszuwählen."
            Case 2
                Me.lblHeadInfo.Text = "Vorschau aller Empfänger des Serienbriefes."
        End Select
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' An empty pstrSelect tells the caller, through strSelect, that no recipient query was
        ' chosen.
        pstrSelect = ""
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' OK keeps pstrSelect as built by the last preview, which is the query behind the step-2
        ' grid.
        Me.Close()
    End Sub

    Public Sub WriteLog(ByVal strLine As String)
        Dim sw As StreamWriter
        ' Appends the line to action.log in the start-up folder, prefixed with the current local
        ' time and a tab. The file is opened and closed on each call.
        sw = New StreamWriter(Application.StartupPath & "\action.log", True)
        sw.WriteLine(Now.ToString & Chr(9) & strLine)
        sw.Close()
    End Sub

    Private Sub CtlCustomSearch1_TestTheWhereClause(ByVal strWhereClause As String, ByRef blnTestOK As Boolean) Handles CtlCustomSearch1.TestTheWhereClause
        ' The candidate clause is tested by really running the preview with it. A pass therefore
        ' also leaves that query in pstrSelect and its rows in the grid, and any exception marks
        ' the clause as failed.
        Try
            'create test dataset
            FillfgdPreview(strWhereClause)
            blnTestOK = True
        Catch ex As Exception
            blnTestOK = False
        End Try
    End Sub

    Private Sub CtlCustomSearch1_ChangeCustomHeader(ByRef strFieldname As String) Handles CtlCustomSearch1.ChangeCustomHeader
        ' The session's custom caption replaces the field name only when it is non-empty;
        ' otherwise the name passed in stays.
        Dim strCustomFieldName As String = Session.GetCustomFieldName(strFieldname)
        If strCustomFieldName IsNot Nothing AndAlso strCustomFieldName.Length > 0 Then
            strFieldname = strCustomFieldName
        End If
    End Sub

    Private Sub CtlCustomSearch1_NeedObject(ByVal strObjectType As String, ByVal strViewCaption As String, ByRef strReturnValue As String, ByRef intReturnId As Integer) Handles CtlCustomSearch1.NeedObject
        ' Opens a modal picker for the requested type and returns its display value and id by
        ' reference. If nothing is picked, or the type is not one of these two, both ByRef values
        ' keep what the control passed in.
        Select Case strObjectType
            Case "melbedor.objectmodel.address"
                Dim oFrmAdressSel As New frmAddressManSel2(enmSelectWindowStyle.enmSelectModal, enmUserRight.enmAll)
                oFrmAdressSel.ShowDialog()

                If oFrmAdressSel.SelectedAddress IsNot Nothing Then
                    strReturnValue = oFrmAdressSel.SelectedAddress.Number
                    intReturnId = oFrmAdressSel.SelectedAddress.IdAddress
                End If

            Case "melbedor.objectmodel.addresstype"
                Dim oFrmAdressTypeSel As New frmAddressTypeManSel2(enmSelectWindowStyle.enmSelectModal, enmUserRight.enmAll)
                oFrmAdressTypeSel.ShowDialog()

                If oFrmAdressTypeSel.SelectedAddressType IsNot Nothing Then
                    strReturnValue = oFrmAdressTypeSel.SelectedAddressType.Caption
                    intReturnId = oFrmAdressTypeSel.SelectedAddressType.IdAddressType
                End If

        End Select
    End Sub

    Private Sub CtlCustomSearch1_ActivateChanged(ByVal blnEnabled As Boolean) Handles CtlCustomSearch1.ActivateChanged

        ' Activation changes during load are ignored; afterwards each change reruns the preview
        ' with the control's current clause.
        If blnIsLoading = True Then
            Exit Sub
        End If

        FillfgdPreview(CtlCustomSearch1.strActWhereClause)

    End Sub

    Private Sub frmMailMergeWizard_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub
End Class
