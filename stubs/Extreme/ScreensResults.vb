' Stand-in for the numerics library's Anderson-Darling normality test of a variable, as
' MonteCarlo.frmMCResults shows it.
Namespace Extreme.Statistics
    Partial Public Class NumericalVariable
        ''' <summary>
        ''' Anderson-Darling statistic A^2 of the values against the normal law with their own mean
        ''' and standard deviation.
        ''' </summary>
        Public ReadOnly Property AndersonDarlingStatistic As Double
            Get
                Return Distributions.FittedDistribution.Normal(values).AndersonDarling(values)
            End Get
        End Property

        ''' <summary>
        ''' p-value of the normality test: A^2 adjusted for the estimated parameters,
        ''' A*^2 = A^2 (1 + 0.75 / n + 2.25 / n^2), in D'Agostino and Stephens' approximation.
        ''' </summary>
        Public ReadOnly Property AndersonDarlingPValue As Double
            Get
                Dim n As Integer = values.Length
                Dim a As Double = AndersonDarlingStatistic * (1 + 0.75 / n + 2.25 / n ^ 2)
                ' Past 10 the p-value is below 1E-23 (the formula turns up again far beyond).
                If a >= 10 Then Return 0
                If a >= 0.6 Then Return Math.Exp(1.2937 - 5.709 * a + 0.0186 * a ^ 2)
                If a >= 0.34 Then Return Math.Exp(0.9177 - 4.279 * a - 1.38 * a ^ 2)
                If a >= 0.2 Then Return 1 - Math.Exp(-8.318 + 42.796 * a - 59.938 * a ^ 2)
                Return 1 - Math.Exp(-13.436 + 101.14 * a - 223.73 * a ^ 2)
            End Get
        End Property
    End Class
End Namespace
