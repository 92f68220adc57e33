''' <summary>
''' Wizard step that shows the price update preview: on load it has the shared oPriceCalc object
''' fill the fgd grid, then sets which wizard buttons are allowed. Next hands over to a new ctlEnd
''' step, while Previous and Cancel are passed straight to the step controller. StepController must
''' be assigned before the control loads, because Load already uses it.
''' </summary>
Public Class ctlPreview
    Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep

    ''' <summary>
    ''' Set only through the StepController property and Nothing until then; EnableStates and the
    ''' Cancel, Next and Previous handlers all call through it.
    ''' </summary>
    Dim poStepController As rentelin.Framework.Windows.Forms.Wizard.StepController
    Private Sub ctlPreview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If filling the grid throws, EnableStates below is not reached, so the button state for
        ' this step is never set.
        Fillfgd()
        EnableStates()
    End Sub
#Region "Überschriebene Funktionen des Frameworkinterfaces"
    Public Sub CancelPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.CancelPressed
        poStepController.Cancel()
    End Sub

    Public Sub HelpPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.HelpPressed

    End Sub

    Public Sub NextPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.NextPressed
        Dim ctl As New ctlEnd
        ' An empty first text and "Aktualisierungsvorschau" as second are passed with the new end
        ' step; ctlPrice uses the first position for its text instead.
        poStepController.SetNextStep(ctl, "", "Aktualisierungsvorschau")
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
    ' Allows End, Next, Previous, Cancel and Help while the preview is shown; ctlPrice sets the
    ' same five flags.
    poStepController.EnabledState = rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.eEndIsAllowed Xor _
                                    rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.eNextIsAllowed Xor _
                                    rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.ePreviousIsAllowed Xor _
                                    rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.eCancelIsAllowed Xor _
                                    rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.eHelpIsAllowed
  End Sub
#End Region
  ''' <summary>
  ''' All grid filling is done by oPriceCalc; this control only supplies its fgd grid, so column or
  ''' format changes belong there.
  ''' </summary>
  Private Sub Fillfgd()
    'diese Methode zeigt die Daten in der Aktualisierungsvorschau in einem FlexGrid an

    oPriceCalc.Fillfgd(fgd)

  End Sub

    Private Sub CtlSmartline1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CtlSmartline1.Load
    End Sub
End Class
