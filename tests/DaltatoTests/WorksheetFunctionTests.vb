''' <summary>The 33 worksheet functions through formulas of the Excel stand-in, in their three modes.</summary>
Public Class WorksheetFunctionTests
    ''' <summary>
    ''' These are written to B1:B34 in this order: the first 32 are random cells read by Values, B33
    ''' runs a macro, and B34 has a negative spread and shows #VALUE!; SAMPLEFROMRANGE and
    ''' USERDEFINEDRAND read the D and E columns filled in the constructor.
    ''' </summary>
    Private Shared ReadOnly Formulas As String() = {
        "=UNIFORMRAND(10,20)", "=NORMALRAND(10,2)", "=EXPONENTIALRAND(2,5)", "=LOGLOGISTICRAND(1,2,3)", "=LOGISTICRAND(1,2)",
        "=CHISQUARERAND(3)", "=DISCRETEUNIFORMRAND(1,6)", "=BERNOUILLIRAND(0.3)", "=BINOMIALRAND(10,0.4)", "=HYPERGEOMETRICRAND(50,10,5)",
        "=POISSONRAND(2)", "=BETARAND(2,3)", "=CAUCHYRAND(3,2)", "=GAMMARAND(2,3,1)", "=TRIANGULARRAND(0,2,10)", "=SAMPLEFROMRANGE(D1:D5)",
        "=NEGATIVEBINOMIALRAND(3,0.4)", "=GEOMETRICRAND(0.3)", "=LOGNORMALRAND(0,0.5,1)", "=WEIBULLRAND(2,3,1)", "=FRAND(3,5)",
        "=STUDENTTRAND(4)", "=LAPLACERAND(3,2)", "=ERLANGRAND(2,3)", "=GENERALIZEDPARETORAND(0.5,2,1)", "=GUMBELRAND(2,1)",
        "=INVERSEGAUSSIANRAND(2,1)", "=MAXWELLRAND(2)", "=RALEIGHRAND(2)", "=DISCRETETRIANGULARRAND(1,3,6)", "=USERDEFINEDRAND(D1:E5)",
        "=PERTRAND(0,2,10)", "=RUNMACRO(""Macro1"")", "=NORMALRAND(10,-1)"}
    Private ReadOnly App As New Excel.Application()
    Private ReadOnly Sheet As Excel.Worksheet = App.ActiveSheet

    ''' <summary>
    ''' These settings are shared rather than per instance, and other tests change them, so each
    ''' test starts in draw mode with nothing recorded and no cell flipped.
    ''' </summary>
    Public Sub New()
        XLLRandomNumbers.GenerateRandom = True
        XLLRandomNumbers.RecordCells = False
        XLLRandomNumbers.FlipCell = -1
        XLLRandomNumbers.Cells.Clear()
        XLLRandomNumbers.Macros.Clear()
        Call New AddinModule().ConnectToHost(App)
        Call New XLLRandomNumbers().ConnectToHost(App)
        ' With manual calculation, cells change only when Values calls Calculate, so two reads can
        ' be compared.
        App.Calculation = Excel.XlCalculation.xlCalculationManual
        For i = 1 To 5
            Sheet.Range("D" & i).Value = i
            ' E1:E5 becomes 1, 2, 3, 2, 1, giving weights for the values 1 to 5 in column D.
            Sheet.Range("E" & i).Value = 3 - Math.Abs(3 - i)
        Next
        For i = 0 To Formulas.Length - 1
            Sheet.Range("B" & (i + 1)).Formula = Formulas(i)
        Next
    End Sub

    ''' <summary>The values of the 32 random cells B1:B32.</summary>
    Private Function Values() As Double()
        App.Calculate()
        Return Enumerable.Range(1, 32).Select(Function(r) CDbl(Sheet.Range("B" & r).Value)).ToArray()
    End Function

    <Fact>
    Public Sub DrawMode()
        RandomNumbers.SetRandomSeed(7)
        Dim first = Values()
        Assert.InRange(first(0), 10, 20)
        Assert.Equal("Run: Macro1", Sheet.Range("B33").Value)
        Assert.Equal("Macro1", App.LastRunMacro)
        Assert.Equal("#VALUE!", Sheet.Range("B34").Value)
        ' A second calculation continues the sequence, so the draws differ until the seed is set
        ' again.
        Assert.NotEqual(first, Values())
        RandomNumbers.SetRandomSeed(7)
        Assert.Equal(first, Values())
    End Sub

    <Fact>
    Public Sub RecordMode()
        XLLRandomNumbers.GenerateRandom = False
        XLLRandomNumbers.RecordCells = True
        Sheet.Range("B2").NumberFormat = "0.0"
        Dim medians = Values()
        Assert.Equal("0.0", XLLRandomNumbers.Cells(1).NumberFormat)
        ' Recording lists each function cell as an R1C1 address in row order, covering every row
        ' except 33, whose macro goes to Macros instead; Cells(1) is B2, which keeps its 0.0
        ' format.
        Assert.Equal(Enumerable.Range(1, 34).Where(Function(r) r <> 33).Select(Function(r) "[Book1]Sheet1!R" & r & "C2"), XLLRandomNumbers.Cells.Select(Function(c) c.Address))
        Assert.Equal({"Macro1"}, XLLRandomNumbers.Macros)
        ' The medians are 15 for UNIFORMRAND(10,20), 10 for NORMALRAND(10,2), 3 for
        ' DISCRETEUNIFORMRAND(1,6) and 3 for LAPLACERAND(3,2).
        Assert.Equal({15.0, 10, 3, 3}, {medians(0), medians(1), medians(6), medians(22)})
        Assert.Equal(medians, Values().Take(32))
    End Sub

    <Fact>
    Public Sub FlipMode()
        XLLRandomNumbers.GenerateRandom = False
        XLLRandomNumbers.RecordCells = True
        Dim medians = Values()
        ' Recording stops so the list keeps its first-pass order; FlipCell then names the recorded
        ' cell that takes the 0.975 quantile while all others stay at their median.
        XLLRandomNumbers.RecordCells = False
        XLLRandomNumbers.Percentil = 0.975
        For i = 0 To 31
            XLLRandomNumbers.FlipCell = i
            Dim flipped = Values()
            ' The row is read from the address, so R2C2 gives row 2 and index 1; only indices 0 to
            ' 31 are flipped, covering B1:B32, and the failing formula is passed as the assertion
            ' message.
            Dim row = CInt(Regex.Match(XLLRandomNumbers.Cells(i).Address, "R(\d+)C").Groups(1).Value) - 1
            For r = 0 To 31
                If r = row Then Assert.True(flipped(r) > medians(r), Formulas(r)) Else Assert.Equal(medians(r), flipped(r))
            Next
        Next
    End Sub
End Class
