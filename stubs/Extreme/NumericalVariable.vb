' Stand-in for NumericalVariable of the Extreme Optimization numerics library: a fixed set of
' observations and their sample statistics, computed by MathNet.Numerics.
Namespace Extreme.Statistics
    Partial Public Class NumericalVariable
        Private ReadOnly values As Double()

        Public Sub New(ByVal data As Double())
            values = data
        End Sub

        Public ReadOnly Property Length As Integer
            Get
                Return values.Length
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Double
            Get
                Return values(index)
            End Get
        End Property

        Public ReadOnly Property Mean As Double
            Get
                Return values.Mean()
            End Get
        End Property

        ''' <summary>Sample variance (divisor n - 1).</summary>
        Public ReadOnly Property Variance As Double
            Get
                Return values.Variance()
            End Get
        End Property

        ''' <summary>Sample standard deviation (divisor n - 1).</summary>
        Public ReadOnly Property StandardDeviation As Double
            Get
                Return values.StandardDeviation()
            End Get
        End Property

        Public ReadOnly Property Minimum As Double
            Get
                Return values.Minimum()
            End Get
        End Property

        Public ReadOnly Property Maximum As Double
            Get
                Return values.Maximum()
            End Get
        End Property

        Public ReadOnly Property Median As Double
            Get
                Return values.Median()
            End Get
        End Property

        ''' <summary>Bias-corrected sample skewness (as Excel's SKEW).</summary>
        Public ReadOnly Property Skewness As Double
            Get
                Return values.Skewness()
            End Get
        End Property

        ''' <summary>Bias-corrected sample excess kurtosis: 0 for normal data (as Excel's KURT).</summary>
        Public ReadOnly Property Kurtosis As Double
            Get
                Return values.Kurtosis()
            End Get
        End Property

        ''' <summary>
        ''' Percentile on a 0 to 100 scale, interpolated between order statistics as Excel's
        ''' PERCENTILE does. A percent outside 0 to 100 throws.
        ''' </summary>
        Public Function GetPercentile(ByVal percent As Double) As Double
            If Not (percent >= 0 And percent <= 100) Then Throw New ArgumentOutOfRangeException(NameOf(percent))
            Return values.QuantileCustom(percent / 100, QuantileDefinition.Excel)
        End Function

        Public Function ToArray() As Double()
            Return CType(values.Clone(), Double())
        End Function
    End Class
End Namespace
