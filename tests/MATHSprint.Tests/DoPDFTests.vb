''' <summary>
''' The PDF interface as the sheet code uses it: text widths for wrapping, and the answer boxes.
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

    <Fact>
    Public Sub DoBoxDrawsEachStyleAndTheDocumentReopens()
        classpdf = New DoPDF : optFontname = 0 : classpdf.NewPage()
        Dim doBox = GetType(FrontEnd).GetMethod("DoBox", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For s = 0 To 4
            optStyle = s
            doBox.Invoke(New FrontEnd, New Object() {classpdf, 2.0F, 2.0F + 3 * s, 10.0F, 2.0F, 0})
        Next
        Dim file = IO.Path.GetTempFileName() : classpdf.Save(file)
        Assert.Equal(1, PdfSharp.Pdf.IO.PdfReader.Open(file, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount)
        Dim text = Process.Start(New ProcessStartInfo("pdftotext", file & " -") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd()
        Assert.Equal(4, text.Count(Function(c) c = ChrW(&H2665))) ' style 3: a heart in each corner
        Assert.Equal(4, text.Count(Function(c) c = ChrW(&H2666))) ' style 4: a diamond in each corner
    End Sub
End Class
