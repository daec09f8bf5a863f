' Stand-in for the discrete distributions of the Extreme Optimization numerics library, with the
' parameter orders that daltato's RandomNumbers gives. MathNet.Numerics draws and gives the
' distribution functions; the inverse distribution functions are searched here from them, and the
' generic discrete law (unnormalised weights) is computed here from its own formula.
Namespace Extreme.Statistics.Distributions
    Public MustInherit Class DiscreteDistribution
        Private ReadOnly law As IDiscreteDistribution
        Private ReadOnly lowest, highest, start As Integer

        ''' <summary>The law lives on lowest..highest; the inverse search starts at its mean.</summary>
        Protected Sub New(ByVal law As IDiscreteDistribution, ByVal lowest As Integer, ByVal highest As Integer)
            Me.law = law
            Me.lowest = lowest
            Me.highest = highest
            start = CInt(Math.Max(lowest, Math.Min(highest, If(law Is Nothing, lowest, Math.Floor(law.Mean)))))
        End Sub

        ''' <summary>P(X &lt;= k).</summary>
        Protected Overridable Function DistributionFunction(ByVal k As Integer) As Double
            Return law.CumulativeDistribution(k)
        End Function

        ''' <summary>The smallest k with P(X &lt;= k) &gt;= p. p outside 0..1 throws.</summary>
        Public Function InverseDistributionFunction(ByVal p As Double) As Integer
            If Not (p >= 0 And p <= 1) Then Throw New ArgumentOutOfRangeException(NameOf(p))
            Dim k As Integer = start
            Do While k > lowest AndAlso DistributionFunction(k - 1) >= p
                k -= 1
            Loop
            Do While k < highest AndAlso DistributionFunction(k) < p
                k += 1
            Loop
            Return k
        End Function
    End Class

    ''' <summary>Uniform on lowerBound .. upperBound - 1 (the upper bound is excluded).</summary>
    Public Class DiscreteUniformDistribution
        Inherits DiscreteDistribution

        Public Sub New(ByVal lowerBound As Integer, ByVal upperBound As Integer)
            MyBase.New(New DiscreteUniform(lowerBound, upperBound - 1), lowerBound, upperBound - 1)
        End Sub

        Public Shared Function Sample(ByVal random As System.Random, ByVal lowerBound As Integer, ByVal upperBound As Integer) As Integer
            Return DiscreteUniform.Sample(random, lowerBound, upperBound - 1)
        End Function
    End Class

    Public Class BernoulliDistribution
        Inherits DiscreteDistribution

        Public Sub New(ByVal probability As Double)
            MyBase.New(New Bernoulli(probability), 0, 1)
        End Sub

        Public Shared Function Sample(ByVal random As System.Random, ByVal probability As Double) As Integer
            Return Bernoulli.Sample(random, probability)
        End Function
    End Class

    Public Class BinomialDistribution
        Inherits DiscreteDistribution

        Public Sub New(ByVal numberOfTrials As Integer, ByVal probability As Double)
            MyBase.New(New Binomial(probability, numberOfTrials), 0, numberOfTrials)
        End Sub

        Public Shared Function Sample(ByVal random As System.Random, ByVal numberOfTrials As Integer, ByVal probability As Double) As Integer
            Return Binomial.Sample(random, probability, numberOfTrials)
        End Function
    End Class

    ''' <summary>The number of failures before the first success: 0, 1, 2, ...</summary>
    Public Class GeometricDistribution
        Inherits DiscreteDistribution

        Public Sub New(ByVal probability As Double)
            MyBase.New(New Geometric(probability), 0, Integer.MaxValue)
        End Sub

        ' MathNet counts the trials up to and including the first success.
        Public Shared Function Sample(ByVal random As System.Random, ByVal probability As Double) As Integer
            Return Geometric.Sample(random, probability) - 1
        End Function

        Protected Overrides Function DistributionFunction(ByVal k As Integer) As Double
            Return MyBase.DistributionFunction(k + 1)
        End Function
    End Class

    ''' <summary>The number of failures before the given number of successes.</summary>
    Public Class NegativeBinomialDistribution
        Inherits DiscreteDistribution

        Public Sub New(ByVal numberOfSuccesses As Integer, ByVal probability As Double)
            MyBase.New(New NegativeBinomial(numberOfSuccesses, probability), 0, Integer.MaxValue)
        End Sub

        ' A Poisson draw whose mean is a gamma draw of shape r and scale (1 - p) / p; MathNet's own
        ' sampler (4.15) draws with mean r / p.
        Public Shared Function Sample(ByVal random As System.Random, ByVal numberOfSuccesses As Integer, ByVal probability As Double) As Integer
            Return Poisson.Sample(random, Gamma.Sample(random, numberOfSuccesses, probability / (1 - probability)))
        End Function
    End Class

    ''' <summary>The number of tagged items in a sample drawn without replacement.</summary>
    Public Class HypergeometricDistribution
        Inherits DiscreteDistribution

        Public Sub New(ByVal tagged As Integer, ByVal untagged As Integer, ByVal sampleSize As Integer)
            MyBase.New(New Hypergeometric(tagged + untagged, tagged, sampleSize), Math.Max(0, sampleSize - untagged), Math.Min(tagged, sampleSize))
        End Sub

        Public Shared Function Sample(ByVal random As System.Random, ByVal tagged As Integer, ByVal untagged As Integer, ByVal sampleSize As Integer) As Integer
            Return Hypergeometric.Sample(random, tagged + untagged, tagged, sampleSize)
        End Function
    End Class

    Public Class PoissonDistribution
        Inherits DiscreteDistribution

        Public Sub New(ByVal mean As Double)
            MyBase.New(New Poisson(mean), 0, Integer.MaxValue)
        End Sub

        Public Shared Function Sample(ByVal random As System.Random, ByVal mean As Double) As Integer
            Return Poisson.Sample(random, mean)
        End Function
    End Class

    ''' <summary>
    ''' Index firstIndex + i with probability weights(i) / sum of weights. The weights need not be
    ''' normalised; a negative weight, or no positive weight, throws.
    ''' </summary>
    Public Class GenericDiscreteDistribution
        Inherits DiscreteDistribution
        Private ReadOnly firstIndex As Integer
        Private ReadOnly cumulative As Double()

        Public Sub New(ByVal firstIndex As Integer, ByVal weights As Double())
            MyBase.New(Nothing, firstIndex, firstIndex + weights.Length - 1)
            Me.firstIndex = firstIndex
            cumulative = New Double(weights.Length - 1) {}
            Dim total As Double = 0
            For i = 0 To weights.Length - 1
                If Not (weights(i) >= 0) Then Throw New ArgumentOutOfRangeException(NameOf(weights))
                total += weights(i)
                cumulative(i) = total
            Next
            If Not (total > 0 And total < Double.PositiveInfinity) Then Throw New ArgumentOutOfRangeException(NameOf(weights))
            For i = 0 To weights.Length - 1
                cumulative(i) /= total
            Next
        End Sub

        ''' <summary>A draw by inversion of a uniform on (0, 1).</summary>
        Public Function Sample(ByVal random As System.Random) As Integer
            Return InverseDistributionFunction(ContinuousDistribution.OpenUniform(random))
        End Function

        Protected Overrides Function DistributionFunction(ByVal k As Integer) As Double
            Return cumulative(k - firstIndex)
        End Function
    End Class
End Namespace
