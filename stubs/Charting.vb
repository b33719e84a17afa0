' Stand-in for the statistics of the ASP.NET charting library (System.Web.DataVisualization),
' which Mono does not provide. ModNumeric creates a Chart only to reach these three functions; they
' are computed here by integrating the normal and t densities numerically, and bisection.

Namespace Global.System.Web.UI.DataVisualization.Charting
    Public Class Chart
        Public ReadOnly Property DataManipulator As New DataManipulator
    End Class

    Public Class DataManipulator
        Public ReadOnly Property Statistics As New StatisticFormula
    End Class

    Public Class StatisticFormula
        ''' <summary>The standard normal cumulative distribution Φ(z), the left tail.</summary>
        Public Function NormalDistribution(ByVal zValue As Double) As Double
            Return 0.5 + Integral(Function(x) Math.Exp(-x * x / 2) / Math.Sqrt(2 * Math.PI), 0, zValue)
        End Function

        ''' <summary>z with Φ(z) = probability.</summary>
        Public Function InverseNormalDistribution(ByVal probability As Double) As Double
            Return Solve(Function(z) NormalDistribution(z) - probability, -40, 40)
        End Function

        ''' <summary>t with P(|T| &gt; t) = probability (two tails) for the t distribution.</summary>
        Public Function InverseTDistribution(ByVal probability As Double, ByVal degreeOfFreedom As Integer) As Double
            Dim v As Integer = degreeOfFreedom
            ' The density's constant Γ((v+1)/2) / (√(vπ) Γ(v/2)), from v = 1 or 2 upwards.
            Dim c As Double = If(v Mod 2 = 1, 1 / Math.PI, 1 / (2 * Math.Sqrt(2)))
            For k As Integer = 2 - v Mod 2 To v - 2 Step 2
                c *= (k + 1) / k * Math.Sqrt(k / (k + 2))
            Next
            ' With t = √v tan θ the density becomes c √v cos^(v−1) θ on 0 ≤ θ < π/2.
            Dim theta = Solve(Function(a) 1 - 2 * c * Math.Sqrt(v) * Integral(Function(x) Math.Cos(x) ^ (v - 1), 0, a) - probability, Math.PI / 2, 0)
            Return Math.Sqrt(v) * Math.Tan(theta)
        End Function

        ''' <summary>Simpson's rule with 2000 steps.</summary>
        Private Shared Function Integral(ByVal f As Func(Of Double, Double), ByVal a As Double, ByVal b As Double) As Double
            Const n As Integer = 2000
            Dim h As Double = (b - a) / n, s As Double = f(a) + f(b)
            For i As Integer = 1 To n - 1
                s += If(i Mod 2 = 1, 4, 2) * f(a + i * h)
            Next
            Return s * h / 3
        End Function

        ''' <summary>The root of f between lo, where f &lt; 0, and hi, where f &gt; 0, by bisection.</summary>
        Private Shared Function Solve(ByVal f As Func(Of Double, Double), ByVal lo As Double, ByVal hi As Double) As Double
            For i As Integer = 1 To 200
                Dim m As Double = (lo + hi) / 2
                If f(m) < 0 Then lo = m Else hi = m
            Next
            Return (lo + hi) / 2
        End Function
    End Class
End Namespace
