''' <summary>
''' Last wizard step: it enables OK, and on OK it runs oPriceCalc.Calc with ProgressBar1, then
''' closes the wizard through the step controller. Previous and Cancel are passed to the controller
''' as in the earlier step.
''' </summary>
Public Class ctlEnd
    Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep
    Private poStepController As rentelin.Framework.Windows.Forms.Wizard.StepController

    Private Sub ctlEnd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call EnableStates()
    End Sub

    Public Sub CancelPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.CancelPressed
        poStepController.Cancel()
    End Sub

    Public Sub HelpPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.HelpPressed
    End Sub

    ''' <summary>
    ''' Next is never enabled on this step, so this handler has nothing to do.
    ''' </summary>
    Public Sub NextPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.NextPressed
        'Nothing
    End Sub

    Public Sub OkPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.OkPressed

        ' Calc runs synchronously on the UI thread, so the wait cursor shows the form is busy
        ' until Calc returns.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        oPriceCalc.Calc(ProgressBar1)

        System.Windows.Forms.Cursor.Current = Cursors.Default

        ' Finish is reached only after Calc has returned and the cursor has been reset.
        poStepController.Finish()
    End Sub

    Public Sub PreviousPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.PreviousPressed
        poStepController.SetPreviousStep()
    End Sub

    Public Property StepController() As rentelin.Framework.Windows.Forms.Wizard.StepController Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.StepController
        Get
            Return poStepController
        End Get
        Set(ByVal value As rentelin.Framework.Windows.Forms.Wizard.StepController)
            poStepController = value
        End Set
    End Property

    Private Sub EnableStates()
        ' Next is left out because no step follows, which leaves OK as the only way forward.
        poStepController.EnabledState = rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.CancelEnabled Or _
                                        rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.OKEnabled Or _
                                        rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.PreviousEnabled
    End Sub
End Class
