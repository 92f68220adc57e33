Namespace Wizard

    ''' <summary>
    ''' One page of a Wizard. The wizard sets StepController before the page loads and calls the
    ''' matching *Pressed method when a button is pressed; the page moves on through its controller.
    ''' </summary>
    Public Interface WizardStep
        Sub CancelPressed()
        Sub HelpPressed()
        Sub NextPressed()
        Sub OkPressed()
        Sub PreviousPressed()
        ''' <summary>
        ''' The wizard sets this when the page is first shown, if it is Nothing. A page shown again
        ''' through Back keeps its controller and its enabled state.
        ''' </summary>
        Property StepController() As StepController
    End Interface

    ''' <summary>
    ''' A page's handle on its wizard: which buttons it enables, and where the wizard goes next.
    ''' </summary>
    Public Class StepController

        ''' <summary>
        ''' One bit per button. The pages name the bits in four ways; equal names have equal values.
        ''' </summary>
        <Flags()> _
        Public Enum EnableState
            ''' <summary>
            ''' Bits combine, e.g. Previous Or Next Or Cancel = 7 enables Back, Next and Cancel.
            ''' </summary>
            Previous = 1
            [Next] = 2
            Cancel = 4
            Finish = 8
            Help = 16

            ''' <summary>
            ''' Aliases of the five bits above; they add no buttons.
            ''' </summary>
            enablePreviousButton = Previous
            enableNextButton = [Next]
            enableFinishButton = Finish

            PreviousEnabled = Previous
            NextEnabled = [Next]
            CancelEnabled = Cancel
            OKEnabled = Finish

            ePreviousIsAllowed = Previous
            eNextIsAllowed = [Next]
            eCancelIsAllowed = Cancel
            eEndIsAllowed = Finish
            eHelpIsAllowed = Help
        End Enum

        Private ReadOnly poWizard As Wizard
        ''' <summary>
        ''' Starts at 0, so all five buttons stay disabled until the page sets EnabledState.
        ''' </summary>
        Private penmEnabledState As EnableState

        Friend Sub New(ByVal oWizard As Wizard)
            poWizard = oWizard
        End Sub

        Public Property EnabledState() As EnableState
            Get
                Return penmEnabledState
            End Get
            Set(ByVal value As EnableState)
                penmEnabledState = value
                ' Changes the buttons only while this controller belongs to the page shown now;
                ' ShowEnabledState ignores any other controller.
                poWizard.ShowEnabledState(Me)
            End Set
        End Property

        ''' <summary>Shows oStep as the next page; Back returns to the page shown now.</summary>
        Public Sub SetNextStep(ByVal oStep As WizardStep, ByVal strTitle As String, ByVal strDescription As String)
            ' The page shown now goes onto the wizard's history before oStep replaces it.
            poWizard.ShowNextStep(oStep, strTitle, strDescription)
        End Sub

        Public Sub SetPreviousStep()
            ' Does nothing when no page was shown before this one.
            poWizard.ShowPreviousStep()
        End Sub

        Public Sub Cancel()
            ' Setting DialogResult on the modal form closes it, and ShowDialog in Start returns
            ' this value.
            poWizard.DialogResult = DialogResult.Cancel
        End Sub

        Public Sub Finish()
            poWizard.DialogResult = DialogResult.OK
        End Sub
    End Class

    ''' <summary>
    ''' A modal dialog that shows one WizardStep (a UserControl) at a time under a title and a
    ''' description, with Help, Back, Next, OK and Cancel buttons.
    ''' </summary>
    Public Class Wizard
        Inherits Form

        ' The object the pages share (the program's calculation), as handed to New.
        Private ReadOnly poData As Object
        ''' <summary>
        ''' Each entry is {page, title, description} of a page left through SetNextStep.
        ''' </summary>
        Private ReadOnly poHistory As New Stack(Of Object())
        Private poStep As WizardStep
        Private pstrTitle As String = ""
        Private pstrDescription As String = ""

        Private ReadOnly lblTitle As New Label
        Private ReadOnly lblDescription As New Label
        Private ReadOnly pnlStep As New Panel
        Friend WithEvents cmdHelp As New Button
        Friend WithEvents cmdPrevious As New Button
        Friend WithEvents cmdNext As New Button
        Friend WithEvents cmdOK As New Button
        Friend WithEvents cmdCancel As New Button

        Public Sub New(ByVal oData As Object, ByVal strCaption As String)
            poData = oData
            Me.Text = strCaption
            Me.FormBorderStyle = Global.System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            ' Minimum client size; ShowStep only ever enlarges it.
            Me.ClientSize = New Size(480, 356)

            Dim pnlHead As New Panel
            pnlHead.BackColor = Color.White
            pnlHead.Dock = DockStyle.Top
            pnlHead.Height = 56
            lblTitle.Font = New Font(Me.Font, FontStyle.Bold)
            lblTitle.SetBounds(12, 8, 456, 18)
            lblDescription.SetBounds(24, 28, 444, 24)
            pnlHead.Controls.AddRange(New Control() {lblTitle, lblDescription})
            pnlStep.Dock = DockStyle.Fill
            pnlStep.Padding = New Padding(6)

            Dim pnlButtons As New FlowLayoutPanel
            pnlButtons.Dock = DockStyle.Bottom
            pnlButtons.Height = 40
            pnlButtons.FlowDirection = FlowDirection.RightToLeft
            pnlButtons.Padding = New Padding(3, 6, 3, 3)
            ' With RightToLeft flow, Cancel, added first, sits at the right edge and Help at the
            ' left.
            For Each cmd As Button In New Button() {cmdCancel, cmdOK, cmdNext, cmdPrevious, cmdHelp}
                cmd.Size = New Size(88, 26)
                pnlButtons.Controls.Add(cmd)
            Next
            cmdHelp.Name = "cmdHelp" : cmdHelp.Text = "Hilfe"
            cmdPrevious.Name = "cmdPrevious" : cmdPrevious.Text = "< Zurück"
            cmdNext.Name = "cmdNext" : cmdNext.Text = "Weiter >"
            cmdOK.Name = "cmdOK" : cmdOK.Text = "OK"
            cmdCancel.Name = "cmdCancel" : cmdCancel.Text = "Abbrechen"
            ' pnlStep comes first in the collection, so it is docked last and fills only the space
            ' between the head and the buttons.
            Me.Controls.AddRange(New Control() {pnlStep, pnlHead, pnlButtons})
        End Sub

        ''' <summary>Shows the first page and returns when a page finishes or cancels.</summary>
        Public Function Start(ByVal oFirstStep As WizardStep, ByVal strTitle As String, ByVal strDescription As String) As DialogResult
            ' The first page is loaded before the dialog opens, with an empty history, so Back
            ' from it has nothing to return to.
            ShowStep(oFirstStep, strTitle, strDescription)
            Return Me.ShowDialog()
        End Function

        Friend Sub ShowNextStep(ByVal oStep As WizardStep, ByVal strTitle As String, ByVal strDescription As String)
            ' The current page, title and description are saved so ShowPreviousStep can restore
            ' them.
            poHistory.Push(New Object() {poStep, pstrTitle, pstrDescription})
            ShowStep(oStep, strTitle, strDescription)
        End Sub

        Friend Sub ShowPreviousStep()
            If poHistory.Count = 0 Then Exit Sub
            Dim oEntry() As Object = poHistory.Pop()
            ' The popped entry is not pushed again, so the page left by going back is dropped from
            ' the history.
            ShowStep(CType(oEntry(0), WizardStep), CStr(oEntry(1)), CStr(oEntry(2)))
        End Sub

        Private Sub ShowStep(ByVal oStep As WizardStep, ByVal strTitle As String, ByVal strDescription As String)
            ' A page gets its controller only once, so repeated showings reuse it.
            If oStep.StepController Is Nothing Then oStep.StepController = New StepController(Me)
            poStep = oStep
            pstrTitle = strTitle
            pstrDescription = strDescription
            lblTitle.Text = strTitle
            lblDescription.Text = strDescription
            ' Removes the previous page without disposing it, so Back re-adds the same control
            ' with its inputs intact.
            pnlStep.Controls.Clear()
            ' poStep is already set, so the check in ShowEnabledState passes for this controller.
            ShowEnabledState(oStep.StepController)
            ' Every WizardStep must be a Control; any other implementation fails this cast.
            Dim ctlStep As Control = CType(oStep, Control)
            pnlStep.Controls.Add(ctlStep)
            ' The page keeps its size; the dialog grows to fit it.
            Me.ClientSize = New Size(Math.Max(Me.ClientSize.Width, ctlStep.Width + 12), Math.Max(Me.ClientSize.Height, ctlStep.Height + 108))
        End Sub

        Friend Sub ShowEnabledState(ByVal oController As StepController)
            ' Ignores calls before any page is shown and calls from controllers of pages not on
            ' screen.
            If poStep Is Nothing OrElse poStep.StepController IsNot oController Then Exit Sub
            Dim enmState As StepController.EnableState = oController.EnabledState
            ' Each button follows its bit, e.g. state 3 (Previous Or Next) enables Back and Next
            ' and disables Cancel, OK and Help.
            cmdPrevious.Enabled = (enmState And StepController.EnableState.Previous) <> 0
            cmdNext.Enabled = (enmState And StepController.EnableState.Next) <> 0
            cmdCancel.Enabled = (enmState And StepController.EnableState.Cancel) <> 0
            cmdOK.Enabled = (enmState And StepController.EnableState.Finish) <> 0
            cmdHelp.Enabled = (enmState And StepController.EnableState.Help) <> 0
        End Sub

        Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
            ' The buttons only report the press; the page decides what happens through its
            ' StepController.
            poStep.HelpPressed()
        End Sub

        Private Sub cmdPrevious_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrevious.Click
            poStep.PreviousPressed()
        End Sub

        Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNext.Click
            poStep.NextPressed()
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            poStep.OkPressed()
        End Sub

        Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
            poStep.CancelPressed()
        End Sub
    End Class

End Namespace
