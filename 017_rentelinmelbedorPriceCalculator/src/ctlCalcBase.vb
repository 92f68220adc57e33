''' <summary>
''' Wizard step that collects the base field and a percentage for the price calculation and stores
''' them on the shared oPriceCalc object. On load, when oPriceCalc.intType is 1, it shows the
''' price-list radio group in place of the master-data group, then fills the labels and sets the
''' wizard buttons. Each change of selection in either group reformats the labels through SetText.
''' NextPressed copies the selected button's text and Tag, plus the percentage as a factor, into
''' oPriceCalc and hands control to a new ctlRound step.
''' </summary>
Public Class ctlCalcBase
    Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep

    Private poStepController As rentelin.Framework.Windows.Forms.Wizard.StepController
    Private strCalcFieldNameText As String = ""
    Private strBaseFieldNameText As String = ""

    Private Sub ctlCalcBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If oPriceCalc.intType = 1 Then

            'rgbPriceList ist eine andere Radio Gruppe
            '-------------------------------------------------------
            rgbPriceList.Left = rgbMasterData.Left
            rgbPriceList.Visible = True
            rgbMasterData.Visible = False
            '-------------------------------------------------------

        End If

        Call SetText()
        Call EnableStates()
    End Sub

    Public Sub CancelPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.CancelPressed
        poStepController.Cancel()
    End Sub

    Public Sub HelpPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.HelpPressed
        'Hilfe 
    End Sub

    Public Sub NextPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.NextPressed

        ' intType 0 reads the master-data group; any other value reads the price-list group.
        If oPriceCalc.intType = 0 Then
            oPriceCalc.strBaseFieldNameView = rgbMasterData.CheckedRadioButton.Text
            ' The button's Tag holds the database field name, while its Text is the name shown to
            ' the user.
            oPriceCalc.strBaseFieldNameDB = rgbMasterData.CheckedRadioButton.Tag.ToString
        Else
            oPriceCalc.strBaseFieldNameView = rgbPriceList.CheckedRadioButton.Text
            oPriceCalc.strBaseFieldNameDB = rgbPriceList.CheckedRadioButton.Tag.ToString
        End If

        ' The percentage becomes a factor: "15" gives 0.15, and the fallback "100" gives 1.
        oPriceCalc.dblFactor = CDbl(txtPercent.Text) / 100

        Dim oCtl As ctlRound = New ctlRound

        ' A fresh ctlRound is created each time Next is pressed.
        Me.poStepController.SetNextStep(oCtl, "Rundungsbasis definieren", "")
    End Sub

    Public Sub OkPressed() Implements rentelin.Framework.Windows.Forms.Wizard.WizardStep.OkPressed
        'Ok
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
        ' OK stays disabled, so this step can only be left through Next, Previous or Cancel.
        poStepController.EnabledState = rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.CancelEnabled Or rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.NextEnabled Or rentelin.Framework.Windows.Forms.Wizard.StepController.EnableState.PreviousEnabled
    End Sub

    Private Sub SetText()

        ' The labels' designer text serves as a format template. It is captured only on the first
        ' call, so later calls format the original template instead of the already filled label
        ' text.
        If strCalcFieldNameText.Length = 0 Then
            strCalcFieldNameText = lblCalcFieldName.Text
            strBaseFieldNameText = lblBaseFieldName.Text
        End If

        If oPriceCalc.intType = 0 Then
            ' Updating strBaseFieldNameView here keeps the label in step with the current
            ' selection before Next is pressed.
            oPriceCalc.strBaseFieldNameView = rgbMasterData.CheckedRadioButton.Text
        Else
            oPriceCalc.strBaseFieldNameView = rgbPriceList.CheckedRadioButton.Text
        End If

        lblCalcFieldName.Text = String.Format(strCalcFieldNameText, oPriceCalc.strCalcFieldNameView)
        lblBaseFieldName.Text = String.Format(strBaseFieldNameText, oPriceCalc.strBaseFieldNameView)

    End Sub

    Private Sub rgbMasterData_CheckedIndexChanged(ByVal intIndex As Integer, ByVal rb As System.Windows.Forms.RadioButton) Handles rgbMasterData.CheckedIndexChanged
        Call SetText()
    End Sub

    Private Sub rgbPriceList_CheckedIndexChanged(ByVal intIndex As Integer, ByVal rb As System.Windows.Forms.RadioButton) Handles rgbPriceList.CheckedIndexChanged
        Call SetText()
    End Sub

    Private Sub txtPercent_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPercent.Leave
        If Not IsNumeric(txtPercent.Text) Then
            ' Non-numeric input falls back to 100, which NextPressed turns into a factor of 1.
            txtPercent.Text = "100"
        End If
    End Sub
End Class
