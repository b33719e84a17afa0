''' <summary>
''' The print: a sheet generated and laid out into a PDF, and the layout rules of the markup.
''' </summary>
Public Class PrintTests
    <Fact>
    Public Sub PrintHoldsQuestionsAndAnswers()
        Dim f As New FrontEnd
        UserPath = IO.Path.GetTempPath() : UserName = "printtest"
        optFontname = 0 : optFontsize = 12 : optWorkingSpace = 0 : optStyle = 2
        MarginTop = 15 : MarginBottom = 15 : MarginLeft = 15 : MarginRight = 15
        f.lvwSheet.Items.Add("1").SubItems.Add("3")
        f.lvwSheet.Items(0).Tag = "tables.7"
        ' From question 100 on, the numbers are wider than the margin that 99 questions need.
        For j = 2 To 120
            f.lvwSheet.Items.Add(CStr(j)).SubItems.Add("1")
            f.lvwSheet.Items(j - 1).Tag = "tables.7"
        Next
        f.txtTitle.Text = "Sevens"
        optShowQuestions = True : optShowAnswers = True
        Dim p = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & f.PrintPDF() & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim text = p.StandardOutput.ReadToEnd()
        For j = 1 To 3
            For Each n As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(q(1, j) & " " & an(1, j), "\d+")
                Assert.Contains(n.Value, text)
            Next
        Next
        Assert.Matches("\s100: +\S[\s\S]*\s120: +\S", text)
    End Sub

    <Fact>
    Public Sub MarkupLayoutRules()
        classpdf = New DoPDF : optFontname = 0
        ' A fraction is as wide as its wider part, not the sum of both.
        Assert.InRange(MarkupSize("<F(>1<F\>12345<F)>", 12).Width - MarkupSize("12345", 12).Width, 0, 0.1)
        ' An exponent's baseline is above its base's (y grows downwards).
        Dim b = ModPrint.Layout("<x><2>", 12)
        Assert.True(b.Ops(1).Y < b.Ops(0).Y)
    End Sub
End Class
