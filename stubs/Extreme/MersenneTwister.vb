' Stand-in for the Mersenne Twister generator of the Extreme Optimization numerics library,
' handed on to MathNet.Numerics (a System.Random: the same seed gives the same stream).
Namespace Extreme.Statistics.Random
    Public Class MersenneTwister
        Inherits Global.MathNet.Numerics.Random.MersenneTwister

        ''' <summary>Seeded from the system's entropy source.</summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal seed As Integer)
            MyBase.New(seed)
        End Sub
    End Class
End Namespace
