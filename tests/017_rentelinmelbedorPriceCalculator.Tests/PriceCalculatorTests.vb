Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms
Imports rentelin.Framework.Data
Imports rentelin.melbedor.PriceCalculator
Imports rentelin.melbedor.Settings
Imports Xunit

' The program keeps its state in shared fields (Session, mdlMain), so its tests stay in this one class.
' Each starts on a fresh database from the schema and runs the program from its Main, while each idle
' turn of the message loop takes the next step of a script on the open form.
Public Class PriceCalculatorTests

    Public Sub New()
        ' Every test starts on a new temporary database file built from the schema. User 1 (anna)
        ' holds the StockAdjustment right and user 2 (bert) holds none. Stock types 100 (7.77) and
        ' 101 (20) are in category 10, and 102 (7) is in category 11. Price list 1 has items 1 and
        ' 2 priced 4.44 and 9.
        DataService.ConnectionSettings = New ConnectionSettings("localhost", Path.GetTempFileName(), "", "", 0)
        DataService.ExecuteNonQuery(File.ReadAllText("Schema.sql"))
        DataService.ExecuteNonQuery("INSERT INTO [User] VALUES (1, NULL, 'anna', 'A', 'Anna'), (2, NULL, 'bert', 'B', 'Bert');" &
            "INSERT INTO UserRight VALUES (1, 1, 'StockAdjustment');" &
            "INSERT INTO StockTypeCategoryParent VALUES (1, 'Licht', 1);" &
            "INSERT INTO StockTypeCategory VALUES (10, 1, 'Scheinwerfer', 1), (11, 1, 'Kabel', 2);" &
            "INSERT INTO StockType (IdStockType, Number, Caption, IdStockTypeCategory, LeasePrice) VALUES (100, 'A1', 'Spot', 10, 7.77), (101, 'A2', 'Fluter', 10, 20), (102, 'A3', 'Kabel', 11, 7);" &
            "INSERT INTO PriceList VALUES (1, 'Messe');" &
            "INSERT INTO PriceListItem VALUES (1, 1, 100, 100, 4.44), (2, 1, 102, 50, 9)")
        ' Session is shared across tests, so the logged-in user from an earlier test is cleared
        ' before Main runs.
        Session.PrgSet.oejLoggedUser = Nothing
    End Sub

    ''' <summary>
    ''' Runs Main with its own message loop and feeds the script to it. On each idle turn the last
    ''' open, visible form receives the next queued step. After a step fails, or when a form appears
    ''' with no step left, the exception is kept and every form from then on is closed so Main can
    ''' return. The exception is then rethrown here. Assert.Empty checks that every step was used.
    ''' </summary>
    Private Shared Sub Run(ByVal args() As String, ByVal ParamArray script() As Action(Of Form))
        Dim steps As New Queue(Of Action(Of Form))(script)
        Dim failure As Exception = Nothing
        Dim onIdle As EventHandler =
            Sub(sender, e)
                Dim frm As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault()
                ' Forms that are not visible yet, or no longer, are skipped until a later idle
                ' turn.
                If frm Is Nothing OrElse Not frm.Visible Then Exit Sub
                If failure Is Nothing Then
                    Try
                        If steps.Count = 0 Then Throw New InvalidOperationException("unexpected form " & frm.Text)
                        steps.Dequeue()(frm)
                        ' A step that succeeds leaves the form open, so the form's own buttons
                        ' decide what comes next; only the failure path closes the form.
                        Exit Sub
                    Catch ex As Exception
                        failure = ex
                    End Try
                End If
                frm.Close()
            End Sub
        AddHandler Application.Idle, onIdle
        Try
            mdlMain.Main(args)
        Finally
            RemoveHandler Application.Idle, onIdle
        End Try
        ' The exception is rethrown only after Main has returned and the handler is detached, so
        ' the test fails with the step's own error.
        If failure IsNot Nothing Then Throw failure
        Assert.Empty(steps)
    End Sub

    ''' <summary>
    ''' Depth-first search over the control tree using an explicit stack, starting with the form
    ''' itself. It returns the first control of type T it finds and throws, naming the form's
    ''' caption, when there is none.
    ''' </summary>
    Private Shared Function StepOf(Of T As Control)(ByVal frm As Form) As T
        Dim todo As New Stack(Of Control)(New Control() {frm})
        While todo.Count > 0
            Dim ctl As Control = todo.Pop()
            If TypeOf ctl Is T Then Return CType(ctl, T)
            For Each child As Control In ctl.Controls
                todo.Push(child)
            Next
        End While
        Throw New InvalidOperationException("no " & GetType(T).Name & " on " & frm.Text)
    End Function

    Private Shared Sub Press(ByVal frm As Form, ByVal strButton As String)
        ' Find searches all nested controls; indexing (0) throws when no control has that name.
        ' Enabled is asserted first, so a disabled button fails the test instead of the click
        ' silently having no effect.
        Dim cmd As Button = CType(frm.Controls.Find(strButton, True)(0), Button)
        Assert.True(cmd.Enabled, strButton & " enabled")
        cmd.PerformClick()
    End Sub

    ''' <summary>
    ''' Lists the preview grid's data rows, those after the fixed rows, as "col0:col4&gt;col5"
    ''' separated by spaces. In the tests this reads as id:old&gt;new, for example
    ''' "100:7.77&gt;8.5". InvariantCulture keeps "." as the decimal mark whatever the machine's
    ''' locale.
    ''' </summary>
    Private Shared Function Preview(ByVal frm As Form) As String
        Dim fgd As rentelin.Framework.Windows.Forms.CustomFlexGrid = StepOf(Of ctlPreview)(frm).fgd
        Dim lines As New List(Of String)
        For intRow As Integer = fgd.Rows.Fixed To fgd.Rows.Count - 1
            lines.Add(String.Format(CultureInfo.InvariantCulture, "{0}:{1}>{2}", fgd(intRow, 0), fgd(intRow, 4), fgd(intRow, 5)))
        Next
        Return String.Join(" ", lines)
    End Function

    Private Shared Function Price(ByVal strSql As String) As Double
        Return CDbl(DataService.ExecuteScalar(strSql))
    End Function

    <Fact>
    Public Sub MasterData_CategoryLeasePricePlusTenPercent_RoundedPerBand_UpdatesStockType()
        Dim strPreview As String = ""
        ' Trace: 7.77 × 110% = 8.547, rounded to one decimal for the band under 10, gives 8.5. 20
        ' × 110% = 22. Stock type 102 is in category 11, outside the chosen category, so it keeps
        ' 7.
        Run(New String() {"/iduser", "1"},
            Sub(f) Press(f, "cmdNext"),
            Sub(f) Press(f, "cmdNext"),
            Sub(f)
                StepOf(Of ctlPrice)(f).optLeasePrice.Checked = True
                Press(f, "cmdNext")
            End Sub,
            Sub(f)
                StepOf(Of ctlCalcBase)(f).optLeasePrice.Checked = True
                StepOf(Of ctlCalcBase)(f).txtPercent.Text = "110"
                Press(f, "cmdNext")
            End Sub,
            Sub(f)
                ' one decimal for prices under 10: the band's cell right of the separator
                Dim fgd As C1.Win.C1FlexGrid.C1FlexGrid = StepOf(Of ctlRound)(f).fgdDigits
                fgd.Select(1, 7)
                ' OnClick is protected, so it is invoked by reflection. The grid then handles the
                ' cell selected above as if it had been clicked.
                GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(fgd, New Object() {EventArgs.Empty})
                Press(f, "cmdNext")
            End Sub,
            Sub(f)
                With StepOf(Of ctlSelectAddress)(f)
                    ' Choosing index 1 with category 10 limits the run to stock types 100 and 101,
                    ' as the preview below shows.
                    .RadioGroupBox1.CheckedIndex = 1
                    .CtlcboStockTypeCategory2.intSelectedId = 10
                    .CtlcboStockTypeCategory2.blnChildCatSelected = True
                End With
                Press(f, "cmdNext")
            End Sub,
            Sub(f)
                strPreview = Preview(f)
                Press(f, "cmdNext")
            End Sub,
            Sub(f) Press(f, "cmdOK"))

        Assert.Equal("100:7.77>8.5 101:20>22", strPreview)
        Assert.Equal(8.5, Price("SELECT LeasePrice FROM StockType WHERE IdStockType = 100"))
        Assert.Equal(22, Price("SELECT LeasePrice FROM StockType WHERE IdStockType = 101"))
        Assert.Equal(7, Price("SELECT LeasePrice FROM StockType WHERE IdStockType = 102"))
    End Sub

    <Fact>
    Public Sub SelectAddress_FilterBecomesWhereClause_AllArticlesAfterBackClearsIt()
        Dim strFiltered As String = "", strAll As String = ""
        Dim chooseArticles As Func(Of Integer, Action(Of Form)) =
            Function(intIndex) Sub(f)
                                   StepOf(Of ctlSelectAddress)(f).RadioGroupBox1.CheckedIndex = intIndex
                                   StepOf(Of ctlSelectAddress)(f).CtlCustomSearch1.strActWhereClause = "StockType.Caption = 'Spot'"
                                   Press(f, "cmdNext")
                               End Sub
        Run(New String() {"/iduser", "1"},
            Sub(f) Press(f, "cmdNext"), Sub(f) Press(f, "cmdNext"), Sub(f) Press(f, "cmdNext"), Sub(f) Press(f, "cmdNext"), Sub(f) Press(f, "cmdNext"),
            chooseArticles(2),
            Sub(f)
                strFiltered = Preview(f)
                ' Previous goes back to the selection step on the same form, so the next queued
                ' step runs there again.
                Press(f, "cmdPrevious")
            End Sub,
            chooseArticles(0),
            Sub(f)
                strAll = Preview(f)
                Press(f, "cmdCancel")
            End Sub)

        Assert.Equal("100:0>0", strFiltered)
        ' With index 0 the where clause from the first pass no longer narrows the list, and all
        ' three stock types appear.
        Assert.Equal("100:0>0 101:0>0 102:0>0", strAll)
    End Sub

    <Fact>
    Public Sub PriceList_LeasePricePlusFiftyPercent_UpdatesPriceListItems()
        Dim strPreview As String = ""
        Run(New String() {"/iduser", "1"},
            Sub(f) Press(f, "cmdNext"),
            Sub(f)
                StepOf(Of ctlType)(f).optPriceList.Checked = True
                Press(f, "cmdNext")
            End Sub,
            Sub(f) Press(f, "cmdNext"),
            Sub(f)
                StepOf(Of ctlCalcBase)(f).txtPercent.Text = "150"
                Press(f, "cmdNext")
            End Sub,
            Sub(f) Press(f, "cmdNext"),
            Sub(f)
                strPreview = Preview(f)
                Press(f, "cmdNext")
            End Sub,
            Sub(f) Press(f, "cmdOK"))

        ' Trace with 150%: 4.44 × 1.5 = 6.66 and 9 × 1.5 = 13.5. The stock type's own price of
        ' 7.77 stays unchanged, since only price list items are written.
        Assert.Equal("1:4.44>6.66 2:9>13.5", strPreview)
        Assert.Equal(6.66, Price("SELECT LeasePrice FROM PriceListItem WHERE IdPriceListItem = 1"))
        Assert.Equal(13.5, Price("SELECT LeasePrice FROM PriceListItem WHERE IdPriceListItem = 2"))
        Assert.Equal(7.77, Price("SELECT LeasePrice FROM StockType WHERE IdStockType = 100"))
    End Sub

    <Fact>
    Public Sub WithoutPriceLists_NextOnThePriceListOptionStaysOnTheStep()
        ' With no price lists, Next on the price-list option keeps the wizard on the type step.
        ' That is why this one step chooses twice, and why the master-data choice then moves on to
        ' the price step.
        DataService.ExecuteNonQuery("DELETE FROM PriceList")
        Run(New String() {"/iduser", "1"},
            Sub(f) Press(f, "cmdNext"),
            Sub(f)
                StepOf(Of ctlType)(f).optPriceList.Checked = True
                Press(f, "cmdNext")
                StepOf(Of ctlType)(f).optMasterData.Checked = True
                Press(f, "cmdNext")
            End Sub,
            Sub(f)
                ' StepOf throws when ctlPrice is missing, and that is the whole check for this
                ' step.
                StepOf(Of ctlPrice)(f)
                Press(f, "cmdCancel")
            End Sub)
    End Sub

    <Fact>
    Public Sub WithoutUserOrRight_TheProgramStopsBeforeTheWizard()
        Dim strForms As String = ""
        ' Records the type name of each form that appears and closes it, so Main ends after every
        ' form.
        Dim close As Action(Of Form) =
            Sub(f)
                strForms &= f.GetType().Name & ";"
                f.Close()
            End Sub
        ' No arguments shows the login form. User 2 lacks the right, and exactly one form is
        ' recorded for that run as well, so two names in total and no Wizard.
        Run(New String() {}, close)
        Run(New String() {"/iduser", "2"}, close)

        Assert.StartsWith("frmUserLogin;", strForms)
        Assert.DoesNotContain("Wizard", strForms)
        ' The string ends with ";", so the number of parts minus one equals the number of recorded
        ' forms.
        Assert.Equal(2, strForms.Split(";"c).Length - 1)
    End Sub

    <Fact>
    Public Sub Login_KnownNameOpensTheWizard_UnknownNameIsRefused()
        Dim strWizard As String = ""
        ' "nobody" is refused and the form that follows is closed; the login form then returns,
        ' and "anna" opens the Wizard. The logged-in user ID of 1 matches anna's row.
        Run(New String() {},
            Sub(f)
                StepOf(Of TextBox)(CType(f, frmUserLogin)).Text = "nobody"
                f.AcceptButton.PerformClick()
            End Sub,
            Sub(f) f.Close(),
            Sub(f)
                StepOf(Of TextBox)(CType(f, frmUserLogin)).Text = "anna"
                f.AcceptButton.PerformClick()
            End Sub,
            Sub(f)
                strWizard = f.GetType().Name
                Press(f, "cmdCancel")
            End Sub)

        Assert.Equal("Wizard", strWizard)
        Assert.Equal(1, Session.PrgSet.oejLoggedUser.ID)
    End Sub

    <Fact>
    Public Sub GetRounded_DigitsPerBand_RoundingType_EndingOnFive()
        Dim oCalc As New PriceCalc
        ' With default settings 7.777 becomes 7.78. Setting intRound10 to 0 gives 8 for values
        ' under 10. With intRound1000 at -2, 777.777 gives 780, while 77.777 in a lower band keeps
        ' two decimals. With intRound1000up at 0, the midpoint 1234.5 gives 1235, not the banker's
        ' 1234.
        Assert.Equal(7.78, oCalc.GetRounded(7.777))
        oCalc.intRound10 = 0
        Assert.Equal(8, oCalc.GetRounded(7.777))
        oCalc.intRound1000 = -2
        Assert.Equal(780, oCalc.GetRounded(777.777))
        Assert.Equal(77.78, oCalc.GetRounded(77.777))
        oCalc.intRound1000up = 0
        Assert.Equal(1235, oCalc.GetRounded(1234.5))

        ' intRoundType 1 rounds up (7.2 to 8) and 2 rounds down (7.9 to 7).
        oCalc.intRoundType = 1
        Assert.Equal(8, oCalc.GetRounded(7.2))
        oCalc.intRoundType = 2
        Assert.Equal(7, oCalc.GetRounded(7.9))

        oCalc.intRoundType = 0
        oCalc.intRound10 = 2
        ' blnRound5Base rounds to steps ending in 5: 7.74 becomes 7.75 and 7.777 becomes 7.80 at
        ' two decimals. Rounding up, 7.71 becomes 7.75, and with no decimals 3.2 becomes 5.
        oCalc.blnRound5Base = True
        Assert.Equal(7.75, oCalc.GetRounded(7.74))
        Assert.Equal(7.8, oCalc.GetRounded(7.777))
        oCalc.intRoundType = 1
        Assert.Equal(7.75, oCalc.GetRounded(7.71))
        oCalc.intRound10 = 0
        Assert.Equal(5, oCalc.GetRounded(3.2))
    End Sub
End Class
