''' <summary>
''' The generators bounds, expand1, proportion, sequence and functions, and standardform, factors
''' and simeqn, through qgen; the rule tests set the pools that each answer is computed from.
''' </summary>
Public Class GenNumberAlgebraTests
    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub EveryCodeGivesQuestionAndAnswer()
        AssertEveryPartFilled({"bounds.1/2/3/11/12/21/22/23/24/25", "expand1.1/2/3/4/5/11/12/13", "proportion.1/2/3/4/11/12/13/21", "sequence.1/2/3/4/11/21", "functions.1/2/11/12/13/21"}, 24, 3)
    End Sub

    <Fact>
    Public Sub BoundsErrorIntervalAndQuotient()
        Pool("2digit", "47")
        Pool("ran1-3:bounds", "2")
        Pool("ran1-3", "2")
        Pool("tx", "x")
        Gen("bounds.11")
        Assert.Equal("<x> = 0.47, correct to 2 decimal places", q(1, 1))
        ' 0.47 to 2 decimal places lies within half of 0.01 each side, from 0.465 up to but not
        ' including 0.475.
        Assert.Equal("0.465 <#lessequal> <x> <#less> 0.475", an(1, 1))
        Pool("2digit", "91", "67")
        Gen("bounds.24")
        ' The lowest quotient puts the lower bound of 91 over the upper bound of 67: 90.5/67.5 =
        ' 1.341. The highest does the reverse: 91.5/66.5 = 1.376.
        Assert.Equal("lower bound 90.5 <#divide> 67.5 = 1.341, upper bound 91.5 <#divide> 66.5 = 1.376", an(1, 1))
    End Sub

    <Fact>
    Public Sub Expand1SubtractsSecondBracket()
        Pool("tx", "x")
        Pool("ran2-10", "3", "2")
        Pool("+-ran1-10", "4", "5")
        Gen("expand1.12")
        Assert.Equal("3(<x> <#plus> 4) <#minus> 2(<x> <#plus> 5)", q(1, 1))
        ' The minus multiplies the whole second bracket, so 3x + 12 − 2x − 10 = x + 2.
        Assert.Equal("3<x> <#plus> 12 <#minus> 2<x> <#minus> 10 = <x> <#plus> 2", an(1, 1))
    End Sub

    <Fact>
    Public Sub ProportionInverseCubeAndCubeRoot()
        Pool("pairdiff1-10", "6/8")
        Pool("ran2-10", "9")
        Gen("proportion.13")
        ' x = 6, y = 9 gives k = 9 × 216 = 1944. At x = 8, 1944/512 = 3 408/512 = 3 51/64.
        Assert.Equal("<y> = <F(>1944<F\><x><^>3<\^><F)>, so <y> = 3<f(>51<f\>64<f)>", an(1, 1))
        Pool("pairdiff1-10", "2/5")
        Pool("ran2-3", "3")
        Pool("ran2-10", "3")
        Gen("proportion.21")
        Assert.Contains("When <x> = 2, <y> = 24. Find <x> when <y> = 375.", q(1, 1))
        ' y = 3x³ gives 24 at x = 2, and 375 = 3x³ gives x³ = 125, so x = 5.
        Assert.EndsWith("<x> = <bs>3<root>125<\root> = 5", an(1, 1))
    End Sub

    <Fact>
    Public Sub SequenceNthTermAndNotATerm()
        Pool("+-ran1-10", "-6", "2")
        Gen("sequence.3")
        Assert.Equal("2<n> <#minus> 8", an(1, 1))
        Pool("ran2-10", "10")
        Pool("+-0ran1-10", "-6")
        Pool("ran5-30", "10")
        Pool("50-50", "0")
        Pool("ran1-9", "4")
        Gen("sequence.4")
        Assert.StartsWith("Is 98 a term", q(1, 1))
        ' For the nth term 10n − 6, 98 would need n = 104/10 = 10 2/5, which is not whole.
        Assert.EndsWith("<n> = 10<f(>2<f\>5<f)>, not a whole number, so no", an(1, 1))
    End Sub

    <Fact>
    Public Sub FunctionsMachineValueAndComposite()
        Pool("+-pair2-10", "3/-2")
        Pool("ran1-8:fnmachine", "4")
        Pool("ran1-10", "5")
        Gen("functions.2")
        Assert.Equal("output 13: <#times> 3, then <#minus> 2", q(1, 1))
        ' The output is undone by reversing the steps in the opposite order: (13 + 2)/3 = 5.
        Assert.Equal("undo the steps: <#plus> 2, then <#divide> 3; input 5", an(1, 1))
        Pool("ran1-8:fneval", "1")
        Pool("+-0ran1-10", "4")
        Gen("functions.11")
        Assert.Equal("f(4) = 10", an(1, 1))
        Pool("ran2-3", "2")
        Pool("+-ran1-5", "-3")
        Gen("functions.13")
        ' The answer fits g squaring and f as 3x − 2: g(−3) = 9 and f(9) = 25, while f(−3) = −11
        ' and g(−11) = 121, so the order of composing matters.
        Assert.Equal("fg(<#minus>3) = f(9) = 25; gf(<#minus>3) = g(<#minus>11) = 121", an(1, 1))
        Pool("+-pair2-10", "-3/2")
        Pool("ran1-8:fnrange", "4")
        Gen("functions.21")
        Assert.StartsWith("f(<x>) = <#minus>3<x><2>", q(1, 1))
        Assert.Equal("f(<x>) <#lessequal> 0", an(1, 1))
    End Sub

    <Fact>
    Public Sub StandardFormKeyMatchesTheNumberShown()
        ' The true/false key is checked against the shown number over 20 seeds of 26 parts each. A
        ' number counts as standard form only when it matches the pattern and its leading part
        ' lies in 1 ≤ m < 10, so for example 12×10³ is keyed False.
        For seed = 1 To 20
            Reset(seed)
            Gen("standardform.1", 26)
            For p = 1 To 26
                Dim m = Text.RegularExpressions.Regex.Match(q(1, p), "^([0-9.]+)<#times>10<-?[0-9]+>$")
                Dim valid = m.Success AndAlso Val(m.Groups(1).Value) >= 1 And Val(m.Groups(1).Value) < 10
                Assert.True(an(1, p) = If(valid, "True", "False"), q(1, p) & " keyed " & an(1, p))
            Next
        Next
    End Sub

    <Fact>
    Public Sub FactorsElevenTestShowsTheAlternatingDigitSum()
        Pool("+-b", "1")
        Gen("factors.20")
        Dim m = Text.RegularExpressions.Regex.Match(an(1, 1), "^([0-9]+) is divisible by 11: alternating digit sum ([0-9]+) is a multiple of 11\.$")
        Assert.True(m.Success, an(1, 1))
        ' Both the number and the sum it reports must be multiples of 11, so the shown working
        ' agrees with the claim.
        Assert.Equal(0L, CLng(m.Groups(1).Value) Mod 11)
        Assert.Equal(0, CInt(m.Groups(2).Value) Mod 11)
    End Sub

    <Fact>
    Public Sub SimultaneousEquationsShareOneCoefficientOnly()
        Pool("simeqnpair", "2/3", "2/3", "2/5")
        Pool("pair1-10", "1/2")
        Pool("tx", "x", "y")
        Gen("simeqn.11")
        Assert.StartsWith("<Ar(>2<x> <#plus> 3<y><A\>2<x> <#plus> 5<y><A)><Ac(> = <A\> = <A)><Al(>8<A\>12<A)>", q(1, 1))
        ' The two equations share 2x. Subtracting leaves 2y = 4, so y = 2, and then 2x + 6 = 8
        ' gives x = 1.
        Assert.Equal("<x> = 1, <y> = 2", an(1, 1))
    End Sub
End Class
