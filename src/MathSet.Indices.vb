' Generates exercises on the laws of indices, one item per pass of the loop over a from 1 to
' qsect. Each pass calls GetQ(a), then branches on wr to build an expression in q(qq, a) and its
' simplified result in an(qq, a). The wr ranges form groups: powers of letters with whole-number
' indices (1–35), solving for an unknown index (41–45), negative indices (61–69) and fractional
' indices (81–86). Each answer is computed from the same random exponents and coefficients that
' build the question, and many questions are built backwards from the intended answer so that the
' result comes out exact.
Imports System.Math

Partial Module MathSet

    Sub indices1()
        '********************************************************************
        '                 Terms to Powers 
        '********************************************************************
        Dim a, b, c, d, e, f, g, h, i, j, m As Integer, st, stt, k As String
        '
        For a = 1 To qsect
            ' GetQ(a) runs before any test on wr in this pass, so every branch below depends on it
            ' being called first.
            GetQ(a)
            '------------------------------------------------------------------
            st = ""
            ' Only these ranges draw the letter st and the exponent pair c, d here; the solve and
            ' fractional-index groups set their own st and numbers further down.
            If wr.Between(1, 39) Or wr.Between(61, 80) Then
                q(qq, 0) = TxSimplify
                st = RanLetter()
                ' The power-of-a-power cases take their pair from a different key than the product
                ' and quotient cases.
                If wr = 4 Or wr = 14 Then GD2("pair2-10", c, d) Else GD2("pairdiff1-10", c, d)
            End If
            '
            If wr = 1 Or wr = 11 Then
                ' stt starts with one copy of st and the loop appends c more, so it holds c + 1
                ' factors; with c = 3 the product has four copies and the answer index is 4.
                stt = st
                c = GD1("ran1-4")
                For b = 1 To c
                    stt &= " <#times> " & st
                Next
                If wr = 1 Then
                    q(qq, a) = stt
                    an(qq, a) = T1(1, st, c + 1)
                Else
                    q(qq, a) = FractBig(1, stt)
                    ' For wr = 11 the same product is passed to FractBig with 1, and the answer
                    ' index is the negative count, e.g. c = 2 gives three factors and index −3.
                    an(qq, a) = T1(1, st, -c - 1)
                End If
            End If
            If wr.Between(12, 15) Then
                ' The low two bits of m choose which signs flip: m = 1 negates c, m = 2 negates d,
                ' m = 3 negates both.
                m = GD1("ran1-3")
                If m And 1 Then c = -c
                If m And 2 Then d = -d
            End If
            If wr = 2 Or wr = 12 Then
                q(qq, a) = T1(1, st, c) & " <#times> " & T1(1, st, d)
                an(qq, a) = T1(1, st, c + d)
                '
            End If
            If wr = 3 Or wr = 13 Then
                ' The dividend is built with index c + d so that dividing by index d leaves
                ' exactly c; with c = 2 and d = 3 the question has indices 5 and 3 and the answer
                ' index is 2.
                q(qq, a) = T1(1, st, c + d) & Divide & T1(1, st, d)
                an(qq, a) = T1(1, st, c)
            End If
            If wr = 4 Or wr = 14 Then
                q(qq, a) = "(" & T1(1, st, c) & ")" & ix(d)
                an(qq, a) = T1(1, st, c * d)
            End If
            If wr = 5 Or wr = 15 Then
                ' Worked case for the first layout: c = 2, d = 3, e = 4 gives indices 2 and 3 over
                ' 4, and the answer index is 2 + 3 − 4 = 1.
                e = Ran(1, c + d - 1)
                If Flip0101() Then
                    q(qq, a) = FractBig(T1(1, st, c) & " <#times> " & T1(1, st, d), T1(1, st, e))
                    an(qq, a) = T1(1, st, c + d - e)
                Else
                    If wr = 5 Then
                        ' For wr = 5 the numerator index is c + d + e, so dividing by indices d
                        ' and e leaves c.
                        q(qq, a) = FractBig(T1(1, st, c + d + e), T1(1, st, d) & " <#times> " & T1(1, st, e))
                        an(qq, a) = T1(1, st, c)
                    Else
                        ' For wr = 15 the numerator keeps index c, so the answer index c − d − e
                        ' can be negative.
                        q(qq, a) = FractBig(T1(1, st, c), T1(1, st, d) & " <#times> " & T1(1, st, e))
                        an(qq, a) = T1(1, st, c - d - e)
                    End If
                End If
            End If
            ' Every wr from 1 to 20 gets the short answer space appended after its expression.
            If wr.Between(1, 20) Then
                q(qq, a) &= AnsSpace(mpAnswerOptions.mpShortAnswer, True)
            End If
            If wr.Between(21, 30) Then
                If wr = 21 Then
                    GD2("coprime2-6", g, h)
                    q(qq, a) = T1(g, st, c) & " <#times> " & T1(h, st, d)
                    an(qq, a) = T1(g * h, st, c + d)
                End If
                If wr = 22 Then
                    GD2("coprime2-6", g, h)
                    q(qq, a) = FractBig(T1(g * h, st, c + d), T1(h, st, d))
                    an(qq, a) = T1(g, st, c)
                End If
                If wr = 23 Then
                    g = GD1("ran1-4") + 1
                    h = Flip0101() + 3
                    q(qq, a) = "(" & T1(g, st, c) & ")" & ix(h)
                    ' Both the coefficient and the index are raised by h: g = 3, h = 3, c = 2
                    ' gives (3 with index 2) cubed, answer coefficient 27 and index 6.
                    an(qq, a) = T1(g ^ h, st, c * h)
                End If
                If wr = 24 Then
                    g = GD1("ran1-4") + 1
                    h = Flip0101() + 3
                    i = rand(1, 4, "m")
                    q(qq, a) = "(" & T1(g, st, c) & ")" & ix(h) & " <#times> " & T1(i, st, d)
                    ' Worked case: g = 2, h = 4, c = 1, i = 5, d = 2 gives coefficient 16 × 5 = 80
                    ' and index 4 + 2 = 6.
                    an(qq, a) = T1(g ^ h * i, st, c * h + d)

                End If
                If wr = 25 Then
                    g = GD1("ran1-4") + 1
                    h = Flip0101() + 3
                    ' The answer coefficient is g ^ h / i and the answer index is c * h − j; e.g.
                    ' g = 2, h = 3, i = 4 gives coefficient 2.
                    i = RanFactor(g ^ h, True)
                    j = Ran(1, c * h)
                    q(qq, a) = FractBig("(" & T1(g, st, c) & ")" & ix(h), T1(i, st, j))
                    an(qq, a) = T1(g ^ h / i, st, c * h - j)
                End If

                If wr = 26 Then
                    GD3("triple100", g, h, i)
                    j = GD1("ran1-10")
                    q(qq, a) = T1(g, st, c) & " <#times> " & T1(h, st, d) & " <#times> " & T1(i, st, j)
                    an(qq, a) = T1(g * h * i, st, c + d + j)
                End If
                If wr = 27 Then
                    GD3("triple100", g, h, i)
                    j = Ran(1, c + d)
                    m = RanFactor(i, True)
                    ' The two numerator coefficients g * m and h * i / m multiply to g * h * i, so
                    ' dividing by i leaves g * h; e.g. g = 2, h = 3, i = 6, m = 2 gives 4 × 9 =
                    ' 36, and 36 / 6 = 6.
                    q(qq, a) = FractBig(T1(g * m, st, c) & " <#times> " & T1(h * i / m, st, d), T1(i, st, j))
                    an(qq, a) = T1(g * h, st, c + d - j)
                End If
                If wr = 28 Then
                    GD2("coprime2-6", g, h)
                    i = GD1("ran1-10")
                    j = GD1("ran1-10b")
                    ' The second term's coefficient gets a random sign before both the question
                    ' and the answer are built, so the two stay consistent.
                    h = If(Flip0101(), h, -h)
                    q(qq, a) = T1(i, st, j) & "(" & T1(g, st, c) & T2(h, st, d) & ")"
                    ' Multiplying out the bracket adds j to each index and multiplies each
                    ' coefficient by i: i = 4, j = 1, g = 2, c = 2, h = −3, d = 1 gives
                    ' coefficient 8 with index 3 and coefficient −12 with index 2.
                    an(qq, a) = T1(g * i, st, c + j) & T2(h * i, st, d + j)
                End If
                If wr = 29 Then
                    GD2("coprime2-6", g, h)
                    i = GD1("ran1-10")
                    j = GD1("ran1-5")
                    h = If(Flip0101(), h, -h)
                    ' This reverses case 28: the expanded terms carry indices c + j and d + j, so
                    ' dividing by i with index j leaves the bracket g, c and h, d.
                    q(qq, a) = FractBig(T1(g * i, st, c + j) & T2(h * i, st, d + j), T1(i, st, j))
                    an(qq, a) = T1(g, st, c) & T2(h, st, d)
                End If
                q(qq, a) &= AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
            End If
            '
            If wr.Between(31, 35) Then
                ' k is a second letter; each letter's indices are added, subtracted or multiplied
                ' on their own.
                k = RanLetter()
                If wr = 31 Then
                    GD2("pair1-10", e, f)
                    GD2("coprime2-6", g, h)
                    q(qq, a) = g & st & ix(c) & k & ix(d) & " <#times> " & h & st & ix(e) & k & ix(f)
                    ' Coefficients multiply and each letter's indices add: g = 2, h = 3 gives
                    ' coefficient 6, with indices c + e and d + f.
                    an(qq, a) = g * h & st & ix(c + e) & k & ix(d + f)
                End If
                If wr = 32 Then
                    GD2("pair1-10", e, f)
                    GD2("coprime2-6", g, h)
                    q(qq, a) = FractBig(g * h & st & ix(c + e) & k & ix(d + f), h & st & ix(e) & k & ix(f))
                    an(qq, a) = g & st & ix(c) & k & ix(d)
                End If
                If wr = 33 Then
                    g = GD1("ran1-4") + 1
                    h = Flip0101() + 3
                    q(qq, a) = "(" & g & st & ix(c) & k & ix(d) & ")" & ix(h)
                    ' Raising the bracket to h multiplies both letters' indices by h and raises g
                    ' to h.
                    an(qq, a) = (g) ^ (h) & st & ix(c * h) & k & ix(d * h)
                End If
                q(qq, a) &= AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
            End If

            '********************************************************************
            '                 Solve for an index 
            '********************************************************************
            '
            If wr.Between(41, 45) Then
                q(qq, 0) = TxSolve
                st = "<x>"
                g = GD1("ran1-4") + 1
                If wr = 41 Then
                    h = Flip0101() + 3
                    ' The right side is g raised to h, so the answer is h; g = 3, h = 4 gives 81
                    ' and x = 4.
                    q(qq, a) = ix(g, st) & Eq & (g) ^ h
                    an(qq, a) = st & Eq & h
                End If
                If wr = 42 Then
                    q(qq, a) = ix(g, st) & " = 1"
                    an(qq, a) = st & " = 0"
                End If
                If wr = 43 Then
                    h = GD1("ran1-3")
                    ' The right side is 1 over g ^ h, so the solution is −h.
                    q(qq, a) = ix(g, st) & Eq & fract(1, g ^ h)
                    an(qq, a) = st & " = <#minus>" & h
                End If
                If wr = 44 Then
                    h = Flip0101() + 3
                    ' The base g ^ h must be raised to 1/h to give g; g = 2, h = 3 gives base 8
                    ' and x = 1/3.
                    q(qq, a) = ix(g ^ h, st) & Eq & g
                    an(qq, a) = st & Eq & fract(1, h)
                End If
                If wr = 45 Then
                    h = Flip0101() + 3
                    ' The same base with 1/g on the right gives the solution −1/h.
                    q(qq, a) = ix(g ^ h, st) & Eq & fract(1, g)
                    an(qq, a) = st & " = <#minus>" & fract(1, h)
                End If
                ' When optWorkingSpace is positive, a new line beginning with st and Eq is added
                ' before the answer space.
                q(qq, a) &= If(optWorkingSpace > 0, NL & st & Eq, "") & AnsSpace(mpAnswerOptions.mpShortAnswer, False)
            End If
            '********************************************************************
            '                 Negative Indices 
            '********************************************************************
            '
            If wr.Between(61, 70) Then
                ' The signs of c and d flip by the bits of m, in the same way as in the 12–15
                ' branch.
                m = GD1("ran1-3")
                If m And 1 Then c = -c
                If m And 2 Then d = -d
                If wr = 61 Then
                    GD2("coprime2-6", g, h)
                    q(qq, a) = T1(g, st, c) & " <#times> " & T1(h, st, d)
                    an(qq, a) = T1(g * h, st, c + d)

                End If
                If wr = 62 Then
                    GD2("coprime2-6", g, h)
                    q(qq, a) = FractBig(T1(g * h, st, c), T1(h, st, d))
                    an(qq, a) = T1(g, st, c - d)
                End If
                If wr = 63 Then
                    g = GD1("ran1-4") + 1
                    h = Flip0101() + 3
                    ' Exactly one of the two indices is forced negative: either the outer power h,
                    ' or the inner index c through −Abs(c).
                    If Flip0101b() Then h = -h Else c = -Abs(c)
                    q(qq, a) = "(" & T1(g, st, c) & ")" & ix(h)
                    ' With a negative h the coefficient becomes 1 over g ^ −h, held as an
                    ' XFraction; g = 2, h = −3, c = 2 gives coefficient 1/8 and index −6.
                    an(qq, a) = If(h > 0, T1(g ^ h, st, c * h), T1(New XFraction(1, CLng(g ^ -h)).ToCoeff(False), st, c * h))
                End If
                If wr = 64 Then
                    g = GD1("ran1-4") + 1
                    h = Flip0101() + 3
                    If Flip0101b() Then h = -h Else c = -Abs(c)
                    i = rand(1, 4, "m")
                    q(qq, a) = "(" & T1(g, st, c) & ")" & ix(h) & " <#times> " & T1(i, st, d)
                    ' For negative h the coefficient is i over g ^ |h|, and the index is c * h + d
                    ' in both cases.
                    an(qq, a) = If(h > 0, T1(g ^ h * i, st, c * h + d), T1(New XFraction(i, CLng(g ^ Abs(h))).ToCoeff(False), st, c * h + d))

                End If
                If wr = 65 Then
                    g = GD1("ran1-4") + 1
                    h = Flip0101() + 3
                    If Flip0101b() Then h = -h
                    i = RanFactor(g ^ h, True)
                    q(qq, a) = FractBig("(" & T1(g, st, c) & ")" & ix(h), T1(i, st, d))
                    ' For negative h the answer coefficient is 1 over g ^ −h * i, and the index c
                    ' * h − d is shared by both branches.
                    an(qq, a) = If(h > 0, T1(g ^ h / i, st, c * h - d), T1(New XFraction(1, CLng(g ^ -h * i)).ToCoeff(False), st, c * h - d))
                End If
                If wr = 66 Then
                    GD3("triple100", g, h, i)
                    j = GD1("ran1-10")
                    If Flip0101b() Then j = -j
                    q(qq, a) = T1(g, st, c) & " <#times> " & T1(h, st, d) & " <#times> " & T1(i, st, j)
                    an(qq, a) = T1(g * h * i, st, c + d + j)
                End If
                If wr = 67 Then
                    GD3("triple100", g, h, i)
                    j = GD1("ran1-10")
                    If Flip0101b() Then j = -j
                    m = RanFactor(i, True)
                    ' As in case 27, the factor m splits i across the numerator terms so that
                    ' dividing by i leaves g * h; j can be negative here.
                    q(qq, a) = FractBig(T1(g * m, st, c) & " <#times> " & T1(h * i / m, st, d), T1(i, st, j))
                    an(qq, a) = T1(g * h, st, c + d - j)
                End If
                If wr = 68 Then
                    GD2("coprime2-6", g, h)
                    i = GD1("ran1-10")
                    j = GD1("ran1-10b")
                    If Flip0101b() Then j = -j
                    h = If(Flip0101(), h, -h)
                    q(qq, a) = T1(i, st, j) & "(" & T1(g, st, c) & T2(h, st, d) & ")"
                    an(qq, a) = T1(g * i, st, c + j) & T2(h * i, st, d + j)
                End If
                If wr = 69 Then
                    GD2("coprime2-6", g, h)
                    i = GD1("ran1-10")
                    j = GD1("ran1-5")
                    If Flip0101b() Then j = -j
                    h = If(Flip0101(), h, -h)
                    ' Unlike case 29, the numerator indices are c and d without j, so subtracting
                    ' j gives the answer indices; c = 3, j = −2 gives 5.
                    q(qq, a) = FractBig(T1(g * i, st, c) & T2(h * i, st, d), T1(i, st, j))
                    an(qq, a) = T1(g, st, c - j) & T2(h, st, d - j)
                End If
                q(qq, a) &= AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
            End If
            If wr.Between(81, 90) Then
                '********************************************************************
                '                Fraction index 
                '********************************************************************
                q(qq, 0) = TxSimplify
                st = RanLetter()

                'work out the fraction
                c = rand(2, 6, "") 'denominator from 2:6
                d = Ran(1, c - 1) 'if these are compefteley random answers can be in indices ..-5,-4,-3,...6,7,8...
                e = Ran(2, 2 * c - 1)

                ' index1 is d/c and index2 is e/c; with c = 4, d = 1 and e = 6 their sum is 7/4.
                Dim index1 As New XFraction(d, CLng(c))
                Dim index2 As New XFraction(e, CLng(c))
                If wr = 81 Then
                    q(qq, a) = st & ix(index1) & " <#times> " & st & ix(index2)
                    an(qq, a) = st & ix(index1 + index2)
                End If
                If wr = 82 Then
                    q(qq, a) = st & ix(index1) & Divide & st & ix(index2)
                    ' When the two indices are equal, the difference is zero and " = 1" is added
                    ' to the answer.
                    an(qq, a) = st & ix(index1 - index2) & If(index1 - index2 = New XFraction(0, 1), " = 1", "")
                End If
                If wr = 83 Then
                    ' index1 was already built from the old c, so only the base index grows: c = 3
                    ' scaled by 2 gives 6, and 6 × 2/3 = 4.
                    c = c * rand(1, 3, "")
                    q(qq, a) = "(" & st & ix(c) & ")" & ix(index1)
                    an(qq, a) = st & ix(c * index1)
                End If

                If wr = 85 Then
                    index1 = index1.Simplify
                    index2 = index2.Simplify
                    Dim index3 = (index1 + index2).Simplify
                    q(qq, a) = index1.IndexToSurd(st) & " <#times> " & index2.IndexToSurd(st)
                    ' The surd form of the sum is added only when its simplified denominator is
                    ' not 1.
                    an(qq, a) = st & ix(index1) & " <#times> " & st & ix(index2) & Eq & st & ix(index3) & If(index3.d = 1, "", Eq & index3.IndexToSurd(st))

                End If
                If wr = 86 Then
                    index1 = index1.Simplify
                    index2 = index2.Simplify
                    ' The swap puts the larger index first, so the difference is never negative;
                    ' 3/4 and 1/4 give 1/2.
                    If index1 < index2 Then Swap(index1, index2)
                    Dim index3 = (index1 - index2).Simplify
                    q(qq, a) = FractBig(index1.IndexToSurd(st), index2.IndexToSurd(st))
                    ' A whole-number difference gets " = 1" only when it is zero; otherwise the
                    ' surd form follows.
                    an(qq, a) = st & ix(index1) & Divide & st & ix(index2) & Eq & st & ix(index3) & If(index3.d = 1, If(index3.n = 0, " = 1", ""), Eq & index3.IndexToSurd(st))
                End If

                q(qq, a) &= AnsSpace(mpAnswerOptions.mpShortAnswer, True)

            End If

        Next


    End Sub

    '

End Module
