' Builds worksheet questions and model answers for expanding brackets and for factorising,
' including "find two numbers" puzzles. Each public sub loops over qsect questions, calls GetQ for
' each, and then uses the case number wr to choose a question pattern. It draws random
' coefficients with GD1, GD2, rand and the Flip helpers. The question text goes into q(qq, ques)
' and the answer into an(qq, ques), with column 0 holding the section heading. Both strings are
' built from the same drawn coefficients, so the answer is the algebraic expansion or
' factorisation of the question.
Partial Module MathSet

    ' ======= Shared variables used for questions and answers (may be useful but can cause complications)



#Region "Expanding"
    ''' <summary>
    ''' Expands products of brackets. Bands of wr draw the coefficients first: 1–3 use a root pair
    ''' with random signs, and 4–10 and 21–30 use two coprime pairs. A later wr test then builds the
    ''' bracketed product and its collected expansion. In each expression T1 writes the first term
    ''' and T2 writes every following term.
    ''' </summary>
    Public Sub expand3()
        ' (1+2x)(2+3y)
        ' (a +bx )(c+dx )        
        ' pattern added ' (a+bx )(  a+cx )   special case a(1+2x)(1+y)
        Dim ques, b, c, d, e, f, g As Integer
        Dim v1, v2 As String
        ' The heading is written once into column 0, before any question is generated.
        q(qq, 0) = TxMultiplyOutSimplify
        For ques = 1 To qsect
            GetQ(ques)
            v1 = RanLetter()
            v2 = RanLetter()
            ' Sorting the letters puts v1 first, so the cross term is always written v1 then v2
            ' (for example xy, never yx).
            If v1 > v2 Then Swap(v1, v2)

            If wr.Between(1, 3) Then
                GD2("quadroots1-10notR", b, c)
                ' Case 0 leaves both values positive. The other three cases give every sign
                ' combination of the pair.
                Select Case rand(0, 3)
                    Case 1 : b = -b
                    Case 2 : c = -c
                    Case 3 : b = -b : c = -c
                End Select
            End If

            If wr.Between(4, 10) Then
                GD2("coprime10", b, c)
                ' The swap lets either member of the coprime pair lead the bracket. Flip0101a and
                ' Flip0101b make the second coefficient of each bracket negative independently.
                If Flip0101() Then Swap(b, c)
                If Flip0101a() Then c = -c
                GD2("coprime10", d, e)
                If Flip0101() Then Swap(d, e)
                If Flip0101b() Then e = -e
            End If

            If wr.Between(21, 30) Then
                GD2("coprime10", b, c)
                If Flip0101a() Then c = -c
                GD2("coprime10", d, e)
                If Flip0101b() Then e = -e
            End If

            If wr = 1 Then
                ' (x+by)(x+cy) = x² + (b+c)xy + bcy². With b=2 and c=-5 the answer is x² - 3xy -
                ' 10y².
                q(qq, ques) = "(" & T1(1, v1) & T2(b, v2) & ")(" & T1(1, v1) & T2(c, v2) & ")"
                an(qq, ques) = T1(1, v1, 2) & T2(b + c, v1 + v2) & T2(b * c, v2, 2)
            End If

            If wr = 2 Then
                q(qq, ques) = "(" & T1(1, v1) & T2(b, v2) & ")" & ix(2)
                ' For a squared bracket the middle coefficient is 2b and the last is b². With b=-3
                ' this gives x² - 6xy + 9y².
                an(qq, ques) = T1(1, v1, 2) & T2(2 * b, v1 + v2) & T2(b * b, v2, 2)
            End If

            If wr = 3 Then
                q(qq, ques) = "(" & T1(1, v1) & T2(b, v2) & ")(" & T1(1, v1) & T2(-b, v2) & ")"
                ' The bracket signs are opposite, so the cross terms cancel and only x² - b²y²
                ' remains.
                an(qq, ques) = T1(1, v1, 2) & T2(-b * b, v2, 2)
            End If

            If wr = 4 Then
                ' If the first coefficient drawn is 1, the swap moves the other value into the
                ' leading position.
                If b = 1 Then Swap(b, c)
                q(qq, ques) = "(" & T1(b, v1) & T2(c, v2) & ")(" & T1(d, v1) & T2(e, v2) & ")"
                ' Worked case: b=2, c=3, d=1, e=-5 gives 2x² + (2·-5 + 3·1)xy - 15y², that is 2x²
                ' - 7xy - 15y².
                an(qq, ques) = T1(b * d, v1, 2) & T2(b * e + c * d, v1 + v2) & T2(c * e, v2, 2)
            End If

            If wr = 5 Then
                If b = 1 Then Swap(b, c)
                q(qq, ques) = "(" & T1(b, v1) & T2(c, v2) & ")" & ix(2)
                an(qq, ques) = T1(b * b, v1, 2) & T2(2 * b * c, v1 + v2) & T2(c * c, v2, 2)
            End If

            If wr = 6 Then
                If b = 1 Then Swap(b, c)
                q(qq, ques) = "(" & T1(b, v1) & T2(c, v2) & ")(" & T1(b, v1) & T2(-c, v2) & ")"
                an(qq, ques) = T1(b * b, v1, 2) & T2(-c * c, v2, 2)
            End If

            If wr = 7 Then
                If b = 1 Then Swap(b, c)
                ' The common letter outside the brackets raises every term by one degree in that
                ' letter. With v1 outside, the terms become v1³, v1²v2 and v1v2².
                If Flip0101c() Then
                    q(qq, ques) = v1 & "(" & T1(b, v1) & T2(c, v2) & ")(" & T1(d, v1) & T2(e, v2) & ")"
                    an(qq, ques) = T1(b * d, v1, 3) & T2(b * e + c * d, v1 + ix(2) + v2) & T2(c * e, v1 + v2 + ix(2))
                Else
                    q(qq, ques) = v2 & "(" & T1(b, v1) & T2(c, v2) & ")(" & T1(d, v1) & T2(e, v2) & ")"
                    ' With v2 outside, the v2 power rises instead, and the last term becomes v2³.
                    an(qq, ques) = T1(b * d, v1 + ix(2) + v2) & T2(b * e + c * d, v1 + v2 + ix(2)) & T2(c * e, v2, 3)
                End If
            End If

            If wr = 8 Then
                If b = 1 Then Swap(b, c)
                ' The constant f in the second bracket adds two linear terms, b·f in v1 and c·f in
                ' v2, after the three quadratic terms.
                f = GD1("+-ran1-10")
                q(qq, ques) = "(" & T1(b, v1) & T2(c, v2) & ")(" & T1(d, v1) & T2(e, v2) & T2(f) & ")"
                an(qq, ques) = T1(b * d, v1, 2) & T2(b * e + c * d, v1 + v2) & T2(c * e, v2, 2) & _
                        T2(b * f, v1) & T2(c * f, v2)
            End If

            If wr = 9 Then
                If b = 1 Then Swap(b, c)
                f = GD1("+-ran1-10") : g = GD1("+-ran1-10")
                ' Both brackets carry constants (g and f). Collecting gives six terms: three
                ' quadratic terms, two linear terms b·f + d·g and c·f + e·g, and the constant f·g.
                q(qq, ques) = "(" & T1(b, v1) & T2(c, v2) & T2(g) & ")(" & T1(d, v1) & T2(e, v2) & T2(f) & ")"
                an(qq, ques) = T1(b * d, v1, 2) & T2(b * e + c * d, v1 + v2) & T2(c * e, v2, 2) & _
                        T2(b * f + d * g, v1) & T2(c * f + e * g, v2) & T2(f * g)
            End If

            ' *************** simple quadratics

            If wr = 21 Then
                ' Cases 21–26 use one letter, with c and e as constants and a numeric factor f in
                ' front of the brackets. Even cases make f negative, and because rand(1, 10) can
                ' return 1, f can be -1.
                f = rand(2, 10)
                q(qq, ques) = T1(f, "(") & T1(b, v1) & T2(c) & ")(" & T1(d, v1) & T2(e) & ")"
                ' Each coefficient is scaled by f. For f=3, b=2, c=1, d=1, e=-4 the product is
                ' 3(2x+1)(x-4) = 6x² - 21x - 12.
                an(qq, ques) = T1(f * b * d, v1, 2) & T2(f * (b * e + c * d), v1) & T2(f * c * e)
            End If

            If wr = 22 Then
                f = -rand(1, 10)
                q(qq, ques) = T1(f, "(") & T1(b, v1) & T2(c) & ")(" & T1(d, v1) & T2(e) & ")"
                an(qq, ques) = T1(f * b * d, v1, 2) & T2(f * (b * e + c * d), v1) & T2(f * c * e)
            End If

            If wr = 23 Then
                f = rand(2, 10)
                ' The squared bracket gives the terms f·b², 2f·b·c and f·c².
                q(qq, ques) = T1(f, "(") & T1(b, v1) & T2(c) & ix(")", 2)
                an(qq, ques) = T1(f * b * b, v1, 2) & T2(f * 2 * b * c, v1) & T2(f * c * c)
            End If

            If wr = 24 Then
                f = -rand(1, 10)
                q(qq, ques) = T1(f, "(") & T1(b, v1) & T2(c) & ix(")", 2)
                an(qq, ques) = T1(f * b * b, v1, 2) & T2(f * 2 * b * c, v1) & T2(f * c * c)
            End If

            If wr = 25 Then
                f = rand(2, 10)
                q(qq, ques) = T1(f, "(") & T1(b, v1) & T2(c) & ")(" & T1(d, v1) & T2(e) & ")"
                an(qq, ques) = T1(f * b * d, v1, 2) & T2(f * (b * e + c * d), v1) & T2(f * c * e)
            End If

            If wr = 26 Then
                f = -rand(1, 10)
                q(qq, ques) = T1(f, "(") & T1(b, v1) & T2(c) & ")(" & T1(d, v1) & T2(e) & ")"
                an(qq, ques) = T1(f * b * d, v1, 2) & T2(f * (b * e + c * d), v1) & T2(f * c * e)
            End If

            ' Every question gets the same long answer space, whatever its case.
            q(qq, ques) = q(qq, ques) & AnsSpace(mpAnswerOptions.mp4lineLong)

        Next ques
    End Sub
