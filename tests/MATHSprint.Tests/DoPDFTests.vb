''' <summary>
''' The PDF interface as the sheet code uses it: text widths for wrapping.
''' </summary>
Public Class DoPDFTests
    <Fact>
    Public Sub FormatTextWrapsByTextWidth()
        classpdf = New DoPDF
        optFontname = 0 : MarginLeft = 15 : MarginRight = 15
        Dim text = String.Join(" ", Enumerable.Repeat("word", 60))
        optFontsize = 12
        Dim small = Split(FormatText(text, 1, mpQA.Q), NL).Length
        Assert.InRange(small, 3, 5)
        optFontsize = 24
        Assert.True(Split(FormatText(text, 1, mpQA.Q), NL).Length > small)
        Assert.True(TextLength("word word") > TextLength("word"))
    End Sub
End Class
