''' <summary>The rules the worksheet functions rest on: each law's quantile, the argument checks, the seed.</summary>
Public Class RandomNumbersTests

    ''' <summary>
    ''' Invokes the public method of this name with no instance, so the method must be Shared; the
    ''' result stays Object because the functions can return an Excel error value instead of a
    ''' number.
    ''' </summary>
    Private Shared Function Calc(name As String, args As Object()) As Object
        Return GetType(RandomNumbers).GetMethod(name).Invoke(Nothing, args)
    End Function

    ''' <summary>Rows by group: the normal family, scale laws, location-scale laws, laws on an interval, discrete laws.</summary>
    <Theory>
    <InlineData("NORMALRAND", 13.919927969, 10, 2, 0.975)>
    <InlineData("LOGNORMALRAND", 12.099071384, 0, 1, 5, 0.975)>
    <InlineData("STUDENTTRAND", 12.706204736, 1, 0.975)>
    <InlineData("CHISQUARERAND", 1.386294361, 2, 0.5)>
    <InlineData("FRAND", 3.0, 2, 2, 0.75)>
    <InlineData("EXPONENTIALRAND", 6.386294361, 2, 5, 0.5)>
    <InlineData("GAMMARAND", 4.386294361, 2, 1, 3, 0.5)>
    <InlineData("ERLANGRAND", 1.386294361, 1, 2, 0.5)>
    <InlineData("WEIBULLRAND", 3.497663833, 2, 3, 1, 0.5)>
    <InlineData("RALEIGHRAND", 1.177410023, 1, 0.5)>
    <InlineData("MAXWELLRAND", 1.538172254, 1, 0.5)>
    <InlineData("LOGISTICRAND", 3.197224577, 1, 2, 0.75)>
    <InlineData("LOGLOGISTICRAND", 19.0, 1, 2, 0.5, 0.75)>
    <InlineData("LAPLACERAND", 4.386294361, 3, 2, 0.75)>
    <InlineData("CAUCHYRAND", 5.0, 3, 2, 0.75)>
    <InlineData("GUMBELRAND", 1.733025841, 2, 1, 0.5)>
    <InlineData("GENERALIZEDPARETORAND", 5.0, 0.5, 2, 1, 0.75)>
    <InlineData("INVERSEGAUSSIANRAND", 0.804339041, 2, 1, 0.5)>
    <InlineData("UNIFORMRAND", 12.5, 10, 20, 0.25)>
    <InlineData("TRIANGULARRAND", 1.414213562, 0, 2, 10, 0.1)>
    <InlineData("BETARAND", 0.5, 2, 1, 0.25)>
    <InlineData("PERTRAND", 1.294494367, 0, 0, 10, 0.5)>
    <InlineData("BERNOUILLIRAND", 1.0, 0.3, 0.8)>
    <InlineData("BINOMIALRAND", 5.0, 10, 0.5, 0.5)>
    <InlineData("GEOMETRICRAND", 2.0, 0.5, 0.8)>
    <InlineData("NEGATIVEBINOMIALRAND", 2.0, 2, 0.5, 0.6)>
    <InlineData("HYPERGEOMETRICRAND", 2.0, 50, 10, 5, 0.8)>
    <InlineData("POISSONRAND", 2.0, 2, 0.5)>
    <InlineData("DISCRETEUNIFORMRAND", 4.0, 1, 6, 0.55)>
    <InlineData("DISCRETETRIANGULARRAND", 3.0, 1, 1, 5, 0.75)>
    Public Sub QuantileOfEachLaw(name As String, expected As Double, ParamArray args As Object())
        ' The last argument is the probability at which the quantile is taken, and 6 is the number
        ' of decimal places compared; for example, UNIFORMRAND(10, 20, 0.25) gives 10 + 0.25 × 10
        ' = 12.5, and NORMALRAND(10, 2, 0.975) gives 10 + 2 × 1.959963985 = 13.919927969.
        Assert.Equal(expected, CDbl(Calc(name, args)), 6)
    End Sub

    <Fact>
    Public Sub QuantilesOfGivenValues()
        ' The cumulative weights 0.2, 0.7 and 1.0 put 0.75 in the third bucket, which is reported
        ' as 2; the range sample sorts to 1 through 5 and takes its middle value, 3, at 0.5.
        Assert.Equal(2, CInt(RandomNumbers.USERDEFINEDRAND({0.2, 0.5, 0.3}, 0.75)))
        Assert.Equal(3.0, CDbl(RandomNumbers.SAMPLEFROMRANGE({5.0, 1, 4, 2, 3}, 0.5)))
    End Sub

    <Theory>
    <InlineData("NORMALRAND", 10, -1)>
    <InlineData("NORMALRAND", "abc", 1)>
    <InlineData("UNIFORMRAND", 2, 1)>
    <InlineData("DISCRETEUNIFORMRAND", 3, 3)>
    <InlineData("BERNOUILLIRAND", 1)>
    <InlineData("HYPERGEOMETRICRAND", 10, 10, 5)>
    <InlineData("TRIANGULARRAND", 0, 11, 10)>
    <InlineData("GENERALIZEDPARETORAND", -0.5, 1, 0)>
    <InlineData("ERLANGRAND", 0.4, 1)>
    <InlineData("NORMALRAND", 0, 1, 1.5)>
    Public Sub BadArgumentsGiveValueError(name As String, ParamArray args As Object())
        Dim method = GetType(RandomNumbers).GetMethod(name)
        ' Missing trailing parameters are padded with 0.0 so Invoke gets the full count; each row
        ' breaks one check, such as a negative spread, text for a number, reversed or equal
        ' bounds, or a probability of 1.5, and the function must return the error value rather
        ' than throw.
        Dim full = args.Concat(Enumerable.Repeat(CObj(0.0), method.GetParameters().Length - args.Length)).ToArray()
        Assert.Equal(ADXExcelError.xlError_Value, Calc(name, full))
    End Sub

    <Fact>
    Public Sub ArraysTooShortGiveValueError()
        ' A single weight and an empty range are both too short to draw from.
        Assert.Equal(ADXExcelError.xlError_Value, RandomNumbers.USERDEFINEDRAND({1.0}))
        Assert.Equal(ADXExcelError.xlError_Value, RandomNumbers.SAMPLEFROMRANGE(New Double() {}))
    End Sub

    <Fact>
    Public Sub SameSeedSameDraws()
        Dim draw = Function() Enumerable.Range(0, 5).Select(Function(i) CDbl(RandomNumbers.NORMALRAND(0, 1))).ToList()
        ' Reseeding restarts the shared generator, so the same five draws repeat; called without a
        ' probability, NORMALRAND draws at random.
        RandomNumbers.SetRandomSeed(42)
        Dim first = draw()
        RandomNumbers.SetRandomSeed(42)
        Assert.Equal(first, draw())
        RandomNumbers.SetRandomSeed(43)
        Assert.NotEqual(first, draw())
    End Sub
End Class
