''' <summary>
''' The geometry and measures generators angles, mensur and mensur3D, and the 3-D vectors of
''' vectorA, run through qgen.
''' </summary>
Public Class GenGeometryTests

    <Fact>
    Public Sub EveryCodeFillsEveryPart()
        AssertEveryPartFilled({"angles.1/2/3/11/12/13/14/21/31", "mensur.1/2/3/4/5/11/12/13/14/21", "mensur3D.1/2/3/4/5/6/7/11/12/13/14/21", "vectorA.1/2/3/11/12/13/21"}, 24, 3)
    End Sub

    <Fact>
    Public Sub AnglesBackBearingWrapsRoundAndPads()
        Reset(1)
        Pool("ran5-355:bearing", "250") : Pool("50-50", "0")
        Gen("angles.31")
        Assert.StartsWith("The bearing of B from A is 250<#degree>", q(1, 1))
        Assert.Equal("250<#degree> <#minus> 180<#degree> = 070<#degree>", an(1, 1))
    End Sub

    <Fact>
    Public Sub MensurTrapeziumAreaIsHalfTheSumOfTheParallelSidesTimesTheHeight()
        Reset(1)
        Pool("ran3-15:mensur", "5", "9") : Pool("ran3-12:height", "4") : Pool("50-50x", "1")
        Gen("mensur.4")
        Assert.EndsWith("(5 <#plus> 9) <#times> 4 = 28 cm<2>", an(1, 1))
    End Sub

    <Fact>
    Public Sub Mensur3DFrustumIsTheBigConeLessTheSmallOne()
        Reset(1)
        ' Radius 3 and height 4 cut from a cone of radius 6 and height 8: (288 − 36)π/3 = 84π.
        Pool("ran2-6:radius", "3") : Pool("ran3-10:length", "4") : Pool("50-50x", "1")
        Gen("mensur3D.7")
        Assert.EndsWith(" = 264 cm<3> (3 s.f.)", an(1, 1))
    End Sub

    <Fact>
    Public Sub ConstructTriangleGridIsBlank()
        ' Four parts of two codes always put a triangle (51) straight after a bisector (11).
        Reset(1)
        Gen("construct.11/51", 4)
        For p = 1 To 4
            If Not q(1, p).StartsWith("Perpendicular") Then Assert.Matches("<cr><gg:[^>]*>W`0\.01`<\\gg>$", q(1, p))
        Next
    End Sub

    <Fact>
    Public Sub VectorAVectorProduct()
        Reset(1)
        Pool("ran-5-5:vecA", "1", "2", "3") : Pool("ran-5-5:vecB", "4", "5", "6")
        Gen("vectorA.21")
        Assert.Equal(printVector3(f(-3), f(6), f(-3)), an(1, 1))
    End Sub

End Class
