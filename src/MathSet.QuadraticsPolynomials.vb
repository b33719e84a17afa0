Imports System.Collections.ObjectModel

Partial Module MathSet

#Region "Completing the square"
    ''' <summary>
    ''' Completing the square. Each quadratic is built from its completed form a(x + p)² + k, so
    ''' the answer follows from the numbers drawn. 1: x² + bx + c, b even; 2: b odd (fractions);
    ''' 3: ax² + bx + c; 11: turning point; 12: least or greatest value; 21: solve, surd answers.
    ''' </summary>
    Public Sub completesquare()
        Dim i, a, b, c, p, k, rr As Integer
        Dim qd, sq, work As String

        For i = 1 To qsect
            GetQ(i)
            If wr = 1 Or wr = 11 Then
                p = GD1("+-ran1-10")
                k = GD1("+-0ran1-10")
                c = p * p + k
                qd = ExpQuad("<x>", 1, 2 * p, c)
                sq = "(<x>" & T2(p) & ")<2>" & T2(k)
                ' x² + 2px + c = (x + p)² − p² + c, e.g. p = 3, c = 5 gives (x + 3)² − 9 + 5.
                work = "(<x>" & T2(p) & ")<2>" & T2(-p * p) & T2(c)
                If wr = 1 Then
                    q(qq, 0) = "Write in the form (<x> <#plus> <p>)<2> <#plus> <q>:"
                    q(qq, i) = qd & AnsSpace(mpAnswerOptions.mp4lineMedium)
                    an(qq, i) = qd & " = " & work & " = " & sq
                Else
                    q(qq, 0) = "Complete the square to find the turning point of each curve:"
                    q(qq, i) = "<y> = " & qd & AnsSpace(mpAnswerOptions.mp4lineLong, False)
                    an(qq, i) = "<y> = " & work & " = " & sq & "<cr>Turning point " & Coords2(f(-p), f(k))
                End If
            End If

            If wr = 2 Then
                ' b odd: half of b and the constant are fractions, k = c − b²/4 = (4c − b²)/4.
                b = 2 * rand(-5, 4, "compsq") + 1
                c = GD1("+-ran1-10")
                qd = ExpQuad("<x>", 1, b, c)
                sq = "(<x>" & New XFraction(b, 2).T2() & ")<2>" & New XFraction(4 * c - b * b, 4).T2()
                work = "(<x>" & New XFraction(b, 2).T2() & ")<2>" & New XFraction(-b * b, 4).T2() & T2(c)
                q(qq, 0) = "Write in the form (<x> <#plus> <p>)<2> <#plus> <q>:"
                q(qq, i) = qd & AnsSpace(mpAnswerOptions.mp4lineMedium)
                an(qq, i) = qd & " = " & work & " = " & sq
            End If

            If wr = 3 Or wr = 12 Then
                If wr = 3 Then
                    a = GD1("ran2-5")
                Else
                    a = GD1("ran1-3") * GD1("+-")
                End If
                p = GD1("+-ran1-5")
                k = GD1("+-0ran1-10")
                b = 2 * a * p
                c = a * p * p + k
                qd = ExpQuad("<x>", a, b, c)
                sq = LCoeff(a) & "(<x>" & T2(p) & ")<2>" & T2(k)
                ' a(x² + 2px) + c = a[(x + p)² − p²] + c = a(x + p)² − ap² + c.
                work = LCoeff(a) & "(<x>" & T2(p) & ")<2>" & T2(-a * p * p) & T2(c)
                If a <> 1 Then work = LCoeff(a) & "(" & ExpQuad("<x>", 1, 2 * p, 0) & ")" & T2(c) & " = " _
                    & LCoeff(a) & "[(<x>" & T2(p) & ")<2>" & T2(-p * p) & "]" & T2(c) & " = " & work
                work &= " = " & sq
                If wr = 3 Then
                    q(qq, 0) = "Write in the form <a>(<x> <#plus> <p>)<2> <#plus> <q>:"
                    q(qq, i) = qd & AnsSpace(mpAnswerOptions.mp4lineLong)
                    an(qq, i) = qd & " = " & work
                Else
                    q(qq, 0) = "Complete the square to find the least or greatest value of each expression, and the value of <x> where it occurs:"
                    q(qq, i) = qd & AnsSpace(mpAnswerOptions.mp4lineLong, False)
                    an(qq, i) = qd & " = " & work & "<cr>" & If(a > 0, "Least", "Greatest") & " value " & f(k) & " when <x> = " & f(-p)
                End If
            End If

            If wr = 21 Then
                ' (x + p)² = rr, so x = −p ± √rr; a square rr gives two whole roots.
                q(qq, 0) = "Solve by completing the square, leaving any surds in your answers:"
                p = GD1("+-ran1-10")
                rr = rand(2, 30, "compsq2")
                c = p * p - rr
                qd = ExpQuad("<x>", 1, 2 * p, c) & " = 0"
                q(qq, i) = qd & AnsSpace(mpAnswerOptions.mp6lineLong, False)
                work = "(<x>" & T2(p) & ")<2>" & T2(-p * p) & T2(c) & " = 0<cr>(<x>" & T2(p) & ")<2> = " & rr _
                    & "<cr><x>" & T2(p) & " = " & PlusMinus & AsSurdAndSimplify(rr).Replace(" = ", " = " & PlusMinus) & "<cr>"
                If IsPerfectSquare(rr) Then
                    k = Math.Sqrt(rr)
                    work &= "<x> = " & f(-p + k) & " or <x> = " & f(-p - k)
                Else
                    work &= "<x> = " & T1(-p) & " " & PlusMinus & " " & AsSurd(rr)
                End If
                an(qq, i) = qd & "<cr>" & work
            End If
        Next i
    End Sub
#End Region

#Region "Algebraic fractions"
    ''' <summary>
    ''' Algebraic fractions through PolyRat. 1: simplify with a common factor; 2: simplify by
    ''' factorising quadratics; 11: multiply; 12: divide; 21: add; 22: subtract; 31: solve
    ''' a/(x + p) = b/(x + r). The linear factors come from four different roots r1..r4.
    ''' </summary>
    Public Sub algfractions1()
        Dim i, a, b, k, m, r1, r2, r3, r4, x0, u, v, g As Integer
        Dim f1, f2, f3 As PolyRat
        Dim qt As String

        ' Built-up fractions for every PolyRat display in this Sub, switched off again at the end.
        caDisplayRational = True
        For i = 1 To qsect
            GetQ(i)
            Do
                r1 = GD1("+-ran1-5") : r2 = GD1("+-ran1-5") : r3 = GD1("+-ran1-5") : r4 = GD1("+-ran1-5")
            Loop While r1 = r2 Or r1 = r3 Or r1 = r4 Or r2 = r3 Or r2 = r4 Or r3 = r4
            q(qq, 0) = TxSimplifyAFAP

            If wr = 1 Or wr = 2 Then
                If wr = 1 Then
                    ' k(x + r1) over mx(x + r1) cancels to k/(mx).
                    k = GD1("ran2-5") : m = GD1("ran2-5b")
                    f1 = New PolyRat(caPow(caL("<x>", k, k * r1)), caPow(caQ("<x>", m, m * r1, 0)))
                Else
                    ' (x + r1)(x + r2) over (x + r1)(x + r3) cancels to (x + r2)/(x + r3).
                    f1 = New PolyRat(caPow(caQ("<x>", 1, r1 + r2, r1 * r2)), caPow(caQ("<x>", 1, r1 + r3, r1 * r3)))
                End If
                qt = Disp(f1)
                Factorise(f1)
                an(qq, i) = qt & " = " & Disp(f1)
                compalgebra.CancelDown(f1)
                an(qq, i) &= " = " & Disp(f1)
                q(qq, i) = qt & AnsSpace(mpAnswerOptions.mp4lineMedium)
            End If

            If wr = 11 Or wr = 12 Then
                ' k(x + r1)/(x + r2) times (x + r2)(x + r3)/((x + r1)(x + r4)) is k(x + r3)/(x + r4).
                k = GD1("ran1-3")
                f1 = New PolyRat(caPow(caL("<x>", k, k * r1)), caPow(caL("<x>", 1, r2)))
                If wr = 11 Then
                    f2 = New PolyRat(caPow(caQ("<x>", 1, r2 + r3, r2 * r3)), caPow(caQ("<x>", 1, r1 + r4, r1 * r4)))
                    qt = Disp(f1) & Times & Disp(f2)
                    f3 = PolyRatMultiply(f1, f2)
                    an(qq, i) = qt & " = " & PolyRatMultiplyWorking(f1, f2, f3)
                Else
                    f2 = New PolyRat(caPow(caQ("<x>", 1, r1 + r4, r1 * r4)), caPow(caQ("<x>", 1, r2 + r3, r2 * r3)))
                    qt = Disp(f1) & Divide & Disp(f2)
                    f3 = PolyRatDivide(f1, f2)
                    an(qq, i) = qt & " = " & PolyRatDivideWorking(f1, f2, f3)
                End If
                q(qq, i) = qt & AnsSpace(mpAnswerOptions.mp6lineLong)
            End If

            If wr = 21 Or wr = 22 Then
                GD2("pair1-5", a, b)
                f1 = New PolyRat(caPow(caC("<x>", a)), caPow(caL("<x>", 1, r1)))
                f2 = New PolyRat(caPow(caC("<x>", b)), caPow(caL("<x>", 1, r2)))
                If wr = 21 Then
                    qt = Disp(f1) & Plus & Disp(f2)
                    f3 = PolyRatAdd(f1, f2)
                    an(qq, i) = qt & " = " & PolyRatAddWorking(f1, f2, f3)
                Else
                    qt = Disp(f1) & Minus & Disp(f2)
                    f3 = PolyRatSubtract(f1, f2)
                    an(qq, i) = qt & " = " & PolyRatSubtractWorking(f1, f2, f3)
                End If
                q(qq, i) = qt & AnsSpace(mpAnswerOptions.mp6lineLong)
            End If

            If wr = 31 Then
                ' The root x0 is drawn first: u = x0 + r1 and v = x0 + r2 give a = u/g, b = v/g,
                ' so a(x0 + r2) = b(x0 + r1).
                q(qq, 0) = TxSolve
                Do
                    x0 = GD1("+-0ran1-10")
                Loop While x0 + r1 = 0 Or x0 + r2 = 0
                u = x0 + r1 : v = x0 + r2
                g = hcf(Math.Abs(u), Math.Abs(v))
                a = u \ g : b = v \ g
                If a < 0 And b < 0 Then a = -a : b = -b
                qt = New PolyRat(caPow(caC("<x>", a)), caPow(caL("<x>", 1, r1))).Disp & " = " & New PolyRat(caPow(caC("<x>", b)), caPow(caL("<x>", 1, r2))).Disp
                q(qq, i) = qt & AnsSpace(mpAnswerOptions.mp6lineMedium)
                an(qq, i) = qt & "<cr>" & LCoeff(a) & "(" & display(caL("<x>", 1, r2)) & ") = " & LCoeff(b) & "(" & display(caL("<x>", 1, r1)) & ")" _
                    & "<cr>" & T1(a, "<x>") & T2(a * r2) & " = " & T1(b, "<x>") & T2(b * r1) _
                    & "<cr>" & T1(a - b, "<x>") & " = " & T1(b * r1 - a * r2) _
                    & "<cr><x> = " & f(x0)
            End If
        Next i
        caDisplayRational = False
    End Sub
