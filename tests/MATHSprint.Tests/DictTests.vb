''' <summary>
''' The value pools of My.Resources as resetvars loads them and the generators draw on them.
''' </summary>
Public Class DictTests
    <Fact>
    Public Sub ResourcesLoadIntoDict()
        Reset(1)
        Assert.Equal(3, Dict("Proof6").entry.Length) ' a text list continued over lines
        Assert.Contains("£", Dict("ProofToolkit3").entry(1))
        Assert.Equal(" <#less> / <#greater> ", Dict("randominequal").entry(0))
    End Sub

    <Fact>
    Public Sub PoolsGiveEachEntryOncePerPassAndStayInRange()
        Reset(3)
        For pass = 1 To 3
            Dim drawn = Enumerable.Range(1, 30).Select(Function(i) CInt(GD1("ran1-30"))).OrderBy(Function(v) v)
            Assert.Equal(Enumerable.Range(1, 30), drawn)
        Next
        For i = 1 To 200
            Assert.InRange(MathSet.rand(-3, 4, "t"), -3, 4)
            Dim z = MathSet.randZeroless(-2, 2, "t")
            Assert.True(z <> 0 And Math.Abs(z) <= 2)
        Next
    End Sub
End Class
