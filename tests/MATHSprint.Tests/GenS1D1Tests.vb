''' <summary>
''' The S1 and D1 generators (ST_binomial, ST_locspread, ST_normal, d1sorting, d1LP, and
''' ST_correlation and d1simplex) through qgen, and the rule each answer is computed by.
''' </summary>
Public Class GenS1D1Tests
    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub EveryCodeGivesQuestionAndAnswer()
        AssertEveryPartFilled({"ST_binomial.1/2/3/11/12/13/21", "ST_locspread.1/2/3/11/12/21", "ST_normal.1/2/3/11/12/13", "d1sorting.1/2/11/21/31", "d1LP.1/2/3/4/5"}, 24, 3)
    End Sub

    <Fact>
    Public Sub BinomialLowerTailCriticalRegion()
        ' B(20, 0.5) at 5%: P(X ≤ 5) = 0.0207 is inside the level, P(X ≤ 6) = 0.0577 is not.
        Pool("50-50", "1")
        Pool("pmcclevel", "5")
        Pool("ran10-30:binn2", "20")
        Pool("ran1-19:binp", "10")
        Gen("ST_binomial.11")
        Assert.Contains("P(<X> <#lessequal> 5) = 0.0207 <#lessequal> 0.05,  P(<X> <#lessequal> 6) = 0.0577 <#greater> 0.05", an(1, 1))
        Assert.EndsWith("Critical region: <X> <#lessequal> 5", an(1, 1))
    End Sub

    <Fact>
    Public Sub LocSpreadFrequencyTable()
        ' x = 1..5 with f = 1, 2, 3, 2, 2: Σfx = 32, Σfx² = 118, mean 3.2, variance 11.8 − 3.2² = 1.56.
        Pool("ran5-7:lsg", "5")
        Pool("ran0-10:lslo", "1")
        Pool("ran1-12:lsf", "1", "2", "3", "2", "2")
        Gen("ST_locspread.2")
        Assert.StartsWith("Σ<f> = 10, Σ<f><x> = 32, Σ<f><x><2> = 118<cr>", an(1, 1))
        Assert.Contains("= <f(>32<f\>10<f)> = 3.20<cr>", an(1, 1))
        Assert.EndsWith(" = 1.56<cr>Standard deviation = 1.25", an(1, 1))
    End Sub

    <Fact>
    Public Sub NormalProbabilityAndInverse()
        ' N(50, 10²): P(X < 60) = Φ(1) and P(X < a) = 0.95 gives a = 50 + 1.6449 × 10.
        Pool("ran2-20:nmu", "10", "10")
        Pool("ran2-12:nsig", "10", "10")
        Pool("ranNoZ-25-25:nz", "10")
        Gen("ST_normal.1")
        Assert.EndsWith("P(<Z> <#less> 1) = 0.8413", an(1, 1))
        Pool("50-50", "1")
        Pool("ran1-99:np", "95")
        Gen("ST_normal.11")
        Assert.EndsWith("<a> = 50 <#plus> 1.6449 <#times> 10 = 66.45", an(1, 1))
    End Sub

    <Fact>
    Public Sub SortingPasses()
        Pool("ran6-10:sortn", "6", "6")
        Pool("ran1-50:sortx", "5", "1", "4", "2", "8", "3", "5", "1", "4", "2", "8", "3")
        Gen("d1sorting.1")
        Assert.Equal("After the first pass: 1  4  2  5  3  8<cr>5 comparisons, 4 swaps", an(1, 1))
        ' The middle pivot of six items is the 4th: 2 splits off 1 to its left.
        Gen("d1sorting.11")
        Assert.StartsWith("Pass 1: 1  <bb>2<nn>  5  4  8  3<cr>Pass 2: 1  2  5  4  3  <bb>8<nn><cr>", an(1, 1))
        Assert.EndsWith("Sorted list: 1  2  3  4  5  8", an(1, 1))
    End Sub

    <Fact>
    Public Sub CorrelationTestAlternativeIsStrict()
        Gen("ST_correlation.31")
        Assert.StartsWith("H<_>0<\_>: <#rho> = 0   and   H<_>1<\_>: <#rho> <#greater> 0.<cr>", an(1, 1))
        Gen("ST_correlation.32")
        Assert.StartsWith("H<_>0<\_>: <#rho> = 0   and   H<_>1<\_>: <#rho> <#less> 0.<cr>", an(1, 1))
    End Sub

    <Fact>
    Public Sub SimplexReadsTheOptimumAndPivotsOnPositiveEntries()
        ' Seed 41 ends at a tableau whose x column holds a 1 above another nonzero entry.
        Reset(41)
        Gen("d1simplex.12")
        Assert.Contains("Optimal solution:", an(1, 1))
        ' A row with value 0 and a negative entry in the entering column limits nothing.
        no_vars = 4 : no_constraints = 2 : pivcol = 1
        fractio(conv(1, 1)).numer = -1 : fractio(conv(1, 1)).denom = 1
        fractio(conv(5, 1)).numer = 0 : fractio(conv(5, 1)).denom = 1
        fractio(conv(1, 2)).numer = 2 : fractio(conv(1, 2)).denom = 1
        fractio(conv(5, 2)).numer = 4 : fractio(conv(5, 2)).denom = 1
        SimpFindPivotRow()
        Assert.Equal(2, pivrow)
    End Sub

    <Fact>
    Public Sub LinearProgrammeOptimumAtVertex()
        ' Lines x + 4y = 16 and 3x + 2y = 18 meet at (4, 3); P = x + y is 4, 7 and 6 at the vertices.
        Pool("ran2-6:lpx", "4")
        Pool("ran2-6:lpy", "3")
        Pool("ran1-4:lpd", "1", "2")
        Pool("ran1-9:lpp", "1")
        Pool("ran1-9:lpq", "1")
        Gen("d1LP.4")
        Assert.Contains("<x> <#plus> 4<y> <#lessequal> 16<cr>3<x> <#plus> 2<y> <#lessequal> 18<cr>", q(1, 1))
        Assert.EndsWith("At (4, 3): <P> = 7<cr>At (6, 0): <P> = 6<cr>Maximum <P> = 7 at (4, 3)", an(1, 1))
    End Sub
End Class
