''' <summary>
''' completesquare, algfractions1, quadsolve, polynomial1 and regions, through qgen, on pools that the
''' tests set.
''' </summary>
Public Class GenAlgebra2Tests
    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub EveryCodeGivesAQuestionAndAnAnswer()
        AssertEveryPartFilled({"completesquare.1/2/3/11/12/21", "algfractions1.1/2/11/12/21/22/31", "quadsolve.1/2/3/4/11/12", "polynomial1.1/2/3/4/5", "regions.1/2/3/11/21"}, 24, 3)
    End Sub

    <Fact>
    Public Sub CompletedSquareAndItsSurdRoots()
        ' Pool fixes what the generator draws. With b = 3 and c = −4, (x + 3)² − 4 expands to x² +
        ' 6x + 5, the question's start.
        Pool("+-ran1-10", "3")
        Pool("+-0ran1-10", "-4")
        Gen("completesquare.1")
        Assert.StartsWith("<x><^>2<\^> <#plus> 6<x> <#plus> 5", q(1, 1))
        Assert.EndsWith(" = (<x> <#plus> 3)<2> <#minus> 4", an(1, 1))
        Pool("+-ran1-10", "-2")
        Pool("ran2-30:compsq2", "12")
        ' (x − 2)² = 12 expands to x² − 4x − 8 = 0, and x = 2 ± √12 simplifies to 2 ± 2√3.
        Gen("completesquare.21")
        Assert.StartsWith("<x><^>2<\^> <#minus> 4<x> <#minus> 8 = 0", q(1, 1))
        Assert.EndsWith("<x> = 2 <#plusminus> 2<root>3<\root>", an(1, 1))
    End Sub

    <Fact>
    Public Sub QuadraticFormulaInSurdsAndDecimals()
        Pool("ran1-5", "4")
        Pool("+-ran1-10", "-4", "-5")
        ' Drawn values 4, −4, −5 give 4x² − 4x − 5 = 0. The discriminant is 16 + 80 = 96, and √96
        ' = 4√6, so x = (4 ± 4√6)/8 = (1 ± √6)/2.
        Gen("quadsolve.11")
        Assert.EndsWith(" = <F(>1 <#plusminus> <root>6<\root><F\>2<F)>", an(1, 1))
        Pool("+-ran1-10", "-4", "-5")
        Gen("quadsolve.12")
        ' The same roots as decimals: (1 ± 2.449)/2 gives 1.72 and −0.72.
        Assert.EndsWith("<x> = 1.72 or <x> = <#minus>0.72", an(1, 1))
    End Sub

    <Fact>
    Public Sub FractionsAddOverTheCommonDenominatorAndCancel()
        Pool("+-ran1-5", "1", "-2", "3", "4")
        Pool("pair1-5", "2/3")
        ' 2/(x + 1) + 3/(x − 2) puts 2(x − 2) + 3(x + 1) = 5x − 1 over the product of the two
        ' denominators.
        Gen("algfractions1.21")
        Assert.EndsWith(" = <F(>5<x> <#minus> 1<F\>(<x> <#plus> 1)(<x> <#minus> 2)<F)>", an(1, 1))
        Pool("+-ran1-5", "1", "-2", "3", "4")
        Pool("ran1-3", "2")
        Gen("algfractions1.11")
        Assert.EndsWith(" = <F(>2(<x> <#plus> 3)<F\><x> <#plus> 4<F)>", an(1, 1))
    End Sub

    <Fact>
    Public Sub EqualFractionsSubtractToZeroAndCubicFactorsStay()
        Dim f1 = New compalgebra.PolyRat(caPow(caC("<x>", 1)), caPow(caL("<x>", 1, 2)))
        Dim f2 = New compalgebra.PolyRat(caPow(caC("<x>", 1)), caPow(caL("<x>", 1, 2)))
        Dim f3 = PolyRatSubtract(f1, f2)
        Assert.EndsWith(" = 0", PolyRatSubtractWorking(f1, f2, f3))
        ' The factoriser names the cubic it cannot split in a modal notice, closed here.
        Dim shown As New List(Of String), t = Answering("", shown)
        ' 2x³ + 4 has the factor 2 taken out, leaving x³ + 2, which the factoriser cannot split
        ' and keeps whole next to (x + 1).
        Dim p = PolyFactorise(caPrd(caCubic("<x>", 2, 0, 0, 4), caL("<x>", 1, 1)))
        t.Stop()
        Assert.Single(shown)
        Assert.Equal("2(<x><^>3<\^> <#plus> 2)(<x> <#plus> 1)", display(p))
    End Sub

    <Fact>
    Public Sub FactorTheoremFindsTheUnknownCoefficient()
        Pool("+-ran1-5", "2", "-3", "1")
        Pool("ran0-2:poly", "1")
        Gen("polynomial1.3")
        Assert.StartsWith("<f>(<x>) = <x><^>3<\^> <#plus> <k><x> <#plus> 6,  (<x> <#minus> 2)", q(1, 1))
        ' f(2) = 8 + 2k + 6 = 2k + 14, and setting it to 0 for the factor (x − 2) gives k = −7.
        Assert.EndsWith("<cr>2<k> <#plus> 14 = 0<cr><k> = <#minus>7", an(1, 1))
    End Sub

    <Fact>
    Public Sub IntegerPointsOfARegion()
        Pool("ran-3-1:reg3", "0")
        Pool("ran-3-1:reg3b", "0")
        Pool("ranNoZ-2-2:regm", "-1")
        Pool("ran2-5:reg3", "2")
        Pool("ran1-2:regfl", "1", "2", "1")
        Gen("regions.21")
        Assert.StartsWith("<x> <#greaterequal> 0,  <y> <#greater> 0,  <y> <#lessequal> <#minus><x> <#plus> 2", q(1, 1))
        ' With x ≥ 0, y > 0 and y ≤ 2 − x, the integer points are (0, 1), (0, 2) and (1, 1). The
        ' point (2, 0) fails y > 0.
        Assert.StartsWith("(0, 1), (0, 2), (1, 1)<cr><gg:", an(1, 1))
    End Sub
End Class
