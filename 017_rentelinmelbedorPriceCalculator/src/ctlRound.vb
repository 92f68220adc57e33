' A wizard step where the user chooses, for each of five price bands, the digit to which prices
' are rounded, and sees a live sample of the result. On load it adds two grid styles, fills the
' sample grid and sets the wizard buttons. Clicking a digit cell stores a rounding position for
' that band in the shared oPriceCalc object and refreshes that row's preview, while the two radio
' groups set global rounding options and refresh every row. NextPressed writes the radio
' selections into oPriceCalc and chooses the next step from oPriceCalc.intType. StepController
' must be assigned before Load, because EnableStates uses it.
Imports System.Globalization

Public Class ctlRound
    Implements Framework.Windows.Forms.Wizard.WizardStep

    ''' <summary>
    ''' Controller passed in through the StepController property, and used for navigation and for
    ''' the button states.
    ''' </summary>
    Dim poStepController As Framework.Windows.Forms.Wizard.StepController

#Region " Steuerelemente "

#End Region

#Region "Eigenschaften"

#End Region

#Region "Ereignisse"

    ''' <summary>
    ''' The "Green" and "White" styles must exist before Fillfgd and the click handler, which look
    ''' them up by name.
    ''' </summary>
    Private Sub ctlRound_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim style As C1.Win.C1FlexGrid.CellStyle

        style = Me.fgdDigits.Styles.Add("Green")
        style.BackColor = Color.LightGreen

        style = Me.fgdDigits.Styles.Add("White")
        style.BackColor = Color.White

        Me.Fillfgd()
        EnableStates()
    End Sub

#End Region

