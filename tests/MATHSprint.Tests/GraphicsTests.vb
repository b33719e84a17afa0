''' <summary>
''' The &lt;gg&gt; graphics drawn into the PDF by DrawGraphic, read back from the page's content stream.
''' </summary>
Public Class GraphicsTests

    ''' <summary>Draws each spec at its (left, top) on one page and returns the page's operators with their operands.</summary>
    Private Function Ops(ParamArray specs() As Object) As List(Of String)
        classpdf = New DoPDF : optFontname = 0 : optFontsize = 10
        Dim pdf As New DoPDF, file As String = IO.Path.GetTempFileName()
        pdf.NewPage()
        For i = 0 To UBound(specs) Step 3
            PrintGraphics.DrawGraphic(pdf, specs(i), specs(i + 1), specs(i + 2))
        Next
        pdf.Save(file)
        Dim page = PdfSharp.Pdf.IO.PdfReader.Open(file, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).Pages(0)
        Return PdfSharp.Pdf.Content.ContentReader.ReadContent(page).OfType(Of PdfSharp.Pdf.Content.Objects.COperator).Select(Function(o) o.ToString(200)).ToList()
    End Function

    Private Function Count(ByVal ops As List(Of String), ByVal name As String) As Integer
        Return ops.Where(Function(o) o.Split(" "c)(0) = name).Count
    End Function

    <Fact>
    Public Sub EachCommandFamilyPaintsItsPath()
        Dim o = Ops(1, 1, "<gg:0,0,4,2,-1>W`0.02`H`-128`D`0.05`0.15`M`0`0`L`4`0`M`4`2`L`0`2`S`D`0`0`C`1`1`0.9`S`E`2`1`1.8`0.9`S`" &
                    "Hf`-192``A`1.55`1`0.9`60`300`a`2.45`1`0.9`240`120`F`R`0`0`1`-0.5`FS`P`0`0`1`0`1`1`F`T`2`1`<x><\gg>")
        Assert.Equal({"S", "S", "S", "S", "f*", "B*", "f*"}, o.Select(Function(s) s.Split(" "c)(0)).Where(Function(s) {"S", "f*", "B*"}.Contains(s)))
        Assert.Equal(7, Count(o, "m")) ' two Ms, C, E, A, R, P each start a figure; a joins onto A's
        Assert.Equal(4, Count(o, "h")) ' circle, ellipse, rectangle and polygon are closed
        Assert.Equal(3, Count(o, "d")) ' dashed for each of the two figures, then solid again
        Assert.True(Count(o, "RG") > 0 AndAlso Count(o, "rg") > 0 AndAlso Count(o, "Tj") > 0)
    End Sub

    <Fact>
    Public Sub ProducersTokenFormsAreRead()
        ' Euler121_72: apostrophe before S, an empty text, S straight before <\gg>. construct: Str() header.
        ' An arc from 0 to 90 degrees turns anticlockwise with y up.
        Dim o = Ops(1, 1, String.Format(Euler121_72, "A", "B", "C", "", "0.1", "0.2", "0.3", "0.4", "0.5"),
                    2, 1, "<gg:-.825,-.825, 7.8, 7.8,-1>W`0.01`M`-.825`-.825`L` 6.975`-.825`S`",
                    1, 20, "<gg:0,0,4,4,-1>A`1`1`1`0`90`S<\gg>")
        Assert.Equal(6, Count(o, "S"))
        Assert.Contains(o, Function(s) s.StartsWith("m   (56.6929, 592.5512)")) ' (2 cm, 1 + 7.8 cm down) on the A4 page
        Assert.Contains(o, Function(s) s.StartsWith("c ") AndAlso s.Contains("56.6929, 218.378")) ' ends at (2 cm, 20 + 4 - 2 cm down)
    End Sub

End Class