#End Region

#Region "Solving quadratics"
    ''' <summary>
    ''' Quadratic equations. 1: x² + bx = 0; 2: by factorising, a = 1; 3: difference of two
    ''' squares; 4: by factorising, a ≠ 1; 11: formula, surd answer; 12: formula, 2 d.p.
    ''' Codes 1–3 are built from their roots, 4 from its factors.
    ''' </summary>
    Public Sub quadsolve()
        Dim i, a, b, c, d, e, g, h, r1, r2, disc, m, n, hf As Integer
        Dim s As String

        For i = 1 To qsect
            GetQ(i)
            If wr.Between(1, 3) Then
                q(qq, 0) = TxSolveByFactorising
                If wr = 1 Then r1 = 0 : r2 = -GD1("+-ran1-10")
                If wr = 2 Then GD2("quadroots1-10notR", r1, r2) : GD2("+-pair", g, h) : r1 *= g : r2 *= h
                If wr = 3 Then r1 = GD1("ran1-10") : r2 = -r1
                q(qq, i) = ExpQuad("<x>", 1, -(r1 + r2), r1 * r2) & " = 0" & AnsSpace(mpAnswerOptions.mp4lineMedium, False)
                an(qq, i) = ExpQuadFact("<x>", r1, r2) & " = 0<cr><x> = " & f(r1) & " or <x> = " & f(r2)
            End If

            If wr = 4 Then
                ' (bx + c)(dx + e) = 0, drawn as factor2 draws its non-monic quadratics.
                q(qq, 0) = TxSolveByFactorising
                Do
                    GD2("coprimeforquads1", b, c)
                    GD2("coprimeforquads2", d, e)
                    GD2("+-pair", g, h)
                    c = c * g : e = e * h
                Loop Until IsInTables(Math.Abs(b * d * c * e))
                q(qq, i) = T1(b * d, "<x>", 2) & T2(b * e + c * d, "<x>") & T2(c * e) & " = 0" & AnsSpace(mpAnswerOptions.mp4lineMedium, False)
                an(qq, i) = "(" & T1(b, "<x>") & T2(c) & ")(" & T1(d, "<x>") & T2(e) & ") = 0<cr><x> = " _
                    & New XFraction(-c, b).ToString(False) & " or <x> = " & New XFraction(-e, d).ToString(False)
            End If

            If wr = 11 Or wr = 12 Then
                ' The discriminant is positive and not square, so the roots are irrational.
                Do
                    a = GD1("ran1-5") : b = GD1("+-ran1-10") : c = GD1("+-ran1-10")
                    disc = b * b - 4 * a * c
                Loop Until disc > 0 AndAlso Not IsPerfectSquare(disc)
                q(qq, i) = ExpQuad("<x>", a, b, c) & " = 0" & AnsSpace(mpAnswerOptions.mp6lineLong, False)
                s = "<x> = <F(>" & Neg & negbra(b) & " " & PlusMinus & " " & root(negbra(b) & "<2>" & Minus & "4" & Times & a & Times & negbra(c)) & "<F\>2" & Times & a & "<F)>" _
                    & " = <F(>" & f(-b) & " " & PlusMinus & " " & root(disc) & "<F\>" & 2 * a & "<F)>"
                If wr = 11 Then
                    q(qq, 0) = TxSolveQuadFormulaSurd
                    ' √disc = m√n; the common factor hf of b, m and 2a cancels.
                    m = MaxSquare(disc) : n = disc \ (m * m)
                    hf = hcf(hcf(Math.Abs(b), m), 2 * a)
                    If m > 1 Or hf > 1 Then
                        If 2 * a = hf Then
                            s &= " = " & T1(-b \ hf) & " " & PlusMinus & " " & T1(m \ hf, root(n))
                        Else
                            s &= " = <F(>" & T1(-b \ hf) & " " & PlusMinus & " " & T1(m \ hf, root(n)) & "<F\>" & 2 * a \ hf & "<F)>"
                        End If
                    End If
                Else
                    q(qq, 0) = TxSolveQuadFormulaDecimal
                    s &= "<cr><x> = " & DpRound((-b + Math.Sqrt(disc)) / (2 * a), 2) & " or <x> = " & DpRound((-b - Math.Sqrt(disc)) / (2 * a), 2)
                End If
                an(qq, i) = s
            End If
        Next i
    End Sub
#End Region

#Region "Polynomials"
    ''' <summary>
    ''' Cubics. 1: remainder theorem; 2: show (x − a) is a factor; 3: find the unknown
    ''' coefficient k; 4: factorise fully; 5: solve. Codes 2–5 are built from three different
    ''' roots r1, r2, r3, with r1 the one the working uses.
    ''' </summary>
    Public Sub polynomial1()
        Dim i, a, b, c, d, r1, r2, r3, v, rem1, numval, pw, kval As Integer
        Dim pol As Collection(Of Object)
        Dim lin As String

        For i = 1 To qsect
            GetQ(i)
            Do
                r1 = GD1("+-ran1-5") : r2 = GD1("+-ran1-5") : r3 = GD1("+-ran1-5")
            Loop While r1 = r2 Or r1 = r3 Or r2 = r3
            ' (x − r1)(x − r2)(x − r3) = x³ + bx² + cx + d.
            b = -(r1 + r2 + r3) : c = r1 * r2 + r1 * r3 + r2 * r3 : d = -r1 * r2 * r3
            pol = caCubic("<x>", 1, b, c, d)
            lin = "(" & display(caL("<x>", 1, -r1)) & ")"

            If wr = 1 Then
                q(qq, 0) = "Use the remainder theorem to find the remainder when <f>(<x>) is divided by the given factor:"
                a = GD1("ran1-3") : b = GD1("+-0ran1-10") : c = GD1("+-0ran1-10") : d = GD1("+-ran1-10")
                v = randZeroless(-3, 3, "poly")
                pol = caCubic("<x>", a, b, c, d)
                rem1 = a * v * v * v + b * v * v + c * v + d
                q(qq, i) = "<f>(<x>) = " & display(pol) & ",  (" & display(caL("<x>", 1, -v)) & ")" & AnsSpace(mpAnswerOptions.mp4lineLong)
                an(qq, i) = "<f>(" & f(v) & ") = " & dispPolyWorking(pol, v) & " = " & dispPolyWorking2(pol, v) & " = " & f(rem1) & "<cr>Remainder " & f(rem1)
            End If

            If wr = 2 Then
                q(qq, 0) = "Use the factor theorem to show that the given expression is a factor of <f>(<x>):"
                q(qq, i) = "<f>(<x>) = " & display(pol) & ",  " & lin & AnsSpace(mpAnswerOptions.mp4lineLong)
                an(qq, i) = "<f>(" & f(r1) & ") = " & dispPolyWorking(pol, r1) & " = " & dispPolyWorking2(pol, r1) & " = 0, so " & lin & " is a factor."
            End If

            If wr = 3 Then
                ' The coefficient of x^pw is hidden as k; k·r1^pw + numval = 0 gives it back.
                q(qq, 0) = "Given that the expression shown is a factor of <f>(<x>), find <k>:"
                pw = rand(0, 2, "poly")
                If pw = 2 Then kval = b : pol = caCubic("<x>", 1, "<k>", c, d)
                If pw = 1 Then kval = c : pol = caCubic("<x>", 1, b, "<k>", d)
                If pw = 0 Then kval = d : pol = caCubic("<x>", 1, b, c, "<k>")
                q(qq, i) = "<f>(<x>) = " & display(pol) & ",  " & lin & AnsSpace(mpAnswerOptions.mp6lineMedium)
                an(qq, i) = "<f>(" & f(r1) & ") = " & dispPolyWorking(pol, r1) & " = 0<cr>" _
                    & dispPolyWorking3(pol, r1, numval) & T2(numval) & " = 0<cr><k> = " & f(kval)
            End If

            If wr = 4 Or wr = 5 Then
                an(qq, i) = "<f>(<x>) = " & display(pol) & "<cr><f>(" & f(r1) & ") = " & dispPolyWorking2(pol, r1) & " = 0, so " & lin & " is a factor.<cr>" _
                    & "<f>(<x>) = " & lin & "(" & ExpQuad("<x>", 1, -(r2 + r3), r2 * r3) & ")<cr> = " & lin & ExpQuadFact("<x>", r2, r3)
                If wr = 4 Then
                    q(qq, 0) = TxFactorise
                    q(qq, i) = display(pol) & AnsSpace(mpAnswerOptions.mp6lineLong)
                Else
                    q(qq, 0) = TxSolve
                    q(qq, i) = display(pol) & " = 0" & AnsSpace(mpAnswerOptions.mp6lineLong, False)
                    an(qq, i) &= " = 0<cr><x> = " & f(r1) & ", <x> = " & f(r2) & " or <x> = " & f(r3)
                End If
            End If
        Next i
    End Sub
