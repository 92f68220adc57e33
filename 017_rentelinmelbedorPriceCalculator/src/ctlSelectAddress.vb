Imports rentelin.Framework.Data
Imports rentelin.melbedor.Settings
Imports rentelin.melbedor.usercontrols

Public Class ctlSelectAddress
    Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep

    ''' <summary>
    ''' Fills the category tree, then initializes the custom search with its option file
    ''' (settings\CustomSelectOptions.xml under the program path) and the program's XML settings.
    ''' EnableStates runs last and writes to poStepController, so the wizard must assign
    ''' StepController before the control loads.
    ''' </summary>
    Private Sub ctlSelectAddress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Refresh Treeview
        Me.CtlcboStockTypeCategory2.RefreshTreeView()

        ' Initialise Custom Search Object
        Me.CtlCustomSearch1.strXMLConfigPath = rentelin.melbedor.Settings.Session.PrgSet.strProgrammPath & "\settings\CustomSelectOptions.xml"
        Me.CtlCustomSearch1.Init(rentelin.melbedor.Settings.Session.PrgSet.oXmlSettings)

        Me.EnableStates()
    End Sub

#Region "Stepcontroll Wizard-Interface"
    Public Sub CancelPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.CancelPressed
        poStepController.Cancel()
    End Sub
    Public Sub HelpPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.HelpPressed
    End Sub
    ''' <summary>
    ''' Turns the chosen scope into the WHERE clause held by oPriceCalc, then moves on to a new
    ''' preview step. Index 1 restricts by category, index 2 by the custom filter, and every other
    ''' case (including index 0) sets an empty clause, which leaves the scope unrestricted.
    ''' </summary>
    Public Sub NextPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.NextPressed
        'Config where clause based on choice

        If Me.RadioGroupBox1.CheckedIndex() = 1 Then 'Sub for specific stock type category
            ' A child category is matched by its own id. Any other selection is treated as a
            ' parent, so selecting id 7 gives " WHERE StockTypeCategory.IdStockTypeCategoryParent
            ' = 7" and matches all of its child categories.
            If Me.CtlcboStockTypeCategory2.blnChildCatSelected Then
                oPriceCalc.strWhereClause = " WHERE StockTypeCategory.IdStockTypeCategory = " & Me.CtlcboStockTypeCategory2.intSelectedId
            Else
                oPriceCalc.strWhereClause = " WHERE StockTypeCategory.IdStockTypeCategoryParent = " & Me.CtlcboStockTypeCategory2.intSelectedId
            End If

        ElseIf Me.RadioGroupBox1.CheckedIndex() = 2 AndAlso Me.CtlCustomSearch1.strActWhereClause <> "" Then 'Subs for stock types that match a filter
            oPriceCalc.strWhereClause = " WHERE " & Me.CtlCustomSearch1.strActWhereClause
        Else
            oPriceCalc.strWhereClause = ""
        End If

        ' The clause is assigned before the preview step is built. A fresh preview control is
        ' created on each Next, so returning to this step and changing the choice produces a new
        ' preview.
        Dim oPreview As New ctlPreview
        poStepController.SetNextStep(oPreview, "Aktualisierungsvorschau", "")
    End Sub
    Public Sub OkPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.OkPressed
    End Sub
    Public Sub PreviousPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.PreviousPressed
        poStepController.SetPreviousStep()
    End Sub
    Property StepController() As rentelin.Framework.Windows.Forms.Wizard.StepController Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.StepController
        Get
            Return poStepController
        End Get
        Set(ByVal Value As rentelin.Framework.Windows.Forms.Wizard.StepController)
            poStepController = Value
        End Set
    End Property
#End Region

#Region "Private members"
    Private poStepController As rentelin.Framework.Windows.Forms.Wizard.StepController
    ''' <summary>
    ''' Enables the category tree or the custom search according to the selected radio button. Only
    ''' Previous, Next and Cancel are enabled on this step.
    ''' </summary>
    Private Sub EnableStates()
        Me.CtlcboStockTypeCategory2.Enabled = Me.optSTCat.Checked
        Me.CtlCustomSearch1.blnEnabled = Me.optFilter.Checked

        'Steuern
        poStepController.EnabledState = StepController.EnableState.Previous Or StepController.EnableState.Next Or StepController.EnableState.Cancel
    End Sub
    Private Sub RadioGroupBox1_CheckedIndexChanged(ByVal intIndex As Integer, ByVal rb As System.Windows.Forms.RadioButton) Handles RadioGroupBox1.CheckedIndexChanged
        Me.EnableStates()
    End Sub
    ''' <summary>
    ''' Checks a candidate filter by running it against the same StockType / StockTypeCategory /
    ''' Owner join. That means the filter may refer to columns of any of the three tables. Any
    ''' exception reports the filter as invalid.
    ''' </summary>
    Private Sub CtlCustomSearch1_TestTheWhereClause(ByVal strWhereClause As String, ByRef blnTestOK As Boolean) Handles CtlCustomSearch1.TestTheWhereClause
        Try
            DataService.ExecuteNonQuery("SELECT * FROM StockType " & _
                       "INNER JOIN StockTypeCategory ON StockType.IdStockTypeCategory = StockTypeCategory.IdStockTypeCategory " & _
                       "LEFT OUTER JOIN Owner ON Stocktype.IdOwner = Owner.IdOwner " & _
                       "WHERE " & strWhereClause)
            blnTestOK = True
        Catch ex As Exception
            blnTestOK = False
        End Try
    End Sub
    ''' <summary>
    ''' Picks a lookup dialog on the main MDI window based on the object type name. If the dialog
    ''' returns Nothing, or the type is not one of the three handled here, the ByRef caption and id
    ''' are left unchanged.
    ''' </summary>
    Private Sub CtlCustomSearch1_NeedObject(ByVal strObjectType As String, ByVal strViewCaption As String, ByRef strReturnValue As String, ByRef intReturnId As Integer) Handles CtlCustomSearch1.NeedObject
        Select Case strObjectType
            Case "melbedor.objectmodel.stocktype"
                Dim oSt As ObjectModel.StockType = Nothing
                CType(Settings.Session.PrgSet.oMdiMain, IejApp).SelectStockType(oSt, False, "", "")
                If oSt Is Nothing Then Exit Sub
                strReturnValue = oSt.Caption
                intReturnId = oSt.IdStockType

            Case "melbedor.objectmodel.stocktypecategory"
                Dim oStc As ObjectModel.StockTypeCategory = Nothing
                CType(Settings.Session.PrgSet.oMdiMain, IejApp).SelectStockTypeCategory(oStc)
                If oStc Is Nothing Then Exit Sub
                strReturnValue = oStc.Caption
                intReturnId = oStc.IdStockTypeCategory

            Case "melbedor.objectmodel.owner"
                Dim oOwn As ObjectModel.Owner = Nothing
                CType(Settings.Session.PrgSet.oMdiMain, IejApp).SelectOwner(oOwn)
                If oOwn Is Nothing Then Exit Sub
                strReturnValue = oOwn.Caption
                intReturnId = oOwn.IdOwner

            Case Else

        End Select
    End Sub
    ''' <summary>
    ''' Uses the session's custom field name as the header only when it is non-empty; otherwise the
    ''' original field name is kept.
    ''' </summary>
    Private Sub CtlCustomSearch1_ChangeCustomHeader(ByRef strFieldname As String) Handles CtlCustomSearch1.ChangeCustomHeader
        Dim strRet As String = Session.GetCustomFieldName(strFieldname)
        If strRet IsNot Nothing AndAlso strRet.Length > 0 Then
            strFieldname = strRet
        End If
    End Sub

    ''' <summary>
    ''' The three labels serve as click targets for radio indexes 0, 1 and 2, in that order.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        Me.RadioGroupBox1.CheckedIndex = 0
    End Sub
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        Me.RadioGroupBox1.CheckedIndex = 1
    End Sub
    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click
        Me.RadioGroupBox1.CheckedIndex = 2
    End Sub
#End Region
End Class
