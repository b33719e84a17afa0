Option Strict Off
Option Explicit On

Partial Module MathSet

    '------------------------------------------------------------------
    ' START ST_binomial
    '------------------------------------------------------------------
    ''' <summary>
    ''' The binomial distribution B(n, p), probabilities to 4 dp. wr 1 P(X = r), 2 P(X ≤ r), 3
    ''' P(a ≤ X ≤ b); 11 critical region of a one-tailed test, 12 of a two-tailed test, 13 critical
    ''' region and actual significance level of either kind; 21 a full test on an observed count.
    ''' </summary>
    Public Sub ST_binomial()
        Dim i, n, pk, lo, hi, lc, uc, lcc, ucc, tail, xo As Integer
        Dim p, lvl, sig, pv, asl As Double
        Dim ps, qs, dist, hyp, cr, pr, person, claim As String
        Dim signif As Boolean

        For i = 1 To qsect
            GetQ(i)

            If Between(wr, 1, 3) Then
                q(qq, 0) = "Find the following probabilities, correct to 4 decimal places:"
                n = rand(5, 20, "binn")
                ' p is drawn in twentieths, and p and 1 − p are both divided from whole numbers, so
                ' they print as 0.35 and 0.65 rather than with a rounding tail.
                pk = rand(1, 19, "binp")
                p = pk / 20
                ps = f(p) : qs = f((20 - pk) / 20)
                dist = "<X> ~ B(" & n & ", " & ps & ").  "
                If wr = 1 Then
                    lo = rand(0, n, "binr")
                    q(qq, i) = dist & "P(<X> = " & lo & ")" & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    an(qq, i) = "P(<X> = " & lo & ") = " & ix("", n) & "C<_>" & lo & "<\_> <#times> " & ps & super(CStr(lo)) & " <#times> " & qs & super(CStr(n - lo)) & " = " & DpRound(Binom(n, p, lo), 4)
                End If
                If wr = 2 Then
                    lo = rand(0, n, "binr")
                    q(qq, i) = dist & "P(<X> <#lessequal> " & lo & ")" & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    an(qq, i) = "P(<X> <#lessequal> " & lo & ") = " & DpRound(Binom(n, p, 0, lo), 4)
                End If
                If wr = 3 Then
                    ' Both ends from 1 to n − 1, so the lower cumulative term P(X ≤ a − 1) exists.
                    lo = rand(1, n - 1, "binr3")
                    hi = rand(1, n - 1, "binr3")
                    If lo > hi Then Swap(lo, hi)
                    q(qq, i) = dist & "P(" & lo & " <#lessequal> <X> <#lessequal> " & hi & ")" & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    an(qq, i) = "P(" & lo & " <#lessequal> <X> <#lessequal> " & hi & ") = P(<X> <#lessequal> " & hi & ") <#minus> P(<X> <#lessequal> " & lo - 1 & ")<cr>" _
                        & " = " & DpRound(Binom(n, p, 0, hi), 4) & " <#minus> " & DpRound(Binom(n, p, 0, lo - 1), 4) & " = " & DpRound(Binom(n, p, lo, hi), 4)
                End If
            End If

            If Between(wr, 11, 13) Or wr = 21 Then
                q(qq, 0) = "Answer the following, giving probabilities correct to 4 decimal places:"
                lvl = GD1("pmcclevel")
                ' tail 1 tests p < p0, 2 tests p > p0 and 3 tests p ≠ p0 with half the level in each
                ' tail.
                If wr = 11 Then
                    tail = If(Flip0101(), 1, 2)
                ElseIf wr = 12 Then
                    tail = 3
                Else
                    tail = rand(1, 3, "bintail")
                End If
                sig = If(tail = 3, lvl / 200, lvl / 100)
                ' Redrawn until each tail the test uses has a critical region: X ≤ lc needs lc ≥ 0,
                ' and X ≥ uc needs uc ≤ n.
                Do
                    n = rand(10, 30, "binn2")
                    pk = rand(1, 19, "binp")
                    p = pk / 20
                    BinomCritVals(n, p, sig, False, lc, uc, lcc, ucc)
                Loop Until (tail = 2 Or lc >= 0) And (tail = 1 Or (uc > 0 And uc <= n))
                ps = f(p)
                hyp = "H<_>0<\_>: <p> = " & ps & ",  H<_>1<\_>: <p>" & If(tail = 1, Less, If(tail = 2, Greater, " <#notequal> ")) & ps
                dist = "<X> ~ B(" & n & ", " & ps & ")"
                cr = "" : pr = ""
                If tail <> 2 Then
                    cr = "<X> <#lessequal> " & lc
                    pr = "P(<X> <#lessequal> " & lc & ") = " & DpRound(Binom(n, p, 0, lc), 4) & " <#lessequal> " & f(sig) _
                        & ",  P(<X> <#lessequal> " & lc + 1 & ") = " & DpRound(Binom(n, p, 0, lc + 1), 4) & " <#greater> " & f(sig)
                End If
                If tail <> 1 Then
                    cr &= If(cr = "", "", " or ") & "<X> <#greaterequal> " & uc
                    pr &= If(pr = "", "", "<cr>") & "P(<X> <#greaterequal> " & uc & ") = " & DpRound(Binom(n, p, uc, n), 4) & " <#lessequal> " & f(sig) _
                        & ",  P(<X> <#greaterequal> " & uc - 1 & ") = " & DpRound(Binom(n, p, uc - 1, n), 4) & " <#greater> " & f(sig)
                End If

                If Between(wr, 11, 13) Then
                    q(qq, i) = FormatText("The number of successes in " & n & " trials is <X>. A test is made of", 1, mpQA.Q) & "<cr>" & hyp & "<cr>" _
                        & FormatText("at the " & lvl & "% significance level. Find the critical region" & If(wr = 13, " and the actual significance level of the test.", "."), 1, mpQA.Q) _
                        & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    an(qq, i) = "Under H<_>0<\_>, " & dist & "<cr>" & pr & "<cr>Critical region: " & cr
                    If wr = 13 Then
                        ' The actual level is the probability of the whole critical region under H0.
                        asl = If(tail <> 2, Binom(n, p, 0, lc), 0) + If(tail <> 1, Binom(n, p, uc, n), 0)
                        an(qq, i) &= "<cr>Actual significance level = " & DpRound(asl, 4) & " (" & DpRound(asl * 100, 2) & "%)"
                    End If
                End If

                If wr = 21 Then
                    person = CStr(GD1("firstnames"))
                    ' The observed count lies on the edge of the critical region or one step inside
                    ' the acceptance region; a two-tailed test picks its side by a second coin.
                    If tail = 1 Or (tail = 3 And Flip0101a()) Then
                        xo = If(Flip0101(), lc, lc + 1)
                        pv = Binom(n, p, 0, xo)
                        pr = "P(<X> <#lessequal> " & xo & ") = " & DpRound(pv, 4)
                    Else
                        xo = If(Flip0101(), uc, uc - 1)
                        pv = Binom(n, p, xo, n)
                        pr = "P(<X> <#greaterequal> " & xo & ") = " & DpRound(pv, 4)
                    End If
                    signif = (pv <= sig)
                    claim = "the probability of success, <p>, is " & If(tail = 1, "less than ", If(tail = 2, "greater than ", "not equal to ")) & ps
                    q(qq, i) = FormatText("The probability of success in a trial is thought to be " & ps & ". " & person & " " & CStr(GD1("belief")) & " that " & claim _
                        & ". In " & n & " trials there are " & xo & " successes. Test " & person & "'s claim at the " & lvl & "% significance level.", 1, mpQA.Q) _
                        & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                    an(qq, i) = hyp & "<cr>Under H<_>0<\_>, " & dist & "<cr>" & pr & If(signif, " <#lessequal> ", " <#greater> ") & f(sig) _
                        & If(tail = 3, " (half of " & lvl & "%)", "") & "<cr>" _
                        & FormatText(If(signif, "Significant: reject H<_>0<\_>. There is evidence at the " & lvl & "% level to support " & person & "'s claim that " & claim & ".",
                                        "Not significant: do not reject H<_>0<\_>. There is insufficient evidence at the " & lvl & "% level to support " & person & "'s claim."), 1, mpQA.A)
                End If
            End If
        Next i
    End Sub

    '------------------------------------------------------------------
    ' START ST_locspread
    '------------------------------------------------------------------
    ''' <summary>
    ''' Measures of location and spread. wr 1 mean, variance and s.d. of a list; 2 the same from a
    ''' frequency table; 3 estimated from grouped data (mid-points); 11 median and quartiles of
    ''' grouped data by interpolation; 12 quartiles, IQR and outliers of a list; 21 mean and s.d. from
    ''' coded summary statistics. Variances divide by n.
    ''' </summary>
    Public Sub ST_locspread()
        Dim i, k, n, g, cw, lo, ca, cb As Integer
        Dim x(), w() As Double
        Dim s(,) As Double
        Dim cc(,) As String
        Dim info As GridMetric
        Dim grid As GridInfo
        Dim sx, sxx, mean, vr, lq_, uq_, iqr, lf, uf As Double
        Dim tot As Double
        Dim outl As String

        For i = 1 To qsect
            GetQ(i)

            If wr = 1 Then
                q(qq, 0) = "Find the mean, variance and standard deviation of each set of data (2 dp where necessary):"
                n = rand(6, 10, "lsn")
                ReDim x(n - 1)
                For k = 0 To n - 1
                    x(k) = rand(1, 30, "lsx")
                Next
                sx = NumericExtensions.Sum(x) : sxx = x.SumSq() : mean = x.Mean() : vr = x.Variance()
                q(qq, i) = String.Join(", ", x) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                an(qq, i) = "<n> = " & n & ", Σ<x> = " & sx & ", Σ<x><2> = " & sxx _
                    & "<cr>Mean = " & fract(sx, n) & " = " & DpRound(mean, 2) _
                    & "<cr>Variance = " & fract(sxx, n) & " <#minus> (" & fract(sx, n) & ")<2> = " & DpRound(vr, 2) _
                    & "<cr>Standard deviation = " & DpRound(Math.Sqrt(vr), 2)
            End If

            If wr = 2 Or wr = 3 Or wr = 11 Then
                ' s(k, 0) is the frequency and s(k, 1) the value; grouped data add the class's upper
                ' bound in s(k, 2), and the helpers then use the mid-point.
                g = rand(5, 7, "lsg")
                ReDim s(g - 1, If(wr = 2, 1, 2))
                ReDim cc(g, 1)
                info.xmin = 0 : info.ymin = 0
                info.xmax = g + 1 : info.ymax = 2
                info.xstep = 1 : info.ystep = 1
                info.boxwidth = (g + 1) * If(wr = 2, 1.2, 2) : info.boxheight = 1.6
                info.col1boost = 0.3D
                grid = DoTable(info)
                lo = rand(0, 10, "lslo")
                cw = If(wr = 2, 1, CInt(GD1("statspread")))
                cc(0, 0) = "<x>" : cc(0, 1) = "<f>"
                tot = 0
                For k = 0 To g - 1
                    s(k, 0) = rand(1, 12, "lsf")
                    s(k, 1) = (lo + k) * cw
                    If wr = 2 Then
                        cc(k + 1, 0) = s(k, 1)
                    Else
                        s(k, 2) = s(k, 1) + cw
                        cc(k + 1, 0) = (s(k, 1) & "<#lessequal><x><#less>" & s(k, 2)).shr
                    End If
                    cc(k + 1, 1) = s(k, 0)
                    tot += s(k, 0)
                Next
                q(qq, i) = grid.head & grid.grid & DoTableText(info, cc, False) & grid.tail
                If wr = 2 Or wr = 3 Then
                    q(qq, 0) = If(wr = 2, "Find the mean, variance and standard deviation of <x> (2 dp):",
                                          "Estimate the mean, variance and standard deviation of <x> (2 dp):")
                    q(qq, i) &= AnsSpace(mpAnswerOptions.mp6lineLong, True)
                    an(qq, i) = If(wr = 3, "Using the mid-points of the classes:<cr>", "") _
                        & "Σ<f> = " & tot & ", Σ<f><x> = " & s.Sum() & ", Σ<f><x><2> = " & s.SumSq() _
                        & "<cr>Mean = " & s.Mean(True, 2) _
                        & "<cr>Variance = " & s.Variance(True, 2) _
                        & "<cr>Standard deviation = " & s.SD(False, 2)
                Else
                    q(qq, 0) = "Use interpolation to estimate the median and the quartiles of <x> (2 dp):"
                    q(qq, i) &= AnsSpace(mpAnswerOptions.mp6lineLong, True)
                    an(qq, i) = "Median = " & s.Median(True, 2) _
                        & "<cr>Lower quartile = " & s.LQ(True, 2) _
                        & "<cr>Upper quartile = " & s.UQ(True, 2)
                End If
            End If

            If wr = 12 Then
                q(qq, 0) = FormatText("Find the quartiles and the interquartile range, and identify any outliers (values more than 1.5 <#times> IQR beyond the quartiles):", 1, mpQA.Q)
                n = rand(9, 12, "lsn2")
                ReDim x(n - 1)
                For k = 0 To n - 1
                    x(k) = rand(40, 60, "lsx2")
                Next
                ' One value is moved well beyond the rest, above or below, so there is usually an
                ' outlier to find; the answer is worked from the final list either way.
                k = rand(0, n - 1, "lspos")
                x(k) = If(Flip0101(), 60 + rand(20, 40, "lsout"), 40 - rand(20, 35, "lsout"))
                q(qq, i) = String.Join(", ", x) & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                lq_ = x.LQ() : uq_ = x.UQ() : iqr = uq_ - lq_
                lf = lq_ - 1.5 * iqr : uf = uq_ + 1.5 * iqr
                outl = ""
                For k = 0 To n - 1
                    If x(k) < lf Or x(k) > uf Then outl &= If(outl = "", "", ", ") & x(k)
                Next
                w = CType(x.Clone(), Double())
                Array.Sort(w)
                an(qq, i) = "In order: " & String.Join(", ", w) & "<cr><Q><_>1<\_> = " & f(lq_) & ", <Q><_>2<\_> = " & f(x.Median()) & ", <Q><_>3<\_> = " & f(uq_) _
                    & "<cr>IQR = " & f(uq_) & " <#minus> " & f(lq_) & " = " & f(iqr) _
                    & "<cr>Limits: " & f(lq_) & " <#minus> 1.5 <#times> " & f(iqr) & " = " & f(lf) & ",  " & f(uq_) & " <#plus> 1.5 <#times> " & f(iqr) & " = " & f(uf) _
                    & "<cr>" & If(outl = "", "There are no outliers.", "Outlier(s): " & outl)
            End If

            If wr = 21 Then
                q(qq, 0) = "Use the coded data to find the mean and standard deviation of <x> (2 dp where necessary):"
                n = rand(8, 15, "lsn3")
                ReDim x(n - 1)
                For k = 0 To n - 1
                    x(k) = rand(-5, 5, "lsy")
                Next
                ' The coding is y = (x − ca)/cb, so x = ca + cb·y: the mean moves with ca and cb,
                ' the standard deviation only with cb.
                ca = rand(1, 9, "lsca") * 10
                cb = CInt(GD1("statspread"))
                sx = NumericExtensions.Sum(x) : sxx = x.SumSq() : mean = x.Mean() : vr = x.Variance()
                q(qq, i) = "<n> = " & n & " values of <x> are coded using <y> = <F(><x> <#minus> " & ca & "<F\>" & cb & "<F)>, giving Σ<y> = " & f(sx) & " and Σ<y><2> = " & sxx & "." _
                    & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                an(qq, i) = "Mean of <y> = " & fract(f(sx), n) & " = " & DpRound(mean, 4) _
                    & ",  s.d. of <y> = <root>" & fract(sxx, n) & " <#minus> (" & fract(f(sx), n) & ")<2><\root> = " & DpRound(Math.Sqrt(vr), 4) _
                    & "<cr>Mean of <x> = " & ca & " <#plus> " & cb & " <#times> " & If(mean < 0, "(" & DpRound(mean, 4) & ")", DpRound(mean, 4)) & " = " & DpRound(ca + cb * mean, 2) _
                    & "<cr>s.d. of <x> = " & cb & " <#times> " & DpRound(Math.Sqrt(vr), 4) & " = " & DpRound(cb * Math.Sqrt(vr), 2)
            End If
        Next i
    End Sub

    '------------------------------------------------------------------
    ' START ST_normal
    '------------------------------------------------------------------
    ''' <summary>
    ''' The normal distribution N(μ, σ²), probabilities to 4 dp. wr 1 P(X &lt; a), 2 P(X &gt; a), 3
    ''' P(a &lt; X &lt; b); 11 find a from a probability; 12 find μ; 13 find σ.
    ''' </summary>
    Public Sub ST_normal()
        Dim i, mu, sg, k1, k2, pk As Integer
        Dim a1, a2, pp, z As Double
        Dim dist, za As String

        For i = 1 To qsect
            GetQ(i)
            mu = rand(2, 20, "nmu") * 5
            sg = rand(2, 12, "nsig")
            dist = "<X> ~ N(" & mu & ", " & sg & "<2>).  "

            If Between(wr, 1, 3) Then
                q(qq, 0) = "Find the following probabilities, correct to 4 decimal places:"
                ' k is ten times the z-value: a = μ + kσ/10 standardises to exactly k/10.
                k1 = randZeroless(-25, 25, "nz")
                a1 = (10 * mu + k1 * sg) / 10
                za = "<f(>" & f(a1) & " <#minus> " & mu & "<f\>" & sg & "<f)>"
                If wr = 1 Then
                    q(qq, i) = dist & "P(<X> <#less> " & f(a1) & ")" & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    an(qq, i) = "P(<X> <#less> " & f(a1) & ") = P(<Z> <#less> " & za & ") = P(<Z> <#less> " & f(k1 / 10) & ") = " & DpRound(Normal_cdf(a1, mu, sg * sg), 4)
                End If
                If wr = 2 Then
                    q(qq, i) = dist & "P(<X> <#greater> " & f(a1) & ")" & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    an(qq, i) = "P(<X> <#greater> " & f(a1) & ") = P(<Z> <#greater> " & za & ") = 1 <#minus> P(<Z> <#less> " & f(k1 / 10) & ") = " & DpRound(1 - Normal_cdf(a1, mu, sg * sg), 4)
                End If
                If wr = 3 Then
                    Do
                        k2 = randZeroless(-25, 25, "nz")
                    Loop While k2 = k1
                    If k1 > k2 Then Swap(k1, k2)
                    a1 = (10 * mu + k1 * sg) / 10
                    a2 = (10 * mu + k2 * sg) / 10
                    q(qq, i) = dist & "P(" & f(a1) & " <#less> <X> <#less> " & f(a2) & ")" & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    an(qq, i) = "P(" & f(k1 / 10) & " <#less> <Z> <#less> " & f(k2 / 10) & ") = P(<Z> <#less> " & f(k2 / 10) & ") <#minus> P(<Z> <#less> " & f(k1 / 10) & ") = " _
                        & DpRound(Normal_cdf(a2, mu, sg * sg) - Normal_cdf(a1, mu, sg * sg), 4)
                End If
            End If

            If Between(wr, 11, 13) Then
                q(qq, 0) = "Answer the following, giving your answers correct to 2 decimal places:"
                If wr = 13 Then
                    ' a lies on the side of μ that the probability implies, so σ comes out positive.
                    k1 = randZeroless(-15, 15, "nd")
                    a1 = mu + k1
                    pk = rand(51, 99, "np2")
                    If k1 < 0 Then pk = 100 - pk
                Else
                    Do
                        pk = rand(1, 99, "np")
                    Loop While pk = 50
                    a1 = mu
                End If
                pp = pk / 100
                z = StdNormalInv_cdf(pp)
                If wr = 11 Then
                    If Flip0101() Then
                        q(qq, i) = dist & "P(<X> <#less> <a>) = " & f(pp) & ". Find <a>." & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    Else
                        ' P(X > a) = pp is P(X < a) = 1 − pp.
                        q(qq, i) = dist & "P(<X> <#greater> <a>) = " & f(pp) & ". Find <a>." & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                        pp = (100 - pk) / 100
                        z = StdNormalInv_cdf(pp)
                    End If
                    an(qq, i) = "P(<X> <#less> <a>) = " & f(pp) & ", so <f(><a> <#minus> " & mu & "<f\>" & sg & "<f)> = " & DpRound(z, 4) _
                        & "<cr><a> = " & mu & If(z < 0, Minus, Plus) & DpRound(Math.Abs(z), 4) & " <#times> " & sg & " = " & DpRound(mu + z * sg, 2)
                End If
                If wr = 12 Then
                    q(qq, i) = "<X> ~ N(μ, " & sg & "<2>) and P(<X> <#less> " & a1 & ") = " & f(pp) & ". Find μ." & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    an(qq, i) = "<f(>" & a1 & " <#minus> μ<f\>" & sg & "<f)> = " & DpRound(z, 4) _
                        & "<cr>μ = " & a1 & If(z < 0, Plus, Minus) & DpRound(Math.Abs(z), 4) & " <#times> " & sg & " = " & DpRound(a1 - z * sg, 2)
                End If
                If wr = 13 Then
                    q(qq, i) = "<X> ~ N(" & mu & ", σ<2>) and P(<X> <#less> " & a1 & ") = " & f(pp) & ". Find σ." & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    an(qq, i) = "<f(>" & a1 & " <#minus> " & mu & "<f\>σ<f)> = " & DpRound(z, 4) _
                        & "<cr>σ = <f(>" & f(a1 - mu) & "<f\>" & DpRound(z, 4) & "<f)> = " & DpRound((a1 - mu) / z, 2)
                End If
            End If
        Next i
    End Sub

    '------------------------------------------------------------------
    ' START d1sorting
    '------------------------------------------------------------------
    ''' <summary>
    ''' Sorting into ascending order and searching. wr 1 first pass of a bubble sort, 2 full bubble
    ''' sort with its comparisons and swaps, 11 quick sort (middle pivots), 21 shuttle sort, 31 binary
    ''' search of an ordered list. Lists hold 6 to 10 different numbers, indexed from 1.
    ''' </summary>
    Public Sub d1sorting()
        Dim i, n, k, j, pass, cmp, swp, tcmp, tswp, piv, lo, hi, md, first, last, target As Integer
        Dim v(10), w(10), srt(10) As Integer
        Dim fixd(10), mark(10) As Boolean
        Dim ans As String
        Dim found As Boolean

        For i = 1 To qsect
            GetQ(i)
            n = rand(6, 10, "sortn")
            For k = 1 To n
                Do
                    v(k) = rand(1, 50, "sortx")
                Loop Until Array.IndexOf(v, v(k), 1, k - 1) < 0
            Next
            ' The sorted list for the answers comes from ArraySort in ascending mode.
            Array.Copy(v, srt, n + 1)
            ArraySort(srt, n, 1)
            ans = ""

            If wr = 1 Or wr = 2 Or wr = 21 Then
                If wr = 1 Then q(qq, 0) = FormatText("Carry out the first pass of a bubble sort to put these numbers into ascending order, counting the comparisons and swaps:", 1, mpQA.Q)
                If wr = 2 Then q(qq, 0) = FormatText("Use a bubble sort to put these numbers into ascending order, showing the list after each pass and counting the comparisons and swaps:", 1, mpQA.Q)
                If wr = 21 Then q(qq, 0) = FormatText("Use a shuttle sort to put these numbers into ascending order, showing the list after each pass and counting the comparisons and swaps:", 1, mpQA.Q)
                q(qq, i) = SortList(v, n) & AnsSpace(If(wr = 1, mpAnswerOptions.mp2lineLong, mpAnswerOptions.mp8lineLong), True)
                tcmp = 0 : tswp = 0
                For pass = 1 To n - 1
                    cmp = 0 : swp = 0
                    If wr = 21 Then
                        ' Shuttle sort: item pass + 1 moves left until the item before it is not
                        ' larger.
                        For j = pass To 1 Step -1
                            cmp += 1
                            If v(j) <= v(j + 1) Then Exit For
                            Swap(v(j), v(j + 1)) : swp += 1
                        Next
                    Else
                        ' Bubble sort: after pass k the last k items are in place.
                        For j = 1 To n - pass
                            cmp += 1
                            If v(j) > v(j + 1) Then Swap(v(j), v(j + 1)) : swp += 1
                        Next
                    End If
                    tcmp += cmp : tswp += swp
                    ans &= "Pass " & pass & ": " & SortList(v, n) & "   (" & cmp & " " & Plural("comparison", cmp) & ", " & swp & " " & Plural("swap", swp) & ")<cr>"
                    If wr = 1 Then Exit For
                    ' A bubble sort pass with no swaps shows the list is in order.
                    If wr = 2 And swp = 0 Then Exit For
                Next
                If wr = 1 Then
                    an(qq, i) = "After the first pass: " & SortList(v, n) & "<cr>" & tcmp & " comparisons, " & tswp & " " & Plural("swap", tswp)
                Else
                    an(qq, i) = ans & "Sorted list: " & SortList(srt, n) & "<cr>Total: " & tcmp & " comparisons, " & tswp & " " & Plural("swap", tswp)
                End If
            End If

            If wr = 11 Then
                q(qq, 0) = FormatText("Use a quick sort to put these numbers into ascending order, using the middle item of each sublist as its pivot (the right-hand one of the two middle items when the sublist has an even number of items):", 1, mpQA.Q)
                q(qq, i) = SortList(v, n) & AnsSpace(mpAnswerOptions.mp8lineLong, True)
                Array.Clear(fixd, 0, fixd.Length)
                pass = 0
                Do
                    Array.Clear(mark, 0, mark.Length)
                    ' Each pass splits every unfinished sublist about its pivot, which is then
                    ' fixed; a sublist of one item is fixed as it stands.
                    lo = 1
                    Do While lo <= n
                        If fixd(lo) Then
                            lo += 1
                        Else
                            hi = lo
                            Do While hi < n AndAlso Not fixd(hi + 1)
                                hi += 1
                            Loop
                            If hi = lo Then
                                fixd(lo) = True
                            Else
                                md = (lo + hi + 1) \ 2
                                piv = v(md)
                                ' Smaller items keep their order to the left of the pivot, larger
                                ' ones to its right.
                                j = lo
                                For k = lo To hi
                                    If v(k) < piv Then w(j) = v(k) : j += 1
                                Next
                                w(j) = piv : fixd(j) = True : mark(j) = True : j += 1
                                For k = lo To hi
                                    If v(k) > piv Then w(j) = v(k) : j += 1
                                Next
                                For k = lo To hi
                                    v(k) = w(k)
                                Next
                            End If
                            lo = hi + 1
                        End If
                    Loop
                    If Array.IndexOf(mark, True) < 0 Then Exit Do
                    pass += 1
                    ans &= "Pass " & pass & ": " & SortList(v, n, mark) & "<cr>"
                Loop
                an(qq, i) = ans & "(pivots in bold)<cr>Sorted list: " & SortList(srt, n)
            End If

            If wr = 31 Then
                q(qq, 0) = FormatText("Use the binary search algorithm to search the ordered list for the number given, taking the middle of positions first to last as position (first + last)/2, rounded up:", 1, mpQA.Q)
                Array.Copy(srt, v, n + 1)
                If Flip0101() Then
                    target = v(rand(1, n, "sortpos"))
                Else
                    Do
                        target = rand(1, 50, "sortx")
                    Loop Until Array.IndexOf(v, target, 1, n) < 0
                End If
                q(qq, i) = "Search for " & target & " in:  " & SortList(v, n) & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                first = 1 : last = n : found = False
                Do While first <= last
                    md = (first + last + 1) \ 2
                    ans &= "Positions " & first & " to " & last & ": middle position " & md & ", item " & v(md)
                    If v(md) = target Then
                        ans &= ". " & target & " is found at position " & md & "."
                        found = True
                        Exit Do
                    End If
                    If target < v(md) Then
                        ans &= "; " & target & Less & v(md) & ", so discard positions " & md & " to " & last & ".<cr>"
                        last = md - 1
                    Else
                        ans &= "; " & target & Greater & v(md) & ", so discard positions " & first & " to " & md & ".<cr>"
                        first = md + 1
                    End If
                Loop
                If Not found Then ans &= "No items are left, so " & target & " is not in the list."
                an(qq, i) = ans
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Items 1 to n of a list, two spaces apart as d1packing writes them; marked items are bold.
    ''' </summary>
    Private Function SortList(ByVal v() As Integer, ByVal n As Integer, Optional ByVal mark() As Boolean = Nothing) As String
        Dim k As Integer
        SortList = ""
        For k = 1 To n
            SortList &= If(k > 1, "  ", "") & If(mark IsNot Nothing AndAlso mark(k), b(CStr(v(k))), CStr(v(k)))
        Next
    End Function

    '------------------------------------------------------------------
    ' START d1LP
    '------------------------------------------------------------------
    ''' <summary>
    ''' Linear programming in x and y with two ≤ constraints and x, y ≥ 0. wr 1 formulate from a
    ''' context, 2 draw the feasible region (shading out what is not wanted), 3 optimise with an
    ''' objective line, 4 optimise by testing the vertices, 5 best integer solution when the lines
    ''' cross away from whole-number points. The region's vertices are (0, 0), (0, ya), V and
    ''' (xb, 0), where V is where the two lines cross.
    ''' </summary>
    Public Sub d1LP()
        Dim i, k, j, px, py, ya, xa, yb, xb, a1, b1, c1, a2, b2, c2, op, oq, h, tries, pa, pb, best, ox, oy As Integer
        Dim vx, vy, pvv As Double
        Dim gm As GridMetric
        Dim gi As GridInfo
        Dim cons, region, obj, pts As String
        Dim vstr As String

        gm.xmin = 0 : gm.ymin = 0 : gm.xmax = 10 : gm.ymax = 10
        gm.xstep = 1 : gm.ystep = 1
        gm.boxwidth = 6 : gm.boxheight = 6
        gi = DoGrid(gm, 2, 2)

        For i = 1 To qsect
            GetQ(i)
            If wr = 5 Then
                ' Lines through whole-number intercepts: the first meets the y-axis lower and the
                ' x-axis further out than the second, so they cross in the first quadrant, here
                ' away from whole-number points.
                Do
                    ya = rand(3, 7, "lpy") : yb = ya + rand(1, 3, "lpd")
                    xb = rand(3, 7, "lpx") : xa = xb + rand(1, 3, "lpd")
                    a1 = ya : b1 = xa : c1 = xa * ya
                    a2 = yb : b2 = xb : c2 = xb * yb
                    intersect(vx, vy, a1, b1, -c1, a2, b2, -c2)
                Loop While vx = Int(vx) And vy = Int(vy)
            Else
                ' The vertex (px, py) is joined to (0, ya) by the first line and to (xb, 0) by the
                ' second. The first must be the shallower, or the region is not convex.
                Do
                    px = rand(2, 6, "lpx") : py = rand(2, 6, "lpy")
                    ya = py + rand(1, 4, "lpd") : xb = px + rand(1, 4, "lpd")
                Loop Until (ya - py) * (xb - px) < px * py
                a1 = ya - py : b1 = px : c1 = px * ya
                a2 = py : b2 = xb - px : c2 = py * xb
                vx = px : vy = py
            End If
            h = hcf(hcf(a1, b1), c1) : a1 \= h : b1 \= h : c1 \= h
            h = hcf(hcf(a2, b2), c2) : a2 \= h : b2 \= h : c2 \= h
            ' The objective's gradient is drawn to lie between the two lines' where it can, so the
            ' optimum is at V; it is never parallel to either line, so the optimum is one point.
            tries = 0
            Do
                op = rand(1, 9, "lpp") : oq = rand(1, 9, "lpq") : tries += 1
            Loop Until (a1 * oq < op * b1 And op * b2 < a2 * oq) Or (tries > 20 And a1 * oq <> op * b1 And op * b2 <> a2 * oq)

            cons = T1(a1, "<x>") & T2(b1, "<y>") & LessEq & c1 & "<cr>" & T1(a2, "<x>") & T2(b2, "<y>") & LessEq & c2 & "<cr><x> <#greaterequal> 0,  <y> <#greaterequal> 0"
            obj = "Maximise <P> = " & T1(op, "<x>") & T2(oq, "<y>")
            ' The unwanted sides are shaded first, then the grid and the lines are drawn over them.
            region = DoLine(gm, a1, b1, -c1, False, 2) & DoLine(gm, a2, b2, -c2, False, 2) & gi.grid _
                & DoLine(gm, a1, b1, -c1) & DoLine(gm, a2, b2, -c2) & DoText(gm, (vx + xb) / 4, (ya + vy) / 4, "R")
            ' P at the vertices (0, ya), V and (xb, 0); max3 picks the optimum.
            pa = oq * ya : pb = op * xb : pvv = op * vx + oq * vy
            If pvv = max3(pa, pvv, pb) Then
                ox = vx : oy = vy
            ElseIf pa > pb Then
                ox = 0 : oy = ya
            Else
                ox = xb : oy = 0
            End If

            If wr = 1 Then
                q(qq, 0) = "Formulate each problem as a linear programming problem:"
                q(qq, i) = FormatText("A workshop makes two products, X and Y. Each X needs " & a1 & " " & Plural("hour", a1) & " of cutting and " & a2 & " " & Plural("hour", a2) _
                    & " of finishing; each Y needs " & b1 & " " & Plural("hour", b1) & " of cutting and " & b2 & " " & Plural("hour", b2) & " of finishing. Each week " & c1 _
                    & " hours of cutting and " & c2 & " hours of finishing are available. The profit is £" & op & " on each X and £" & oq _
                    & " on each Y, and the workshop wants as much profit as possible.", 1, mpQA.Q) & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                an(qq, i) = "Let <x> be the number of X and <y> the number of Y made each week.<cr>" & obj & " subject to<cr>" & cons
            End If

            If wr = 2 Then
                q(qq, 0) = FormatText("Draw the constraints on the grid and label the feasible region R. " & TxShadeUnwantedRegion, 1, mpQA.Q)
                q(qq, i) = cons & "<cr>" & gi.head & gi.grid & gi.tail
                an(qq, i) = gi.head & region & gi.tail & "<cr>R is the unshaded region."
            End If

            If wr = 3 Then
                q(qq, 0) = FormatText("The feasible region R is unshaded. Use an objective line to find the optimal point and the value of <P> there:", 1, mpQA.Q)
                q(qq, i) = obj & "<cr>" & gi.head & region & gi.tail & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                ' The dotted objective line is drawn through the optimum, where it last touches R.
                an(qq, i) = gi.head & region & DoLine(gm, op, oq, -(op * ox + oq * oy), True) & DoCross(gm, ox, oy, 0.2) & gi.tail _
                    & "<cr>The objective line " & T1(op, "<x>") & T2(oq, "<y>") & " = " & op * ox + oq * oy & " last touches R at " & XYc(ox, oy) _
                    & ".<cr>Maximum <P> = " & op * ox + oq * oy & " at " & XYc(ox, oy)
            End If

            If wr = 4 Then
                q(qq, 0) = FormatText("The feasible region R is unshaded. Find the optimal solution by testing the vertices of R:", 1, mpQA.Q)
                q(qq, i) = obj & " subject to<cr>" & cons & "<cr>" & gi.head & region & gi.tail & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                an(qq, i) = "At (0, 0): <P> = 0<cr>At " & XYc(0, ya) & ": <P> = " & pa & "<cr>At " & XYc(vx, vy) & ": <P> = " & pvv & "<cr>At " & XYc(xb, 0) & ": <P> = " & pb _
                    & "<cr>Maximum <P> = " & op * ox + oq * oy & " at " & XYc(ox, oy)
            End If

            If wr = 5 Then
                q(qq, 0) = "Find the optimal solution in which <x> and <y> are both integers:"
                q(qq, i) = obj & " subject to<cr>" & cons & "<cr>" & gi.head & region & gi.tail & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                ' V exactly, by Cramer's rule on the reduced coefficients.
                vstr = "(" & New XFraction(c1 * b2 - c2 * b1, a1 * b2 - a2 * b1).ToString(False) & ", " & New XFraction(a1 * c2 - a2 * c1, a1 * b2 - a2 * b1).ToString(False) & ")"
                ' Every whole-number point of R is tried; all that give the best P are listed.
                best = -1 : pts = ""
                For j = 0 To xb
                    For k = 0 To ya
                        If a1 * j + b1 * k <= c1 And a2 * j + b2 * k <= c2 Then
                            If op * j + oq * k > best Then best = op * j + oq * k : pts = ""
                            If op * j + oq * k = best Then pts &= If(pts = "", "", ", ") & XYc(j, k)
                        End If
                    Next
                Next
                an(qq, i) = "The lines cross at " & vstr & ", where <P> = " & New XFraction(op * (c1 * b2 - c2 * b1) + oq * (a1 * c2 - a2 * c1), a1 * b2 - a2 * b1).ToString(False) _
                    & "<cr>At " & XYc(0, ya) & ": <P> = " & pa & ";  at " & XYc(xb, 0) & ": <P> = " & pb _
                    & "<cr>Testing the integer points of R, the maximum is <P> = " & best & " at " & pts
            End If
        Next i
    End Sub

End Module
