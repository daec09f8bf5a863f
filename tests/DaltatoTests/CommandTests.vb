''' <summary>Each ribbon command of the add-in, clicked as the host joins it, its dialogs answered.</summary>
Public Class CommandTests
    Inherits AddinHost

    ''' <summary>
    ''' Ribbon finds the tab by this caption, and First throws when no tab matches, so the lookup
    ''' itself fails the test if the tab carries another caption.
    ''' </summary>
    <Fact>
    Public Sub AddinInitializeCaptionsTheTabByExcelsVersion()
        Assert.Equal("SIX SIGMA TOOLS", Ribbon(Of ADXRibbonTab)("SIX SIGMA TOOLS").Caption)
    End Sub

    <Fact>
    Public Sub EachRandomInputButtonBeginsItsFunctionInTheWizard()
        Dim begun As New List(Of String)
        For Each button In Ribbon(Of ADXRibbonMenu)("Random input").Controls.OfType(Of ADXRibbonButton)()
            ' Each wizard button writes the start of its formula into the active cell before its
            ' dialog shows; the answer reads that text while the dialog is still open and then
            ' cancels it, so no formula is completed.
            Click(button.Caption, Sub(f)
                                      begun.Add(CStr(App.ActiveCell.Formula))
                                      f.DialogResult = DialogResult.Cancel
                                  End Sub)
        Next
        ' There is one "=NAME(" entry for each function descriptor the XLL registers; comparing
        ' both lists sorted ignores menu order but still fails on a missing, extra or repeated
        ' button.
        Dim names = Xll.GetContainer().Components.OfType(Of ADXExcelFunctionDescriptor)().Select(Function(d) "=" & d.FunctionName & "(")
        Assert.Equal(names.OrderBy(Function(n) n), begun.OrderBy(Function(n) n))
        ' Filling Probability and pressing OK completes the formula with that argument, and a
        ' Bernoulli cell can only hold 0 or 1.
        Click("Bernoulli distribution", Sub(f)
                                            Part(Of Control)(f, "Probability").Text = "0.3"
                                            Press(f, "OK")
                                        End Sub)
        Assert.Equal("=BERNOUILLIRAND(0.3)", App.ActiveCell.Formula)
        Assert.Contains(CDbl(App.ActiveCell.Value), {0.0, 1.0})
    End Sub

    <Fact>
    Public Sub IdentifyDistributionFitsTheSelectedNumbers()
        For i = 1 To 20
            ' The values run 101.25, 104.25, 100.25 and so on (i = 1, 2, 3 gives i Mod 3 of 1, 2,
            ' 0), and the "0" format shows them rounded, so data(0) = 101.25 proves the form reads
            ' the stored numbers, not the displayed text.
            Sheet.Range("D" & i).Value = 100.25 + i * (i Mod 3)
        Next
        Sheet.Range("D1:D20").NumberFormat = "0"
        Sheet.Range("D1:D20").Select()
        Dim data As Double() = Nothing
        Click("Identify distribution", Sub(f)
                                           data = CType(f, MonteCarlo.frmIddist).Data.ToArray
                                           Press(f, "btnClose")
                                       End Sub)
        Assert.Equal(20, data.Length)
        Assert.Equal(100.25 + 1, data(0))
    End Sub

    <Fact>
    Public Sub IdentifyDistributionWithoutNumbersSaysSo()
        Formulas("A1", "text", "A2", "more text")
        Click("Identify distribution", Sub(f)
                                           ' Two windows open here: the range prompt, captioned
                                           ' like the command, and then the message box; the
                                           ' caption test keeps the answer off the message box,
                                           ' which Click itself closes with OK.
                                           If f.Text = "Identify distribution" Then
                                               Part(Of Control)(f, "Input").Text = "A1:A2"
                                               Press(f, "OK")
                                           End If
                                       End Sub)
        ' The prompt is a plain Form, so Seen holds its type name, followed by the message box
        ' text.
        Assert.Equal({"Form", "Not enough data to fit a distribution."}, Seen)
    End Sub

    <Fact>
    Public Sub AddOutputListsOneCellOrEachFormulaOfTheSelection()
        Formulas("B1", "=NORMALRAND(0,1)", "C1", "=B1*2", "C2", "=B1+1", "C3", "5")
        Dim listed As New List(Of String)
        Dim answer = Sub(f As Form)
                         listed.Add(String.Join(",", Part(Of ListBox)(f, "lstOutputs").Items.Cast(Of Object)()))
                         Press(f, "btnOK")
                     End Sub
        Sheet.Range("C1").Select()
        Click("Add output", answer)
        ' The output list is kept between clicks: C1 is already listed and is not added twice, and
        ' C3 holds a constant rather than a formula, so only C2 joins it.
        Sheet.Range("C1:C3").Select()
        Click("Add output", answer)
        Assert.Equal({"Sheet1!C1", "Sheet1!C1,Sheet1!C2"}, listed)
    End Sub

    <Fact>
    Public Sub ClearOutputListLeavesNoOutputToSimulate()
        Formulas("B1", "=NORMALRAND(0,1)", "C1", "=B1*2")
        Sheet.Range("C1").Select()
        Click("Add output", Sub(f) Press(f, "btnOK"))
        ' Answering OK to the confirmation empties the list, so the run that follows stops with a
        ' message instead of simulating.
        Click("Clear list of output cells", Sub(f) f.DialogResult = DialogResult.OK)
        Click("Run simulation")
        Assert.Equal({"frmMCOutput", "Clear the list of output cells?", "At least one output cell must be specified before running the simulation."}, Seen)
    End Sub

    <Fact>
    Public Sub OptionsAreSavedInTheSettings()
        Click("Monte Carlo options", Sub(f)
                                         Part(Of Control)(f, "txtSeedValue").Text = "99"
                                         Part(Of RadioButton)(f, "radioUseOwnSeed").Checked = True
                                         Part(Of RadioButton)(f, "radioExecuteBefore").Checked = True
                                         Part(Of CheckBox)(f, "chkCopySimData").Checked = True
                                         Press(f, "btnOK")
                                     End Sub)
        Dim shown As String = Nothing
        ' Reopening the dialog must show the saved values; the Booleans join as True, and Cancel
        ' leaves the saved settings as they were.
        Click("Monte Carlo options", Sub(f)
                                         shown = String.Join("|", Part(Of Control)(f, "txtSeedValue").Text,
                                                             Part(Of RadioButton)(f, "radioUseOwnSeed").Checked,
                                                             Part(Of RadioButton)(f, "radioExecuteBefore").Checked,
                                                             Part(Of CheckBox)(f, "chkCopySimData").Checked)
                                         Press(f, "btnCancel")
                                     End Sub)
        Assert.Equal("99|True|True|True", shown)
    End Sub

    <Fact>
    Public Sub OptionsSetTheSeedNowAndTheMedianMode()
        Formulas("B1", "=NORMALRAND(10,2)")
        Dim values As New List(Of Object)
        Click("Monte Carlo options", Sub(f)
                                         Part(Of Control)(f, "txtSeedValue").Text = "5"
                                         ' Pressing Set seed now twice with the same seed gives B1
                                         ' the same draw both times; choosing the median radio
                                         ' puts B1 at its median, 10 for NORMALRAND(10,2), without
                                         ' pressing OK.
                                         Press(f, "btnSetSeedNow")
                                         values.Add(Sheet.Range("B1").Value)
                                         Press(f, "btnSetSeedNow")
                                         values.Add(Sheet.Range("B1").Value)
                                         Part(Of RadioButton)(f, "radioSetToMedian").Checked = True
                                         values.Add(Sheet.Range("B1").Value)
                                         Press(f, "btnCancel")
                                     End Sub)
        Assert.Equal(values(0), values(1))
        Assert.Equal(10.0, values(2))
        ' Cancelling the dialog must leave the functions drawing at random again.
        Assert.True(XLLRandomNumbers.GenerateRandom)
    End Sub

    <Fact>
    Public Sub RunSimulationShowsResultsAndCopiesTheData()
        Formulas("B1", "=NORMALRAND(10,2)", "C1", "=B1*2")
        Dim progress As Boolean
        ' The flag is set once any recalculation runs while a progress form is visible; OrElse
        ' keeps it true after the form closes.
        AddHandler App.AfterCalculate, Sub() progress = progress OrElse Application.OpenForms.OfType(Of frmMCProgress)().Any(Function(f) f.Visible)
        Dim results = Simulate("C1", "200", True)
        Assert.True(progress)
        Assert.Equal(200, results.Single().RunNV.Length)
        Assert.Equal({"frmMCOptions", "frmMCOutput", "frmMCResults"}, Seen)
        ' Copying the data adds one sheet and activates it, with the output's name in A1 and the
        ' 200 draws below it, so the last draw, RunNV(199), lands in A201.
        Assert.Equal(2, App.Worksheets.Count)
        Assert.Equal("Sheet1!C1", App.ActiveSheet.Range("A1").Value)
        Assert.Equal(results(0).RunNV(199), App.ActiveSheet.Range("A201").Value)
    End Sub

    <Fact>
    Public Sub RunSimulationAsksForNumericIterations()
        Formulas("B1", "=NORMALRAND(10,2)", "C1", "=B1*2")
        Simulate("C1", "many")
        ' The text many cannot be read as an iteration count, so the last window seen is this
        ' prompt.
        Assert.Equal("Please specify the number of iterations for the simulation.", Seen.Last())
    End Sub

    <Fact>
    Public Sub AboutShowsTheAddinsTitleAndVersion()
        Dim about As MonteCarlo.frmAbout = Nothing
        Click("About Six Sigma Toolbox", Sub(f)
                                             about = CType(f, MonteCarlo.frmAbout)
                                             Press(f, "btnOK")
                                         End Sub)
        Assert.Equal({"Six Sigma Toolbox", "Version 1.0.0.0"}, {about.Title, about.Version})
    End Sub

    <Fact>
    Public Sub SendFeedbackOpensTheMailForm()
        ' Closing the mail form directly ends the click, and Seen holds only its type name.
        Click("Send us feedback", Sub(f) f.Close())
        Assert.Equal({"frmSendEmail"}, Seen)
    End Sub

    <Fact>
    Public Sub UpdateOnlineSaysThisInstallCannotBeUpdated()
        ' With no answer given, Click closes the message box with OK, so its text is the only
        ' window seen.
        Click("Update the software online")
        Assert.Equal({"This version of the software cannot be updated online."}, Seen)
    End Sub
End Class
