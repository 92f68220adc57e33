''' <summary>
''' First wizard step, with no input of its own. Next creates a new ctlType step and passes it to
''' the step controller. Previous delegates to the step controller, and Cancel ends the wizard
''' through it. The step controller is assigned through the StepController property and is also used
''' on load to enable the buttons.
''' </summary>
Public Class ctlStart
    Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep

    ''' <summary>
    ''' EnableStates writes to poStepController, so the controller must already be set when Load
    ''' fires.
    ''' </summary>
    Private Sub ctlStart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EnableStates()
    End Sub

#Region "Stepcontroll Wizard-Interface"
    Public Sub CancelPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.CancelPressed
        poStepController.Cancel()
    End Sub
    Public Sub HelpPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.HelpPressed
    End Sub
    Public Sub NextPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.NextPressed
        Dim oType As ctlType = New ctlType
        poStepController.SetNextStep(oType, "Aktualisierungsart auswählen", "")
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
    ''' Back is not enabled on this first step, so only Next and Cancel are available.
    ''' </summary>
    Private Sub EnableStates()
        poStepController.EnabledState = StepController.EnableState.Next Or StepController.EnableState.Cancel
    End Sub
#End Region
End Class