#Region "Funktionen"

    Public Sub CancelPressed() Implements Framework.Windows.Forms.Wizard.WizardStep.CancelPressed
        Me.poStepController.Cancel()
    End Sub

    Public Sub HelpPressed() Implements Framework.Windows.Forms.Wizard.WizardStep.HelpPressed

    End Sub

    Public Sub NextPressed() Implements Framework.Windows.Forms.Wizard.WizardStep.NextPressed
        ' The radio values are copied again here because the change handlers only run when a
        ' selection changes, so an untouched group would otherwise leave oPriceCalc unset.
        oPriceCalc.blnRound5Base = optFiveEnd.Checked
        oPriceCalc.intRoundType = rgbRoundType.CheckedIndex

        ' intType 0 goes to the address selection step first; any other value goes straight to the
        ' preview, whose title comes from its Tag, which must not be Nothing.
        If oPriceCalc.intType = 0 Then
            Dim ctlWeiter As New ctlSelectAddress
            Me.poStepController.SetNextStep(ctlWeiter, "Aktualisierende Artikle bestimmen", "")
        Else
            Dim ctlVorschau As New ctlPreview
            Me.poStepController.SetNextStep(ctlVorschau, ctlVorschau.Tag.ToString, "Aktualisierungsvorschau")
        End If

    End Sub

    Public Sub OkPressed() Implements Framework.Windows.Forms.Wizard.WizardStep.OkPressed

    End Sub

    Public Sub PreviousPressed() Implements Framework.Windows.Forms.Wizard.WizardStep.PreviousPressed
        Me.poStepController.SetPreviousStep()
    End Sub

    Public Property StepController() As Framework.Windows.Forms.Wizard.StepController Implements Framework.Windows.Forms.Wizard.WizardStep.StepController
        Get
            Return poStepController
        End Get
        Set(ByVal Value As Framework.Windows.Forms.Wizard.StepController)
            poStepController = Value
        End Set
    End Property

    Private Sub EnableStates()
        ' Adds the three EnableState values so that Finish, Next and Previous are enabled
        ' together.
        poStepController.EnabledState = Framework.Windows.Forms.Wizard.StepController.EnableState.Finish + Framework.Windows.Forms.Wizard.StepController.EnableState.Next + Framework.Windows.Forms.Wizard.StepController.EnableState.Previous
    End Sub

    ''' <summary>
    ''' Grid layout: column 0 holds the band label, columns 1 to 5 the integer digits up to the
    ''' ten-thousands, column 6 the decimal separator, columns 7 and 8 the two decimals, column 9 a
    ''' sample price and column 10 its rounded preview. Each row fills only the digit columns its
    ''' band can reach; row 2 (&lt; 100), for example, writes "100" across columns 3 to 5.
    ''' </summary>
    Private Sub Fillfgd()
        Me.fgdDigits(0, 0) = "< 1 " + NumberFormatInfo.CurrentInfo.CurrencySymbol
        Me.fgdDigits(0, 5) = "1"
        Me.fgdDigits(0, 6) = NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator
        Me.fgdDigits(0, 7) = "0"
        Me.fgdDigits(0, 8) = "0"
        ' Column 9 holds a Double because the preview code reads it back with CDbl; the first
        ' preview in column 10 is a fixed value, not computed by GetRounded.
        Me.fgdDigits(0, 9) = 0.777
        Me.fgdDigits(0, 10) = (0.78).ToString("N")


        Me.fgdDigits(1, 0) = "< 10 " + NumberFormatInfo.CurrentInfo.CurrencySymbol
        Me.fgdDigits(1, 4) = "1"
        Me.fgdDigits(1, 5) = "0"
        Me.fgdDigits(1, 6) = NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator
        Me.fgdDigits(1, 7) = "0"
        Me.fgdDigits(1, 8) = "0"
        Me.fgdDigits(1, 9) = 7.777
        Me.fgdDigits(1, 10) = (7.78).ToString("N")

        Me.fgdDigits(2, 0) = "< 100 " + NumberFormatInfo.CurrentInfo.CurrencySymbol
        Me.fgdDigits(2, 3) = "1"
        Me.fgdDigits(2, 4) = "0"
        Me.fgdDigits(2, 5) = "0"
        Me.fgdDigits(2, 6) = NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator
        Me.fgdDigits(2, 7) = "0"
        Me.fgdDigits(2, 8) = "0"
        Me.fgdDigits(2, 9) = 77.777
        Me.fgdDigits(2, 10) = (77.78).ToString("N")

        Me.fgdDigits(3, 0) = "< 1000 " + NumberFormatInfo.CurrentInfo.CurrencySymbol
        Me.fgdDigits(3, 2) = "1"
        Me.fgdDigits(3, 3) = "0"
        Me.fgdDigits(3, 4) = "0"
        Me.fgdDigits(3, 5) = "0"
        Me.fgdDigits(3, 6) = NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator
        Me.fgdDigits(3, 7) = "0"
        Me.fgdDigits(3, 8) = "0"
        Me.fgdDigits(3, 9) = 777.777
        Me.fgdDigits(3, 10) = (777.78).ToString("N")

        Me.fgdDigits(4, 0) = ">= 1000 " + NumberFormatInfo.CurrentInfo.CurrencySymbol
        Me.fgdDigits(4, 1) = "1"
        Me.fgdDigits(4, 2) = "0"
        Me.fgdDigits(4, 3) = "0"
        Me.fgdDigits(4, 4) = "0"
        Me.fgdDigits(4, 5) = "0"
        Me.fgdDigits(4, 6) = NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator
        Me.fgdDigits(4, 7) = "0"
        Me.fgdDigits(4, 8) = "0"
        Me.fgdDigits(4, 9) = 7777.777
        Me.fgdDigits(4, 10) = (7777.78).ToString("N")

        ' Column widths are set only after all cells are filled so that they fit the content.
        fgdDigits.AutoSizeCols()

        ' Highlights the second decimal in every row as the initial choice. Only the colour is
        ' set; the oPriceCalc.intRound fields are not changed here.
        With Me.fgdDigits.GetCellRange(0, 8)
            .Style = Me.fgdDigits.Styles("Green")
        End With

        With Me.fgdDigits.GetCellRange(1, 8)
            .Style = Me.fgdDigits.Styles("Green")
        End With

        With Me.fgdDigits.GetCellRange(2, 8)
            .Style = Me.fgdDigits.Styles("Green")
        End With

        With Me.fgdDigits.GetCellRange(3, 8)
            .Style = Me.fgdDigits.Styles("Green")
        End With

        With Me.fgdDigits.GetCellRange(4, 8)
            .Style = Me.fgdDigits.Styles("Green")
        End With
    End Sub

    Private Sub fgdDigits_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fgdDigits.Click
        ' The row selects which band field is set. Col - 6 gives a signed position relative to the
        ' separator, e.g. row 1, column 4 stores -2 (tens) and column 8 stores 2 (second decimal).
        ' Clicks on the separator or on columns outside a band's digits leave without any change.
        Select Case Me.fgdDigits.Row
            Case 0
                Select Case Me.fgdDigits.Col
                    Case 5, 7, 8
                        oPriceCalc.intRound1 = Me.fgdDigits.Col - 6
                    Case 6
                        Exit Sub
                    Case Else
                        Exit Sub
                End Select
            Case 1
                Select Case Me.fgdDigits.Col
                    Case 4, 5, 7, 8
                        oPriceCalc.intRound10 = Me.fgdDigits.Col - 6
                    Case 6
                        Exit Sub
                    Case Else
                        Exit Sub
                End Select
            Case 2
                Select Case Me.fgdDigits.Col
                    Case 3, 4, 5, 7, 8
                        oPriceCalc.intRound100 = Me.fgdDigits.Col - 6
                    Case 6
                        Exit Sub
                    Case Else
                        Exit Sub
                End Select
            Case 3
                Select Case Me.fgdDigits.Col
                    Case 2, 3, 4, 5, 7, 8
                        oPriceCalc.intRound1000 = Me.fgdDigits.Col - 6
                    Case 6
                        Exit Sub
                    Case Else
                        Exit Sub
                End Select
            Case 4
                Select Case Me.fgdDigits.Col
                    Case 1, 2, 3, 4, 5, 7, 8
                        oPriceCalc.intRound1000up = Me.fgdDigits.Col - 6
                    Case 6
                        Exit Sub
                    Case Else
                        Exit Sub
                End Select
        End Select

        ' Resets columns 0 to 8 of the row to White and then marks the clicked cell Green, so only
        ' one cell per row stays highlighted; the sample and preview columns are left alone.
        With Me.fgdDigits.GetCellRange(Me.fgdDigits.Row, 0, Me.fgdDigits.Row, 8)
            .Style = Me.fgdDigits.Styles("White")
        End With

        With Me.fgdDigits.GetCellRange(Me.fgdDigits.Row, Me.fgdDigits.Col)
            .Style = Me.fgdDigits.Styles("Green")
        End With
        ' The preview is GetRounded applied to the sample in the second-to-last column; this
        ' relies on the grid having exactly 11 columns so that these are columns 9 and 10.
        Me.fgdDigits(Me.fgdDigits.Row, Me.fgdDigits.Cols.Count - 1) = oPriceCalc.GetRounded(CDbl(Me.fgdDigits(Me.fgdDigits.Row, Me.fgdDigits.Cols.Count - 2))).ToString("N")
    End Sub

    ''' <summary>
    ''' Recomputes all five previews after a global option changes, because that option affects
    ''' every band.
    ''' </summary>
    Private Sub ReCalcAll()
        Dim i As Integer

        For i = 0 To 4
            Me.fgdDigits(i, Me.fgdDigits.Cols.Count - 1) = oPriceCalc.GetRounded(CDbl(Me.fgdDigits(i, Me.fgdDigits.Cols.Count - 2))).ToString("N")
        Next
    End Sub

    ''' <summary>
    ''' optFiveEnd's Checked state becomes blnRound5Base, which affects every row, so all rows are
    ''' recomputed.
    ''' </summary>
    Private Sub RadioGroupBox2_CheckedIndexChanged(ByVal intIndex As Integer, ByVal rb As System.Windows.Forms.RadioButton) Handles RadioGroupBox2.CheckedIndexChanged
        oPriceCalc.blnRound5Base = optFiveEnd.Checked
        ReCalcAll()
    End Sub

    Private Sub rgbRoundType_CheckedIndexChanged(ByVal intIndex As Integer, ByVal rb As System.Windows.Forms.RadioButton) Handles rgbRoundType.CheckedIndexChanged
        ' The group's CheckedIndex is stored unchanged as intRoundType; NextPressed stores it the
        ' same way.
        oPriceCalc.intRoundType = rgbRoundType.CheckedIndex
        ReCalcAll()
    End Sub

#End Region

End Class
