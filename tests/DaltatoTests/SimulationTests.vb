''' <summary>The rules Run simulation rests on: tornado effects, short outputs dropped, non-numeric outputs.</summary>
Public Class SimulationTests
    Inherits AddinHost

    <Fact>
    Public Sub TornadoEffectsAreTheChangesAtBothQuantilesAndFlagNonLinearity()
        Formulas("B1", "=NORMALRAND(10,2)", "B2", "=UNIFORMRAND(0,1)", "C1", "=2*B1", "D1", "=(B1-10)^2")
        Dim results = Simulate("C1:D1", "20")
        Dim effects = results.Select(Function(o) o.TornadoEffects.Single()).ToList()
        Assert.Equal({"Sheet1!B1", "Sheet1!B1"}, effects.Select(Function(t) t.CellName))
        Assert.Equal(-7.839855938, effects(0).Low, 6)
        Assert.Equal(7.839855938, effects(0).High, 6)
        Assert.False(effects(0).NonLinear)
        Assert.Equal(15.365835283, effects(1).Low, 6)
        Assert.Equal(15.365835283, effects(1).High, 6)
        Assert.True(effects(1).NonLinear)
    End Sub

    ''' <summary>Fewer than 10 values drop the output; a non-numeric output at the median stops the run. Either way the
    ''' sheet is recalculated at the end, so the random cells hold new draws, not their medians.</summary>
    <Theory>
    <InlineData("=B1*2", "9", "No valid data set generated during simulation. Please revise your model.")>
    <InlineData("=B1*A5", "100", "The output function(s) in 'Sheet1!C1' produce(s) non-numeric output. Please revise your model and/or list of outputs.")>
    Public Sub RunWithoutValidOutputSaysSo(output As String, iterations As String, message As String)
        Formulas("A5", "abc", "B1", "=NORMALRAND(10,2)", "C1", output)
        Assert.Empty(Simulate("C1", iterations))
        Assert.Equal(message, Seen.Last())
        Assert.NotEqual(10.0, Sheet.Range("B1").Value)
    End Sub

    <Fact>
    Public Sub IterationsWithANonNumericOutputAreLeftOutOfEveryOutput()
        Formulas("B1", "=NORMALRAND(10,2)", "C1", "=B1", "D1", "=1/BERNOUILLIRAND(0.95)")
        Dim results = Simulate("C1:D1", "200")
        Assert.InRange(results(0).RunNV.Length, 150, 199)
        Assert.Equal(results(0).RunNV.Length, results(1).RunNV.Length)
    End Sub
End Class
