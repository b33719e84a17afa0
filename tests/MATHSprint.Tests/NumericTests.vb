''' <summary>
''' The number rules that the generators rest on.
''' </summary>
Public Class NumericTests
    <Fact>
    Public Sub XFractionAddsAndShowsMixed()
        Dim s = New XFraction(1, 2) + New XFraction(5, 6)
        Assert.Equal("1<f(>1<f\>3<f)>", s.ToString(True))
        Assert.Equal("<#minus><f(>3<f\>4<f)>", New XFraction(3, -4).ToString(False))
    End Sub
End Class
