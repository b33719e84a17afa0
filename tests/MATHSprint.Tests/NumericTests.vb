''' <summary>
''' The number rules that the generators rest on.
''' </summary>
Public Class NumericTests
    <Fact>
    Public Sub XFractionAddsAndShowsMixed()
        ' 1/2 + 5/6 = 8/6, which the mixed form shows as 1 1/3.
        Dim s = New XFraction(1, 2) + New XFraction(5, 6)
        Assert.Equal("1<f(>1<f\>3<f)>", s.ToString(True))
        Assert.Equal("<#minus><f(>3<f\>4<f)>", New XFraction(3, -4).ToString(False))
    End Sub

    <Fact>
    Public Sub PowersOfTenKeepTheirPlace()
        Assert.Equal("1000", SfRound(1000, 2))
        Dim s = StdFormConvTo(1000)
        Assert.Equal(3, s.exponent)
        Assert.Equal(1D, s.mantissa)
    End Sub

    <Fact>
    Public Sub DigitSumsOfNegativeNumbersEnd()
        ' The calls run on a task with a five-second wait, so a call that never returns fails the
        ' test instead of hanging the run.
        Dim t = Threading.Tasks.Task.Run(Function() {DigitSum(-472), AltDigitSum(-918)})
        Assert.True(t.Wait(5000))
        Assert.Equal({-13, 16}, t.Result)
    End Sub

    <Fact>
    Public Sub TextTermsFollowWithAnOperatorAndZeroVanishes()
        ' A nonzero term comes back with its operator in front, so it can follow earlier text.
        Assert.Equal("<x> <#plus> 3", "<x>" & T2("3", "<x>", 0))
        Assert.Equal("", T2("0", "<x>", 2))
    End Sub
End Class