#End Region

#Region "Regions"
    ''' <summary>
    ''' Regions on a −5..5 grid. 1: x or y against a number; 2: y against mx + c; 3: three
    ''' inequalities; 11: the inequalities of an unshaded region; 21: integer points in a
    ''' region. Each inequality is kept as A x + B y + C against 0 with fl (−2 &lt;, −1 ≤, 1 ≥,
    ''' 2 &gt;), so the unwanted side, which DoLine shades, is the lower one for fl &gt; 0.
    ''' </summary>
    Public Sub regions()
        Dim i, j, n, cnt, xa, yb, m, cc, dd, x, y, v As Integer
        Dim fl(2), ka(2), kb(2), kc(2) As Integer
        Dim tx(2) As String
        Dim shade, lines, list As String
        Dim pts As String = "", crosses As String = ""
        Dim inside As Boolean
        Dim gm As GridMetric, ug As GridInfo

        gm.xmin = -5 : gm.ymin = -5 : gm.xmax = 5 : gm.ymax = 5
        gm.xstep = 1 : gm.ystep = 1
        gm.boxwidth = 6 : gm.boxheight = 6
        ug = DoGrid(gm, 1, 1)

        For i = 1 To qsect
            GetQ(i)
            n = 1
            If wr = 1 Then
                fl(0) = randZeroless(-2, 2, "reg")
                If Flip0101() Then
                    xa = rand(-4, 4, "reg")
                    ka(0) = 1 : kb(0) = 0 : kc(0) = -xa : tx(0) = ineq("<x>", fl(0), xa)
                Else
                    yb = rand(-4, 4, "reg")
                    ka(0) = 0 : kb(0) = 1 : kc(0) = -yb : tx(0) = ineq("<y>", fl(0), yb)
                End If
            End If
            If wr = 2 Then
                fl(0) = randZeroless(-2, 2, "reg")
                m = randZeroless(-2, 2, "regm")
                cc = rand(-3, 3, "reg")
                ka(0) = -m : kb(0) = 1 : kc(0) = -cc : tx(0) = EqnLinmc(m, cc).Replace(" = ", ineq("", fl(0)))
            End If
            If wr = 3 Or wr = 11 Or wr = 21 Then
                ' x ≥ a, y ≥ b and y ≤ mx + c, with the line dd above the corner (a, b). Code 21
                ' takes a falling line, so the region is a closed triangle, and draws again until
                ' it holds 1 to 15 integer points.
                n = 3
                Do
                    xa = rand(-3, 1, "reg3") : yb = rand(-3, 1, "reg3b")
                    m = randZeroless(-2, 2, "regm")
                    If wr = 21 Then m = -Math.Abs(m)
                    dd = rand(2, 5, "reg3")
                    cc = yb - m * xa + dd
                    fl(0) = rand(1, 2, "regfl") : fl(1) = rand(1, 2, "regfl") : fl(2) = -rand(1, 2, "regfl")
                    ka(0) = 1 : kb(0) = 0 : kc(0) = -xa : tx(0) = ineq("<x>", fl(0), xa)
                    ka(1) = 0 : kb(1) = 1 : kc(1) = -yb : tx(1) = ineq("<y>", fl(1), yb)
                    ka(2) = -m : kb(2) = 1 : kc(2) = -cc : tx(2) = EqnLinmc(m, cc).Replace(" = ", ineq("", fl(2)))
                    pts = "" : crosses = "" : cnt = 0
                    For x = -5 To 5
                        For y = -5 To 5
                            inside = True
                            For j = 0 To n - 1
                                v = ka(j) * x + kb(j) * y + kc(j)
                                If Not ((fl(j) = -2 And v < 0) Or (fl(j) = -1 And v <= 0) Or (fl(j) = 1 And v >= 0) Or (fl(j) = 2 And v > 0)) Then inside = False
                            Next j
                            If inside Then
                                cnt += 1
                                pts &= If(cnt > 1, ", ", "") & Coords2(f(x), f(y))
                                crosses &= DoCross(gm, CDbl(x), CDbl(y), 0.2)
                            End If
                        Next y
                    Next x
                Loop Until wr <> 21 Or (cnt >= 1 And cnt <= 15)
            End If

            shade = "" : lines = "" : list = ""
            For j = 0 To n - 1
                shade &= DoLine(gm, ka(j), kb(j), kc(j), False, If(fl(j) > 0, 1, 2))
                lines &= DoLine(gm, ka(j), kb(j), kc(j), Math.Abs(fl(j)) = 2)
                list &= If(j > 0, ",  ", "") & tx(j)
            Next j

            If wr = 1 Or wr = 2 Or wr = 3 Then
                q(qq, 0) = TxShadeUnwantedRegion
                q(qq, i) = list & "<cr>" & ug.head & ug.grid & ug.tail
                an(qq, i) = list & "<cr>" & ug.head & shade & ug.grid & lines & ug.tail
            End If
            If wr = 11 Then
                q(qq, 0) = TxIdentifyUnshadedRegion
                q(qq, i) = ug.head & shade & ug.grid & lines & ug.tail & AnsSpace(mpAnswerOptions.mp2lineLong)
                an(qq, i) = list
            End If
            If wr = 21 Then
                q(qq, 0) = "List the points with whole-number coordinates that satisfy all the inequalities:"
                q(qq, i) = list & AnsSpace(mpAnswerOptions.mp4lineLong, False)
                an(qq, i) = pts & "<cr>" & ug.head & shade & ug.grid & lines & crosses & ug.tail
            End If
        Next i
    End Sub
#End Region

End Module
