' Stand-in for the numerics library's fitting of continuous distributions to a sample and its
' Anderson-Darling goodness-of-fit statistic, as MonteCarlo.frmIddist calls them. Estimates and
' distribution functions come from MathNet.Numerics or from the law's own formula.
Namespace Extreme.Statistics.Distributions
    ''' <summary>
    ''' A law fitted to a sample: its parameters, in the order given at each fitting function, and
    ''' its distribution function.
    ''' </summary>
    Public Class FittedDistribution
        Public ReadOnly Property Parameters As Double()
        Private ReadOnly cdf As Func(Of Double, Double)

        Private Sub New(ByVal cdf As Func(Of Double, Double), ByVal ParamArray parameters As Double())
            Me.cdf = cdf
            Me.Parameters = parameters
        End Sub

        ''' <summary>
        ''' The Anderson-Darling statistic of the sample against this law: the smaller, the better
        ''' the fit. A value outside the law's support gives +Infinity.
        ''' </summary>
        Public Function AndersonDarling(ByVal sample As Double()) As Double
            Dim x As Double() = CType(sample.Clone(), Double())
            Array.Sort(x)
            Dim n As Integer = x.Length
            Dim s As Double = 0
            For i = 0 To n - 1
                s += (2 * i + 1) * (Math.Log(cdf(x(i))) + Math.Log(1 - cdf(x(n - 1 - i))))
            Next
            Return -n - s / n
        End Function

        ''' <summary>Mean, standard deviation.</summary>
        Public Shared Function Normal(ByVal x As Double()) As FittedDistribution
            Dim m = x.MeanStandardDeviation()
            Return New FittedDistribution(Function(v) MathNet.Numerics.Distributions.Normal.CDF(m.Item1, m.Item2, v), m.Item1, m.Item2)
        End Function

        ''' <summary>Mean and standard deviation of ln X (positive data).</summary>
        Public Shared Function Lognormal(ByVal x As Double()) As FittedDistribution
            Dim m = Array.ConvertAll(x, Function(v) Math.Log(v)).MeanStandardDeviation()
            Return New FittedDistribution(Function(v) MathNet.Numerics.Distributions.LogNormal.CDF(m.Item1, m.Item2, v), m.Item1, m.Item2)
        End Function

        ''' <summary>Scale: the mean (positive data).</summary>
        Public Shared Function Exponential(ByVal x As Double()) As FittedDistribution
            Dim scale As Double = x.Mean()
            Return New FittedDistribution(Function(v) MathNet.Numerics.Distributions.Exponential.CDF(1 / scale, v), scale)
        End Function

        ''' <summary>
        ''' Shape, scale by maximum likelihood (positive data): the shape k solves
        ''' ln k - digamma(k) = ln(mean) - mean(ln x).
        ''' </summary>
        Public Shared Function Gamma(ByVal x As Double()) As FittedDistribution
            Dim s As Double = Math.Log(x.Mean()) - Array.ConvertAll(x, Function(v) Math.Log(v)).Mean()
            Dim shape As Double = MathNet.Numerics.FindRoots.OfFunction(Function(k) Math.Log(k) - MathNet.Numerics.SpecialFunctions.DiGamma(k) - s, 0.000001, 100000000.0)
            Dim scale As Double = x.Mean() / shape
            Return New FittedDistribution(Function(v) MathNet.Numerics.Distributions.Gamma.CDF(shape, 1 / scale, v), shape, scale)
        End Function

        ''' <summary>Shape, scale by maximum likelihood (positive data).</summary>
        Public Shared Function Weibull(ByVal x As Double()) As FittedDistribution
            Dim w = MathNet.Numerics.Distributions.Weibull.Estimate(x)
            Return New FittedDistribution(Function(v) MathNet.Numerics.Distributions.Weibull.CDF(w.Shape, w.Scale, v), w.Shape, w.Scale)
        End Function

        ''' <summary>Location, scale by the moments: scale = standard deviation * sqrt(3) / pi.</summary>
        Public Shared Function Logistic(ByVal x As Double()) As FittedDistribution
            Dim m = x.MeanStandardDeviation()
            Dim scale As Double = m.Item2 * Math.Sqrt(3) / Math.PI
            Return New FittedDistribution(Function(v) 1 / (1 + Math.Exp(-(v - m.Item1) / scale)), m.Item1, scale)
        End Function

        ''' <summary>Minimum, maximum: the sample's range widened by range / (n - 1) at each end.</summary>
        Public Shared Function Uniform(ByVal x As Double()) As FittedDistribution
            Dim d As Double = (x.Maximum() - x.Minimum()) / (x.Length - 1)
            Dim a As Double = x.Minimum() - d, b As Double = x.Maximum() + d
            Return New FittedDistribution(Function(v) Math.Min(1, Math.Max(0, (v - a) / (b - a))), a, b)
        End Function

        ''' <summary>Location, scale by maximum likelihood: the median, the mean distance from it.</summary>
        Public Shared Function Laplace(ByVal x As Double()) As FittedDistribution
            Dim location As Double = x.Median()
            Dim scale As Double = Array.ConvertAll(x, Function(v) Math.Abs(v - location)).Mean()
            Return New FittedDistribution(Function(v) MathNet.Numerics.Distributions.Laplace.CDF(location, scale, v), location, scale)
        End Function

        ''' <summary>Scale by maximum likelihood (positive data).</summary>
        Public Shared Function Rayleigh(ByVal x As Double()) As FittedDistribution
            Dim scale As Double = Math.Sqrt(Array.ConvertAll(x, Function(v) v * v).Mean() / 2)
            Return New FittedDistribution(Function(v) MathNet.Numerics.Distributions.Rayleigh.CDF(scale, v), scale)
        End Function
    End Class
End Namespace
