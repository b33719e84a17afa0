''' <summary>
''' Draws the &lt;gg:x0,y0,w,h,-1&gt;…&lt;\gg&gt; graphics of q() and an() through DoPDF. The header gives the
''' drawing's box in centimetres with y upwards; the body is a list of tokens separated by backticks.
''' </summary>
Module PrintGraphics

    ''' <summary>
    ''' Draws the graphic spec, whole from &lt;gg: to &lt;\gg&gt;, with the top left of its box at (left, top)
    ''' on the page. Stroke and fill go back to black and lines to solid afterwards.
    ''' </summary>
    Public Sub DrawGraphic(ByVal pdf As DoPDF, ByVal left As Double, ByVal top As Double, ByVal spec As String)
        Dim head() As String = Split(Mid(spec, 5, InStr(spec, ">") - 5), ",")
        Dim t() As String = Split(Mid(spec, InStr(spec, ">") + 1).Replace("<\gg>", ""), "`")
        Dim dx As Double = left - Val(head(0)), dy As Double = top + Val(head(1)) + Val(head(3)) ' page x = dx + x, page y = dy - y
        Dim k As Integer = 0
        Dim x, y, rx, ry, a, g As Double
        Dim cmd, text As String
        Dim size As System.Drawing.SizeF
        Do While k <= UBound(t)
            cmd = t(k) : k += 1
            Select Case cmd
                Case "W" : pdf.SetLineWidth(Num(t, k))
                Case "H" : g = Math.Abs(Num(t, k)) : pdf.SetColorStroke(RGB(g, g, g))
                Case "Hf" : g = Math.Abs(Num(t, k)) : pdf.SetColorFill(RGB(g, g, g))
                Case "D" : pdf.SetDash(Num(t, k), Num(t, k))
                Case "M" : x = Num(t, k) : pdf.PathMoveTo(dx + x, dy - Num(t, k))
                Case "L" : x = Num(t, k) : pdf.PathLineTo(dx + x, dy - Num(t, k))
                Case "S" : pdf.PathPaint("S")
                Case "F" : pdf.PathPaint("F")
                Case "FS" : pdf.PathPaint("B")
                Case "C", "E"
                    ' A whole circle or ellipse is a closed figure of its own.
                    x = dx + Num(t, k) : y = dy - Num(t, k) : rx = Num(t, k)
                    ry = If(cmd = "C", rx, Num(t, k))
                    pdf.PathMoveTo(x + rx, y) : pdf.PathArc(x, y, rx, ry, 0, 360) : pdf.PathClose()
                Case "A", "a"
                    ' Degrees anticlockwise with y up are clockwise on the page, so both angles change
                    ' sign. A starts a figure at the arc's start; a joins the arc to the figure.
                    x = dx + Num(t, k) : y = dy - Num(t, k) : rx = Num(t, k) : a = Num(t, k)
                    If cmd = "A" Then pdf.PathMoveTo(x + rx * Math.Cos(a * Math.PI / 180), y - rx * Math.Sin(a * Math.PI / 180))
                    pdf.PathArc(x, y, rx, rx, -a, a - Num(t, k))
                Case "R"
                    x = dx + Num(t, k) : y = dy - Num(t, k) : rx = Num(t, k) : ry = Num(t, k)
                    pdf.PathMoveTo(x, y) : pdf.PathLineTo(x + rx, y) : pdf.PathLineTo(x + rx, y - ry) : pdf.PathLineTo(x, y - ry) : pdf.PathClose()
                Case "P"
                    ' Vertex pairs run up to the paint token.
                    x = Num(t, k) : pdf.PathMoveTo(dx + x, dy - Num(t, k))
                    Do While k <= UBound(t) AndAlso t(k) <> "S" AndAlso t(k) <> "F" AndAlso t(k) <> "FS"
                        x = Num(t, k) : pdf.PathLineTo(dx + x, dy - Num(t, k))
                    Loop
                    pdf.PathClose()
                Case "T"
                    ' The text is centred on its point.
                    x = dx + Num(t, k) : y = dy - Num(t, k)
                    text = t(k) : k += 1
                    size = ModPrint.MarkupSize(text, optFontsize)
                    ModPrint.DrawMarkup(pdf, x - size.Width / 2, y - size.Height / 2, text, optFontsize)
            End Select
        Loop
        pdf.SetColorStroke(0) : pdf.SetColorFill(0) : pdf.SetDash(0, 0)
    End Sub

    ''' <summary>
    ''' Reads the number token at k and moves k on. Numbers are Str()-style or plain (" 7.8", "-.825",
    ''' "6.1E-17"). An apostrophe ends a number in place of a backtick ("1.5'S"): what follows it is
    ''' left as the next token.
    ''' </summary>
    Private Function Num(ByVal t() As String, ByRef k As Integer) As Double
        Num = Val(t(k))
        If InStr(t(k), "'") > 0 Then t(k) = Mid(t(k), InStr(t(k), "'") + 1) Else k += 1
    End Function

End Module
