''' <summary>
''' Wizard step where the user chooses the field the price calculation works on. oPriceCalc.intType
''' decides which option group is used: with 1, Load shows the price list group in the master data
''' group's place. On Next, the checked button of the matching group is copied into oPriceCalc, its
''' Tag as the database field name and its Text as the display name, and a new ctlCalcBase step
''' follows. The step controller has to be assigned before Load, which already sets the button state
''' through it.
''' </summary>
Public Class ctlPrice
    Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep

    ''' <summary>
    ''' Assigned through the StepController property; Load, EnableStates and the button handlers all
    ''' dereference it.
    ''' </summary>
    Dim poStepController As rentelin.Framework.Windows.Forms.Wizard.StepController
    Private Sub ctlPrice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If oPriceCalc.intType = 1 Then
            ' Moves the price list group to the master data group's left edge so it takes that
            ' slot once the other group is hidden.
            rgbPriceList.Left = rgbMasterData.Left
            rgbMasterData.Visible = False
            rgbPriceList.Visible = True
        End If
        EnableStates()
    End Sub
#Region "Überschriebene Funktionen des Frameworkinterfaces"
    Public Sub CancelPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.CancelPressed
        poStepController.Cancel()
    End Sub

    Public Sub HelpPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.HelpPressed

    End Sub

    Public Sub NextPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.NextPressed
        ' Type 0 reads the master data group, any other type the price list group. Example:
        ' intType 1 with a price list button checked stores that button's Tag as
        ' strCalcFieldNameDB and its caption as strCalcFieldNameView; the chosen button needs a
        ' Tag, since ToString on a missing Tag throws.
        If oPriceCalc.intType = 0 Then
            oPriceCalc.strCalcFieldNameDB = rgbMasterData.CheckedRadioButton().Tag.ToString
            oPriceCalc.strCalcFieldNameView = rgbMasterData.CheckedRadioButton().Text
        Else
            oPriceCalc.strCalcFieldNameDB = rgbPriceList.CheckedRadioButton().Tag.ToString
            oPriceCalc.strCalcFieldNameView = rgbPriceList.CheckedRadioButton().Text
        End If
        ' A fresh ctlCalcBase is built on every Next, so it starts without state from an earlier
        ' visit.
        Dim ctl As New ctlCalcBase
        poStepController.SetNextStep(ctl, "Kalkulationsbasis bestimmen", "")
    End Sub

    Public Sub OkPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.OkPressed

    End Sub

    Public Sub PreviousPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.PreviousPressed
        poStepController.SetPreviousStep()
    End Sub

    Public Property StepController() As rentelin.Framework.Windows.Forms.Wizard.StepController Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.StepController
        Get
            Return poStepController
        End Get
        Set(ByVal Value As rentelin.Framework.Windows.Forms.Wizard.StepController)
            poStepController = Value
        End Set
    End Property

  Private Sub EnableStates()
    ' Allows End, Next, Previous, Cancel and Help while the field is being chosen.
    poStepController.EnabledState = rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.eEndIsAllowed Xor _
                                    rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.eNextIsAllowed Xor _
                                    rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.ePreviousIsAllowed Xor _
                                    rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.eCancelIsAllowed Xor _
                                    rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.eHelpIsAllowed
  End Sub
#End Region
End Class