#End Region

#Region "Factorise and L.C.M."
    ''' <summary>
    ''' The reverse of expand3. The factorised form becomes the answer and the expanded form becomes
    ''' the question. Cases 21–25 instead ask for two numbers with a given sum and product.
    ''' </summary>
    Public Sub factor2()
        ' a(bx+c) are variables reused randomly 
        ' pair s -9 to 9 example a(2x+y)(3x+4y)
        ' pair p -9 to 9 example a(2x-y)(3x+4y)
        ' pair n -9 to 9 example a(2x+y)(3x-4y)
        ' both m -9 to 9 example a(2x-y)(3x-4y)
        ' coprime2-10 first coefficient always one example (2x+y)(x-4y)
        ' coprimeforquads stage 1 example (-2x+y)(-3x-5y)   stage 2 remove minus signs that are not needed
        ' coprimeforquads full
        ' example simple quadratics +-6x +-4y   ,remove minus signs
        Dim ques, b As Integer, c As Integer, d As Integer, e As Integer, a4, g As Integer, h As Integer
        Dim v1 As String = "", v2 As String = ""

        For ques = 1 To qsect
            GetQ(ques)
            If ques = 1 Then
                ' The heading is chosen only from the wr seen on the first question of the
                ' section.
                If wr.Between(1, 20) Then q(qq, 0) = "Factorise the following:"
                If wr.Between(21, 30) Then q(qq, 0) = "Find two numbers that:"
            End If

            If wr = 21 Then
                GD2("quadroots1-10notR", b, c)
                an(qq, ques) = f(b) & " and " & f(c)
                ' The answer lists the two numbers. The question gives their sum and product, for
                ' example -3 and 5 give "add to 2, multiply to -15".
                q(qq, ques) = "add to " & f(b + c) & ", multiply to " & f(b * c) & ""
            End If
            If wr = 22 Then
                GD2("quadroots1-10notR", b, c)
                b = -b : c = -c
                an(qq, ques) = f(b) & " and " & f(c)
                q(qq, ques) = "add to " & f(b + c) & ", multiply to " & f(b * c) & ""
            End If
            If wr = 23 Then
                GD2("quadroots1-10notR", b, c)
                b = -b : c = c
                an(qq, ques) = f(b) & " and " & f(c)
                q(qq, ques) = "add to " & f(b + c) & ", multiply to " & f(b * c) & ""
            End If
            If wr = 24 Then
                GD2("quadroots1-10notR", b, c)
                b = b : c = -c
                an(qq, ques) = f(b) & " and " & f(c)
                q(qq, ques) = "add to " & f(b + c) & ", multiply to " & f(b * c) & ""
            End If
            If wr = 25 Then
                ' This case uses a root range that can include 0, and the signs from "+-pair" are
                ' multiplied in separately.
                GD2("quadroots0-10all", b, c)
                GD2("+-pair", g, h)
                b = b * g : c = c * h
                an(qq, ques) = f(b) & " and " & f(c)
                q(qq, ques) = "add to " & f(b + c) & ", multiply to " & f(b * c) & ""
            End If

            ' Letters are drawn only for the algebraic cases 1–20. The puzzle cases 21–25 need no
            ' variables.
            If wr.Between(1, 20) Then
                v1 = RanLetter()
                v2 = RanLetter()
                If v1 > v2 Then Swap(v1, v2)
            End If

            If wr = 1 Then
                b = GD1("+-ran1-10")
                an(qq, ques) = v1 & "(" & v1 & T2(b) & ")"
                ' x² + bx factorises as x(x+b).
                q(qq, ques) = ix(v1, 2) & T2(b, v1)
            End If

            If wr = 2 Then
                GD2("quadroots1-10notR", b, c)
                an(qq, ques) = "(" & v1 & T2(b) & ")(" & v1 & T2(c) & ")"
                ' The monic quadratic is built from its roots. For b=2 and c=-5 the question is x²
                ' - 3x - 10 and the answer is (x+2)(x-5).
                q(qq, ques) = ix(v1, 2) & T2(b + c, v1) & T2(b * c)
            End If
            If wr = 3 Then
                GD2("quadroots1-10notR", b, c)
                b = -b : c = -c
                an(qq, ques) = "(" & v1 & T2(b) & ")(" & v1 & T2(c) & ")"
                q(qq, ques) = ix(v1, 2) & T2(b + c, v1) & T2(b * c)
            End If

            If wr = 4 Then
                GD2("quadroots1-10notR", b, c)
                ' Exactly one root is negated, so the constant term b·c is negative.
                If Flip0101() Then
                    b = -b
                Else
                    c = -c
                End If
                an(qq, ques) = "(" & v1 & T2(b) & ")(" & v1 & T2(c) & ")"
                q(qq, ques) = ix(v1, 2) & T2(b + c, v1) & T2(b * c)
            End If

            If wr = 5 Then
                ' case of +-1 x squared
                b = GD1("+-ran1-10")
                ' A perfect square: the middle coefficient 2b and the constant b² give back the
                ' single bracket, written squared.
                an(qq, ques) = "(" & v1 & T2(b) & ")<2>"
                q(qq, ques) = ix(v1, 2) & T2(2 * b, v1) & T2(b * b)
            End If
            If wr = 6 Then
                ' a(x+b)(x-b)
                b = GD1("ran1-10")
                an(qq, ques) = "(" & v1 & T2(b) & ")(" & v1 & T2(-b) & ")"
                q(qq, ques) = ix(v1, 2) & T2(-b * b)
            End If

            If wr = 7 Then
                GD2("quadroots1-10notR", b, c)
                GD2("+-pair", g, h)
                b = b * g : c = c * h
                an(qq, ques) = "(" & v1 & T2(b, v2) & ")(" & v1 & T2(c, v2) & ")"
                ' This is the two-letter version of case 2. The second letter is attached to each
                ' constant, so the product term is b·c·v2².
                q(qq, ques) = ix(v1, 2) & T2(b + c, v1 + v2) & T2(b * c, v2, 2)
            End If
            If wr = 8 Then
                ' 2x+y case of total symetry
                b = GD1("+-ran1-10")
                an(qq, ques) = "(" & v1 & T2(b, v2) & ")<2>"
                q(qq, ques) = ix(v1, 2) & T2(2 * b, v1 + v2) & T2(b * b, v2, 2)
            End If
            If wr = 9 Then
                ' a(x+b)(x-b)
                b = GD1("ran1-10")
                an(qq, ques) = "(" & v1 & T2(b, v2) & ")(" & v1 & T2(-b, v2) & ")"
                q(qq, ques) = ix(v1, 2) & T2(-b * b, v2, 2)
            End If

            If wr = 10 Then
                GD2("coprime2-10", b, c)
                an(qq, ques) = "(" & T1(b, v1) & T2(c) & ")(" & T1(b, v1) & T2(-c) & ")"
                ' A difference of squares with coprime coefficients, for example b=2 and c=3 give
                ' 4x² - 9.
                q(qq, ques) = T1(b * b, v1, 2) & T2(-c * c)
            End If

            If wr = 11 Then
                ' The loop redraws until IsInTables accepts |b·d·c·e|. Signs are applied only to
                ' the constants c and e, so the leading coefficients b and d keep their drawn
                ' values.
                Do
                    GD2("coprimeforquads1", b, c)
                    GD2("coprimeforquads2", d, e)
                    GD2("+-pair", g, h)
                    c = c * g : e = e * h
                    a4 = Math.Abs(b * d * c * e)
                Loop Until IsInTables(a4)
                an(qq, ques) = "(" & T1(b, v1) & T2(c) & ")(" & T1(d, v1) & T2(e) & ")"
                ' Worked case: b=2, c=3, d=1, e=-1 gives the question 2x² + x - 3 and the answer
                ' (2x+3)(x-1).
                q(qq, ques) = T1(b * d, v1, 2) & T2(b * e + c * d, v1) & T2(c * e)
            End If

            If wr = 12 Then
                GD2("coprime2-10", b, c)
                an(qq, ques) = "(" & T1(b, v1) & T2(c, v2) & ")(" & T1(b, v1) & T2(-c, v2) & ")"
                q(qq, ques) = T1(b * b, v1, 2) & T2(-c * c, v2, 2)
            End If
            If wr = 13 Then
                Do
                    GD2("coprimeforquads1", b, c)
                    GD2("coprimeforquads2", d, e)
                    GD2("+-pair", g, h)
                    c = c * g : e = e * h
                    a4 = Math.Abs(b * d * c * e)
                Loop Until IsInTables(a4)
                an(qq, ques) = "(" & T1(b, v1) & T2(c, v2) & ")(" & T1(d, v1) & T2(e, v2) & ")"
                ' The same quadratic as case 11, with v2 attached to the constants, so the middle
                ' term is in v1v2 and the last term in v2².
                q(qq, ques) = T1(b * d, v1, 2) & T2(b * e + c * d, v1 + v2) & T2(c * e, v2, 2)
            End If

            ' The answer space depends on the band. The puzzle band 21–30 passes False as a second
            ' argument.
            If wr.Between(1, 9) Then q(qq, ques) = q(qq, ques) & AnsSpace(mpAnswerOptions.mpMediumAnswer)

            If wr.Between(10, 20) Then q(qq, ques) = q(qq, ques) & AnsSpace(mpAnswerOptions.mp4lineMedium)

            If wr.Between(21, 30) Then q(qq, ques) = q(qq, ques) & AnsSpace(mpAnswerOptions.mpMediumAnswer, False)
        Next ques
    End Sub


#End Region

End Module
