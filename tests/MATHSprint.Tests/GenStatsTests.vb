Imports System.Text.RegularExpressions

''' <summary>
''' The generators scatter, piechart, cumfreq, freqdensity and prob1 through qgen; each rule test
''' sets the pools it can and checks the answer against the numbers the question shows.
''' </summary>
Public Class GenStatsTests
    Public Sub New()
        Reset()
    End Sub

    Private Shared Function Num(ByVal s As String) As Double
        Return Double.Parse(s, Globalization.CultureInfo.CurrentCulture)
    End Function

    <Fact>
    Public Sub EveryCodeGivesQuestionAndAnswer()
        AssertEveryPartFilled({"scatter.1/2/3/4", "piechart.1/2/3/4", "cumfreq.1/2/3/4/5", "freqdensity.1/2/3/4", "prob1.1/2/3/4/5/11/21/22/31"}, 24, 3)
    End Sub

    <Fact>
    Public Sub ScatterCorrelationFollowsThePointsDrawn()
        Pool("ran-1-1:scatter", "-1")
        Pool("CorrelPairs-", "the age of a car/its value/age/value")
        Gen("scatter.2")
        ' Each cross is two strokes at width 0.03; the first one's midpoint is the point.
        Dim m = Regex.Matches(q(1, 1), "W`0\.03`M`([^`]*)`([^`]*)`L`([^`]*)`([^`]*)`S`M`")
        Dim pts(m.Count - 1, 1) As Double
        For i = 0 To m.Count - 1
            pts(i, 0) = (Num(m(i).Groups(1).Value) + Num(m(i).Groups(3).Value)) / 2
            pts(i, 1) = (Num(m(i).Groups(2).Value) + Num(m(i).Groups(4).Value)) / 2
        Next
        Dim r = pmcc(pts)
        Assert.InRange(m.Count, 8, 10)
        Assert.True(r <= -0.4)
        Assert.Equal(If(r <= -0.8, "Strong", "Weak") & " negative correlation between the age of a car and its value.", an(1, 1))
    End Sub

    <Fact>
    Public Sub PieChartAnglesAreFrequencyTimes360OverTotal()
        Pool("ran4-5:piechart", "5")
        Pool("ran1-4:piechart", "2")
        Pool("VennSport", "tennis", "golf", "rugby", "hockey", "netball")
        Gen("piechart.1")
        Dim tot = CInt(Regex.Match(q(1, 1), "^(\d+) people were asked their favourite sport\.").Groups(1).Value)
        Dim m = Regex.Matches(an(1, 1), "T`[^`]*`[^`]*`(\d+) <#times> (\d+) = (\d+)<#degree>`")
        Assert.Equal(5, m.Count)
        Dim sum = 0, fsum = 0
        For Each c As Match In m
            Assert.Equal(360 \ tot, CInt(c.Groups(2).Value))
            Assert.Equal(CInt(c.Groups(1).Value) * 360 \ tot, CInt(c.Groups(3).Value))
            Assert.True(CInt(c.Groups(3).Value) >= 36)
            sum += CInt(c.Groups(3).Value) : fsum += CInt(c.Groups(1).Value)
        Next
        Assert.Equal(360, sum)
        Assert.Equal(tot, fsum)
        Assert.StartsWith("360 <#divide> " & tot & " = " & 360 \ tot & "<#degree>", an(1, 1))
    End Sub

    <Fact>
    Public Sub CumFreqQuartilesAreReadFromTheCurveDrawn()
        Pool("50-50", "1")          ' classes 5 wide
        Pool("ran5-8:cumfreq", "6") ' 6 classes, so the curve runs over 30 marks
        Pool("50-50a", "1")         ' marks, from 0, 10 or 20
        Gen("cumfreq.3")
        ' The curve is the last path drawn at width 0.03: M at its foot, then one L per mark. On
        ' the 10 by 7 grid a mark is 10/30 across, and the total is the top of the grid, so the
        ' quartile levels are 7/4, 7/2 and 21/4 up.
        Dim curve = q(1, 1).Substring(q(1, 1).LastIndexOf("W`0.03`M`"))
        Dim m = Regex.Matches(curve, "L`([^`]*)`([^`]*)`")
        Assert.Equal(30, m.Count)
        Dim read = Function(level As Double) CInt(Num(m.Cast(Of Match).First(Function(p) Num(p.Groups(2).Value) > level).Groups(1).Value) * 30 / 10)
        Dim lq = read(1.75), med = read(3.5), uq = read(5.25)
        Assert.StartsWith("Median <#approxequal> " & med & ", lower quartile <#approxequal> " & lq & ", upper quartile <#approxequal> " & uq &
                          ", interquartile range <#approxequal> " & uq & " <#minus> " & lq & " = " & uq - lq, an(1, 1))
    End Sub

    <Fact>
    Public Sub FrequencyDensityIsFrequencyOverClassWidth()
        Pool("statspread", "4")
        Pool("ran4-6:freqdensity", "5")
        Gen("freqdensity.1")
        Dim cls = Regex.Matches(an(1, 1), "T`[^`]*`[^`]*`(\d+) <#less> <x> <#lessequal> (\d+)`")
        Dim fd = Regex.Matches(an(1, 1), "T`[^`]*`[^`]*`(\d+) <#divide> (\d+) = (\d+)`")
        Assert.Equal(5, cls.Count)
        Assert.Equal(5, fd.Count)
        For i = 0 To 4
            Dim w = CInt(cls(i).Groups(2).Value) - CInt(cls(i).Groups(1).Value)
            Assert.Equal(0, w Mod 4)
            Assert.Equal(w, CInt(fd(i).Groups(2).Value))
            Assert.Equal(CInt(fd(i).Groups(1).Value), w * CInt(fd(i).Groups(3).Value))
        Next
    End Sub

    <Fact>
    Public Sub TreeWithoutReplacementTakesOneFromTheSecondDraw()
        Pool("ran1-7:colour", "1", "6")  ' red and blue
        Pool("ran1-3:prob1tree", "1")    ' both red
        Gen("prob1.22")
        Dim m = Regex.Match(q(1, 1), "holds (\d+) red and (\d+) blue counters")
        Dim r = CLng(m.Groups(1).Value), t = r + CLng(m.Groups(2).Value)
        Assert.StartsWith("P(both counters are red) = <f(>" & r & "<f\>" & t & "<f)> <#times> <f(>" & r - 1 & "<f\>" & t - 1 & "<f)> = ", an(1, 1).Substring(an(1, 1).IndexOf("P(")))
        Assert.EndsWith(New XFraction(r * (r - 1), t * (t - 1)).Simplify.ToString(False), an(1, 1))
    End Sub
End Class
