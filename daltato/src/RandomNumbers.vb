Imports Extreme.Statistics.Random
Imports Extreme.Statistics.Distributions
Imports AddinExpress.MSO
Public Class RandomNumbers
    ''' <summary>
    ''' Each sampling path in this class reads from this one generator, including SAMPLEFROMRANGE
    ''' through its call to DISCRETEUNIFORMRAND, so the values produced depend on the order in which
    ''' the functions are called. It is typed as System.Random, the type the library Sample methods
    ''' take as their generator argument. Replacing the instance is the only way the class reseeds.
    ''' </summary>
    Public Shared RandomGen As System.Random = New MersenneTwister()
    ''' <summary>
    ''' Replaces the shared generator with one built from Seed. Two runs that set the same seed and
    ''' then make the same calls in the same order get the same draws. Nothing else in the class is
    ''' reset.
    ''' </summary>
    Public Shared Sub SetRandomSeed(ByVal Seed As Integer)
        Try
            ' If the constructor throws, the assignment never happens, so RandomGen keeps its
            ' previous generator and the user sees only the message box.
            RandomGen = New MersenneTwister(Seed)
        Catch
            MsgBox("Unknown error while setting random seed.", MsgBoxStyle.Information, My.Application.Info.Title)
        End Try
    End Sub
    ''' <summary>
    ''' Continuous uniform variate between Min and Max. The bounds arrive as Object, so numeric text
    ''' passes IsNumeric and is converted to Double by the implicit conversions below.
    ''' </summary>
    Public Shared Function UNIFORMRAND(ByVal Min As Object, ByVal Max As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Min) And IsNumeric(Max) Then
                Dim DMin As Double = Min
                Dim DMax As Double = Max
                ' Equal bounds pass this check, while a Max below Min returns the error code.
                If DMax >= DMin Then
                    ' Only this branch draws from RandomGen; the percentile branches below are
                    ' deterministic for given arguments.
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.ContinuousUniformDistribution.Sample(RandomGen, DMin, DMax)
                    ElseIf IsNumeric(Percentil) Then
                        ' The quantile comes straight from the linear formula, not from a library
                        ' object. Example: Min 10, Max 20, Percentil 0.25 gives 0.25 * 10 + 10 =
                        ' 12.5. The result is not clamped, so Percentil 1.5 gives 25.
                        Return (Percentil * (DMax - DMin) + DMin)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Normal variate with the given mean and standard deviation. The percentile path builds a
    ''' NormalDistribution and inverts its cumulative function.
    ''' </summary>
    Public Shared Function NORMALRAND(ByVal Mean As Object, ByVal StDev As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Mean) And IsNumeric(StDev) Then
                Dim DMean As Double = Mean
                Dim DStDev As Double = StDev
                ' A StDev of exactly 0 passes this check, while a negative one returns the error
                ' code.
                If DStDev >= 0 Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.NormalDistribution.Sample(RandomGen, DMean, DStDev)
                    ElseIf IsNumeric(Percentil) Then
                        Dim nd As New NormalDistribution(DMean, DStDev)
                        ' The normal distribution is symmetric about its mean, so Percentil 0.5
                        ' returns Mean.
                        Return nd.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' The arguments are Location, Scale and Shape, and they reach the library constructor in that
    ''' same order. Only Scale is range-checked here. Any other value goes to the constructor, and
    ''' if it throws, the Catch returns the error code.
    ''' </summary>
    Public Shared Function LOGLOGISTICRAND(ByVal Location As Object, ByVal Scale As Object, ByVal Shape As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Scale) And IsNumeric(Shape) And IsNumeric(Location) Then
                Dim DLocation As Double = Location
                Dim DScale As Double = Scale
                Dim DShape As Double = Shape
                If DScale > 0 Then
                    ' The distribution object is built before the branch, so the sampling path and
                    ' the percentile path use the same instance.
                    Dim ll As New LogLogisticDistribution(DLocation, DScale, DShape)

                    If Percentil = 0 Then
                        Return ll.Sample(RandomGen)
                    ElseIf IsNumeric(Percentil) Then
                        Return ll.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Exponential variate shifted by Threshold. The library works with Scale alone, and Threshold
    ''' is added afterwards on both the sampling path and the percentile path.
    ''' </summary>
    Public Shared Function EXPONENTIALRAND(ByVal Scale As Object, ByVal Threshold As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Scale) And IsNumeric(Threshold) Then
                Dim DScale As Double = Scale
                Dim DThreshold As Double = Threshold
                ' Only Scale is checked. Threshold may be any number, including a negative one,
                ' because it only shifts the result.
                If DScale > 0 Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.ExponentialDistribution.Sample(RandomGen, DScale) + DThreshold
                    ElseIf IsNumeric(Percentil) Then
                        Dim ed As New ExponentialDistribution(DScale)
                        Return ed.InverseDistributionFunction(Percentil) + DThreshold
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Logistic variate; the library takes Location and Scale directly, and Scale must be strictly
    ''' positive.
    ''' </summary>
    Public Shared Function LOGISTICRAND(ByVal Location As Object, ByVal Scale As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Location) And IsNumeric(Scale) Then
                Dim DLocation As Double = Location
                Dim DScale As Double = Scale
                If DScale > 0 Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.LogisticDistribution.Sample(RandomGen, DLocation, DScale)
                    ElseIf IsNumeric(Percentil) Then
                        Dim ld As New LogisticDistribution(DLocation, DScale)
                        ' The logistic distribution is symmetric about its location, so Percentil
                        ' 0.5 returns Location.
                        Return ld.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' DF stays a Double, so fractional degrees of freedom reach the library unchanged; only zero
    ''' and negative values are rejected here.
    ''' </summary>
    Public Shared Function CHISQUARERAND(ByVal DF As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(DF) Then
                Dim Ddf As Double = DF
                If Ddf > 0 Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.ChiSquareDistribution.Sample(RandomGen, Ddf)
                    ElseIf IsNumeric(Percentil) Then
                        Dim cs As New ChiSquareDistribution(Ddf)
                        Return cs.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Integer variate between Min and Max. Both bounds are converted to Int32 by VB's implicit
    ''' conversion, which rounds to the nearest integer with ties going to even: Min 1.5 becomes 2
    ''' and Max 4.5 becomes 4.
    ''' </summary>
    Public Shared Function DISCRETEUNIFORMRAND(ByVal Min As Object, ByVal Max As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Min) And IsNumeric(Max) Then
                Dim IMin As Int32 = Min
                Dim IMax As Int32 = Max
                ' The test is strictly greater, so a one-value range such as Min = Max = 3 returns
                ' the error code. SAMPLEFROMRANGE therefore handles a single-element array itself
                ' before calling this function.
                If IMax > IMin Then
                    If Percentil = 0 Then
                        ' Both paths pass IMax + 1 as the upper argument, so sampling and
                        ' percentile results describe the same set of integers. Changing one call
                        ' without the other would make the two disagree.
                        Return Extreme.Statistics.Distributions.DiscreteUniformDistribution.Sample(RandomGen, IMin, IMax + 1)
                    ElseIf IsNumeric(Percentil) Then
                        Dim du As New DiscreteUniformDistribution(IMin, IMax + 1)
                        Return du.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Bernoulli variate with success probability Probability, using the static Sample for draws
    ''' and a distribution object for percentiles.
    ''' </summary>
    Public Shared Function BERNOUILLIRAND(ByVal Probability As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Probability) Then
                Dim DProb As Double = Probability
                ' Both end points are excluded, so a probability of exactly 0 or exactly 1 returns
                ' the error code even though the outcome would then be certain.
                If DProb > 0 And DProb < 1 Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.BernoulliDistribution.Sample(RandomGen, DProb)
                    ElseIf IsNumeric(Percentil) Then
                        Dim bd As New BernoulliDistribution(DProb)
                        Return bd.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Trials is converted to Int32 with VB rounding, so 10.4 becomes 10 before it reaches the
    ''' library.
    ''' </summary>
    Public Shared Function BINOMIALRAND(ByVal Trials As Object, ByVal Probability As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Trials) And IsNumeric(Probability) Then
                Dim ITrials As Int32 = Trials
                Dim DProb As Double = Probability

                ' Probability must lie strictly between 0 and 1, the same open interval as in the
                ' Bernoulli, geometric and negative binomial functions.
                If (DProb > 0 And DProb < 1) And (Trials > 0) Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.BinomialDistribution.Sample(RandomGen, ITrials, DProb)
                    ElseIf IsNumeric(Percentil) Then
                        Dim bd As New BinomialDistribution(ITrials, DProb)
                        Return bd.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' The same open-interval rule applies to Probability. Only the percentile path builds a
    ''' distribution object; sampling uses the static Sample method.
    ''' </summary>
    Public Shared Function GEOMETRICRAND(ByVal Probability As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Probability) Then
                Dim DProb As Double = Probability
                If DProb > 0 And DProb < 1 Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.GeometricDistribution.Sample(RandomGen, DProb)
                    ElseIf IsNumeric(Percentil) Then
                        Dim gd As New GeometricDistribution(DProb)
                        Return gd.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Events is rounded to Int32 and must be at least 1 after rounding: 0.6 becomes 1 and passes,
    ''' while 0.4 becomes 0 and is rejected.
    ''' </summary>
    Public Shared Function NEGATIVEBINOMIALRAND(ByVal Events As Object, ByVal Probability As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Events) And IsNumeric(Probability) Then
                Dim IEvents As Int32 = Events
                Dim DProb As Double = Probability

                If (DProb > 0 And DProb < 1) And (IEvents >= 1) Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.NegativeBinomialDistribution.Sample(RandomGen, IEvents, DProb)
                    ElseIf IsNumeric(Percentil) Then
                        Dim nb As New NegativeBinomialDistribution(IEvents, DProb)
                        Return nb.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' The caller gives the total population, the tagged part of it and the sample size, but the
    ''' library takes tagged and untagged counts, so the untagged count is derived as IPop - ITpop.
    ''' Example: Population 50, TaggedPopulation 10 and Sample 5 reach the library as 10, 40, 5.
    ''' </summary>
    Public Shared Function HYPERGEOMETRICRAND(ByVal Population As Object, ByVal TaggedPopulation As Object, ByVal Sample As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Population) And IsNumeric(TaggedPopulation) And IsNumeric(Sample) Then
                Dim IPop As Int32 = Population
                Dim ITpop As Int32 = TaggedPopulation
                Dim ISample As Int32 = Sample

                ' The population must exceed both the tagged count and the sample size. Equality,
                ' such as a sample as large as the whole population, returns the error code.
                If (IPop > ITpop And IPop > ISample) Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.HypergeometricDistribution.Sample(RandomGen, ITpop, IPop - ITpop, ISample)
                    ElseIf IsNumeric(Percentil) Then
                        Dim hd As New HypergeometricDistribution(ITpop, IPop - ITpop, ISample)
                        ' The percentile path splits the population into tagged and untagged
                        ' counts the same way as the sampling call, so both paths describe the
                        ' same population.
                        Return hd.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Mean must be strictly positive and stays a Double, so non-integer means are allowed.
    ''' </summary>
    Public Shared Function POISSONRAND(ByVal Mean As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Mean) Then
                Dim DMean As Double = Mean
                If DMean > 0 Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.PoissonDistribution.Sample(RandomGen, DMean)
                    ElseIf IsNumeric(Percentil) Then
                        Dim pd As New PoissonDistribution(DMean)
                        Return pd.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Both shape parameters must be strictly positive. PERTRAND reuses the same BetaDistribution
    ''' and rescales its result.
    ''' </summary>
    Public Shared Function BETARAND(ByVal Alpha As Object, ByVal Beta As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Alpha) And IsNumeric(Beta) Then
                Dim DAlpha As Double = Alpha
                Dim DBeta As Double = Beta
                If DAlpha > 0 And DBeta > 0 Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.BetaDistribution.Sample(RandomGen, DAlpha, DBeta)
                    ElseIf IsNumeric(Percentil) Then
                        Dim bd As New BetaDistribution(DAlpha, DBeta)
                        Return bd.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' The library distribution is built from Scale alone, and Location is added afterwards on both
    ''' paths.
    ''' </summary>
    Public Shared Function CAUCHYRAND(ByVal Location As Object, ByVal Scale As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Location) And IsNumeric(Scale) Then
                Dim DLocation As Double = Location
                Dim DScale As Double = Scale
                If DScale > 0 Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.CauchyDistribution.Sample(RandomGen, DScale) + DLocation
                    ElseIf IsNumeric(Percentil) Then
                        Dim cd As New CauchyDistribution(DScale)
                        Return cd.InverseDistributionFunction(Percentil) + DLocation
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' The spreadsheet argument order is Scale, Shape, Threshold, but the library receives Shape,
    ''' Scale, Threshold, so keep the two orders straight when changing either call. Unlike the
    ''' exponential, lognormal and Weibull functions, Threshold is handed to the library rather than
    ''' added to the result.
    ''' </summary>
    Public Shared Function GAMMARAND(ByVal Scale As Object, ByVal Shape As Object, ByVal Threshold As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Scale) And IsNumeric(Shape) And IsNumeric(Threshold) Then
                Dim DScale As Double = Scale
                Dim DShape As Double = Shape
                Dim dThreshold As Double = Threshold
                If DScale > 0 And DShape > 0 Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.GammaDistribution.Sample(RandomGen, DShape, DScale, dThreshold)
                    ElseIf IsNumeric(Percentil) Then
                        Dim gd As New GammaDistribution(DShape, DScale, dThreshold)
                        Return gd.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' The arguments are Min, Mode, Max, while the library takes Min, Max, Mode. The check requires
    ''' Min &lt; Max and Mode inside [Min, Max], so Mode may sit on either end, which gives a
    ''' right-angled triangle.
    ''' </summary>
    Public Shared Function TRIANGULARRAND(ByVal Min As Object, ByVal Mode As Object, ByVal Max As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Min) And IsNumeric(Mode) And IsNumeric(Max) Then
                Dim DMin As Double = Min
                Dim DMode As Double = Mode
                Dim DMax As Double = Max
                If DMax > DMin And DMode >= DMin And DMode <= DMax Then
                    If Percentil = 0 Then
                        Return Extreme.Statistics.Distributions.TriangularDistribution.Sample(RandomGen, DMin, DMax, DMode)
                    ElseIf IsNumeric(Percentil) Then
                        Dim td As New TriangularDistribution(DMin, DMax, DMode)
                        Return td.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Integer version of TRIANGULARRAND. The continuous triangle is widened by half a unit at each
    ''' end, and the sampled or inverted value is rounded to a whole number.
    ''' </summary>
    Public Shared Function DISCRETETRIANGULARRAND(ByVal Min As Object, ByVal Mode As Object, ByVal Max As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Min) And IsNumeric(Mode) And IsNumeric(Max) Then
                ' Min and Max become Long by rounding, while Mode stays fractional. A Mode such as
                ' 2.5 can therefore lie between two integers and still shape the triangle.
                Dim DMin As Long = Min
                Dim DMode As Double = Mode
                Dim DMax As Long = Max

                If DMax > DMin And DMode >= DMin And DMode <= DMax Then
                    If Percentil = 0 Then
                        ' Widening to [Min - 0.5, Max + 0.5] gives each integer k the mass of a
                        ' full unit-wide interval [k - 0.5, k + 0.5]. The end values then get the
                        ' same interval width as the inner ones instead of a half-width interval.
                        ' Example: Min 1, Mode 3, Max 5 samples on [0.5, 5.5] with its peak at 3,
                        ' and rounding yields 1 to 5. Math.Round with no mode rounds exact halves
                        ' to even.
                        Return Math.Round(Extreme.Statistics.Distributions.TriangularDistribution.Sample(RandomGen, DMin - 0.5, DMax + 0.5, DMode), 0)
                    ElseIf IsNumeric(Percentil) Then
                        Dim td As New TriangularDistribution(DMin - 0.5, DMax + 0.5, DMode)
                        ' The percentile path applies the same widening and rounding. For Min 1,
                        ' Mode 3, Max 5 the widened triangle is symmetric about 3, so Percentil
                        ' 0.5 returns 3.
                        Return Math.Round(td.InverseDistributionFunction(Percentil), 0)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Location and Scale go to the library LognormalDistribution, and Threshold shifts the result
    ''' afterwards on both paths.
    ''' </summary>
    Public Shared Function LOGNORMALRAND(ByVal Location As Object, ByVal Scale As Object, ByVal Threshold As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Location) And IsNumeric(Scale) And IsNumeric(Threshold) Then
                Dim Dlocation As Double = Location
                Dim DScale As Double = Scale
                Dim DThreshold As Double = Threshold
                If DScale > 0 Then
                    ' Built before the branch and shared by both paths, like the other
                    ' distributions that are constructed up front.
                    Dim ln As New LognormalDistribution(Dlocation, DScale)
                    If Percentil = 0 Then
                        Return ln.Sample(RandomGen) + DThreshold
                    ElseIf IsNumeric(Percentil) Then
                        Return ln.InverseDistributionFunction(Percentil) + DThreshold
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Returns one element of Data, with equal probability for each position, so repeated values
    ''' are proportionally more likely. The percentile path instead returns an empirical percentile
    ''' of the values.
    ''' </summary>
    Public Shared Function SAMPLEFROMRANGE(ByRef Data() As Double, Optional ByVal Percentil As Double = 0) As Object
        Try

            ' An empty array returns the error code. A Nothing array throws when Length is read,
            ' and the Catch returns the same code.
            If Data.Length > 0 Then
                If Percentil = 0 Then
                    ' Picks an index from 0 to Length - 1 through DISCRETEUNIFORMRAND, so this
                    ' draw also advances the shared generator. A single value is returned without
                    ' a draw.
                    Return Data(If(Data.Length = 1, 0, DISCRETEUNIFORMRAND(0, Data.Length - 1)))
                ElseIf IsNumeric(Percentil) Then
                    ' Percentil is the same 0-to-1 fraction used elsewhere and is scaled by 100
                    ' for GetPercentile, so 0.9 is passed as 90.
                    Dim nv As New Extreme.Statistics.NumericalVariable(Data)
                    Return nv.GetPercentile(100 * Percentil)
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Shape and Scale must both be strictly positive. Threshold is added to the library result on
    ''' both paths and shifts where the support starts.
    ''' </summary>
    Public Shared Function WEIBULLRAND(ByVal Shape As Object, ByVal Scale As Object, ByVal Threshold As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Shape) And IsNumeric(Scale) And IsNumeric(Threshold) Then
                Dim DShape As Double = Shape
                Dim DScale As Double = Scale
                Dim DThreshold As Double = Threshold
                If DScale > 0 And DShape > 0 Then
                    Dim wd As New WeibullDistribution(DShape, DScale)
                    If Percentil = 0 Then
                        Return wd.Sample(RandomGen) + DThreshold
                    ElseIf IsNumeric(Percentil) Then
                        Return wd.InverseDistributionFunction(Percentil) + DThreshold
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Both degrees-of-freedom arguments must be strictly positive and stay Doubles, so fractional
    ''' values reach the library.
    ''' </summary>
    Public Shared Function FRAND(ByVal NumDF As Object, ByVal DenDF As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(NumDF) And IsNumeric(DenDF) Then
                Dim DNumDF As Double = NumDF
                Dim DDenDF As Double = DenDF
                If DDenDF > 0 And DNumDF > 0 Then
                    Dim fd As New FDistribution(DNumDF, DDenDF)
                    If Percentil = 0 Then
                        Return fd.Sample(RandomGen)
                    ElseIf IsNumeric(Percentil) Then
                        Return fd.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' DF must be strictly positive. The distribution object is built up front and shared by both
    ''' paths.
    ''' </summary>
    Public Shared Function STUDENTTRAND(ByVal DF As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(DF) Then
                Dim DDF As Double = DF
                If DDF > 0 Then
                    Dim stud As New StudentTDistribution(DDF)
                    If Percentil = 0 Then
                        Return stud.Sample(RandomGen)
                    ElseIf IsNumeric(Percentil) Then
                        Return stud.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Scale must be strictly positive. The Laplace distribution is symmetric about Location, so
    ''' Percentil 0.5 returns Location.
    ''' </summary>
    Public Shared Function LAPLACERAND(ByVal Location As Object, ByVal Scale As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Location) And IsNumeric(Scale) Then
                Dim DLoc As Double = Location
                Dim DScale As Double = Scale
                If DScale > 0 Then
                    Dim lap As New LaplaceDistribution(DLoc, DScale)
                    If Percentil = 0 Then
                        Return lap.Sample(RandomGen)
                    ElseIf IsNumeric(Percentil) Then
                        Return lap.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Order is converted explicitly through CDbl and then CInt, which rounds half to even: 2.7
    ''' becomes 3, 2.5 becomes 2, and 0.4 becomes 0 and then fails the check below.
    ''' </summary>
    Public Shared Function ERLANGRAND(ByVal Order As Object, ByVal Scale As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Order) And IsNumeric(Scale) Then
                Dim IShape As Int32 = CInt(CDbl(Order))
                Dim DScale As Double = Scale
                If DScale > 0 And IShape > 0 Then
                    Dim er As New ErlangDistribution(IShape, DScale)
                    If Percentil = 0 Then
                        Return er.Sample(RandomGen)
                    ElseIf IsNumeric(Percentil) Then
                        Return er.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Shape may be 0 or positive but not negative, and Scale must be strictly positive. Location
    ''' reaches the library unchanged.
    ''' </summary>
    Public Shared Function GENERALIZEDPARETORAND(ByVal Shape As Object, ByVal Scale As Object, ByVal Location As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Shape) And IsNumeric(Scale) And IsNumeric(Location) Then
                Dim DShape As Double = Shape
                Dim DScale As Double = Scale
                Dim DLocation As Double = Location
                If DScale > 0 And DShape >= 0 Then
                    Dim gp As New GeneralizedParetoDistribution(DShape, DScale, DLocation)
                    If Percentil = 0 Then
                        Return gp.Sample(RandomGen)
                    ElseIf IsNumeric(Percentil) Then
                        Return gp.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' The spreadsheet order is Scale, Location, but the library constructor receives Location
    ''' first and then Scale.
    ''' </summary>
    Public Shared Function GUMBELRAND(ByVal Scale As Object, ByVal Location As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Scale) And IsNumeric(Location) Then
                Dim DScale As Double = Scale
                Dim DLocation As Double = Location
                If DScale > 0 Then
                    Dim gd As New GumbelDistribution(DLocation, DScale)
                    If Percentil = 0 Then
                        Return gd.Sample(RandomGen)
                    ElseIf IsNumeric(Percentil) Then
                        Return gd.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' The arguments are swapped as in GUMBELRAND: the spreadsheet order is Scale, Location, and
    ''' the constructor receives Location first. Only Scale is checked; any exception from the
    ''' constructor ends in the Catch.
    ''' </summary>
    Public Shared Function INVERSEGAUSSIANRAND(ByVal Scale As Object, ByVal Location As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Scale) And IsNumeric(Location) Then
                Dim DScale As Double = Scale
                Dim DLocation As Double = Location
                If DScale > 0 Then
                    Dim gd As New InverseGaussianDistribution(DLocation, DScale)
                    If Percentil = 0 Then
                        Return gd.Sample(RandomGen)
                    ElseIf IsNumeric(Percentil) Then
                        Return gd.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' One-parameter distribution; only a strictly positive Scale is accepted.
    ''' </summary>
    Public Shared Function MAXWELLRAND(ByVal Scale As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Scale) Then
                Dim DScale As Double = Scale
                If DScale > 0 Then
                    Dim mw As New MaxwellDistribution(DScale)
                    If Percentil = 0 Then
                        Return mw.Sample(RandomGen)
                    ElseIf IsNumeric(Percentil) Then
                        Return mw.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' Built on the library RayleighDistribution; only a strictly positive Scale is accepted.
    ''' </summary>
    Public Shared Function RALEIGHRAND(ByVal Scale As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Scale) Then
                Dim DScale As Double = Scale
                If DScale > 0 Then
                    Dim ry As New RayleighDistribution(DScale)
                    If Percentil = 0 Then
                        Return ry.Sample(RandomGen)
                    ElseIf IsNumeric(Percentil) Then
                        Return ry.InverseDistributionFunction(Percentil)
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function
    ''' <summary>
    ''' Discrete variate whose outcome weights come from RelFreq, one entry per outcome. The array
    ''' is handed to GenericDiscreteDistribution together with 0 as the first constructor argument.
    ''' </summary>
    Public Shared Function USERDEFINEDRAND(ByRef RelFreq() As Double, Optional ByVal Percentil As Double = 0) As Object
        Try
            ' At least two weights are required, so a one-element or empty array returns the error
            ' code. A Nothing array throws when Length is read and ends in the Catch.
            If RelFreq.Length > 1 Then
                Dim ud As New Extreme.Statistics.Distributions.GenericDiscreteDistribution(0, RelFreq)
                If Percentil = 0 Then
                    Return ud.Sample(RandomGen)
                ElseIf IsNumeric(Percentil) Then
                    Return ud.InverseDistributionFunction(Percentil)
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value
        End Try
    End Function

    ''' <summary>
    ''' PERT variate: a beta distribution on [0, 1] whose shape is set from Min, Mode and Max, then
    ''' stretched to span [Min, Max].
    ''' </summary>
    Public Shared Function PERTRAND(ByVal Min As Object, ByVal Mode As Object, ByVal Max As Object, Optional ByVal Percentil As Double = 0) As Object
        Try
            If IsNumeric(Min) And IsNumeric(Mode) And IsNumeric(Max) Then
                Dim DMin As Double = Min
                Dim DMode As Double = Mode
                Dim DMax As Double = Max
                ' Requiring Max to exceed Min also keeps the divisions below away from zero.
                If DMax > DMin And DMode >= DMin And DMode <= DMax Then
                    'Turn PERT parameters into internal Beta parameters
                    Dim Alpha As Double = (4 * DMode + DMax - 5 * DMin) / (DMax - DMin)
                    ' Rewritten, Alpha is 1 + 4 * (Mode - Min) / (Max - Min) and Beta is 1 + 4 *
                    ' (Max - Mode) / (Max - Min). The two always add to 6, and each is at least 1
                    ' when Mode is in range. Example: Min 0, Mode 2, Max 10 gives Alpha 18 / 10 =
                    ' 1.8 and Beta 42 / 10 = 4.2.
                    Dim Beta As Double = (5 * DMax - DMin - 4 * DMode) / (DMax - DMin)
                    If Percentil = 0 Then
                        ' The beta value on [0, 1] is scaled by the width Max - Min and shifted by
                        ' Min. With the example above, a beta value of 0.25 maps to 0.25 * 10 + 0
                        ' = 2.5.
                        Return BetaDistribution.Sample(RandomGen, Alpha, Beta) * (DMax - DMin) + DMin
                    ElseIf IsNumeric(Percentil) Then
                        Dim bed As New BetaDistribution(Alpha, Beta)
                        ' The percentile path uses the same Alpha and Beta and applies the same
                        ' scaling, so a given Percentil maps to the matching point on [Min, Max].
                        Return bed.InverseDistributionFunction(Percentil) * (DMax - DMin) + DMin
                    Else
                        Return ADXExcelError.xlError_Value
                    End If
                Else
                    Return ADXExcelError.xlError_Value
                End If
            Else
                Return ADXExcelError.xlError_Value
            End If
        Catch
            Return ADXExcelError.xlError_Value

        End Try
    End Function

End Class
