''' <summary>
''' Checks that frmMCResults and frmMCOutput compute and display the expected results, using fixed
''' OutputData built by the Output helper. Each form runs modally through Answer, which starts a
''' timer on the same message loop; the timer's action edits controls and clicks buttons while the
''' dialog is open. The test then checks the returned DialogResult and the state of the form or the
''' data.
''' </summary>
Public Class ResultsTests

    ' Shows the form modally; a timer on the same message loop answers it.
    Private Shared Function Answer(ByVal frm As Form, ByVal act As Action) As DialogResult
        Dim t As New Timer With {.Interval = 100}
        ' The handler stops the timer first, so the action runs once even if it triggers another
        ' modal loop.
        AddHandler t.Tick, Sub()
                               t.Stop()
                               act()
                           End Sub
        t.Start()
        ' ShowDialog blocks until act closes the form, and its result is what callers assert.
        Return frm.ShowDialog()
    End Function

    Private Shared Function Output(ByVal name As String) As MCmain.OutputData
        Return New MCmain.OutputData With {.Name = name, .Address = "Sheet1!" & name}
    End Function

    <Fact>
    Public Sub ResultsShowStatisticsOfTheSelectedOutputAndAskForTheDataCopy()
        Dim o As MCmain.OutputData = Output("B1")
        ' The values 1..100 give mean 50.5 and sample variance 100*101/12 = 841.667, as expected
        ' below.
        o.RunNV = New Extreme.Statistics.NumericalVariable(Enumerable.Range(1, 100).Select(Function(v) CDbl(v)).ToArray)
        o.NumberFormat = "0.000"
        ' LSL 10 leaves 9 values below it (9/100 = 90000 DPMO), and USL 95 leaves 5 above it
        ' (50000). Cp = 85/(6*29.011) = 0.49, and Cpk = 40.5/(3*29.011) = 0.47.
        o.LSL = 10 : o.Target = 50 : o.USL = 95
        o.TornadoEffects.Add(New MCmain.TornadoData With {.CellName = "A1", .Low = -1, .High = 1})
        o.TornadoEffects.Add(New MCmain.TornadoData With {.CellName = "A2", .Low = -5, .High = 2, .NonLinear = False})
        Dim frm As New frmMCResults(New List(Of MCmain.OutputData) From {o}, True)
        ' The constructor's True makes btnClose answer Yes, the result that asks for the data
        ' copy.
        Assert.Equal(DialogResult.Yes, Answer(frm, Sub() frm.btnClose.PerformClick()))
        Dim shown As String() = {frm.lblN.Text, frm.lblMean.Text, frm.lblStdev.Text, frm.lblVariance.Text, frm.lbl1stQuartile.Text,
            frm.lblMedian.Text, frm.lbl3rdQuartile.Text, frm.lblMaximum.Text, frm.lblKurtosis.Text, frm.lblLowerBound90.Text,
            frm.lblUpperBound95.Text, frm.lblLowerBound99.Text, frm.lblAD.Text, frm.lblPvalue.Text, frm.lblTarget.Text,
            frm.lblCp.Text, frm.lblCpk.Text, frm.lblDPMOLSL.Text, frm.lblDPMOUSL.Text, frm.lblDPMOtotal.Text}
        Assert.Equal({"100", "50.500", "29.011", "841.667", "25.750", "50.500", "75.250", "100.000", "-1.200", "5.950",
            "97.525", "1.495", "1.084", "0.007", "50.000", "0.49", "0.47", "90000", "50000", "140000"}, shown)
        ' A2 spans -5 to 2, wider than A1's -1 to 1, and is expected first, with its Low value
        ' shown in the output's "0.000" format.
        Assert.Equal("A2", frm.lvTornado.Items(0).Text)
        Assert.Equal("-5.000", frm.lvTornado.Items(0).SubItems(1).Text)
    End Sub

    <Fact>
    Public Sub ResultsCloseWithOkWithoutDataCopy()
        Dim o As MCmain.OutputData = Output("B1")
        o.RunNV = New Extreme.Statistics.NumericalVariable({1, 2, 3, 4, 5, 6, 7, 8, 9, 10})
        Dim frm As New frmMCResults(New List(Of MCmain.OutputData) From {o}, False)
        Assert.Equal(DialogResult.OK, Answer(frm, Sub() frm.Close()))
        ' The output has no limits here, so Cp shows "N/A".
        Assert.Equal("N/A", frm.lblCp.Text)
    End Sub

    <Fact>
    Public Sub OutputOkStoresEditsOfEachOutputAndAddsTheNewOne()
        Dim old As MCmain.OutputData = Output("B1")
        Dim added As MCmain.OutputData = Output("C1")
        Dim outputs As New List(Of MCmain.OutputData) From {old}
        ' The name and USL edits apply to the new output, because it is shown before old is
        ' selected.
        Dim frm As New frmMCOutput(outputs, added, -1)
        Assert.Equal(DialogResult.OK, Answer(frm, Sub()
                                                      frm.txtName.Text = "Profit"
                                                      frm.txtUSL.Text = "9.5"
                                                      frm.lstOutputs.SelectedItem = old
                                                      frm.txtLSL.Text = "2"
                                                      frm.btnOK.PerformClick()
                                                  End Sub))
        Assert.Equal({old, added}, outputs)
        Assert.Equal("Profit", added.Name)
        Assert.Equal(9.5, added.USL)
        ' The LSL typed after old was selected goes only to old, so added keeps no LSL.
        Assert.False(added.LSL.HasValue)
        Assert.Equal(2.0, old.LSL)
    End Sub

    <Fact>
    Public Sub OutputCancelChangesNothing()
        Dim old As MCmain.OutputData = Output("B1")
        old.LSL = 5
        Dim outputs As New List(Of MCmain.OutputData) From {old}
        Dim frm As New frmMCOutput(outputs, Output("C1"), -1)
        Assert.Equal(DialogResult.Cancel, Answer(frm, Sub()
                                                          frm.lstOutputs.SelectedItem = old
                                                          frm.txtLSL.Text = "7"
                                                          frm.btnCancel.PerformClick()
                                                      End Sub))
        ' After Cancel, the list is unchanged and old keeps its LSL of 5.
        Assert.Equal({old}, outputs)
        Assert.Equal(5.0, old.LSL)
    End Sub

End Class
