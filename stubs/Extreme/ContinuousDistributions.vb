' Stand-in for the continuous distributions of the Extreme Optimization numerics library, with the
' parameter orders that daltato's RandomNumbers gives. MathNet.Numerics does the work where it has
' the law; logistic, log-logistic, Gumbel, generalized Pareto and Maxwell, and the Weibull and
' Laplace quantiles, are computed here from the law's own formula.
Namespace Extreme.Statistics.Distributions
    Public MustInherit Class ContinuousDistribution
        Private ReadOnly law As IContinuousDistribution
        Private ReadOnly shift As Double

        ''' <summary>A law of MathNet.Numerics, moved right by shift.</summary>
        Protected Sub New(ByVal law As IContinuousDistribution, Optional ByVal shift As Double = 0)
            Me.law = law
            Me.shift = shift
        End Sub

        ''' <summary>A law given by its own quantile formula.</summary>
        Protected Sub New()
        End Sub

        ''' <summary>The value below which a fraction p of the law lies. p outside 0..1 throws.</summary>
        Public Function InverseDistributionFunction(ByVal p As Double) As Double
            Require(p >= 0 And p <= 1, NameOf(p))
            Return Quantile(p)
        End Function

        ''' <summary>MathNet's inverse (late bound: each MathNet law declares its own) unless overridden.</summary>
        Protected Overridable Function Quantile(ByVal p As Double) As Double
            Return CObj(law).InverseCumulativeDistribution(p) + shift
        End Function

        ''' <summary>MathNet's sampler fed by random, or else inversion of a uniform on (0, 1).</summary>
        Public Function Sample(ByVal random As System.Random) As Double
            If law IsNot Nothing Then
                law.RandomSource = random
                Return law.Sample() + shift
            End If
            Return Quantile(OpenUniform(random))
        End Function

        Friend Shared Function OpenUniform(ByVal random As System.Random) As Double
            Dim u As Double
            Do
                u = random.NextDouble()
            Loop While u = 0
            Return u
        End Function

        Protected Shared Sub Require(ByVal valid As Boolean, ByVal name As String)
            If Not valid Then Throw New ArgumentOutOfRangeException(name)
        End Sub
    End Class

    Public NotInheritable Class ContinuousUniformDistribution
        Public Shared Function Sample(ByVal random As System.Random, ByVal lowerBound As Double, ByVal upperBound As Double) As Double
            Return ContinuousUniform.Sample(random, lowerBound, upperBound)
        End Function
    End Class

    Public Class NormalDistribution
        Inherits ContinuousDistribution

        Public Sub New(ByVal mean As Double, ByVal standardDeviation As Double)
            MyBase.New(New Normal(mean, standardDeviation))
        End Sub

        Public Overloads Shared Function Sample(ByVal random As System.Random, ByVal mean As Double, ByVal standardDeviation As Double) As Double
            Return Normal.Sample(random, mean, standardDeviation)
        End Function
    End Class

    ''' <summary>X = location + scale * (U / (1 - U)) ^ (1 / shape).</summary>
    Public Class LogLogisticDistribution
        Inherits ContinuousDistribution
        Private ReadOnly location, scale, shape As Double

        Public Sub New(ByVal location As Double, ByVal scale As Double, ByVal shape As Double)
            Require(scale > 0, NameOf(scale))
            Require(shape > 0, NameOf(shape))
            Me.location = location
            Me.scale = scale
            Me.shape = shape
        End Sub

        Protected Overrides Function Quantile(ByVal p As Double) As Double
            Return location + scale * (p / (1 - p)) ^ (1 / shape)
        End Function
    End Class

    ''' <summary>Exponential law given by its scale (its mean).</summary>
    Public Class ExponentialDistribution
        Inherits ContinuousDistribution

        Public Sub New(ByVal scale As Double)
            MyBase.New(New Exponential(1 / scale))
        End Sub

        Public Overloads Shared Function Sample(ByVal random As System.Random, ByVal scale As Double) As Double
            Return Exponential.Sample(random, 1 / scale)
        End Function
    End Class

    ''' <summary>F(x) = 1 / (1 + exp(-(x - location) / scale)).</summary>
    Public Class LogisticDistribution
        Inherits ContinuousDistribution
        Private ReadOnly location, scale As Double

        Public Sub New(ByVal location As Double, ByVal scale As Double)
            Require(scale > 0, NameOf(scale))
            Me.location = location
            Me.scale = scale
        End Sub

        Public Overloads Shared Function Sample(ByVal random As System.Random, ByVal location As Double, ByVal scale As Double) As Double
            Return New LogisticDistribution(location, scale).Sample(random)
        End Function

        Protected Overrides Function Quantile(ByVal p As Double) As Double
            Return location + scale * Math.Log(p / (1 - p))
        End Function
    End Class

    Public Class ChiSquareDistribution
        Inherits ContinuousDistribution

        Public Sub New(ByVal degreesOfFreedom As Double)
            MyBase.New(New ChiSquared(degreesOfFreedom))
        End Sub

        Public Overloads Shared Function Sample(ByVal random As System.Random, ByVal degreesOfFreedom As Double) As Double
            Return ChiSquared.Sample(random, degreesOfFreedom)
        End Function
    End Class

    Public Class BetaDistribution
        Inherits ContinuousDistribution

        Public Sub New(ByVal alpha As Double, ByVal betaShape As Double)
            MyBase.New(New Beta(alpha, betaShape))
        End Sub

        Public Overloads Shared Function Sample(ByVal random As System.Random, ByVal alpha As Double, ByVal betaShape As Double) As Double
            Return Beta.Sample(random, alpha, betaShape)
        End Function
    End Class

    ''' <summary>Cauchy law centred on 0, given by its scale.</summary>
    Public Class CauchyDistribution
        Inherits ContinuousDistribution

        Public Sub New(ByVal scale As Double)
            MyBase.New(New Cauchy(0, scale))
        End Sub

        Public Overloads Shared Function Sample(ByVal random As System.Random, ByVal scale As Double) As Double
            Return Cauchy.Sample(random, 0, scale)
        End Function
    End Class

    ''' <summary>Gamma law with shape, scale and threshold (shift).</summary>
    Public Class GammaDistribution
        Inherits ContinuousDistribution

        Public Sub New(ByVal shape As Double, ByVal scale As Double, ByVal threshold As Double)
            MyBase.New(New Gamma(shape, 1 / scale), threshold)
        End Sub

        Public Overloads Shared Function Sample(ByVal random As System.Random, ByVal shape As Double, ByVal scale As Double, ByVal threshold As Double) As Double
            Return Gamma.Sample(random, shape, 1 / scale) + threshold
        End Function
    End Class

    Public Class TriangularDistribution
        Inherits ContinuousDistribution

        Public Sub New(ByVal lowerBound As Double, ByVal upperBound As Double, ByVal mode As Double)
            MyBase.New(New Triangular(lowerBound, upperBound, mode))
        End Sub

        Public Overloads Shared Function Sample(ByVal random As System.Random, ByVal lowerBound As Double, ByVal upperBound As Double, ByVal mode As Double) As Double
            Return Triangular.Sample(random, lowerBound, upperBound, mode)
        End Function
    End Class

    ''' <summary>Lognormal law given by the mean and standard deviation of ln X.</summary>
    Public Class LognormalDistribution
        Inherits ContinuousDistribution

        Public Sub New(ByVal mu As Double, ByVal sigma As Double)
            MyBase.New(New LogNormal(mu, sigma))
        End Sub
    End Class

    ''' <summary>F(x) = 1 - exp(-(x / scale) ^ shape).</summary>
    Public Class WeibullDistribution
        Inherits ContinuousDistribution
        Private ReadOnly shape, scale As Double

        Public Sub New(ByVal shape As Double, ByVal scale As Double)
            MyBase.New(New Weibull(shape, scale))
            Me.shape = shape
            Me.scale = scale
        End Sub

        Protected Overrides Function Quantile(ByVal p As Double) As Double
            Return scale * (-Math.Log(1 - p)) ^ (1 / shape)
        End Function
    End Class

    Public Class FDistribution
        Inherits ContinuousDistribution

        Public Sub New(ByVal numeratorDegreesOfFreedom As Double, ByVal denominatorDegreesOfFreedom As Double)
            MyBase.New(New FisherSnedecor(numeratorDegreesOfFreedom, denominatorDegreesOfFreedom))
        End Sub
    End Class

    ''' <summary>Standard Student t law (location 0, scale 1).</summary>
    Public Class StudentTDistribution
        Inherits ContinuousDistribution

        Public Sub New(ByVal degreesOfFreedom As Double)
            MyBase.New(New StudentT(0, 1, degreesOfFreedom))
        End Sub
    End Class

    ''' <summary>Density exp(-|x - location| / scale) / (2 scale).</summary>
    Public Class LaplaceDistribution
        Inherits ContinuousDistribution
        Private ReadOnly location, scale As Double

        Public Sub New(ByVal location As Double, ByVal scale As Double)
            MyBase.New(New Laplace(location, scale))
            Me.location = location
            Me.scale = scale
        End Sub

        Protected Overrides Function Quantile(ByVal p As Double) As Double
            If p < 0.5 Then Return location + scale * Math.Log(2 * p)
            Return location - scale * Math.Log(2 * (1 - p))
        End Function
    End Class

    ''' <summary>Erlang law: the sum of order exponentials of the given scale.</summary>
    Public Class ErlangDistribution
        Inherits ContinuousDistribution
        Private ReadOnly order As Integer
        Private ReadOnly rate As Double

        Public Sub New(ByVal order As Integer, ByVal scale As Double)
            MyBase.New(New Erlang(order, 1 / scale))
            Me.order = order
            rate = 1 / scale
        End Sub

        Protected Overrides Function Quantile(ByVal p As Double) As Double
            Return Gamma.InvCDF(order, rate, p)
        End Function
    End Class

    ''' <summary>F(x) = 1 - (1 + shape (x - location) / scale) ^ (-1 / shape); shape 0 is the exponential.</summary>
    Public Class GeneralizedParetoDistribution
        Inherits ContinuousDistribution
        Private ReadOnly shape, scale, location As Double

        Public Sub New(ByVal shape As Double, ByVal scale As Double, ByVal location As Double)
            Require(scale > 0, NameOf(scale))
            Me.shape = shape
            Me.scale = scale
            Me.location = location
        End Sub

        Protected Overrides Function Quantile(ByVal p As Double) As Double
            If shape = 0 Then Return location - scale * Math.Log(1 - p)
            Return location + scale * ((1 - p) ^ (-shape) - 1) / shape
        End Function
    End Class

    ''' <summary>Gumbel law of maxima: F(x) = exp(-exp(-(x - location) / scale)).</summary>
    Public Class GumbelDistribution
        Inherits ContinuousDistribution
        Private ReadOnly location, scale As Double

        Public Sub New(ByVal location As Double, ByVal scale As Double)
            Require(scale > 0, NameOf(scale))
            Me.location = location
            Me.scale = scale
        End Sub

        Protected Overrides Function Quantile(ByVal p As Double) As Double
            Return location - scale * Math.Log(-Math.Log(p))
        End Function
    End Class

    ''' <summary>Inverse Gaussian law given by its mean and its shape parameter lambda.</summary>
    Public Class InverseGaussianDistribution
        Inherits ContinuousDistribution
        Private ReadOnly law As InverseGaussian

        Public Sub New(ByVal mu As Double, ByVal lambda As Double)
            Me.New(New InverseGaussian(mu, lambda))
        End Sub

        Private Sub New(ByVal law As InverseGaussian)
            MyBase.New(law)
            Me.law = law
        End Sub

        Protected Overrides Function Quantile(ByVal p As Double) As Double
            Return law.InvCDF(p)
        End Function
    End Class

    ''' <summary>Maxwell law: (X / scale)^2 / 2 follows a gamma law of shape 3/2 and scale 1.</summary>
    Public Class MaxwellDistribution
        Inherits ContinuousDistribution
        Private ReadOnly scale As Double

        Public Sub New(ByVal scale As Double)
            Require(scale > 0, NameOf(scale))
            Me.scale = scale
        End Sub

        Protected Overrides Function Quantile(ByVal p As Double) As Double
            Return scale * Math.Sqrt(2 * Gamma.InvCDF(1.5, 1, p))
        End Function
    End Class

    Public Class RayleighDistribution
        Inherits ContinuousDistribution

        Public Sub New(ByVal scale As Double)
            MyBase.New(New Rayleigh(scale))
        End Sub
    End Class
End Namespace
