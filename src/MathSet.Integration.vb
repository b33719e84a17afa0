' Builds integration exercises: for each question slot it picks a polynomial integrand from the
' range that wr falls in, renders the question, integrates it, and writes the worked answer. Four
' bands of wr select single-term indefinite, multi-term or product indefinite, single-term
' definite and multi-term or product definite integrals, and wr Mod 10 picks the variant inside a
' band. Each band builds M (and sometimes N and O) with initpoly and appendpolyterm, captures the
' display text before integrate changes the polynomial, then builds the answer from the integrated
' form. Definite bands also choose limits and evaluate the antiderivative at them. The display
' flags caDisplayRoots and caDisplayReciprocals are module state and are set before rendering and
' reset afterwards.
Imports System.Collections.ObjectModel

Partial Module MathSet

    ''' <summary>
    ''' Fills q(qq, 0) with the heading and q(qq, A) and an(qq, A) with question and answer for each
    ''' A up to qsect. GetQ(A) is called first, and the code after it reads wr and qq.
    ''' </summary>
    Public Sub integrate1()
        'Int/x^2    Int(ax+b)^n         Int(ax^2+bx+c)^n

        Dim A As Integer, B As Integer, c As Integer
        Dim D As Integer, e As Integer, F As Integer, G As Integer, H As Integer
        Dim i As Integer, J As Integer

        Dim mStr As String = ""
        Dim nStr As String = ""

        Dim riStr As String, rfStr As String
        ' Lower and upper limits for the definite bands. They are fractions because some variants
        ' use reciprocal limits.
        Dim numlow As XFraction, numhigh As XFraction

        Dim upperStr As String = ""
        Dim lowerStr As String = ""

        ' M is the polynomial that is shown and integrated. N is a second factor or helper. O
        ' holds a product. M and N are recreated for each question but O is not.
        Dim M As Collection(Of Object), N As Collection(Of Object), O As Collection(Of Object)

        'First level is questions
        For A = 1 To qsect
            Call GetQ(A)
            M = New Collection(Of Object)
            N = New Collection(Of Object)
            If Between(wr, 1, 8) Or Between(wr, 21, 28) Then              'Indefinite integrals of linear fn
                ' wr 1 to 8 and 21 to 28 give the same H values. The band under 20 only changes
                ' the wording (y from dy/dx) rather than integral notation.
                H = wr Mod 10
                ' H 3 and 4 build the same negative-index term, and this flag is the only thing
                ' that differs between them.
                caDisplayReciprocals = If(H = 4, True, False)

                If wr < 20 Then
                    q(qq, 0) = "Find an expression for <y> when " & FractBig("d<y>", "d<x>") & " is the following:"
                Else
                    q(qq, 0) = "Find the following integrals:"
                End If

                If H = 1 Then
                    B = 1
                    ' Subtracting 1 lets the index be 0 when GD1 returns 1, so a constant can
                    ' appear.
                    c = GD1("ran1-15") - 1
                End If
                If H = 2 Then
                    B = GD1("+-ran1-10")
                    c = GD1("ran1-10") - 1
                End If
                If H = 3 Or H = 4 Then
                    B = GD1("+-ran1-10")
                    ' If GD1 returns k of at least 1, c is -(k+1), at most -2. This keeps the
                    ' index off -1, where dividing by the new index n+1 in the power rule would
                    ' fail.
                    c = -GD1("ran1-10") - 1
                End If
                If Between(H, 5, 7) Then
                    B = GD1("+-ran1-10")
                    ' GD2 is relied on to set both c and D. They become the fractional index c/D,
                    ' passed as text such as "3/2".
                    GD2("fractindex", c, D)
                    If H = 6 Then caDisplayRoots = True
                    If H = 7 Then c = -c
                End If

                Call initpoly(M, "<x>")
                If H <= 4 Then
                    Call appendpolyterm(M, B, c)
                Else
                    Call appendpolyterm(M, B, c & "/" & D)
                End If

                ' The question is rendered while caDisplayRoots may still be True (H 6), so only
                ' the question shows root form. The flag is cleared before the answer is rendered.
                mStr = display(M)
                caDisplayRoots = False
                nStr = MATint2 & " " & display(M) & " d<x> = "
                ' integrate is a Sub that changes M in place, so display(M) after this call shows
                ' the antiderivative. That is why mStr and the first half of nStr were captured
                ' before it.
                Call integrate(M)
                caDisplayRoots = False
                nStr = nStr & display(M) & " + <c>"

                If wr < 20 Then
                    ' For H of 4 or more, a two-line answer space is asked for, with the True
                    ' flag.
                    mStr = mStr & AnsSpace(If(H >= 4, mpAnswerOptions.mp2lineMedium, mpAnswerOptions.mpMediumAnswer), If(H >= 4, True, False))
                    nStr = "<y> = " & nStr
                Else
                    mStr = MATint2 & " " & mStr & " d<x>" & AnsSpace(If(H >= 4, mpAnswerOptions.mp2lineMedium, mpAnswerOptions.mpMediumAnswer), If(H >= 4, True, False))
                End If
            End If
            If Between(wr, 11, 18) Or Between(wr, 31, 38) Then            'Indefinite integrals of quadratic fn
                H = wr Mod 10

                caDisplayReciprocals = True

                If wr < 20 Then
                    q(qq, 0) = "Find an expression for <y> when " & FractBig("d<y>", "d<x>") & " is the following:"
                Else
                    q(qq, 0) = "Find the following integrals:"
                End If

                Call initpoly(M, "<x>")
                If Between(H, 1, 2) Then
                    ' D is the number of terms, one more than the GD1 result.
                    D = GD1("ran1-3") + 1
                    For e = 1 To D
                        B = GD1("+-ran1-10")
                        c = GD1("ran1-10")
                        ' For H 1 every term keeps a positive index. For H 2 each term flips a
                        ' coin, and a losing term gets index -(c+1), which is at most -2 when c is
                        ' at least 1.
                        If H = 1 Or CInt(GD1("50-50")) = 1 Then
                            Call appendpolyterm(M, B, c)
                        Else
                            c += 1
                            Call appendpolyterm(M, B, -c)
                        End If
                    Next e
                    ' The constant term is only considered when there are fewer than four terms.
                    If D < 4 And CInt(GD1("50-50b")) = 1 Then         'May add constants 50-50 to 2nd order
                        B = GD1("+-ran1-10")
                        Call appendpolyterm(M, B, 0)
                    End If
                    M = polyNeaten(M)
                    mStr = display(M)

                    nStr = MATint2 & " " & display(M) & " d<x> = "
                    Call integrate(M)
                    caDisplayRoots = False
                    nStr = nStr & display(M) & " + <c>"

                End If
                'Higher order with integration by substitution.
                If Between(H, 3, 8) Then

                    ' The question shows N(M) unexpanded. N is a single x power with coefficient
                    ' 1. O holds the expanded product, and it is what gets integrated.
                    If H = 3 Then
                        B = GD1("+-ran1-5")
                        c = GD1("ran1-5")
                        Call appendpolyterm(M, B, c)

                        B = GD1("+-ran1-5")
                        c = GD1("ran1-5")
                        Call appendpolyterm(M, B, c)
                        M = polyNeaten(M)

                        Call initpoly(N, "<x>")
                        B = 1
                        c = GD1("ran1-5")
                        Call appendpolyterm(N, B, c)

                        mStr = display(N) & "(" & display(M) & ")"
                        O = caMultPoly(N, M)

                        nStr = MATint2 & " " & display(O) & " d<x> = "
                        Call integrate(O)
                        nStr = nStr & display(O) & " + <c>"
                    End If

                    If H = 4 Then
                        ' Two linear factors come from coprime pairs. The question shows them as a
                        ' product via caPrd, and the answer integrates their expansion O.
                        GD2("coprimeforlin2", B, c)
                        M = caL("<x>", B, c)

                        GD2("coprimeforlin2", B, c)
                        N = caL("<x>", B, c)

                        mStr = display(caPrd(M, N, "1", "1"))
                        O = caMultPoly(N, M)
                        nStr = MATint2 & " " & display(O) & " d<x> = "
                        Call integrate(O)
                        nStr = nStr & display(O) & " + <c>"
                    End If

                    ' Both factors have two terms with indices from rand(0, 5), so equal indices
                    ' may occur before polyNeaten.
                    If H = 5 Then        'Direct square numerator
                        B = GD1("ran1-5")
                        c = rand(0, 5)
                        Call appendpolyterm(M, B, c)
                        B = GD1("+-ran1-5")
                        c = rand(0, 5)
                        Call appendpolyterm(M, B, c)
                        M = polyNeaten(M)

                        Call initpoly(N, "<x>")
                        B = GD1("ran1-5")
                        c = rand(0, 5)
                        Call appendpolyterm(N, B, c)
                        B = GD1("+-ran1-5")
                        c = rand(0, 5)
                        Call appendpolyterm(N, B, c)
                        N = polyNeaten(N)

                        mStr = display(caPrd(M, N, "1", "1"))
                        O = caMultPoly(N, M)
                        nStr = MATint2 & " " & display(O) & " d<x> = "
                        Call integrate(O)
                        nStr = nStr & display(O) & " + <c>"
                    End If

                    ' O is N times M, so the fraction O over N shown in the question reduces to M
                    ' by construction. The answer integrates M itself.
                    If H = 7 Then       'Does a linear fn generate a quadratic integrate and substitute numer as u
                        B = GD1("+-ran1-5")
                        c = GD1("ran1-5")
                        Call appendpolyterm(M, B, c)

                        B = GD1("+-ran1-5")
                        c = GD1("ran1-5")
                        Call appendpolyterm(M, B, c)
                        M = polyNeaten(M)

                        Call initpoly(N, "<x>")
                        B = 1
                        c = GD1("ran1-5")
                        Call appendpolyterm(N, B, c)

                        O = caMultPoly(N, M)
                        mStr = FractBig(display(O), display(N))

                        nStr = MATint2 & " " & display(M) & " d<x> = "
                        Call integrate(M)
                        nStr = nStr & display(M) & " + <c>"
                    End If

                End If

                ' Every variant in this band gets a four-line long answer space.
                If Between(wr, 1, 40) Then
                    If wr < 20 Then
                        mStr = mStr & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                        nStr = "<y> = " & nStr
                    Else
                        mStr = MATint2 & " " & mStr & " d<x>" & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    End If
                End If

            End If

            If Between(wr, 41, 48) Or Between(wr, 51, 58) Then         'Definite integrals of linear fn
                H = wr Mod 10
                caDisplayReciprocals = If(H = 4, True, False)
                numlow = New XFraction(0, 1)
                numhigh = New XFraction(0, 1)

                q(qq, 0) = "Evaluate the following definite integrals:"

                ' J becomes the lower limit and i the upper. The Pos or Neg limit set is chosen by
                ' whether wr is below 50.
                If H = 1 Then
                    B = 1
                    c = GD1("ran1-10") - 1
                    If wr < 50 Then
                        GD2("intlimPos", J, i)
                    Else
                        GD2("intlimNeg", J, i)
                    End If
                    numlow = New XFraction(J, 1)
                    numhigh = New XFraction(i, 1)
                End If
                If H = 2 Then
                    B = GD1("+-ran1-10")
                    c = GD1("ran1-6") - 1
                    ' Scaling B by c+1 makes the antiderivative coefficient a whole number. For
                    ' example, B=3 and c=2 give B=9, so 9x^3/3 = 3x^3.
                    B *= c + 1
                    If wr < 50 Then
                        GD2("intlimPos", J, i)
                    Else
                        GD2("intlimNeg", J, i)
                    End If

                    numlow = New XFraction(J, 1)
                    numhigh = New XFraction(i, 1)
                End If
                If H = 3 Or H = 4 Then
                    B = GD1("+-ran1-10")
                    ' Here c is -2 to -5 when GD1 gives 1 to 4, and B is scaled by c+1 as before.
                    ' For example, c=-3 and B=5 give B=-10, so -10x^-2/-2 = 5x^-2.
                    c = -GD1("ran1-4") - 1
                    B *= c + 1
                    If wr < 50 Then
                        GD2("intlimSPos", J, i)
                    Else
                        GD2("intlimSNeg", J, i)
                    End If
                    ' The limits are unit fractions 1/J and 1/i, with J feeding the upper limit.
                    ' When 0 < J < i, 1/J is the larger. A negative power evaluated at a unit
                    ' fraction gives an integer: 5x^-2 at 1/3 is 45.
                    numhigh = New XFraction(1, J)
                    numlow = New XFraction(1, i)
                End If
                If Between(H, 5, 7) Then
                    B = GD1("+-ran1-10")
                    GD2("fractindex", c, D)
                    If H = 6 Then caDisplayRoots = True
                    If H = 7 Then c = -c
                    ' Integrating x^(c/D) divides by (c+D)/D, so multiplying by c+D leaves an
                    ' integer coefficient. For example, c=1, D=2 and B=3 give B=9, so
                    ' 9x^(3/2)/(3/2) = 6x^(3/2).
                    B *= c + D
                    GD2("intlimSPos", J, i)

                    Call initpoly(N, "<x>")
                    Call appendpolyterm(N, B, c & "/" & D)
                    Call integrate(N)
                    ' N holds the same antiderivative with AllIndicesTimesN applied with D. It is
                    ' evaluated at the raw J and i, while the shown limits become J^D and i^D. For
                    ' example, 6x^(3/2) at 4 equals 6·2^3 = 48.
                    Call AllIndicesTimesN(N, D)

                    upperStr = evaluate(N, i & "/1", True)
                    lowerStr = evaluate(N, J & "/1", True)

                    ' The exponent result is converted back to Integer. After this line, J and i
                    ' are the displayed limits, not the values N was evaluated at.
                    J ^= D
                    i ^= D

                    numlow = New XFraction(J, 1)
                    numhigh = New XFraction(i, 1)

                End If

                Call initpoly(M, "<x>")
                If H <= 4 Then
                    Call appendpolyterm(M, B, c)
                Else
                    Call appendpolyterm(M, B, c & "/" & D)
                End If

                ' riStr has a space before the upper limit and goes before the integrand. rfStr
                ' goes after the closing bracket of the antiderivative.
                riStr = String.Format(MATlimits2, numlow.ToInline, " " & numhigh.ToInline)
                rfStr = String.Format(MATlimits2, numlow.ToInline, numhigh.ToInline)

                mStr = display(M)
                caDisplayRoots = False
                nStr = MATint2 & riStr & display(M) & " d<x> = "
                Call integrate(M)
                caDisplayRoots = False
                If Between(H, 1, 4) Then
                    ' For H 5 to 7 both were set from N above and are not overwritten here.
                    upperStr = evaluate(M, numhigh.n & "/" & numhigh.d, True)
                    lowerStr = evaluate(M, numlow.n & "/" & numlow.d, True)
                End If
                ' The answer chains the bracketed antiderivative, the two evaluated values as
                ' fractions, and their difference. The difference is computed from ToFraction of
                ' each string.
                nStr = nStr & MATlsq2 & display(M) & MATrsq2 & rfStr & "<cr> = (" & upperStr.AsFraction & ") <#minus> (" & lowerStr.AsFraction & ") = " & (upperStr.ToFraction - lowerStr.ToFraction).ToString(True)

                ' Answer space grows to six lines for H of 4 or more.
                mStr = MATint2 & riStr & mStr & " d<x>" & AnsSpace(If(H >= 4, mpAnswerOptions.mp6lineMedium, mpAnswerOptions.mp4lineMedium), If(H >= 4, True, False))
            End If

            If Between(wr, 61, 68) Or Between(wr, 71, 78) Then         'Integrals of quadratic fn
                H = wr Mod 10

                caDisplayReciprocals = True

                numlow = New XFraction(0, 1)
                numhigh = New XFraction(0, 1)

                q(qq, 0) = "Evaluate the following definite integrals:"

                Call initpoly(M, "<x>")
                If Between(H, 1, 2) Then
                    D = GD1("ran1-3") + 1
                    For e = 1 To D
                        B = GD1("+-ran1-10")
                        If H = 1 Then
                            c = GD1("ran1-5")
                        Else
                            ' Negative draws are pushed down by one, so c is -3 or -2 and never
                            ' -1. The line after then scales B by c+1, for example making B
                            ' negative when c is -2.
                            c = rand(-2, 3)
                            If c < 0 Then c -= 1
                        End If
                        B *= c + 1
                        Call appendpolyterm(M, B, c)
                    Next e
                    If D < 4 And CInt(GD1("50-50b")) = 1 Then         'May add constants 50-50 to 2nd order
                        B = GD1("+-ran1-10")
                        Call appendpolyterm(M, B, 0)
                    End If
                    M = polyNeaten(M)
                    mStr = display(M)
                    If wr < 70 Then
                        GD2("intlimPos", J, i)
                    Else
                        GD2("intlimNeg", J, i)
                    End If
                    numlow = New XFraction(J, 1)
                    numhigh = New XFraction(i, 1)
                End If
                'Higher order with integration by substitution.
                If Between(H, 3, 8) Then
                    If H = 3 Then
                        Call initpoly(N, "<x>")
                        B = 1
                        D = GD1("ran1-5")
                        Call appendpolyterm(N, B, D)

                        B = GD1("+-ran1-5")
                        c = GD1("ran1-5") - 1
                        ' After multiplying by x^D, a term's index is c+D, and integrating divides
                        ' by c+D+1. Pre-scaling B by that keeps the result whole. For example,
                        ' D=2, c=1 and B=3 give B=12, so 12x^3 integrates to 3x^4.
                        B *= c + D + 1
                        Call appendpolyterm(M, B, c)

                        B = GD1("+-ran1-5")
                        c = GD1("ran1-5") - 1
                        B *= c + D + 1
                        Call appendpolyterm(M, B, c)

                        M = polyNeaten(M)

                        mStr = display(N) & "(" & display(M) & ")"
                        ' M is replaced by the expanded product, so the code after the branches
                        ' integrates the product. mStr still holds the unexpanded N(M).
                        M = caMultPoly(N, M)
                        If wr < 70 Then
                            GD2("intlimPos", J, i)
                        Else
                            GD2("intlimNeg", J, i)
                        End If
                        numlow = New XFraction(J, 1)
                        numhigh = New XFraction(i, 1)
                    End If
                    If H = 4 Then
                        GD2("coprimeforlin2", B, c)
                        GD2("coprimeforlin2", D, e)
                        ' Unless B or D is exactly 3, the smaller of the two is tripled. This
                        ' makes B*D a multiple of 3.
                        If Not B = 3 And Not D = 3 Then
                            If B < D Then
                                B = 3 * B
                            Else
                                D = 3 * D
                            End If
                        End If

                        ' Math.Abs is needed because VB's Mod keeps the sign, so -3 Mod 2 is -1.
                        ' When exactly one of c*D and B*e is odd, factors of 2 are removed, at
                        ' most two each, from the even side. For example, B=1, e=3, c=2 and D=3
                        ' become c=1, giving 3+3=6.
                        If (Math.Abs(c * D) Mod 2 = 0 And Math.Abs(B * e) Mod 2 = 1) Then
                            ' Each halving runs only on an even value, so c/2 is exact when
                            ' converted back to Integer. The same holds for -4 Mod 2, which is 0.
                            If c Mod 2 = 0 Then c = c / 2
                            If c Mod 2 = 0 Then c = c / 2
                            If D Mod 2 = 0 Then D = D / 2
                            If D Mod 2 = 0 Then D = D / 2
                        ElseIf (Math.Abs(c * D) Mod 2 = 1 And Math.Abs(B * e) Mod 2 = 0) Then

                            If B Mod 2 = 0 Then B = B / 2
                            If B Mod 2 = 0 Then B = B / 2
                            If e Mod 2 = 0 Then e = e / 2
                            If e Mod 2 = 0 Then e = e / 2
                        End If

                        M = caL("<x>", B, c)
                        N = caL("<x>", D, e)

                        mStr = display(caPrd(M, N, "1", "1"))
                        M = caMultPoly(N, M)
                        If wr < 70 Then
                            GD2("intlimPos", J, i)
                        Else
                            GD2("intlimNeg", J, i)
                        End If

                        numlow = New XFraction(J, 1)
                        numhigh = New XFraction(i, 1)
                    End If

                    If H = 5 Then        'Direct square numerator
                        ' The coprime pairs serve as coefficients here, and the indices come from
                        ' rand(0, 4). M and N are each two-term, and their product replaces M.
                        GD2("coprimeforlin2", D, e)
                        GD2("coprimeforlin2", F, G)

                        B = rand(0, 4)
                        Call appendpolyterm(M, D, B)
                        c = rand(0, 4)
                        Call appendpolyterm(M, e, c)
                        M = polyNeaten(M)

                        Call initpoly(N, "<x>")
                        B = rand(0, 4)
                        Call appendpolyterm(N, F, B)
                        c = rand(0, 4)
                        Call appendpolyterm(N, G, c)
                        N = polyNeaten(N)

                        mStr = display(caPrd(M, N, "1", "1"))
                        M = caMultPoly(N, M)
                        If wr < 70 Then
                            GD2("intlimPos", J, i)
                        Else
                            GD2("intlimNeg", J, i)
                        End If

                        numlow = New XFraction(J, 1)
                        numhigh = New XFraction(i, 1)

                    End If

                    ' M keeps only the two scaled terms. O, shown over N as a fraction, reduces to
                    ' M, so the integration after the branches uses M directly.
                    If H = 7 Then       'Does a linear fn generate a quadratic integrate and substitute numer as u
                        Call initpoly(N, "<x>")
                        D = 1
                        e = GD1("ran1-5")
                        Call appendpolyterm(N, D, e)

                        B = GD1("+-ran1-5")
                        c = GD1("ran1-5")
                        B *= c + 1
                        Call appendpolyterm(M, B, c)

                        B = GD1("+-ran1-5")
                        c = GD1("ran1-5")
                        B *= c + 1
                        Call appendpolyterm(M, B, c)
                        M = polyNeaten(M)

                        O = caMultPoly(N, M)
                        mStr = FractBig(display(O), display(N))
                        If wr < 70 Then
                            GD2("intlimPos", J, i)
                        Else
                            GD2("intlimNeg", J, i)
                        End If

                        numlow = New XFraction(J, 1)
                        numhigh = New XFraction(i, 1)
                    End If
                End If

                'remember wr 71 to 78 goes to negative

                riStr = String.Format(MATlimits2, numlow.ToInline, " " & numhigh.ToInline)
                ' The same limit strings are built as in the linear definite band. Here both
                ' limits are always evaluated from the integrated M.
                rfStr = String.Format(MATlimits2, numlow.ToInline, numhigh.ToInline)

                caDisplayRoots = False
                nStr = MATint2 & riStr & display(M) & " d<x> = "
                Call integrate(M)
                caDisplayRoots = False
                upperStr = evaluate(M, numhigh.n & "/" & numhigh.d, True)
                lowerStr = evaluate(M, numlow.n & "/" & numlow.d, True)
                nStr = nStr & MATlsq2 & display(M) & MATrsq2 & rfStr & "<cr> = (" & upperStr.AsFraction & ") <#minus> (" & lowerStr.AsFraction & ") = " & (upperStr.ToFraction - lowerStr.ToFraction).ToString(True)

                mStr = MATint2 & riStr & mStr & " d<x>" & AnsSpace(If(H >= 4, mpAnswerOptions.mp6lineMedium, mpAnswerOptions.mp4lineMedium), If(H >= 4, True, False))

            End If

            ' The question and answer are written into column A of row qq, while q(qq, 0) holds
            ' the heading. mStr and nStr are declared outside the loop, so a wr outside every band
            ' leaves the previous values.
            q(qq, A) = mStr
            an(qq, A) = nStr
        Next A
    End Sub

End Module
