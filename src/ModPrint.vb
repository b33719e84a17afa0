''' <summary>
''' Sets the inline markup of q() and an() as mathematics on a DoPDF page. A markup string is laid
''' out into a Box: W wide, A above and D below its baseline (cm, y downwards), holding the text,
''' lines, graphics and answer spaces to draw relative to its left end on the baseline.
''' Widths are measured by classpdf, which must exist.
''' </summary>
Public Module ModPrint

    Private Const PtCm As Double = 2.54 / 72
    ''' <summary>The answer spaces (the underscore runs AnsSpace writes) met by Draw, as top-left corner and size, for DoBox.</summary>
    Friend AnswerBoxes As New List(Of RectangleF)
    Private tk() As String, p As Integer
    Private ascents As New Dictionary(Of String, Double)
    ''' <summary>The characters of the &lt;#name&gt; symbols; pieces of brackets and integrals are drawn as lines.</summary>
    Private ReadOnly Symbols As New Dictionary(Of String, String) From {
        {"times", "×"}, {"divide", "÷"}, {"plus", "+"}, {"minus", "−"}, {"neg", "−"}, {"plusminus", "±"}, {"root", "√"},
        {"degree", "°"}, {"greater", ">"}, {"less", "<"}, {"greaterequal", "≥"}, {"lessequal", "≤"}, {"notequal", "≠"},
        {"approxequal", "≈"}, {"dot", "·"}, {"vbar", "|"}, {"angle", "∠"}, {"theta", "θ"}, {"rho", "ρ"}, {"infinity", "∞"},
        {"element", "∈"}, {"emptyset", "∅"}, {"universalset", "ξ"}, {"union", "∪"}, {"intersection", "∩"}, {"prime", "′"},
        {"therefore", "∴"}, {"euro", "€"}, {"nbsp", ChrW(160)}, {"integral", "∫"}}
    ''' <summary>Symbols the serif sheet fonts lack; they are set in F4.</summary>
    Private Const F4Symbols As String = "∠∈∅∪∴"

    ''' <summary>One drawing step: K is "T" text (S in font F at size Sz, on the baseline Y), "L" a line
    ''' from (X, Y) to (X2, Y2) Sz wide, "G" a graphic S with its top left at (X, Y), "B" an answer space X2 by Y2.</summary>
    Friend Structure Op
        Dim K As Char, X, Y, X2, Y2, Sz As Double, S, F As String
    End Structure

    Friend Class Box
        Public W, A, D, Em As Double
        Public Ops As New List(Of Op)
        ''' <summary>"(", ")", "[", "]" or "I" (integral) for a stack of pieces, drawn when its line is done.</summary>
        Public Fence As String = ""
        Public Space As Boolean
        ''' <summary>The cells of a stacked array, top to bottom, and their alignment letter.</summary>
        Public Cells As List(Of Box), Align As String

        ''' <summary>Copies the drawing of b with its origin at (dx, dy).</summary>
        Public Sub Put(ByVal b As Box, ByVal dx As Double, ByVal dy As Double)
            For Each o As Op In b.Ops
                o.X += dx : o.Y += dy
                If o.K = "L"c Then o.X2 += dx : o.Y2 += dy
                Ops.Add(o)
            Next
        End Sub

        Public Sub Rule(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
            Ops.Add(New Op With {.K = "L"c, .X = x1, .Y = y1, .X2 = x2, .Y2 = y2, .Sz = 0.05 * Em})
        End Sub
    End Class

    ''' <summary>Width and height in cm of a markup string at that font size, in the sheet font.</summary>
    Public Function MarkupSize(ByVal text As String, ByVal size As Double) As SizeF
        Dim b = Layout(text, size)
        Return New SizeF(b.W, b.A + b.D)
    End Function

    ''' <summary>Draws a markup string with the top left of its box at (x, y) cm.</summary>
    Public Sub DrawMarkup(ByVal pdf As DoPDF, ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal size As Double)
        Dim b = Layout(text, size)
        Draw(pdf, b, x, y + b.A)
    End Sub

    Friend Function Layout(ByVal text As String, ByVal size As Double) As Box
        tk = System.Text.RegularExpressions.Regex.Split(If(text, ""), "(<[^<>]*>)")
        p = 0
        Return Seq("", size, False)
    End Function

    ''' <summary>Draws the box with its baseline's left end at (x, y); answer spaces go to AnswerBoxes.</summary>
    Friend Sub Draw(ByVal pdf As DoPDF, ByVal b As Box, ByVal x As Double, ByVal y As Double)
        For Each o As Op In b.Ops
            Select Case o.K
                Case "T"c : pdf.DrawText(x + o.X, y + o.Y - Ascent(o.F) * o.Sz * PtCm, o.S, o.F, o.Sz)
                Case "L"c : pdf.SetLineWidth(o.Sz) : pdf.MoveTo(x + o.X, y + o.Y) : pdf.LineTo(x + o.X2, y + o.Y2)
                Case "G"c : PrintGraphics.DrawGraphic(pdf, x + o.X, y + o.Y, o.S)
                Case "B"c : AnswerBoxes.Add(New RectangleF(x + o.X, y + o.Y, o.X2, o.Y2))
            End Select
        Next
    End Sub

    ''' <summary>DrawText places the top of the font's line at y; this is the baseline's depth below it, per point.</summary>
    Private Function Ascent(ByVal font As String) As Double
        Dim key = font & optFontname
        If Not ascents.ContainsKey(key) Then
            Dim f As New PdfSharp.Drawing.XFont(If(font = "F4", "Symbol", fontlist(optFontname)), 100, If(font = "F2", PdfSharp.Drawing.XFontStyleEx.Bold, If(font = "F3", PdfSharp.Drawing.XFontStyleEx.Italic, PdfSharp.Drawing.XFontStyleEx.Regular)))
            ascents(key) = f.Metrics.Ascent / f.Metrics.UnitsPerEm
        End If
        Return ascents(key)
    End Function

    Private Function Txt(ByVal s As String, ByVal font As String, ByVal sz As Double) As Box
        Dim b As New Box With {.Em = sz * PtCm, .W = classpdf.QLen(s, font, sz), .Space = s.Trim = ""}
        b.A = 0.72 * b.Em : b.D = 0.24 * b.Em
        b.Ops.Add(New Op With {.K = "T"c, .S = s, .F = font, .Sz = sz})
        Return b
    End Function

    ''' <summary>
    ''' Lays out the tokens from tk(p) up to one of the stop tags, which is used up, into lines
    ''' broken at &lt;cr&gt; and ¶; the box's baseline is that of its first line.
    ''' </summary>
    Private Function Seq(ByVal stops As String, ByVal sz As Double, ByVal bold As Boolean) As Box
        Dim lines As New List(Of Box), line As New List(Of Box)
        Dim em = sz * PtCm, font = If(bold, "F2", "F1"), dotNext = False, t As String
        Do While p <= tk.GetUpperBound(0)
            t = tk(p) : p += 1
            If t = "" Then Continue Do
            If Not (t.StartsWith("<") And t.EndsWith(">")) Then
                Dim k = 0
                For Each piece As String In t.Split("¶"c)
                    Dim s = piece
                    If k > 0 Then EndLine(lines, line, em)
                    k += 1
                    If dotNext And s <> "" Then
                        ' A recurring decimal's dot goes over the next character alone.
                        Dim c = Txt(s.Substring(0, 1), font, sz)
                        c.Ops.Add(New Op With {.K = "T"c, .X = (c.W - classpdf.QLen("·", font, sz)) / 2, .Y = -0.55 * em, .S = "·", .F = font, .Sz = sz})
                        c.A = 0.95 * em : line.Add(c) : s = s.Substring(1) : dotNext = False
                    End If
                    ' Runs of underscores are answer spaces, a little taller than the text.
                    For Each r As String In System.Text.RegularExpressions.Regex.Split(s, "(__+)")
                        If r.StartsWith("__") Then
                            line.Add(New Box With {.Em = em, .W = classpdf.QLen(r, font, sz), .A = 1.6 * em, .D = 0.4 * em})
                            line(line.Count - 1).Ops.Add(New Op With {.K = "B"c, .Y = -1.6 * em, .X2 = line(line.Count - 1).W, .Y2 = 2 * em})
                        ElseIf r <> "" Then
                            line.Add(Txt(r, font, sz))
                        End If
                    Next
                Next
                Continue Do
            End If
            If InStr(stops, t) > 0 Then Exit Do
            Select Case t
                Case NL : EndLine(lines, line, em)
                Case "<bb>" : font = "F2"
                Case "<nn>" : font = "F1"
                Case "<dot>" : dotNext = True
                Case "<^>" : line.Add(Script(Seq("<\^>", sz * 0.7, font = "F2"), line, em, True))
                Case "<_>" : line.Add(Script(Seq("<\_>", sz * 0.7, font = "F2"), line, em, False))
                Case "<F(>" : line.Add(Frac(Seq("<F\>", sz, font = "F2"), Seq("<F)>", sz, font = "F2"), em))
                Case "<f(>" : line.Add(Frac(Seq("<f\>", sz * 0.85, font = "F2"), Seq("<f)>", sz * 0.85, font = "F2"), em * 0.85))
                Case "<root>", "<bigroot>" : line.Add(Radical(Nothing, Seq("<\root><\bigroot>", sz, font = "F2"), em))
                Case "<bs>" : line.Add(Radical(Seq("<root><bigroot>", sz * 0.6, font = "F2"), Seq("<\root><\bigroot>", sz, font = "F2"), em))
                Case "<big>" : line.Add(Seq("<\big>", sz * 1.4, font = "F2"))
                Case "<shrink>" : line.Add(Seq("<\shrink>", sz * 0.8, font = "F2"))
                Case "<bar>", "<barlow>"
                    Dim c = Seq(If(t = "<bar>", "<\bar>", "<\barlow>"), sz, font = "F2")
                    Dim b As New Box With {.Em = em, .W = c.W, .A = c.A + 0.15 * em, .D = c.D + 0.15 * em}
                    b.Put(c, 0, 0)
                    If t = "<bar>" Then b.Rule(0, -c.A - 0.1 * em, c.W, -c.A - 0.1 * em) Else b.Rule(0, c.D + 0.1 * em, c.W, c.D + 0.1 * em)
                    line.Add(b)
                Case Else
                    If t Like "<A[LCRlcr](>" Then
                        line.Add(Arr(t.Substring(2, 1), sz, font = "F2"))
                    ElseIf t.StartsWith("<gg:") Then
                        ' The graphic keeps its whole span; its header gives its size in cm.
                        Dim g = t, h = Split(t.Substring(4, t.Length - 5), ",")
                        Do While p <= tk.GetUpperBound(0) And Not g.EndsWith("<\gg>")
                            g &= tk(p) : p += 1
                        Loop
                        line.Add(New Box With {.Em = em, .W = Val(h(2)), .A = Val(h(3))})
                        line(line.Count - 1).Ops.Add(New Op With {.K = "G"c, .Y = -Val(h(3)), .S = g})
                    ElseIf t.StartsWith("<#") Then
                        Dim name = t.Substring(2, t.Length - 3)
                        If name.Length = 4 AndAlso "()[]".Contains(name(0)) Or name.StartsWith("integral") And name.Length > 8 Then
                            Dim w = If(name.StartsWith("integral"), 0.5, If("[]".Contains(name(0)), 0.3, 0.4)) * em
                            line.Add(New Box With {.Em = em, .W = w, .A = 0.72 * em, .D = 0.24 * em, .Fence = If(name.StartsWith("integral"), "I", name.Substring(0, 1))})
                        ElseIf Symbols.ContainsKey(name) Then
                            line.Add(Txt(Symbols(name), If(F4Symbols.Contains(Symbols(name)), "F4", font), sz))
                        End If
                    ElseIf t.Length = 3 And Not Char.IsDigit(t(1)) Then
                        ' A letter in its own tag is a variable, set in italics.
                        line.Add(Txt(t.Substring(1, 1), "F3", sz))
                    ElseIf t Like "<*#*>" And t.Trim("<>-.,0123456789".ToCharArray) = "" Then
                        ' A number in its own tag is an exponent.
                        line.Add(Script(Txt(t.Substring(1, t.Length - 2).Replace("-", "−"), font, sz * 0.7), line, em, True))
                    End If
            End Select
        Loop
        EndLine(lines, line, em)
        If lines.Count = 1 Then Return lines(0)
        Dim v As New Box With {.Em = em, .A = lines(0).A}, y = 0.0
        For Each l As Box In lines
            If l IsNot lines(0) Then y += 0.25 * em + l.A
            v.Put(l, 0, y)
            v.W = Math.Max(v.W, l.W)
            y += l.D
        Next
        v.D = y
        Return v
    End Function

    ''' <summary>
    ''' Ends a line: arrays side by side (spaces between allowed) share their row heights so their
    ''' rows line up, bracket and integral stacks stretch over their neighbour and are drawn, and
    ''' the items are set one after another.
    ''' </summary>
    Private Sub EndLine(ByVal lines As List(Of Box), ByVal line As List(Of Box), ByVal em As Double)
        Dim i, j As Integer, l As New Box With {.Em = em, .A = 0.72 * em, .D = 0.24 * em}, x = 0.0
        If line.Count = 1 AndAlso line(0).Fence <> "" Then lines.Add(line(0)) : line.Clear() : Return
        i = 0
        Do While i < line.Count
            j = i
            Do While j < line.Count AndAlso (line(j).Cells IsNot Nothing Or line(j).Space)
                j += 1
            Loop
            Dim run = line.GetRange(i, j - i).Where(Function(o) o.Cells IsNot Nothing).ToList
            For Each b As Box In run
                Dim n = b.Cells.Count, ra(n - 1), rd(n - 1) As Double
                For Each c As Box In run.Where(Function(o) o.Cells.Count = n)
                    For k = 0 To n - 1
                        ra(k) = Math.Max(ra(k), c.Cells(k).A) : rd(k) = Math.Max(rd(k), c.Cells(k).D)
                    Next
                Next
                ArrLay(b, ra, rd)
            Next
            i = j + 1
        Loop
        For i = 0 To line.Count - 1
            If line(i).Fence = "" Then Continue For
            Dim st = If("([I".Contains(line(i).Fence), 1, -1)
            j = i + st
            Do While j >= 0 And j < line.Count AndAlso line(j).Space
                j += st
            Loop
            If j >= 0 And j < line.Count AndAlso line(j).Fence = "" Then
                line(i).A = Math.Max(line(i).A, line(j).A + 0.1 * em) : line(i).D = Math.Max(line(i).D, line(j).D + 0.1 * em)
            End If
            FenceOps(line(i))
        Next
        For Each b As Box In line
            l.Put(b, x, 0)
            x += b.W : l.A = Math.Max(l.A, b.A) : l.D = Math.Max(l.D, b.D)
        Next
        l.W = x
        lines.Add(l)
        line.Clear()
    End Sub

    ''' <summary>Reads the cells of a stacked array up to &lt;A)&gt;; a stack of pieces only becomes a fence.</summary>
    Private Function Arr(ByVal align As String, ByVal sz As Double, ByVal bold As Boolean) As Box
        Dim b As New Box With {.Em = sz * PtCm, .Align = align, .Cells = New List(Of Box)}
        Do
            b.Cells.Add(Seq("<A\><A)>", sz, bold))
        Loop While p <= tk.GetUpperBound(0) AndAlso tk(p - 1) = "<A\>"
        If b.Cells.All(Function(c) c.Fence <> "") Then b.Fence = b.Cells(0).Fence : b.W = b.Cells(0).W
        ArrLay(b, b.Cells.Select(Function(c) c.A).ToArray, b.Cells.Select(Function(c) c.D).ToArray)
        Return b
    End Function

    ''' <summary>Stacks the cells with the given row heights, centred on the fraction bar's height.</summary>
    Private Sub ArrLay(ByVal b As Box, ByVal ra() As Double, ByVal rd() As Double)
        Dim em = b.Em, h = 0.15 * em * (ra.Length - 1), y As Double
        For k = 0 To ra.Length - 1
            h += ra(k) + rd(k)
        Next
        b.A = h / 2 + 0.25 * em : b.D = h / 2 - 0.25 * em : b.Ops.Clear()
        If b.Fence <> "" Then Return
        b.W = b.Cells.Max(Function(c) c.W) + 0.3 * em
        y = -b.A
        For k = 0 To ra.Length - 1
            y += ra(k)
            Dim c = b.Cells(k)
            b.Put(c, 0.15 * em + If("Ll".Contains(b.Align), 0, If("Cc".Contains(b.Align), 0.5, 1) * (b.W - 0.3 * em - c.W)), y)
            y += rd(k) + 0.15 * em
        Next
    End Sub

    ''' <summary>Draws a bracket or integral as lines over the fence's full height.</summary>
    Private Sub FenceOps(ByVal b As Box)
        Dim t = -b.A + 0.05 * b.Em, u = b.D - 0.05 * b.Em, m = (t + u) / 2, w = b.W, e = b.Em
        Dim px() As Double = {}, py() As Double = {}
        Select Case b.Fence
            Case "(" : px = {0.85 * w, -0.05 * w, -0.05 * w, 0.85 * w} : py = {t, t + (u - t) / 3, u - (u - t) / 3, u}
            Case ")" : px = {0.15 * w, 1.05 * w, 1.05 * w, 0.15 * w} : py = {t, t + (u - t) / 3, u - (u - t) / 3, u}
            Case "I" : px = {0.95 * w, 0.8 * w, 0.55 * w, 0.5 * w, 0.45 * w, 0.2 * w, 0.05 * w} : py = {t + 0.12 * e, t - 0.05 * e, t, m, u, u + 0.05 * e, u - 0.12 * e}
            Case "[" : b.Rule(0.85 * w, t, 0.3 * w, t) : b.Rule(0.3 * w, t, 0.3 * w, u) : b.Rule(0.3 * w, u, 0.85 * w, u)
            Case "]" : b.Rule(0.15 * w, t, 0.7 * w, t) : b.Rule(0.7 * w, t, 0.7 * w, u) : b.Rule(0.7 * w, u, 0.15 * w, u)
        End Select
        If px.Length = 0 Then Return
        ' The curved pieces are cubic Bézier curves joined end to end, each drawn as 12 lines.
        Dim x0 = px(0), y0 = py(0)
        For j = 0 To px.Length - 4 Step 3
            For k = 1 To 12
                Dim s = k / 12, c() As Double = {(1 - s) ^ 3, 3 * s * (1 - s) ^ 2, 3 * s * s * (1 - s), s ^ 3}
                Dim x1 = c(0) * px(j) + c(1) * px(j + 1) + c(2) * px(j + 2) + c(3) * px(j + 3), y1 = c(0) * py(j) + c(1) * py(j + 1) + c(2) * py(j + 2) + c(3) * py(j + 3)
                b.Rule(x0, y0, x1, y1)
                x0 = x1 : y0 = y1
            Next
        Next
    End Sub

    ''' <summary>Raises (or lowers) a script beside the last item of the line, further for a tall one.</summary>
    Private Function Script(ByVal c As Box, ByVal line As List(Of Box), ByVal em As Double, ByVal up As Boolean) As Box
        Dim b As New Box With {.Em = em, .W = c.W}
        Dim pa = If(line.Count > 0, line(line.Count - 1).A, 0.72 * em), pd = If(line.Count > 0, line(line.Count - 1).D, 0.24 * em)
        Dim s = If(up, -Math.Max(0.42 * em, pa - 0.3 * em), Math.Max(0.22 * em, pd - 0.3 * em))
        b.Put(c, 0, s)
        b.A = Math.Max(0, c.A - s) : b.D = Math.Max(0, c.D + s)
        Return b
    End Function

    ''' <summary>Numerator over denominator, centred, with the bar at the height of a minus sign.</summary>
    Private Function Frac(ByVal n As Box, ByVal d As Box, ByVal em As Double) As Box
        Dim b As New Box With {.Em = em, .W = Math.Max(n.W, d.W) + 0.16 * em}, ax = 0.25 * em, g = 0.12 * em
        b.Put(n, (b.W - n.W) / 2, -ax - g - n.D)
        b.Put(d, (b.W - d.W) / 2, -ax + g + d.A)
        b.Rule(0, -ax, b.W, -ax)
        b.A = ax + g + n.D + n.A : b.D = g + d.A + d.D - ax
        Return b
    End Function

    ''' <summary>A root sign over the content, with its index (if any) raised in front of it.</summary>
    Private Function Radical(ByVal idx As Box, ByVal c As Box, ByVal em As Double) As Box
        Dim b As New Box With {.Em = em, .D = c.D}, top = -c.A - 0.12 * em, x0 = 0.0
        If idx IsNot Nothing Then
            x0 = Math.Max(0, idx.W - 0.28 * em)
            b.Put(idx, x0 + 0.28 * em - idx.W, c.D - 0.55 * em - idx.D)
            b.A = 0.55 * em + idx.D + idx.A - c.D
        End If
        b.Rule(x0, c.D - 0.4 * em, x0 + 0.12 * em, c.D - 0.48 * em)
        b.Rule(x0 + 0.12 * em, c.D - 0.48 * em, x0 + 0.3 * em, c.D)
        b.Rule(x0 + 0.3 * em, c.D, x0 + 0.6 * em, top)
        b.Rule(x0 + 0.6 * em, top, x0 + 0.7 * em + c.W, top)
        b.Put(c, x0 + 0.65 * em, 0)
        b.W = x0 + 0.8 * em + c.W : b.A = Math.Max(b.A, -top + 0.05 * em)
        Return b
    End Function

End Module
