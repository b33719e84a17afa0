''' <summary>
''' The coordinate and graph generators (coords, lineargraph, circletangent, plotgraph,
''' sketchgraph, transformgraph) through qgen, and the rule each answer is computed by.
''' </summary>
Public Class GenGraphsTests
    Public Sub New()
        ' Each test begins from a fresh Reset, so pools set by one test do not carry into the
        ' next.
        Reset()
    End Sub

    <Fact>
    Public Sub EveryCodeGivesQuestionAndAnswer()
        AssertEveryPartFilled({"coords.1/2/11/12/13/21", "lineargraph.1/2/3/11/12/13/21/22/31", "circletangent.1/2/3/11/21", "plotgraph.1/2/3/4/11", "sketchgraph.1/2/11/12/21", "transformgraph.1/2/3/4/5/6/11"}, 24, 3)
    End Sub

    <Fact>
    Public Sub CoordsDistanceAndGradient()
        Pool("ran-5-5", "1", "2", "4", "6", "0", "0")
        Gen("coords.12")
        ' Points (1, 2) and (4, 6) are 3 across and 4 up apart, so AB = √(9 + 16) = √25 = 5.
        Assert.EndsWith("AB = <root>25<\root> = 5", an(1, 1))
        Pool("ran-5-5", "1", "2", "4", "6", "0", "0")
        Gen("coords.13")
        ' The same two points give gradient (6 − 2)/(4 − 1) = 4/3.
        Assert.EndsWith(" = <f(>4<f\>3<f)>", an(1, 1))
    End Sub

    <Fact>
    Public Sub LinearGraphThroughTwoPoints()
        ' Pairs read as points (1, 2) and (3, 8). The gradient is 6/2 = 3, and 2 = 3·1 + c gives c
        ' = −1.
        Pool("+-0pair1-10", "1/2", "3/8")
        Gen("lineargraph.12")
        Assert.EndsWith("<cr><y> = 3<x> <#minus> 1", an(1, 1))
    End Sub

    <Fact>
    Public Sub CircleTangentIsPerpendicularToRadius()
        Pool("50-50", "1")
        Pool("ranNoZ-5-5", "3", "4")
        Gen("circletangent.21")
        ' The radius to (3, 4) has gradient 4/3, so the tangent's is its negative reciprocal,
        ' −3/4. Through (3, 4) this is 3x + 4y − 25 = 0 on the circle of radius 5.
        Assert.Contains("Gradient of tangent = <#minus><f(>3<f\>4<f)>", an(1, 1))
        Assert.EndsWith("3<x> <#plus> 4<y> <#minus> 25 = 0", an(1, 1))
    End Sub

    <Fact>
    Public Sub PlotGraphSolvesFromTheCurve()
        ' (x - 1)(x - 3) = k at x = 0 gives k = 3, whose other root is 1 + 3 - 0 = 4.
        Pool("ran-3-3", "1", "3")
        Pool("ran-4-4", "0")
        Gen("plotgraph.11")
        Assert.Contains("= 3<cr>", q(1, 1))
        Assert.StartsWith("(a) <x> = 1 or <x> = 3    (b) <x> = 0 or <x> = 4<cr>", an(1, 1))
    End Sub

    <Fact>
    Public Sub SketchQuadraticTurningPoint()
        Pool("ran-5-5", "1", "4")
        Gen("sketchgraph.11")
        Assert.StartsWith("<y> = (<x> <#minus> 1)(<x> <#minus> 4)<cr>", an(1, 1))
        ' The roots 1 and 4 give y-intercept 1·4 = 4 and turning point x = 5/2, where y =
        ' (3/2)(−3/2) = −9/4.
        Assert.Contains("<y>-intercept (0, 4); turning point (<f(>5<f\>2<f)>", an(1, 1))
        Assert.Contains("<#minus><f(>9<f\>4<f)>)", an(1, 1))
    End Sub

    <Fact>
    Public Sub TransformGraphStretchFactorIsReciprocal()
        Pool("ran1-2:tgstretch2", "1")
        Gen("transformgraph.6")
        ' f(2x) squeezes the graph towards the y-axis, so the stated scale factor is the
        ' reciprocal, 1/2.
        Assert.StartsWith("Stretch parallel to the <x>-axis, scale factor <f(>1<f\>2<f)>", an(1, 1))
        Assert.StartsWith("<y> = f(2<x>)", q(1, 1))
    End Sub
End Class
