''' <summary>
''' The support types, each through the generator that uses it, on pools that the test sets.
''' </summary>
Public Class SupportTypeTests
    ''' <summary>
    ''' Each test starts from seed 1 with the pools rebuilt, so pools set by one test do not reach
    ''' the next.
    ''' </summary>
    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub Vector2SumPointAndMagnitudeInVectors1()
        ' With 3/-4 as the only entry, the answers check as 2 × (3, -4) = (6, -8) and √(9 + 16) =
        ' 5.
        Pool("+-0pair1-10", "3/-4")
        Gen("vectors1.1")
        Assert.Equal(ModNumeric.printVector2("6", "<#minus>8"), an(1, 1))
        Gen("vectors1.4")
        Assert.Contains("A = (3, <#minus>4)", q(1, 1))
        Assert.Equal(ModNumeric.printVector2("0", "0"), an(1, 1))
        Gen("vectors1.6")
        Assert.Equal("<root>25<\root> = 5.00", an(1, 1))
    End Sub

    <Fact>
    Public Sub Matrix2ProductDeterminantAndInverseInMatrices()
        ' Elements 1, 2, 3, 4 give 7, 10, 15, 22 as the square of [1 2; 3 4], and determinant 4 −
        ' 6 = −2.
        For Each k In {"ma/1", "mb/2", "mc/3", "md/4"}
            Pool("ran-6-6:" & k.Split("/"c)(0), k.Split("/"c)(1))
        Next
        Gen("matrices.6")
        Assert.EndsWith(" = " & ModNumeric.Matrix_2("7", "10", "15", "22"), an(1, 1))
        Gen("matrices.8")
        Assert.EndsWith(" = <#minus>2", an(1, 1))
        Gen("matrices.10")
        Assert.EndsWith(ModNumeric.Matrix_2("4", "<#minus>2", "<#minus>3", "1"), an(1, 1))
    End Sub

    <Fact>
    Public Sub Matrix3DeterminantAndInverseInMatrices()
        ' Row by row, 2 0 1 / 1 3 0 / 0 1 4 has determinant 2·12 − 0 + 1·1 = 25; the pool is set
        ' again so matrices.42 starts from the same nine entries.
        Pool("ran-4-4:ma", "2", "0", "1", "1", "3", "0", "0", "1", "4")
        Gen("matrices.38")
        Assert.EndsWith(" = 25", an(1, 1))
        Pool("ran-4-4:ma", "2", "0", "1", "1", "3", "0", "0", "1", "4")
        Gen("matrices.42")
        Assert.EndsWith(ModNumeric.Matrix_3("12", "1", "<#minus>3", "<#minus>4", "8", "1", "1", "<#minus>2", "6"), an(1, 1))
    End Sub

    <Fact>
    Public Sub StringExtensionsMarkInverseSineAndBoldRoots()
        Pool("sinprincipal", "30/<f(>1<f\>2<f)>")
        Gen("trig2.1")
        Assert.Contains("sin<^><#minus>1<\^>(", an(1, 1))
        Assert.Contains("<bb>30<#degree><nn>", an(1, 1))
        Assert.Contains("<bb>150<#degree><nn>", an(1, 1))
    End Sub

    <Fact>
    Public Sub FractionsOfTheDefiniteIntegralInIntegrate1()
        Pool("+-ran1-10", "3") : Pool("ran1-6", "3") : Pool("intlimPos", "1/2")
        Gen("integrate1.42")
        Assert.EndsWith("<cr> = (24) <#minus> (3) = 21", an(1, 1))
    End Sub

    <Fact>
    Public Sub SumsCollectLikeTerms()
        ' 3 and −5 collect to −2, with y taken from the tx pool.
        Pool("-alwayspair1-10", "3/-5")
        Pool("tx", "y")
        Gen("collect.1")
        Assert.Equal("<#minus>2<y>", an(1, 1))
    End Sub

    <Fact>
    Public Sub ExpandMultipliesOutInPlace()
        Pool("tx", "x")
        ' With 3 drawn, (x + 3)² multiplies out to x² + 6x + 9.
        Pool("+-ran1-10", "3")
        Gen("expand2.5")
        Assert.Equal("<x><^>2<\^> <#plus> 6<x> <#plus> 9", an(1, 1))
    End Sub
End Class
