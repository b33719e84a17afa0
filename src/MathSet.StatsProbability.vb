Option Strict Off
Option Explicit On

Partial Module MathSet

    '**** statistics and probability: scatter, piechart, cumfreq, freqdensity, prob1 ****

    ''' <summary>
    ''' Scatter graphs of two quantities from the CorrelPairs pools. 1 plot the points of a table;
    ''' 2 describe the correlation; 3 draw a line of best fit and estimate from it; 4 find the
    ''' outlier. The points lie on half squares of a 10 by 10 grid whose squares stand for sx
    ''' across and sy up. gu is that grid counted in squares with the same box, so crosses, lines
    ''' and rings drawn on it land on the labelled grid.
    ''' </summary>
    Public Sub scatter()
        Dim n, i, j, k, sg As Integer
        Dim sx, sy, b, c, r, amp, xq, yq, x1, y1, x2, y2 As Double
        Dim xg(), yg() As Double
        Dim pts(,) As Double
        Dim gm, gu As GridMetric
        Dim g As GridInfo
        Dim tb(,) As String
        Dim p1, p2, n1, n2, key, marks, extra, intro As String
        gu.xmin = 0 : gu.xmax = 10 : gu.ymin = 0 : gu.ymax = 10
        gu.boxwidth = 7 : gu.boxheight = 7
        For n = 1 To qsect
            GetQ(n)
            If wr.Between(1, 4) Then
                ' sg is the trend: 1 up, −1 down, 0 none. Only code 2 may show no trend, and only
                ' code 2 may scatter the points widely (weak correlation).
                sg = If(wr = 2, rand(-1, 1, "scatter"), If(Flip0101(), 1, -1))
                key = If(sg > 0, "CorrelPairs+", If(sg < 0, "CorrelPairs-", "CorrelPairs0"))
                GD4(key, p1, p2, n1, n2)
                amp = If(wr = 2 AndAlso Flip0101a(), 3.5, 0.8)
                sx = PrevNiceDivisor(Ran(1, 50)) : sy = PrevNiceDivisor(Ran(1, 50))
                gm.xmin = 0 : gm.xmax = 10 * sx : gm.xstep = sx / 2
                gm.ymin = 0 : gm.ymax = 10 * sy : gm.ystep = sy / 2
                gm.boxwidth = 7 : gm.boxheight = 7
                g = DoGrid(gm, 2, 2)
                k = rand(8, 10, "scatter")
                ReDim xg(k - 1), yg(k - 1), pts(k - 1, 1)
                ' Drawn again until the points show the trend meant: r at least 0.4 with the
                ' trend's sign, or under 0.3 in size for no trend.
                Do
                    b = sg * Ran(5, 9) / 10
                    For i = 0 To k - 1
                        xg(i) = Ran(1, 19) / 2
                        If sg = 0 Then
                            yg(i) = Ran(1, 19) / 2
                        Else
                            yg(i) = Math.Round(2 * (5 + b * (xg(i) - 5) + amp * Ran(-10, 10) / 10)) / 2
                            yg(i) = Math.Min(9.5, Math.Max(0.5, yg(i)))
                        End If
                        pts(i, 0) = xg(i) : pts(i, 1) = yg(i)
                    Next
                    r = pmcc(pts)
                Loop Until If(sg = 0, Math.Abs(r) < 0.3, r * sg >= 0.4)

                If wr = 4 Then
                    ' One point is moved 4 squares off the trend, to the side with room, so it is
                    ' the only one far from the others' line.
                    j = Ran(0, k - 1)
                    yg(j) += If(yg(j) > 5, -4, 4)
                End If
                intro = FormatText("The graph shows " & p1 & " across and " & p2 & " up.", 1, mpQA.Q) & NL
                marks = ""
                For i = 0 To k - 1
                    marks &= DoCross(gu, xg(i), yg(i), 0.2)
                Next

                If wr = 1 Then
                    q(qq, 0) = "Draw a scatter graph of the data:"
                    ReDim tb(k, 1)
                    tb(0, 0) = n1 : tb(0, 1) = n2
                    For i = 0 To k - 1
                        tb(i + 1, 0) = f(xg(i) * sx) : tb(i + 1, 1) = f(yg(i) * sy)
                    Next
                    q(qq, n) = StatTable(tb, 1.3, 1.2D) & NL & FormatText("Plot " & n2 & " (up) against " & n1 & " (across).", 1, mpQA.Q) & NL & g.head & g.grid & g.tail
                    an(qq, n) = g.head & g.grid & marks & g.tail
                End If

                If wr = 2 Then
                    q(qq, 0) = "Describe the correlation shown by each scatter graph:"
                    q(qq, n) = intro & g.head & g.grid & marks & g.tail & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    ' Strong from r = 0.8 in size, weak from 0.3, below that none.
                    an(qq, n) = FormatText(If(Math.Abs(r) < 0.3, "No", If(Math.Abs(r) >= 0.8, "Strong", "Weak") & If(r > 0, " positive", " negative")) & " correlation between " & p1 & " and " & p2 & ".", 1, mpQA.A)
                End If

                If wr = 3 Then
                    q(qq, 0) = "Draw a line of best fit and use it to make the estimate:"
                    ' The least-squares line y = b·x + c, in squares, through the mean point with
                    ' gradient r·σy/σx. It is cut at the edges of the grid: of the points where it
                    ' meets x = 0, x = 10, y = 0 and y = 10, the two inside the grid.
                    b = r * Math.Sqrt(Variance(yg) / Variance(xg))
                    c = Mean(yg) - b * Mean(xg)
                    x1 = 11 : x2 = -1
                    For j = 0 To 3
                        intersect(xq, yq, b, -1, c, If(j < 2, 1, 0), If(j < 2, 0, 1), -10 * (j Mod 2))
                        If Between(xq, -0.001, 10.001) And Between(yq, -0.001, 10.001) Then
                            If xq < x1 Then x1 = xq : y1 = yq
                            If xq > x2 Then x2 = xq : y2 = yq
                        End If
                    Next
                    ' The estimate is read at a half square inside the data's range.
                    xq = Ran(CInt(2 * xg.Min), CInt(2 * xg.Max)) / 2
                    intersect(xq, yq, b, -1, c, 1, 0, -xq)
                    extra = "W`0.03`" & DoLineOnly(gu, x1, y1, x2, y2) & "W`0.01`" & grDotted & DoLineOnly(gu, xq, 0, xq, yq) & DoLineOnly(gu, xq, yq, 0, yq) & grSolid
                    q(qq, n) = intro & g.head & g.grid & marks & g.tail & NL &
                        FormatText("Estimate " & p2 & " when " & n1 & " is " & f(xq * sx) & ".", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                    an(qq, n) = g.head & g.grid & marks & extra & g.tail & NL & n2 & " <#approxequal> " & DpRound(yq * sy, If(sy >= 2, 0, 1))
                End If

                If wr = 4 Then
                    q(qq, 0) = "Find the outlier on each scatter graph:"
                    q(qq, n) = intro & g.head & g.grid & marks & g.tail & NL &
                        FormatText("One point does not fit the pattern. Write down its " & n1 & " and its " & n2 & ".", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    an(qq, n) = g.head & g.grid & marks & DoCircle(gu, xg(j), yg(j), 0.45) & g.tail & NL &
                        coord(f(xg(j) * sx), f(yg(j) * sy)) & ": " & n1 & " " & f(xg(j) * sx) & ", " & n2 & " " & f(yg(j) * sy)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pie charts of a survey of tot people; u degrees stand for one person, and u divides 360.
    ''' 1 work out the sector angles; 2 draw the pie chart; 3 the frequencies from a pie chart and
    ''' the total; 4 the total and a frequency from a pie chart and one sector's frequency. Every
    ''' sector is at least 36°, so its angle can be written inside it. The pie starts at the top and runs
    ''' clockwise, so sector i spans 90 − s − ang(i) to 90 − s, s being the angles before it.
    ''' </summary>
    Public Sub piechart()
        Dim n, i, j, k, u, tot, m, s, rest As Integer
        Dim fr(), ang(), w() As Integer
        Dim mid As Double
        Dim cat() As String = {}
        Dim tb(,) As String
        Dim gm As GridMetric
        Dim g As GridInfo
        Dim thing, pie, intro, per, head As String
        gm.xmin = -2.4 : gm.xmax = 2.4 : gm.ymin = -1.5 : gm.ymax = 1.5
        gm.boxwidth = 8 : gm.boxheight = 5
        g = DoBlankGrid(gm)
        For n = 1 To qsect
            GetQ(n)
            If wr.Between(1, 4) Then
                k = rand(4, 5, "piechart")
                u = PrevNiceDivisor(Ran(2, 20))
                tot = 360 \ u
                thing = ""
                Select Case rand(1, 4, "piechart")
                    Case 1 : thing = "colour" : cat = PickDistinct(k, "")
                    Case 2 : thing = "sport" : cat = PickDistinct(k, "VennSport")
                    Case 3 : thing = "fruit" : cat = PickDistinct(k, "VennFruit")
                    Case 4 : thing = "pet" : cat = PickDistinct(k, "VennPet")
                End Select
                ' Each sector gets m people (36° at least); the rest are shared in proportion to
                ' the weights w, and what rounding leaves over goes to the first sector.
                m = (36 + u - 1) \ u
                ReDim fr(k - 1), ang(k - 1), w(k - 1)
                s = 0
                For i = 0 To k - 1
                    w(i) = Ran(1, 6) : s += w(i)
                Next
                rest = tot - k * m
                For i = 0 To k - 1
                    fr(i) = m + rest * w(i) \ s
                Next
                fr(0) += tot - fr.Sum
                For i = 0 To k - 1
                    ang(i) = fr(i) * u
                Next

                pie = g.head & "W`0.02`" & DoCircle(gm, 0, 0, 1)
                s = 0
                For i = 0 To k - 1
                    mid = 90 - s - ang(i) / 2
                    ' The name sits just outside the rim, pushed out by half its width on the
                    ' left and right.
                    pie &= CTRadius(gm, 90 - s) & CTLabel(gm, mid, cat(i), 1.15 + Math.Abs(Math.Cos(ToRad(mid))) * TextLength(cat(i)) / 2 / g.xscl)
                    If wr <> 1 Then pie &= CTLabel(gm, mid, ang(i) & Deg, 0.6)
                    s += ang(i)
                Next
                pie &= g.tail

                intro = FormatText(tot & " people were asked their favourite " & thing & ".", 1, mpQA.Q)
                per = "360" & Divide & tot & " = " & u & Deg & " for each person."
                head = StrConv(thing, VbStrConv.ProperCase)
                ReDim tb(If(wr = 1 Or wr = 2, 2, 1), k + 1)
                tb(0, 0) = head : tb(1, 0) = "Frequency" : tb(0, k + 1) = "Total" : tb(1, k + 1) = CStr(tot)
                For i = 0 To k - 1
                    tb(0, i + 1) = cat(i) : tb(1, i + 1) = CStr(fr(i))
                Next

                If wr = 1 Or wr = 2 Then
                    tb(2, 0) = "Angle"
                    If wr = 1 Then
                        q(qq, 0) = "Work out the angle of each sector of a pie chart of the data:"
                        q(qq, n) = intro & NL & StatTable(tb, 3) & AnsSpace(mpAnswerOptions.mp2line, True)
                    Else
                        q(qq, 0) = "Draw a pie chart of the data:"
                        q(qq, n) = intro & NL & StatTable(tb, 3) & AnsSpace(mpAnswerOptions.mp10line, True)
                    End If
                    For i = 0 To k - 1
                        tb(2, i + 1) = fr(i) & Times & u & " = " & ang(i) & Deg
                    Next
                    tb(2, k + 1) = "360" & Deg
                    an(qq, n) = per & NL & StatTable(tb, 3) & If(wr = 2, NL & pie, "")
                End If

                If wr = 3 Then
                    q(qq, 0) = "Work out the frequencies shown by the pie chart:"
                    q(qq, n) = FormatText("The pie chart shows the favourite " & thing & " of " & tot & " people. How many people chose each " & thing & "?", 1, mpQA.Q) & NL & pie & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    an(qq, n) = per
                    For i = 0 To k - 1
                        an(qq, n) &= NL & cat(i) & ": " & ang(i) & Divide & u & " = " & fr(i)
                    Next
                End If

                If wr = 4 Then
                    q(qq, 0) = "Use the pie chart to answer the questions:"
                    i = Ran(0, k - 1)
                    j = RanX(0, k - 1, i)
                    q(qq, n) = FormatText("The pie chart shows the favourite " & thing & " of some people. " & fr(i) & " people chose " & cat(i) & ".", 1, mpQA.Q) & NL & pie & NL &
                        FormatText("How many people were asked? How many chose " & cat(j) & "?", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    an(qq, n) = FormatText(ang(i) & Deg & " stands for " & fr(i) & " people, so each person is " & ang(i) & Divide & fr(i) & " = " & u & Deg & ".", 1, mpQA.A) & NL &
                        "People asked: 360" & Divide & u & " = " & tot & "; " & cat(j) & ": " & ang(j) & Divide & u & " = " & fr(j)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Cumulative frequency of cf.yMax values in k classes of width w from lo, on the S-shaped
    ''' curve that DoCumFreq draws; the tables are read off the same curve. 1 complete the
    ''' cumulative frequency table; 2 draw the graph; 3 median, quartiles and interquartile range
    ''' from the graph; 4 how many lie below or above a value; 5 draw the box plot.
    ''' </summary>
    Public Sub cumfreq()
        Dim n, i, k, w, nx, lo, xv, c, mn, mx As Integer
        Dim cf As CumFreqGraph
        Dim gm, gb As GridMetric
        Dim g As GridInfo
        Dim cum() As Integer
        Dim tb(,) As String
        Dim marks As Boolean
        Dim who, what, vname, intro, extra As String
        For n = 1 To qsect
            GetQ(n)
            If wr.Between(1, 5) Then
                w = If(Flip0101(), 5, 10)
                k = rand(5, 8, "cumfreq")
                nx = w * k
                marks = Flip0101a()
                If marks Then
                    lo = 10 * Ran(0, 2) : who = "students" : what = "marks in a test" : vname = "Mark"
                Else
                    lo = 10 * Ran(1, 6) : who = "runners" : what = "times, in seconds, in a race" : vname = "Time"
                End If
                cf = New CumFreqGraph
                cf.yMax = PrevNiceDivisor(Ran(40, 200))
                cf.skew = Ran(6, 16) / 10
                cf.skewLR = Flip0101b()
                gm.xmin = 0 : gm.xmax = nx : gm.xstep = 1
                gm.ymin = 0 : gm.ymax = cf.yMax : gm.ystep = PrevNiceDivisor(cf.yMax \ 20)
                gm.boxwidth = 10 : gm.boxheight = 7
                DoCumFreq(gm, cf, lo)
                ReDim cum(k)
                For i = 0 To k
                    cum(i) = Math.Round(CumFreqAt(cf, nx, i * w))
                Next
                intro = "The " & what & " of " & cf.yMax & " " & who & " are shown"
                extra = ""

                If wr = 1 Or wr = 2 Then
                    ReDim tb(2, k)
                    tb(0, 0) = vname & " <x>" : tb(1, 0) = "Frequency" : tb(2, 0) = "Cumulative frequency".shr
                    For i = 1 To k
                        tb(0, i) = lo + (i - 1) * w & " <#lessequal> <x> <#less> " & lo + i * w
                        tb(1, i) = CStr(cum(i) - cum(i - 1))
                    Next
                    If wr = 1 Then
                        q(qq, 0) = "Complete the cumulative frequency table:"
                        q(qq, n) = FormatText(intro & " in the table.", 1, mpQA.Q) & NL & StatTable(tb, 3.2)
                    Else
                        q(qq, 0) = "Draw a cumulative frequency graph of the data:"
                        q(qq, n) = FormatText(intro & " in the table.", 1, mpQA.Q) & NL & StatTable(tb, 3.2) & NL & cf.blankgrid
                        ' The points are plotted at the upper bound of each class.
                        For i = 0 To k
                            extra &= DoCircle(gm, lo + i * w, cum(i), 0.08 * nx / gm.boxwidth)
                        Next
                    End If
                    For i = 1 To k
                        tb(2, i) = CStr(cum(i))
                    Next
                    an(qq, n) = StatTable(tb, 3.2)
                    If wr = 2 Then an(qq, n) &= NL & cf.curve.Replace("<\gg>", extra & "<\gg>")
                End If

                If wr = 3 Then
                    q(qq, 0) = "Use the cumulative frequency graph to estimate the median, the quartiles and the interquartile range:"
                    q(qq, n) = FormatText(intro & " on the graph.", 1, mpQA.Q) & NL & cf.curve & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    extra = grDotted & CumFreqReading(gm, lo, cf.LQ, cf.yMax / 4) & CumFreqReading(gm, lo, cf.Median, cf.yMax / 2) & CumFreqReading(gm, lo, cf.UQ, cf.yMax * 3 / 4) & grSolid
                    an(qq, n) = "Median <#approxequal> " & cf.Median & ", lower quartile <#approxequal> " & cf.LQ & ", upper quartile <#approxequal> " & cf.UQ &
                        ", interquartile range <#approxequal> " & cf.UQ & Minus & cf.LQ & " = " & cf.IQR & NL & cf.curve.Replace("<\gg>", extra & "<\gg>")
                End If

                If wr = 4 Then
                    q(qq, 0) = "Use the cumulative frequency graph to make the estimate:"
                    xv = lo + Ran(1, nx - 1)
                    c = Math.Round(CumFreqAt(cf, nx, xv - lo))
                    extra = grDotted & CumFreqReading(gm, lo, xv, c) & grSolid
                    If Flip0101c() Then
                        q(qq, n) = FormatText(intro & " on the graph. Estimate how many " & who & " had a " & LCase(vname) & " less than " & xv & ".", 1, mpQA.Q) & NL & cf.curve & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                        an(qq, n) = "<#approxequal> " & c
                    Else
                        q(qq, n) = FormatText(intro & " on the graph. Estimate how many " & who & " had a " & LCase(vname) & " more than " & xv & ".", 1, mpQA.Q) & NL & cf.curve & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                        an(qq, n) = cf.yMax & Minus & c & " <#approxequal> " & cf.yMax - c
                    End If
                    an(qq, n) &= NL & cf.curve.Replace("<\gg>", extra & "<\gg>")
                End If

                If wr = 5 Then
                    q(qq, 0) = "Use the cumulative frequency graph to draw a box plot:"
                    mn = lo + Ran(0, w \ 2)
                    mx = lo + nx - Ran(0, w \ 2)
                    gb.xmin = lo : gb.xmax = lo + nx : gb.xstep = 1
                    gb.ymin = 0 : gb.ymax = 2 : gb.ystep = 1
                    gb.boxwidth = gm.boxwidth : gb.boxheight = 1.6
                    g = DoBoxGrid(gb, If(nx > 50, 5, 10))
                    q(qq, n) = FormatText(intro & " on the graph. The lowest " & LCase(vname) & " was " & mn & " and the highest was " & mx & ".", 1, mpQA.Q) & NL & cf.curve & NL & g.head & g.grid & g.tail
                    extra = "W`0.03`" & DoRect(gb, cf.LQ, 0.5, cf.UQ, 1.5, mpRectMode.mpRectStroke) & DoLineOnly(gb, cf.Median, 0.5, cf.Median, 1.5) &
                        DoLineOnly(gb, mn, 1, cf.LQ, 1) & DoLineOnly(gb, cf.UQ, 1, mx, 1) & DoLineOnly(gb, mn, 0.7, mn, 1.3) & DoLineOnly(gb, mx, 0.7, mx, 1.3) & "W`0.01`"
                    an(qq, n) = "Lowest " & mn & ", lower quartile <#approxequal> " & cf.LQ & ", median <#approxequal> " & cf.Median & ", upper quartile <#approxequal> " & cf.UQ & ", highest " & mx &
                        NL & g.head & g.grid & extra & g.tail
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The height of DoCumFreq's curve at step i of its n (i from 0 to n), by the same formula,
    ''' so that a table or a reading agrees with the curve drawn.
    ''' </summary>
    Private Function CumFreqAt(ByRef cf As CumFreqGraph, ByVal n As Integer, ByVal i As Double) As Double
        Dim Phi As Double = If(cf.skewLR, (i / n) ^ cf.skew, 1 - (1 - i / n) ^ cf.skew)
        Return (1 - Math.Cos(Phi * Math.PI)) * 0.5 * cf.yMax
    End Function

    ''' <summary>
    ''' The reading lines on DoCumFreq's grid: across from the axis at lo at height y to the value x,
    ''' then down to the foot of the grid.
    ''' </summary>
    Private Function CumFreqReading(ByRef gm As GridMetric, ByVal lo As Double, ByVal x As Double, ByVal y As Double) As String
        Return DoLineOnly(gm, lo, y, x, y) & DoLineOnly(gm, x, y, x, 0)
    End Function

    ''' <summary>
    ''' Histograms with unequal class widths: k classes from lb(0), each u·(1 to 4) wide with u from
    ''' statspread, and whole frequency densities fd. 1 work out the frequency densities; 2 draw the
    ''' histogram; 3 read the frequencies from a histogram; 4 estimate from a histogram how many lie
    ''' between two values in neighbouring classes.
    ''' </summary>
    Public Sub freqdensity()
        Dim n, i, j, k, u, a, b As Integer
        Dim lb(), wd(), fd() As Integer
        Dim gm As GridMetric
        Dim g As GridInfo
        Dim tb(,) As String
        Dim plants As Boolean
        Dim vname, what, noun, unit, bars, hist As String
        For n = 1 To qsect
            GetQ(n)
            If wr.Between(1, 4) Then
                u = GD1("statspread")
                k = rand(4, 6, "freqdensity")
                ReDim lb(k), wd(k - 1), fd(k - 1)
                lb(0) = u * Ran(0, 10)
                ' The widths are drawn again until they are not all the same.
                Do
                    For i = 0 To k - 1
                        wd(i) = u * Ran(1, 4)
                    Next
                Loop While wd.Distinct.Count = 1
                For i = 0 To k - 1
                    fd(i) = Ran(1, 12)
                    lb(i + 1) = lb(i) + wd(i)
                Next
                plants = Flip0101()
                noun = If(plants, "height", "mass") : unit = If(plants, "cm", "g")
                vname = StrConv(noun, VbStrConv.ProperCase) & " <x> (" & unit & ")"
                what = If(plants, "heights of some plants", "masses of some parcels")

                gm.xmin = lb(0) : gm.xmax = lb(k) : gm.xstep = u
                gm.ymin = 0 : gm.ymax = 2 * ((fd.Max + 2) \ 2) : gm.ystep = 1
                gm.boxwidth = 10 : gm.boxheight = 6
                g = DoGrid(gm, If((lb(k) - lb(0)) \ u > 12, 2, 1), 2)
                bars = "W`0.02`" & grShadeLGrey
                For i = 0 To k - 1
                    bars &= DoRect(gm, lb(i), 0, lb(i + 1), fd(i), mpRectMode.mpRectStrokeFill)
                Next
                hist = g.head & g.grid & bars & grShadeBlack & "W`0.01`" & g.tail

                ReDim tb(If(wr = 1 Or wr = 2, 2, 1), k)
                tb(0, 0) = vname : tb(1, 0) = "Frequency"
                For i = 0 To k - 1
                    tb(0, i + 1) = lb(i) & " <#less> <x> <#lessequal> " & lb(i + 1)
                    tb(1, i + 1) = CStr(fd(i) * wd(i))
                Next

                If wr = 1 Or wr = 2 Then
                    tb(2, 0) = "Frequency density".shr
                    If wr = 1 Then
                        q(qq, 0) = "Work out the frequency density of each class:"
                        q(qq, n) = "The table shows the " & what & "." & NL & StatTable(tb, 3.2)
                    Else
                        q(qq, 0) = "Draw a histogram of the data:"
                        q(qq, n) = "The table shows the " & what & "." & NL & StatTable(tb, 3.2) & NL & "Frequency density" & NL & g.head & g.grid & g.tail
                    End If
                    For i = 0 To k - 1
                        tb(2, i + 1) = fd(i) * wd(i) & Divide & wd(i) & " = " & fd(i)
                    Next
                    an(qq, n) = StatTable(tb, 3.2) & If(wr = 2, NL & "Frequency density" & NL & hist, "")
                End If

                If wr = 3 Then
                    q(qq, 0) = "Use the histogram to complete the frequency table:"
                    For i = 0 To k - 1
                        tb(1, i + 1) = ""
                    Next
                    q(qq, n) = "The histogram shows the " & what & "." & NL & "Frequency density" & NL & hist & NL & StatTable(tb, 3.2)
                    For i = 0 To k - 1
                        tb(1, i + 1) = fd(i) & Times & wd(i) & " = " & fd(i) * wd(i)
                    Next
                    an(qq, n) = StatTable(tb, 3.2)
                End If

                If wr = 4 Then
                    q(qq, 0) = "Use the histogram to make the estimate:"
                    ' a lies inside class j and b inside class j + 1; the estimate is the area of the
                    ' bars between them.
                    j = Ran(0, k - 2)
                    a = lb(j) + Ran(1, wd(j) - 1)
                    b = lb(j + 1) + Ran(1, wd(j + 1) - 1)
                    q(qq, n) = "The histogram shows the " & what & "." & NL & "Frequency density" & NL & hist & NL &
                        "Estimate how many have a " & noun & " between " & a & " and " & b & " " & unit & "." & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    an(qq, n) = fd(j) & Times & "(" & lb(j + 1) & Minus & a & ")" & Plus & fd(j + 1) & Times & "(" & b & Minus & lb(j + 1) & ") = " &
                        fd(j) * (lb(j + 1) - a) + fd(j + 1) * (b - lb(j + 1))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Probability. 1 an event when a counter is taken from a bag; 2 P(not A); 3 the missing
    ''' probability in a table; 4 expected frequency; 5 relative frequency from a spinner spun
    ''' (by Chance) a number of times, and an estimate from it; 11 sample space of a dice and a dice
    ''' or four-sided spinner; 21 tree diagram with replacement, 22 without; 31 mutually exclusive
    ''' and independent events.
    ''' </summary>
    Public Sub prob1()
        Dim n, i, j, k, a, b, t, d, num, den, v, cnt, mm As Integer
        Dim cn(), pr() As Integer
        Dim pa, pb As Decimal
        Dim y1 As Double
        Dim col() As String
        Dim s(3) As String
        Dim tb(,) As String
        Dim gm As GridMetric
        Dim g As GridInfo
        Dim who, yes, no, txt, ev, sa, sb, tree As String
        Dim sum, more As Boolean
        For n = 1 To qsect
            GetQ(n)

            If wr = 1 Then
                q(qq, 0) = "Find the probability:"
                col = PickDistinct(3, "")
                ReDim cn(2)
                For i = 0 To 2
                    cn(i) = Ran(1, 9)
                Next
                i = Ran(0, 2)
                txt = "A bag holds " & cn(0) & " " & col(0) & ", " & cn(1) & " " & col(1) & " and " & cn(2) & " " & col(2) & " counters. One counter is taken at random. "
                If Flip0101() Then
                    q(qq, n) = FormatText(txt & "Find the probability that it is " & col(i) & ".", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                    an(qq, n) = "P(" & col(i) & ") = " & AsFractAndSimplify(cn(i), cn.Sum)
                Else
                    j = RanX(0, 2, i)
                    q(qq, n) = FormatText(txt & "Find the probability that it is " & col(i) & " or " & col(j) & ".", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                    an(qq, n) = "P(" & col(i) & " or " & col(j) & ") = " & AsFractAndSimplify(cn(i) + cn(j), cn.Sum)
                End If
            End If

            If wr = 2 Then
                q(qq, 0) = "Find the probability:"
                who = GD1("firstnames")
                Select Case rand(1, 3, "prob1")
                    Case 1 : yes = " wins a game of chess" : no = " does not win the game"
                    Case 2 : yes = " is late for school" : no = " is not late for school"
                    Case Else : yes = " passes a driving test" : no = " does not pass the test"
                End Select
                If Flip0101() Then
                    i = Ran(0, 8)
                    a = FareyTable(i, 0) : b = FareyTable(i, 1)
                    sa = fract(a, b) : sb = "1" & Minus & sa & " = " & fract(b - a, b)
                Else
                    pa = CDec(Ran(1, 99)) / 100
                    sa = f(pa) : sb = "1" & Minus & sa & " = " & f(1 - pa)
                End If
                q(qq, n) = FormatText("The probability that " & who & yes & " is " & sa & ". Find the probability that " & who & no & ".", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                an(qq, n) = sb
            End If

            If wr = 3 Then
                q(qq, 0) = "Find the missing probability:"
                col = PickDistinct(4, "")
                ReDim pr(3)
                ' Four probabilities in twentieths, each at least 0.05, adding up to 1.
                Do
                    For i = 0 To 2
                        pr(i) = Ran(1, 8)
                    Next
                    pr(3) = 20 - pr(0) - pr(1) - pr(2)
                Loop Until pr(3) >= 1
                For i = 0 To 3
                    s(i) = f(CDec(pr(i) * 5) / 100)
                Next
                txt = blankit4(s(0), s(1), s(2), s(3))
                ReDim tb(4, 1)
                tb(0, 0) = "Colour" : tb(0, 1) = "Probability"
                For i = 0 To 3
                    tb(i + 1, 0) = col(i) : tb(i + 1, 1) = s(i)
                Next
                q(qq, n) = FormatText("A biased spinner lands on one of four colours. The table shows the probabilities.", 1, mpQA.Q) & NL & StatTable(tb, 2.2, 0.5D) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                an(qq, n) = "1" & Minus & "(" & String.Join(Plus, s.Where(Function(x) x <> "")) & ") = " & txt
            End If

            If wr = 4 Then
                q(qq, 0) = "Estimate the number of times:"
                i = Ran(0, 8)
                a = FareyTable(i, 0) : b = FareyTable(i, 1)
                k = b * Ran(4, 40)
                col = PickDistinct(1, "")
                q(qq, n) = FormatText("The probability that a biased spinner lands on " & col(0) & " is " & fract(a, b) & ". The spinner is spun " & k & " times. Estimate the number of times it lands on " & col(0) & ".", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                an(qq, n) = fract(a, b) & Times & k & " = " & k * a \ b
            End If

            If wr = 5 Then
                q(qq, 0) = "Work out the relative frequency and use it:"
                ' The spins are simulated with the spinner's true probability a/b.
                i = Ran(0, 8)
                a = FareyTable(i, 0) : b = FareyTable(i, 1)
                k = 10 * Ran(3, 10)
                Do
                    cnt = 0
                    For i = 1 To k
                        If Chance(a, b) Then cnt += 1
                    Next
                Loop Until cnt > 0
                mm = k * Ran(2, 5)
                col = PickDistinct(1, "")
                who = GD1("firstnames")
                q(qq, n) = FormatText(who & " spins a spinner " & k & " times and it lands on " & col(0) & " " & cnt & " times. Find the relative frequency of " & col(0) &
                    ", and use it to estimate how many times the spinner would land on " & col(0) & " in " & mm & " spins.", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp4lineMedium, True)
                an(qq, n) = "Relative frequency = " & AsFractAndSimplify(cnt, k) & If((cnt * 100) Mod k = 0, " = ", " <#approxequal> ") & DpRound(cnt / k, 2) &
                    "; estimate " & fract(cnt, k) & Times & mm & " = " & cnt * mm \ k
            End If

            If wr = 11 Then
                q(qq, 0) = "Draw a sample space diagram and find the probability:"
                a = If(Flip0101(), 4, 6)
                sum = Flip0101a()
                ReDim tb(a, 6)
                tb(0, 0) = If(sum, "+", "<#times>")
                For i = 1 To a
                    tb(i, 0) = CStr(i)
                    For j = 1 To 6
                        tb(0, j) = CStr(j)
                        tb(i, j) = CStr(If(sum, i + j, i * j))
                    Next
                Next
                ' v is the score in one cell, so "equal to v" has at least one outcome; "more than v"
                ' is asked only when some score is larger.
                v = CInt(tb(Ran(1, a), Ran(1, 6)))
                more = Flip0101b() And v < If(sum, a + 6, a * 6)
                cnt = 0
                For i = 1 To a
                    For j = 1 To 6
                        If If(more, CInt(tb(i, j)) > v, CInt(tb(i, j)) = v) Then cnt += 1 : tb(i, j) = tb(i, j).b
                    Next
                Next
                ev = "the " & If(sum, "total", "product") & " is " & If(more, "more than ", "") & v
                q(qq, n) = FormatText("A fair " & If(a = 4, "four-sided spinner numbered 1 to 4", "dice") & " and a fair dice are thrown, and the two scores are " & If(sum, "added", "multiplied") &
                    ". Find the probability that " & ev & ".", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp8lineMedium, True)
                an(qq, n) = StatTable(tb, 0.9) & NL & "P(" & ev & ") = " & AsFractAndSimplify(cnt, 6 * a)
            End If

            If wr = 21 Or wr = 22 Then
                q(qq, 0) = "Draw a tree diagram and find the probability:"
                col = PickDistinct(2, "")
                ReDim cn(1)
                cn(0) = Ran(2, 8) : cn(1) = Ran(2, 8)
                t = cn(0) + cn(1)
                ' d is 1 when the first counter is kept out, so the second draw is from one fewer.
                d = If(wr = 21, 0, 1)
                txt = "A bag holds " & cn(0) & " " & col(0) & " and " & cn(1) & " " & col(1) & " counters. A counter is taken at random" & If(d = 0, " and put back", " and not put back") & ", then a second counter is taken."
                ' The tree: the first draw branches from (0, 2.4) to y1, the second from y1 to
                ' y1 ± 0.6; each probability sits on the outer side of its branch.
                gm.xmin = 0 : gm.xmax = 8.2 : gm.ymin = 0 : gm.ymax = 4.8
                gm.boxwidth = 8.2 : gm.boxheight = 4.8
                g = DoBlankGrid(gm)
                tree = g.head & "W`0.02`"
                For i = 0 To 1
                    y1 = 3.6 - 2.4 * i
                    tree &= DoLineOnly(gm, 0, 2.4, 2.4, y1) & DoText(gm, 1, If(i = 0, 3.5, 1.3), fract(cn(i), t)) & DoText(gm, 3.2, y1, col(i))
                    For j = 0 To 1
                        tree &= DoLineOnly(gm, 4.1, y1, 6.5, y1 + 0.6 - 1.2 * j) & DoText(gm, 5.1, y1 + If(j = 0, 0.75, -0.75), fract(cn(j) - If(i = j, d, 0), t - d)) &
                            DoText(gm, 7.3, y1 + 0.6 - 1.2 * j, col(j))
                    Next
                Next
                tree &= g.tail
                i = rand(1, 3, "prob1tree")
                If i < 3 Then
                    ev = "both counters are " & col(i - 1)
                    num = cn(i - 1) * (cn(i - 1) - d) : den = t * (t - d)
                    txt &= " Find the probability that " & ev & "."
                    sa = fract(cn(i - 1), t) & Times & fract(cn(i - 1) - d, t - d)
                Else
                    ev = "the counters are different colours"
                    num = 2 * cn(0) * cn(1) : den = t * (t - d)
                    txt &= " Find the probability that " & ev & "."
                    sa = fract(cn(0), t) & Times & fract(cn(1), t - d) & Plus & fract(cn(1), t) & Times & fract(cn(0), t - d)
                End If
                q(qq, n) = FormatText(txt, 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp8lineMedium, True)
                an(qq, n) = tree & NL & "P(" & ev & ") = " & sa & " = " & AsFractAndSimplify(num, den)
            End If

            If wr = 31 Then
                q(qq, 0) = "Find the probability:"
                GD2("rancapletter", sa, sb)
                pa = CDec(Ran(1, 6)) / 10
                txt = "Events " & sa & " and " & sb
                Select Case rand(1, 3, "prob1mutind")
                    Case 1
                        pb = CDec(Ran(1, 9 - CInt(pa * 10))) / 10
                        q(qq, n) = txt & " are mutually exclusive, with P(" & sa & ") = " & f(pa) & " and P(" & sb & ") = " & f(pb) & ". Find P(" & sa & " or " & sb & ")."
                        an(qq, n) = "P(" & sa & " or " & sb & ") = " & f(pa) & Plus & f(pb) & " = " & f(CDbl(pa + pb))
                    Case 2
                        pb = CDec(Ran(1, 9)) / 10
                        q(qq, n) = txt & " are independent, with P(" & sa & ") = " & f(pa) & " and P(" & sb & ") = " & f(pb) & ". Find P(" & sa & " and " & sb & ")."
                        an(qq, n) = "P(" & sa & " and " & sb & ") = " & f(pa) & Times & f(pb) & " = " & f(CDbl(pa * pb))
                    Case Else
                        pb = CDec(Ran(1, 9)) / 10
                        q(qq, n) = txt & " are independent, with P(" & sa & ") = " & f(pa) & " and P(" & sb & ") = " & f(pb) & ". Find the probability that neither happens."
                        an(qq, n) = "P(neither) = (1" & Minus & f(pa) & ")" & Times & "(1" & Minus & f(pb) & ") = " & f(1 - pa) & Times & f(1 - pb) & " = " & f(CDbl((1 - pa) * (1 - pb)))
                End Select
                q(qq, n) = FormatText(q(qq, n), 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' k different entries drawn from the pool key, or colour names (red to white) from colour()
    ''' when key is "". The pool must hold at least k different entries.
    ''' </summary>
    Private Function PickDistinct(ByVal k As Integer, ByVal key As String) As String()
        Dim s(k - 1) As String
        Dim i As Integer = 0
        Do While i < k
            s(i) = If(key = "", colour(rand(1, 7, "colour")), CStr(GD1(key)))
            If Array.IndexOf(s, s(i)) = i Then i += 1
        Loop
        Return s
    End Function

    ''' <summary>
    ''' A ruled table of the cells t(column, row), row 0 at the top, through DoTable and
    ''' DoTableText: each column colw cm wide and each row 0.7 cm high, the first column widened by
    ''' col1boost as DoTable does.
    ''' </summary>
    Private Function StatTable(ByVal t(,) As String, ByVal colw As Double, Optional ByVal col1boost As Decimal = 0) As String
        Dim gm As GridMetric
        gm.xmax = t.GetLength(0) : gm.ymax = t.GetLength(1)
        gm.xstep = 1 : gm.ystep = 1
        gm.boxwidth = gm.xmax * colw : gm.boxheight = gm.ymax * 0.7
        gm.col1boost = col1boost
        Dim g As GridInfo = DoTable(gm)
        Return g.head & g.grid & DoTableText(gm, t) & g.tail
    End Function

End Module
