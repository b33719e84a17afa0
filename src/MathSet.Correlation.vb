' Builds correlation and regression exercises. For each n_ from 1 to qsect it calls GetQ, then
' branches on wr to produce one of five kinds of question: a scatter plot to classify, a scatter
' plot whose PMCC is estimated, a table whose PMCC is calculated, a critical-region or
' hypothesis-test question, or a log-coding question. The shared prompt goes in q(qq, 0), each
' question in q(qq, n_) and its answer in an(qq, n_). Plotted points come from a Box-Muller pair
' of normal deviates that is then mixed, reshaped or rotated, so the shape of the cloud fixes the
' answer. PMCC answers are computed by pmcc from the same pairs that are plotted or tabulated.
Imports System.Math

Partial Module MathSet

    Sub ST_correlation()
        Dim i, n_, n1, mult, v As Integer
        Dim pts, pm1 As String
        Dim y1t, z1, x1, y1, z2, x2, hr, dum1, dum2, lvl As Double
        Dim sel As Integer
        Dim ansv As Double
        Dim g1a As GridInfo
        Dim g1am As GridMetric
        Dim g2info As GridInfo
        Dim g2m As GridMetric
        Dim tabdata(11, 1) As String
        Dim corrpairs(99, 1) As Double
        Dim person, belief, t, pt1, pt2, pn1, pn2, dm, w As String
        Dim xv As Double
        Dim vt As Boolean
        '------------------------------
        g1am.xmin = 0 : g1am.ymin = 0 : g1am.xmax = 10 : g1am.ymax = 10
        g1am.xstep = 1 : g1am.ystep = 1
        g1am.boxwidth = 4 : g1am.boxheight = 4
        ' The 10 by 10 grid in g1am is set once, before the loop, and is reused by the wr 1 and wr
        ' 2 plots. Points are shifted by +5 so data centred on 0 lands in the middle of the grid.
        For n_ = 1 To qsect
            GetQ(n_)
            'Welcome to Example Generator
            If wr = 1 Then
                q(qq, 0) = "Describe the type of correlation shown:"
                g1a = DoAxes(g1am, 1, 1)
                '------------
                pts = "" : pm1 = ""
                ' sel picks the scatter type. x1 weights the horizontal deviate inside the
                ' vertical value, and y1 weights independent noise. A larger |x1| relative to y1
                ' gives a stronger link, and the sign of x1 gives its direction.
                sel = rand(-3, 10, "")
                Select Case sel
                    ' With y1 = 0 the vertical value is exactly x1 times the horizontal one. For
                    ' example, rand giving 7 makes x1 = -0.7, so every point lies on z = -0.7y
                    ' before clipping.
                    Case -3
                        x1 = (0 - rand(5, 10, "")) * 0.1 : y1 = 0.0 : pm1 = "Perfect negative correlation"
                    Case -2
                        x1 = (0 - rand(5, 10, "")) * 0.1 : y1 = 0.2 : pm1 = "Strong negative correlation"
                    Case -1
                        x1 = (0 - rand(5, 10, "")) * 0.1 : y1 = 0.8 : pm1 = "Weak negative correlation"
                    Case 0
                        x1 = 0 : y1 = rand(2, 10, "") * 0.2 : pm1 = "No correlation"
                    Case 1
                        x1 = rand(5, 10, "") * 0.1 : y1 = 0.8 : pm1 = "Weak positive correlation"
                    Case 2
                        x1 = rand(5, 10, "") * 0.1 : y1 = 0.2 : pm1 = "Strong positive correlation"
                    Case 3
                        x1 = rand(5, 10, "") * 0.1 : y1 = 0.0 : pm1 = "Perfect positive correlation"
                    ' Cases 4 and 5 set both weights to 0, so every vertical value is 0 and the
                    ' points fall on a horizontal line. Case 5 swaps the coordinates later, giving
                    ' a vertical line. Either way one variable has no spread.
                    Case 4
                        x1 = 0 : y1 = 0.0 : pm1 = "Undefined correlation"
                    Case 5
                        x1 = 0 : y1 = 0.0 : pm1 = "Undefined correlation"
                    ' For cases 6 to 10, x1 and y1 act only as shape and jitter parameters,
                    ' because the formulas below replace the mixed values entirely.
                    Case 6
                        x1 = rand(2, 6, "") * 0.1 : y1 = rand(2, 10, "") * 0.2 : pm1 = "No correlation"
                    Case 7
                        x1 = 0 : y1 = rand(2, 10, "") * 0.2 : pm1 = "No correlation"
                    Case 8
                        x1 = rand(2, 6, "") * 0.1 : y1 = rand(2, 10, "") * 0.2 : pm1 = "No correlation"
                    Case 9
                        x1 = rand(2, 6, "") * 0.1 : y1 = rand(6, 10, "") * 0.1 : pm1 = "Weak positive correlation"
                    Case 10
                        x1 = rand(2, 6, "") * 0.1 : y1 = rand(6, 10, "") * 0.1 : pm1 = "Weak negative correlation"
                End Select
                ' x2 runs from 0.01 to 1.00 in fixed steps while hr is random. Sqrt(-2 ln x2)
                ' therefore sets each point's radius and hr its angle, and at i = 100 the radius
                ' is 0.
                For i = 1 To 100
                    x2 = i / 100
                    hr = Ran(1, 1000) * 0.001
                    y1t = Sqrt(-2.0 * Log(x2)) * Cos(2.0 * PI * hr)
                    z2 = Sqrt(-2.0 * Log(x2)) * Sin(2.0 * PI * hr)
                    ' Widening y1t by 1.5 makes the horizontal spread exceed the vertical noise.
                    y1t = y1t * 1.5
                    ' For example, x1 = 0.8, y1 = 0.2, y1t = 1.0 and z2 = -0.5 give z1 = 0.8 - 0.1
                    ' = 0.7.
                    z1 = x1 * y1t + z2 * y1
                    If sel = 5 Then
                        Swap(y1t, z1)
                    End If
                    If sel = 6 Then
                        ' Case 6 traces an axis-aligned ellipse with x2 as the angle, stretched by
                        ' 0.4/y1 horizontally and y1*0.5 vertically, plus jitter up to x1. The
                        ' result shows no linear trend.
                        y1t = 4 * Cos(x2 * 2 * PI) * 0.4 / y1 + (RandomClass.NextDouble() * x1)
                        z1 = 4 * Sin(x2 * 2 * PI) * y1 * 0.5 + (RandomClass.NextDouble() * x1)
                    End If
                    If sel = 7 Then
                        ' Case 7 maps x2 and the random hr each from [0, 1] onto [-4, 4], so the
                        ' two coordinates are independent.
                        y1t = (x2 * 8 - 4) * 0.4 / y1
                        z1 = (hr * 8 - 4) * y1 * 0.5
                    End If
                    If sel = 8 Then
                        ' Cubing cos and sin turns the case 6 ellipse into an astroid-like curve
                        ' that is still symmetric about both axes.
                        y1t = 4 * Cos(x2 * 2 * PI) ^ 3 * 0.4 / y1 + (RandomClass.NextDouble() * x1)
                        z1 = 4 * Sin(x2 * 2 * PI) ^ 3 * y1 * 0.5 + (RandomClass.NextDouble() * x1)
                    End If
                    If sel = 9 Then
                        ' Cases 9 and 10 build an ellipse twice as wide as tall, then rotate it by
                        ' about 45 degrees (0.7 approximates cos 45°). Case 9 puts the long axis
                        ' on the rising diagonal and case 10 on the falling one.
                        dum1 = 4 * Cos(x2 * 2 * PI) * y1 + (RandomClass.NextDouble() * x1)
                        dum2 = 2 * Sin(x2 * 2 * PI) * y1 + (RandomClass.NextDouble() * x1)
                        y1t = 0.7 * dum1 - 0.7 * dum2
                        z1 = 0.7 * dum2 + 0.7 * dum1
                    End If
                    If sel = 10 Then
                        dum1 = 4 * Cos(x2 * 2 * PI) * y1 + (RandomClass.NextDouble() * x1)
                        dum2 = 2 * Sin(x2 * 2 * PI) * y1 + (RandomClass.NextDouble() * x1)
                        y1t = 0.7 * dum1 + 0.7 * dum2
                        z1 = 0.7 * dum2 - 0.7 * dum1
                    End If
                    ' Only the vertical value is clipped to [-5, 5], which keeps crosses inside
                    ' the grid after the +5 shift.
                    If z1 < -5 Then : z1 = -5 : End If
                    If z1 > 5 Then : z1 = 5 : End If
                    pts += DoCross(g1am, y1t + 5, z1 + 5, 0.2)
                Next
                q(qq, n_) = g1a.head & pts & g1a.grid & g1a.tail & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                an(qq, n_) = pm1
            End If
            'Welcome to Question Writer "PMCC from Pattern"
            If wr = 2 Then
                q(qq, 0) = "Estimate the value of the product moment correlation coefficient <r>:"
                g1a = DoAxes(g1am, 1, 1)
                '-----------------
                pts = "" : pm1 = ""
                ' y1, in steps of 0.05, sets the noise, and x1 sets the slope with a random sign.
                ' ReDim clears the pairs left by an earlier question.
                y1 = rand(0, 20, "") * 0.05
                x1 = rand(5, 10, "") * 0.1 * If(Flip0101(), -1, 1)
                ReDim corrpairs(99, 1)
                For i = 1 To 100
                    x2 = i / 100
                    hr = Ran(1, 1000) * 0.001
                    dum1 = Sqrt(-2.0 * Log(x2)) * Cos(2.0 * PI * hr)
                    dum2 = Sqrt(-2.0 * Log(x2)) * Sin(2.0 * PI * hr)
                    dum2 = dum2 * y1
                    ' With y1 = 0 these give z1 = -x1 * y1t, a perfect line whose sign is opposite
                    ' to x1's. At y1 = 1, d1 + d2 and d2 - d1 are uncorrelated because the two
                    ' deviates have equal variance.
                    y1t = dum1 + dum2 : z1 = dum2 - dum1 : z1 = z1 * x1
                    If z1 < -5 Then : z1 = -5 : End If
                    If z1 > 5 Then : z1 = 5 : End If
                    ' The pairs are stored after clipping, so pmcc sees exactly what is plotted.
                    corrpairs(i - 1, 0) = y1t
                    corrpairs(i - 1, 1) = z1
                    pts += DoCross(g1am, y1t + 5, z1 + 5, 0.2)
                Next
                q(qq, n_) = g1a.head & pts & g1a.grid & g1a.tail & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                ansv = pmcc(corrpairs)
                an(qq, n_) = "PMCC <#approxequal> " & DpRound(ansv, 1) & " (" & DpRound(ansv, 3) & ")"
            End If
            'Welcome to PMCC Example
            If wr = 3 Then
                q(qq, 0) = "Calculate the product moment correlation coefficient <r> for each data set (4 dp):"
                ' tabdata holds header row 0 plus n1 data rows, while corrpairs holds exactly n1
                ' pairs.
                n1 = rand(7, 10, "")
                ReDim tabdata(n1, 1)
                ReDim corrpairs(n1 - 1, 1)
                g2m.xmin = 0 : g2m.ymin = 0 : g2m.xmax = n1 + 1 : g2m.ymax = 2
                g2m.xstep = 1 : g2m.ystep = 1
                g2m.boxwidth = (n1 + 1) * 1.4 : g2m.boxheight = 2
                '------------
                g2m.col1boost = 0 'Default
                g2info = DoTable(g2m)
                '----
                pts = "" : pm1 = ""
                y1 = rand(0, 20, "") * 0.05
                x1 = rand(5, 10, "") * 0.1 * If(Flip0101(), -1, 1)
                mult = rand(1, 10, "") * 10
                tabdata(0, 0) = "<x>" : tabdata(0, 1) = "<y>"
                For i = 1 To n1
                    ' For an integer k from 1 to n1, (k - 0.5)/n1 lies strictly between 0 and 1,
                    ' so the logarithm below is defined.
                    x2 = 1.0 * (rand(1, n1, "pmcc") - 0.5) / n1
                    hr = Ran(1, 1000) * 0.001
                    dum1 = Sqrt(-2.0 * Log(x2)) * Cos(2.0 * PI * hr)
                    dum2 = Sqrt(-2.0 * Log(x2)) * Sin(2.0 * PI * hr)
                    dum2 = dum2 * y1
                    y1t = dum1 + dum2 + 3 : z1 = dum2 - dum1
                    z1 = z1 * x1 + 3
                    ' Both values are shifted by +3 and then floored to one decimal on a scale set
                    ' by mult. For example, mult = 50 and y1t = 3.47 give Int(173.5) * 0.1 = 17.3.
                    y1t = Int(y1t * mult) * 0.1
                    z1 = Int(z1 * mult) * 0.1
                    ' The same floored values fill both the table and corrpairs, so the 4 dp
                    ' answer matches the figures shown.
                    corrpairs(i - 1, 0) = y1t
                    corrpairs(i - 1, 1) = z1
                    tabdata(i, 0) = f(y1t)
                    tabdata(i, 1) = f(z1)
                Next
                pts = DoTableText(g2m, tabdata, False)
                q(qq, n_) = g2info.head & g2info.grid & pts & g2info.tail & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                ansv = pmcc(corrpairs)
                an(qq, n_) = "PMCC = " & DpRound(ansv, 4)
            End If
            '----------------------------
            If Between(wr, 11, 13) Or Between(wr, 21, 23) Or Between(wr, 31, 33) Then
                '----------------------------
                q(qq, 0) = "Work out the following, giving any numbers correct to 4 decimal places if necessary:"
                ' The tens digit of wr picks the question form: 1x asks for the region, 2x asks
                ' whether a value lies in it, 3x asks for a full test. The units digit v picks
                ' positive, negative or two-sided correlation.
                v = wr Mod 10
                pt1 = "" : pt2 = "" : pn1 = "" : pn2 = "" : t = "" : pm1 = "" : w = ""
                person = CStr(GD1("firstnames")) : belief = CStr(GD1("belief"))
                n1 = rand(4, 20, "")
                ' lvl is a percentage and is scaled by 0.01 before it goes to CritVal_pmcc.
                lvl = GD1("pmcclevel")
                Select Case v
                    Case 1
                        GD4("CorrelPairs+", pt1, pt2, pn1, pn2)
                        t = "positive correlation"
                        xv = CritVal_pmcc(n1, lvl * 0.01, 1)
                        ' r is placed either below the critical value (0.9 * xv, vt False) or 20%
                        ' of the way from xv toward 1 (vt True). For example, xv = 0.5494 gives
                        ' 0.4945 (outside) or 1 - 0.4506 * 0.8 = 0.6395 (inside).
                        If Flip0101() Then
                            ansv = xv * 0.9 : vt = False
                        Else
                            ansv = 1 - (1 - xv) * 0.8 : vt = True
                        End If
                        dm = DpRound(xv, 4)
                        pm1 = "1-tailed test at " & lvl & "% level, <n> = " & n1 & ": critical region is <r> <#greaterequal> " & dm
                        w = "H<_>0<\_>: <#rho> = 0   and   H<_>1<\_>: <#rho> <#greater> 0."
                    Case 2
                        GD4("CorrelPairs-", pt1, pt2, pn1, pn2)
                        t = "negative correlation"
                        xv = CritVal_pmcc(n1, lvl * 0.01, 1)
                        If Flip0101() Then
                            ansv = xv * 0.9 : vt = False
                        Else
                            ansv = 1 - (1 - xv) * 0.8 : vt = True
                        End If
                        ' Negating r together with the critical value keeps vt consistent with the
                        ' "<=" region.
                        ansv = -ansv
                        dm = DpRound(-xv, 4)
                        pm1 = "1-tailed test at " & lvl & "% level, <n> = " & n1 & ": critical region is <r> <#lessequal> " & dm
                        w = "H<_>0<\_>: <#rho> = 0   and   H<_>1<\_>: <#rho> <#less> 0."
                    Case 3
                        GD4("CorrelPairs0", pt1, pt2, pn1, pn2)
                        t = "correlation"
                        ' Doubling lvl before the two-sided lookup also doubles the level quoted
                        ' in the question and answer text.
                        lvl = lvl * 2
                        xv = CritVal_pmcc(n1, lvl * 0.01, 2)
                        If Flip0101() Then
                            ansv = xv * 0.9 : vt = False
                        Else
                            ansv = 1 - (1 - xv) * 0.8 : vt = True
                        End If
                        ' The random sign puts r in either tail; its magnitude alone decides
                        ' whether it is in the region.
                        If Flip0101a() Then
                            ansv = -ansv
                        End If
                        dm = DpRound(xv, 4)
                        pm1 = "2-tailed test at " & lvl & "% level, <n> = " & n1 & ": critical region is <r> <#lessequal> <#minus>" & dm & " or <r> <#greaterequal> " & dm
                        w = "H<_>0<\_>: <#rho> = 0   and   H<_>1<\_>: <#rho> <#notequal> 0."
                End Select
                '----------------------------
                If Between(wr, 11, 13) Then
                    q(qq, n_) = FormatText(person & " " & belief & " that there is a " & t & " between " & pt1 & " and " & pt2 & " and takes a sample of " & n1 & " data pairs.<cr>", 1, mpQA.Q) _
                        & FormatText("Find the critical region for a test of " & person & "'s claim at the " & lvl & "% level.", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    an(qq, n_) = pm1 & "."
                End If
                If Between(wr, 21, 23) Then
                    q(qq, n_) = FormatText(person & " " & belief & " that there is a " & t & " between " & pt1 & " and " & pt2 & " and takes a sample of " & n1 & " data pairs, " _
                        & "getting a PMCC of " & DpRound(ansv, 4) & ".<cr>", 1, mpQA.Q) _
                        & FormatText("Testing " & person & "'s claim at the " & lvl & "% level, is this PMCC value in the critical region?", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    an(qq, n_) = pm1 & ",<cr>" _
                         & "so " & DpRound(ansv, 4) & " is " & If(vt, "", b("not ")) & "in the critical region."
                End If
                If Between(wr, 31, 33) Then
                    q(qq, n_) = FormatText(person & " " & belief & " that there is a " & t & " between " & pt1 & " and " & pt2 & " and takes a sample of " & n1 & " data pairs, " _
                        & "getting a PMCC of " & DpRound(ansv, 4) & ".<cr>", 1, mpQA.Q) _
                        & FormatText("Carry out a hypothesis test at the " & CStr(lvl) & "% significance level to investigate " & person & "'s claim.", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                    ' The answer combines the hypotheses in w, the region in pm1, the decision
                    ' from vt, and a conclusion whose wording also follows vt.
                    an(qq, n_) = w & NL & pm1 & ",<cr>" _
                        & "so " & DpRound(ansv, 4) & " is " & If(vt, "", b("not ")) & "in the critical region.<cr>" _
                        & FormatText("There is " & If(vt, "", "insufficient ") & "evidence at the " & CStr(lvl) & "% level to reject H<_>0<\_>, " _
                            & If(vt, "supporting the alternative hypothesis that there is a " & t & " between " & pt1 & " and " & pt2 & ".", "the hypothesis that " & pt1 & " and " & pt2 & " are not correlated."), 1, mpQA.A)
                End If
                '----------------------------
            End If
            If Between(wr, 51, 60) Then
                'Write out "Solving coding Qs"
                Dim cap1 As String = ""
                Dim cap2 As String = ""
                If Between(wr, 52, 53) Then q(qq, 0) = "Answer the following, rounding to 2 sig figs if necessary:"
                If Between(wr, 54, 55) Then q(qq, 0) = "Answer the following, rounding to 4 decimal places if necessary:"
                If Between(wr, 56, 57) Then q(qq, 0) = "Answer the following:"
                ' cap1 and cap2 name the coded variables, and their lowercase forms in angle
                ' brackets, xt and yt, name the original ones.
                GD2("rancapletter", cap1, cap2)
                Dim xt As String = "<" & cap1.ToLower & ">"
                Dim yt As String = "<" & cap2.ToLower & ">"
                Dim coef1X As Decimal
                Dim coef1Y As Decimal
                Dim coef2X As Decimal
                Dim coef2Y As Decimal

                ' Power case y = a x^b: coding both variables by log gives Y = log a + bX. coef1X
                ' is a, coef1Y is b (a multiple of 0.5), and coef2X is log10 a to 4 dp. For
                ' example, a = 4.7 gives an intercept of 0.6721.
                If wr = 52 Or wr = 54 Or wr = 56 Then
                    coef1X = rand(10, 99, "") * 10 ^ rand(-3, 1, "")
                    coef1Y = rand(-10, 10, "") * 0.5
                    ' Neg in the rounded text is replaced by a plain "-" before the implicit
                    ' conversion to Decimal.
                    coef2X = Replace(DpRound(Log(coef1X, 10), 4), Neg, "-")
                    If wr = 52 Then
                        pts = String.Format("A data set fitting a curve is coded using {3} = log {1} and {2} = log {0} to give a linear relationship. " _
                            & "The equation of the coded regression line is {3}<#nbsp>=<#nbsp>{4}. Find an equation connecting {1} and {0}.", xt, yt, cap1, cap2, (T1(coef2X, "") & Term(coef1Y, cap1)).Replace(" ", "_"))
                        pts = pts.Replace("_", "<#nbsp>")
                        q(qq, n_) = FormatText(pts, 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                        an(qq, n_) = String.Format("{1} = {2} {0}<^>{3}<\^>", xt, yt, coef1X, coef1Y)
                    End If
                    If wr = 54 Then
                        pts = String.Format("A data set fitting a curve is coded using {3} = log {1} and {2} = log {0} to give a linear relationship. " _
                            & "The regression line for the coded data has gradient<#nbsp>{4} and {3}-intercept<#nbsp>{5}. Find an equation connecting {1} and {0}.", xt, yt, cap1, cap2, T1(coef1Y, ""), T1(coef2X, ""))
                        q(qq, n_) = FormatText(pts, 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                        an(qq, n_) = String.Format("{1} = {2} {0}<^>{3}<\^>", xt, yt, coef1X, coef1Y)
                    End If
                    ' wr 56 reverses the task: the curve is given and the coded line is the
                    ' answer.
                    If wr = 56 Then
                        pts = String.Format("A data set fits the curve {1} = {4} {0}<^>{5}<\^>. " _
                            & "The data set is then coded using {3}<#nbsp>=<#nbsp>log<#nbsp>{1} and {2}<#nbsp>=<#nbsp>log<#nbsp>{0} to give a linear relationship; " _
                            & "find a new equation connecting {3} and {2}.", xt, yt, cap1, cap2, coef1X, coef1Y)
                        q(qq, n_) = FormatText(pts, 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                        an(qq, n_) = String.Format("{0} = {1}", cap2, T1(coef2X, "") & Term(coef1Y, cap1))
                    End If
                End If
                ' Exponential case y = a b^x: coding only y gives Y = log a + X log b. So b is
                ' drawn like a, as rand(10, 99) times a power of ten. For example, b = 0.15 gives
                ' a gradient of -0.8239.
                If wr = 53 Or wr = 55 Or wr = 57 Then
                    coef1X = rand(10, 99, "") * 10 ^ rand(-3, 1, "")
                    coef1Y = rand(10, 99, "") * 10 ^ rand(-3, 1, "")
                    coef2X = Replace(DpRound(Log(coef1X, 10), 4), Neg, "-")
                    coef2Y = Replace(DpRound(Log(coef1Y, 10), 4), Neg, "-")
                    If wr = 53 Then
                        pts = String.Format("A data set fitting a curve is coded using {3} = log {1} and {2} = {0} to give a linear relationship. " _
                            & "The equation of the coded regression line is {3}<#nbsp>=<#nbsp>{4}. Find an equation connecting {1} and {0}.", xt, yt, cap1, cap2, (T1(coef2X, "") & Term(coef2Y, cap1)).Replace(" ", "_"))
                        pts = pts.Replace("_", "<#nbsp>")
                        q(qq, n_) = FormatText(pts, 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                        an(qq, n_) = String.Format("{1} = {2} <#times> {3}<^>{0}<\^>", xt, yt, coef1X, coef1Y)
                    End If
                    If wr = 55 Then
                        pts = String.Format("A data set fitting a curve is coded using {3} = log {1} and {2} = {0} to give a linear relationship. " _
                            & "The regression line for the coded data has gradient<#nbsp>{4} and {3}-intercept<#nbsp>{5}. Find an equation connecting {1} and {0}.", xt, yt, cap1, cap2, T1(coef2Y, ""), T1(coef2X, ""))
                        q(qq, n_) = FormatText(pts, 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                        an(qq, n_) = String.Format("{1} = {2} <#times> {3}<^>{0}<\^>", xt, yt, coef1X, coef1Y)
                    End If
                    ' The answer for wr 57 is the coded line, with intercept log10 a and gradient
                    ' log10 b as its coefficient of cap1.
                    If wr = 57 Then
                        pts = String.Format("A data set fits the curve {1} = {4} <#times> {5}<^>{0}<\^>. " _
                            & "The data set is then coded using {3}<#nbsp>=<#nbsp>log<#nbsp>{1} and {2}<#nbsp>=<#nbsp>{0} to give a linear relationship; " _
                            & "find a new equation connecting {3} and {2}.", xt, yt, cap1, cap2, coef1X, coef1Y)
                        q(qq, n_) = FormatText(pts, 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                        an(qq, n_) = String.Format("{0} = {1}", cap2, T1(coef2X, "") & Term(coef2Y, cap1))
                    End If
                End If
            End If
            '----------------------------
            If Between(wr, 71, 80) Then
            End If
        Next n_
    End Sub

End Module
