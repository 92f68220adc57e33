''' <summary>
''' Wizard step where the user chooses between stock type master data and a price list. On Next it
''' stores the choice in the shared oPriceCalc and moves on to the ctlPrice step. StepController
''' must be set before the control loads, because Load calls EnableStates, which uses it.
''' </summary>
Public Class ctlType
    Inherits System.Windows.Forms.UserControl
    Implements Framework.Windows.Forms.Wizard.WizardStep

    Private Sub ctlType_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        FillcboPriceList()
        EnableStates()

    End Sub

    Private Sub FillcboPriceList()

        Me.cboPriceList.DataSource = New melbedor.ObjectModel.PriceLists(True)
        Try
            ' Selecting index 0 throws when the list is empty; the error is swallowed and the box
            ' stays without a selection.
            Me.cboPriceList.SelectedIndex = 0
        Catch
        End Try

    End Sub

    Private poStepController As Framework.Windows.Forms.Wizard.StepController

    Public Sub CancelPressed() Implements Framework.Windows.Forms.Wizard.WizardStep.CancelPressed
        Me.StepController.Cancel()
    End Sub

    Public Sub HelpPressed() Implements Framework.Windows.Forms.Wizard.WizardStep.HelpPressed

    End Sub

    Public Sub NextPressed() Implements Framework.Windows.Forms.Wizard.WizardStep.NextPressed

        If Me.optMasterData.Checked Then
            oPriceCalc.intType = 0 'Stammdaten
        Else
            ' In price-list mode, Next does nothing while no list is selected.
            If Me.cboPriceList.SelectedItem Is Nothing Then Exit Sub
            oPriceCalc.intType = 1 'Preisliste
            ' Fillfgd filters PriceListItem by this ID.
            oPriceCalc.idPriceList = CType(Me.cboPriceList.SelectedItem, melbedor.ObjectModel.PriceList).ID
        End If

        Dim ctlPrice As New ctlPrice
        Me.StepController.SetNextStep(ctlPrice, "Feld bestimmen", "")

    End Sub

    Public Sub OkPressed() Implements Framework.Windows.Forms.Wizard.WizardStep.OkPressed

    End Sub

    Public Sub PreviousPressed() Implements Framework.Windows.Forms.Wizard.WizardStep.PreviousPressed

        Me.StepController.SetPreviousStep()

    End Sub

    Public Property StepController() As Framework.Windows.Forms.Wizard.StepController Implements Framework.Windows.Forms.Wizard.WizardStep.StepController
        Get
            Return poStepController
        End Get
        Set(ByVal value As Framework.Windows.Forms.Wizard.StepController)
            poStepController = value
        End Set
    End Property

    Private Sub EnableStates()

        ' The list only matters in price-list mode, so it is disabled otherwise; optPriceList's
        ' CheckedChanged keeps this in sync.
        Me.cboPriceList.Enabled = Me.optPriceList.Checked

        ' Previous, Next and Finish are enabled in both modes.
        Me.StepController.EnabledState = Framework.Windows.Forms.Wizard.StepController.EnableState.enablePreviousButton + Framework.Windows.Forms.Wizard.StepController.EnableState.enableNextButton + Framework.Windows.Forms.Wizard.StepController.EnableState.enableFinishButton

    End Sub

    Private Sub optPriceList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPriceList.CheckedChanged

        Me.EnableStates()

    End Sub

End Class
