''' <summary>
''' A filter builder: a button that opens a dialog in which the user joins conditions on the fields
''' that the XML file strXMLConfigPath offers for the objects in strConfigObjects, e.g.
''' <code>
''' &lt;CustomSelectOptions&gt;
'''   &lt;Object name="StockType"&gt;
'''     &lt;Field caption="Bezeichnung" field="StockType.Caption" type="String" /&gt;
'''     &lt;Field caption="Mietpreis" field="StockType.LeasePrice" type="Numeric" /&gt;
'''     &lt;Field caption="Warengruppe" field="StockType.IdStockTypeCategory" type="Object" object="melbedor.objectmodel.stocktypecategory" /&gt;
''' </code>
''' The conditions, joined by AND, become the filter once the caller's TestTheWhereClause accepts
''' them; OK with conditions puts the filter in force, OK without any takes it out. strActWhereClause
''' is the clause in force (without "WHERE"), "" while there is none. The clause is handed on as
''' text, so each value is checked for its type and strings are quoted.
''' </summary>
Public Class ctlCustomSearch
    Inherits UserControl

    Public Event TestTheWhereClause(ByVal strWhereClause As String, ByRef blnTestOK As Boolean)
    Public Event NeedObject(ByVal strObjectType As String, ByVal strViewCaption As String, ByRef strReturnValue As String, ByRef intReturnId As Integer)
    Public Event ChangeCustomHeader(ByRef strFieldname As String)
    Public Event ActivateChanged(ByVal blnEnabled As Boolean)

    Public strActWhereClause As String
    Public strConfigObjects() As String
    Public strXMLConfigPath As String = ""
    Public strXMLSettingsFileName As String
    Public strXMLSettingsPath As String
    Public oButtonStyle As Infragistics.Win.UIElementButtonStyle
    Public octlCustomSearchPreview As ctlCustomSearchPreview
    Public oXMLSettings As XmlDocument

    ' Set by the designers, kept for the callers.
    Public blnSave2Doc As Boolean
    Public oControl1 As Object
    Public oControl2 As Object
    Public strExistingNames() As String
    Public strInstance As String

    Private WithEvents cmdFilter As New Button
    Private ReadOnly poFields As New List(Of XmlElement)
    Private pblnEnabled As Boolean
    Private pstrWhere As String = ""

    Public Sub New()
        cmdFilter.Name = "cmdFilter"
        cmdFilter.Text = "..."
        cmdFilter.Dock = DockStyle.Fill
        Me.Controls.Add(cmdFilter)
    End Sub

    ''' <summary>Whether the filter is in force; a change sets strActWhereClause and raises ActivateChanged.</summary>
    Public Property blnEnabled() As Boolean
        Get
            Return pblnEnabled
        End Get
        Set(ByVal value As Boolean)
            If value = pblnEnabled Then Exit Property
            pblnEnabled = value
            ApplyFilter()
        End Set
    End Property

    Private Sub ApplyFilter()
        strActWhereClause = If(pblnEnabled, pstrWhere, "")
        RaiseEvent ActivateChanged(pblnEnabled)
    End Sub

    ''' <summary>Reads the fields of strConfigObjects from strXMLConfigPath.</summary>
    Public Sub Init(ByVal oXmlSettings As XmlDocument)
        Me.oXMLSettings = oXmlSettings
        strActWhereClause = If(pblnEnabled, pstrWhere, "")
        poFields.Clear()
        If strXMLConfigPath = "" OrElse Not IO.File.Exists(strXMLConfigPath) OrElse strConfigObjects Is Nothing Then Exit Sub
        Dim oConfig As New XmlDocument
        oConfig.Load(strXMLConfigPath)
        For Each strObject As String In strConfigObjects
            For Each oField As XmlElement In oConfig.SelectNodes("/CustomSelectOptions/Object[@name='" & strObject & "']/Field")
                Dim strCaption As String = oField.GetAttribute("caption")
                RaiseEvent ChangeCustomHeader(strCaption)
                oField.SetAttribute("caption", strCaption)
                poFields.Add(oField)
            Next
        Next
    End Sub

    Private Sub cmdFilter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFilter.Click
        Dim frm As New Form
        Dim cboField As New ComboBox, cboOperator As New ComboBox, txtValue As New TextBox
        Dim cmdPick As New Button, cmdAdd As New Button, lstConditions As New ListBox
        Dim cmdOK As New Button, cmdCancel As New Button
        Dim lstClauses As New List(Of String)
        Dim intPickedId As Integer = 0

        frm.Text = "Filter"
        frm.FormBorderStyle = Global.System.Windows.Forms.FormBorderStyle.FixedDialog
        frm.StartPosition = FormStartPosition.CenterParent
        frm.ClientSize = New Size(440, 236)
        cboField.Name = "cboField"
        cboField.DropDownStyle = ComboBoxStyle.DropDownList
        cboField.SetBounds(8, 8, 160, 21)
        For Each oField As XmlElement In poFields
            cboField.Items.Add(oField.GetAttribute("caption"))
        Next
        cboOperator.DropDownStyle = ComboBoxStyle.DropDownList
        cboOperator.Items.AddRange(New Object() {"=", "<>", "<", ">", "<=", ">=", "LIKE"})
        cboOperator.SelectedIndex = 0
        cboOperator.SetBounds(172, 8, 56, 21)
        txtValue.Name = "txtValue"
        txtValue.SetBounds(232, 8, 120, 21)
        cmdPick.Text = "..."
        cmdPick.SetBounds(356, 7, 24, 24)
        cmdAdd.Name = "cmdAdd"
        cmdAdd.Text = "+"
        cmdAdd.SetBounds(384, 7, 48, 24)
        lstConditions.SetBounds(8, 36, 424, 156)
        cmdOK.Name = "cmdOK"
        cmdOK.Text = "OK"
        cmdOK.SetBounds(272, 200, 76, 26)
        cmdCancel.Text = "Abbrechen"
        cmdCancel.DialogResult = DialogResult.Cancel
        cmdCancel.SetBounds(356, 200, 76, 26)
        frm.Controls.AddRange(New Control() {cboField, cboOperator, txtValue, cmdPick, cmdAdd, lstConditions, cmdOK, cmdCancel})
        frm.CancelButton = cmdCancel

        AddHandler cmdPick.Click, _
            Sub()
                If cboField.SelectedIndex < 0 Then Exit Sub
                Dim oField As XmlElement = poFields(cboField.SelectedIndex)
                If oField.GetAttribute("type") <> "Object" Then Exit Sub
                Dim strValue As String = ""
                RaiseEvent NeedObject(oField.GetAttribute("object"), oField.GetAttribute("caption"), strValue, intPickedId)
                txtValue.Text = strValue
            End Sub
        AddHandler cmdAdd.Click, _
            Sub()
                If cboField.SelectedIndex < 0 Then Exit Sub
                Dim strClause As String = GetCondition(poFields(cboField.SelectedIndex), cboOperator.Text, txtValue.Text, intPickedId)
                If strClause Is Nothing Then
                    MessageBox.Show("Der Wert passt nicht zum Feld.", "Filter")
                    Exit Sub
                End If
                lstClauses.Add(strClause)
                lstConditions.Items.Add(cboField.Text & " " & cboOperator.Text & " " & txtValue.Text)
                txtValue.Text = ""
                intPickedId = 0
            End Sub
        AddHandler cmdOK.Click, _
            Sub()
                Dim strWhere As String = String.Join(" AND ", lstClauses.ToArray())
                Dim blnOK As Boolean = True
                If strWhere <> "" Then RaiseEvent TestTheWhereClause(strWhere, blnOK)
                If Not blnOK Then
                    MessageBox.Show("Der Filter ist ungültig.", "Filter")
                    Exit Sub
                End If
                pstrWhere = strWhere
                pblnEnabled = strWhere <> ""
                If octlCustomSearchPreview IsNot Nothing Then octlCustomSearchPreview.Text = String.Join(" UND ", ToStrings(lstConditions.Items))
                frm.DialogResult = DialogResult.OK
                ApplyFilter()
            End Sub
        frm.ShowDialog(Me)
    End Sub

    ''' <summary>One condition as SQL, or Nothing where the value does not fit the field's type.</summary>
    Private Shared Function GetCondition(ByVal oField As XmlElement, ByVal strOperator As String, ByVal strValue As String, ByVal intId As Integer) As String
        Dim strField As String = oField.GetAttribute("field")
        Select Case oField.GetAttribute("type")
            Case "Object"
                If intId = 0 Then Return Nothing
                Return strField & " " & strOperator & " " & intId
            Case "Numeric"
                If Not IsNumeric(strValue) Then Return Nothing
                Return strField & " " & strOperator & " " & TypeConverter.GetSQLNumeric(CDbl(strValue).ToString())
            Case Else
                Return strField & " " & strOperator & " '" & strValue.Replace("'", "''") & "'"
        End Select
    End Function

    Private Shared Function ToStrings(ByVal oItems As ListBox.ObjectCollection) As String()
        Dim lst As New List(Of String)
        For Each o As Object In oItems
            lst.Add(CStr(o))
        Next
        Return lst.ToArray()
    End Function
End Class

''' <summary>Shows in words the filter that a ctlCustomSearch applies.</summary>
Public Class ctlCustomSearchPreview
    Inherits Label

    Public oXmlCustomSelectNodes As XmlNodeList
End Class
