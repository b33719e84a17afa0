' Builds arithmetic questions and their answers, writing one question string into q and one answer
' string into an for each slot. For each slot, the value of wr selects a family: signed addition
' chains, multiplication/division/powers, mixed operations, bracket expressions, one-decimal
' fractions, or substituting values into a two-letter expression. Numbers are drawn first and the
' question is then built backwards from the intended answer, so each division in the integer
' families comes out whole. Each family writes a header into column 0 of q. It then builds the
' question from num, the plus/minus/Divide/Eq markup and " <#times> ", and finally appends an
' answer space.
Partial Module MathSet

    ''' <summary>
    ''' Walks slots 1 to qsect. For a wr value outside 1–12 and 21–30 no If block matches, so this
    ''' routine writes nothing for that slot.
    ''' </summary>
    Public Sub bidmas()
        ' The working values are declared once and shared across every branch and every loop pass.
        ' i7 is reused first as a random sign mask and then as the case selector.
        Dim i3, i4, i5, i6, i7, g, h As Decimal
        Dim Na, Nb As String
        Dim Ba, Bb As String
        Dim counter As Integer

        ' wr and qq are read only after GetQ(counter), so that call has to stay first in each
        ' pass.
        For counter = 1 To qsect
            GetQ(counter)

            ' Families 1–10 share the plain work-it-out header and, at the end of the block, the
            ' two-line answer space.
            If wr.Between(1, 10) Then 'BIDMAS   
                q(qq, 0) = TxWorkOut

                ' Pure addition and subtraction, where evaluating left to right is the whole
                ' working, so the answer holds just the final value.
                If wr.Between(1, 2) Then

                    'Generate details

                    GD2("pair1-10", i3, i4)
                    GD2("pair1-10", i5, i6)

                    ' Only the even member of each pair gets negatives. rand(1, 7) is never 0, so
                    ' at least one of the first three numbers is negated: bit 1 flips i3, bit 2
                    ' flips i4 and bit 4 flips i5, e.g. 5 = 1 + 4 flips i3 and i5. The fourth
                    ' number gets its own independent flip.
                    If wr Mod 2 = 0 Then
                        i7 = rand(1, 7)
                        If (i7 And 1) <> 0 Then i3 = -i3
                        If (i7 And 2) <> 0 Then i4 = -i4
                        If (i7 And 4) <> 0 Then i5 = -i5
                        If Flip0101() Then i6 = -i6
                    End If

                    ' Cases 1–4 use three terms and 5–12 use four, covering every +/− pattern
                    ' after the first term.
                    i7 = rand(1, 12)
                    Select Case i7
                        Case 1
                            'A+B+C
                            q(qq, counter) = num(i3) + plus + num(i4) + plus + num(i5)
                            'ANSWER
                            an(qq, counter) = f(i3 + i4 + i5)
                        Case 2
                            'A+B-C
                            q(qq, counter) = num(i3) + plus + num(i4) + minus + num(i5)
                            'ANSWER
                            an(qq, counter) = f(i3 + i4 - i5)
                        Case 3
                            'A-B+C
                            q(qq, counter) = num(i3) + minus + num(i4) + plus + num(i5)
                            'ANSWER
                            an(qq, counter) = f(i3 - i4 + i5)
                        Case 4
                            'A-B-C
                            q(qq, counter) = num(i3) + minus + num(i4) + minus + num(i5)
                            'ANSWER
                            an(qq, counter) = f(i3 - i4 - i5)
                        Case 5
                            'A+B+C+D
                            q(qq, counter) = num(i3) + plus + num(i4) + plus + num(i5) + plus + num(i6)
                            'ANSWER
                            an(qq, counter) = f(i3 + i4 + i5 + i6)
                        Case 6
                            'A+B+C-D
                            q(qq, counter) = num(i3) + plus + num(i4) + plus + num(i5) + minus + num(i6)
                            'ANSWER
                            an(qq, counter) = f(i3 + i4 + i5 - i6)
                        Case 7
                            'A+B-C+D
                            q(qq, counter) = num(i3) + plus + num(i4) + minus + num(i5) + plus + num(i6)
                            'ANSWER
                            an(qq, counter) = f(i3 + i4 - i5 + i6)
                        Case 8
                            'A+B-C-D
                            q(qq, counter) = num(i3) + plus + num(i4) + minus + num(i5) + minus + num(i6)
                            'ANSWER
                            an(qq, counter) = f(i3 + i4 - i5 - i6)
                        Case 9
                            'A-B+C+D
                            q(qq, counter) = num(i3) + minus + num(i4) + plus + num(i5) + plus + num(i6)
                            'ANSWER
                            an(qq, counter) = f(i3 - i4 + i5 + i6)
                        Case 10
                            'A-B+C-D
                            q(qq, counter) = num(i3) + minus + num(i4) + plus + num(i5) + minus + num(i6)
                            'ANSWER
                            an(qq, counter) = f(i3 - i4 + i5 - i6)
                        Case 11
                            'A-B-C+D
                            q(qq, counter) = num(i3) + minus + num(i4) + minus + num(i5) + plus + num(i6)
                            'ANSWER
                            an(qq, counter) = f(i3 - i4 - i5 + i6)
                        Case 12
                            'A-B-C-D
                            q(qq, counter) = num(i3) + minus + num(i4) + minus + num(i5) + minus + num(i6)
                            'ANSWER
                            an(qq, counter) = f(i3 - i4 - i5 - i6)
                    End Select
                End If

                ' Multiplication, division and powers with small factors.
                If wr.Between(3, 4) Then


                    ' Mapping the top draw to 10 gives i3 one of 1–6 or 10, and below, i4 one of
                    ' 1–5 or 10; i5 stays 1–4.
                    i3 = rand(1, 7)
                    If i3 = 7 Then i3 = 10

                    i4 = rand(1, 6)
                    If i4 = 6 Then i4 = 10

                    i5 = rand(1, 4)

                    ' rand(1, 3) used as a two-bit mask negates i3, i4 or both, never neither; i5
                    ' flips on its own.
                    If wr Mod 2 = 0 Then
                        i7 = rand(1, 3)
                        If (i7 And 1) <> 0 Then i3 = -i3
                        If (i7 And 2) <> 0 Then i4 = -i4
                        If Flip0101() Then i5 = -i5
                    End If

                    i7 = rand(1, 8)
                    Select Case i7

                        Case 1
                            'A*B
                            'ANSWER
                            q(qq, counter) = num(i3) + " <#times> " + num(i4)
                            an(qq, counter) = f(i3 * i4)

                        ' Division is built backwards: the dividend is i3*i4, so dividing by i4
                        ' gives the whole number i3, e.g. i3=6, i4=4 shows 24 ÷ 4 with answer 6.
                        Case 2
                            'A/B'
                            'ANSWER
                            q(qq, counter) = num(i3 * i4) + Divide + num(i4)
                            an(qq, counter) = f(i3)

                        Case 3
                            'A*B*C

                            q(qq, counter) = num(i3) + " <#times> " + num(i4) + " <#times> " + num(i5)

                            ' The working evaluates left to right, showing the first product times
                            ' the third factor before the final value.
                            an(qq, counter) = num(i3 * i4) + " <#times> " + num(i5) + Eq + f(i3 * i4 * i5)
                        ' In the even family the base is forced negative to test the sign rule,
                        ' e.g. i3=-3 squares to 9.
                        Case 4
                            'A^2

                            If wr Mod 2 = 0 Then i3 = -Math.Abs(i3)

                            'ANSWER
                            q(qq, counter) = num(i3).ix(2)
                            an(qq, counter) = f(i3 * i3)
                        ' Signs shift one place before use: i5 takes i4's sign, then i4 takes
                        ' i3's, so the order of these two lines matters. E.g. i3=-2, i4=5, i5=3
                        ' gives i5=3, i4=-5, so -5 squared times 3, with working 25 times 3 = 75.
                        Case 5
                            'A^2*B

                            i5 = Math.Abs(i5) * Math.Sign(i4)
                            i4 = Math.Abs(i4) * Math.Sign(i3)

                            'ANSWER
                            q(qq, counter) = num(i4).ix(2) + " <#times> " + num(i5)

                            an(qq, counter) = num(i4 * i4) + " <#times> " + num(i5) + Eq + f(i4 * i4 * i5)
                        ' The first factor shown is i3*i5, so dividing by i5 comes out whole. The
                        ' working multiplies first, e.g. i3=2, i4=3, i5=4: 8 × 3 ÷ 4 becomes 24 ÷
                        ' 4 = 6.
                        Case 6
                            'A*B/C
                            'ANSWER
                            q(qq, counter) = num(i3 * i5) + " <#times> " + num(i4) + Divide + num(i5)
                            an(qq, counter) = num(i3 * i5 * i4) + Divide + num(i5) + Eq + f(i3 * i4)

                        ' Here the division is done first, e.g. i3=4, i4=3, i5=4: 12 ÷ 3 × 4
                        ' becomes 4 × 4 = 16.
                        Case 7
                            'A/B*C
                            'ANSWER
                            q(qq, counter) = num(i3 * i4) + Divide + num(i4) + " <#times> " + num(i5)
                            an(qq, counter) = num(i3) + " <#times> " + num(i5) + Eq + f(i3 * i5)

                        ' Same one-place sign shift as case 5, this time squaring the last factor.
                        Case 8
                            'A*B^2
                            i5 = Math.Abs(i5) * Math.Sign(i4)
                            i4 = Math.Abs(i4) * Math.Sign(i3)
                            q(qq, counter) = num(i4) + " <#times> " + num(i5).ix(2)
                            an(qq, counter) = num(i4) + " <#times> " + num(i5 * i5) + Eq + f(i4 * i5 * i5)
                    End Select
                End If


                ' Mixed operations where the multiplication or division must be done before the
                ' addition or subtraction. The working line shows that higher-precedence part
                ' already evaluated.
                If wr.Between(5, 6) Then


                    'Generate details

                    GD2("pair1-10", i3, i4)
                    GD2("pair1-10", i5, i6)

                    If wr Mod 2 = 0 Then
                        i7 = rand(1, 7)
                        If (i7 And 1) <> 0 Then i3 = -i3
                        If (i7 And 2) <> 0 Then i4 = -i4
                        If (i7 And 4) <> 0 Then i5 = -i5
                        If Flip0101() Then i6 = -i6
                    End If

                    i7 = rand(1, 10)

                    Select Case i7

                        Case 1
                            'A+B*C
                            q(qq, counter) = num(i3) + plus + num(i4) + " <#times> " + num(i5)
                            'ANSWER
                            an(qq, counter) = num(i3) + plus + num(i4 * i5) + Eq + f(i3 + (i4 * i5))
                        Case 2
                            'A-B*C
                            q(qq, counter) = num(i3) + minus + num(i4) + " <#times> " + num(i5)
                            'ANSWER
                            an(qq, counter) = num(i3) + minus + num(i4 * i5) + Eq + f(i3 - (i4 * i5))
                        Case 3
                            'A*B+C*D
                            q(qq, counter) = num(i3) + " <#times> " + num(i4) + plus + num(i5) + " <#times> " + num(i6)
                            'ANSWER
                            an(qq, counter) = num(i3 * i4) + plus + num(i5 * i6) + Eq + f((i3 * i4) + (i5 * i6))
                        Case 4
                            'A*B-C*D
                            q(qq, counter) = num(i3) + " <#times> " + num(i4) + minus + num(i5) + " <#times> " + num(i6)
                            'ANSWER
                            an(qq, counter) = num(i3 * i4) + minus + num(i5 * i6) + Eq + f((i3 * i4) - (i5 * i6))
                        Case 5
                            'A+B*C+D
                            q(qq, counter) = num(i3) + plus + num(i4) + " <#times> " + num(i5) + plus + num(i6)
                            'ANSWER
                            an(qq, counter) = num(i3) + plus + num(i4 * i5) + plus + num(i6) + Eq + f(i3 + (i4 * i5) + i6)
                        Case 6
                            'A-B*C+D
                            q(qq, counter) = num(i3) + minus + num(i4) + " <#times> " + num(i5) + plus + num(i6)
                            'ANSWER
                            an(qq, counter) = num(i3) + minus + num(i4 * i5) + plus + num(i6) + Eq + f(i3 - (i4 * i5) + i6)
                        ' Dividends are built as i4*i5 so the quotient is i4, e.g. i3=2, i4=3,
                        ' i5=4 shows 2 + 12 ÷ 4, with working 2 + 3 = 5.
                        Case 7
                            'A+B/C
                            q(qq, counter) = num(i3) + plus + num(i4 * i5) + Divide + num(i5)
                            'ANSWER
                            an(qq, counter) = num(i3) + plus + num(i4) + Eq + f(i3 + i4)

                        Case 8
                            'A-B/C
                            q(qq, counter) = num(i3) + minus + num(i4 * i5) + Divide + num(i5)
                            'ANSWER
                            an(qq, counter) = num(i3) + minus + num(i4) + Eq + f(i3 - i4)

                        ' Both fractions are built backwards, so the working is just i3 plus or
                        ' minus i5, e.g. i3=3, i4=5, i5=4, i6=2 shows 15 ÷ 5 + 8 ÷ 2, with working
                        ' 3 + 4 = 7.
                        Case 9
                            'A/B+C/D
                            q(qq, counter) = num(i3 * i4) + Divide + num(i4) + plus + num(i5 * i6) + Divide + num(i6)
                            'ANSWER
                            an(qq, counter) = num(i3) + plus + num(i5) + Eq + f(i3 + i5)

                        Case 10
                            'A/B-C/D
                            q(qq, counter) = num(i3 * i4) + Divide + num(i4) + minus + num(i5 * i6) + Divide + num(i6)
                            'ANSWER
                            an(qq, counter) = num(i3) + minus + num(i5) + Eq + f(i3 - i5)
                    End Select
                End If

                ' Bracket questions: the first bracket always evaluates to i3 and the second to
                ' i5, because each shows either (x - y) + y or (x + y) - y.
                If wr.Between(7, 8) Then

                    ' i4 is kept strictly below i3 so that i3 - i4 is at least 1 before any sign
                    ' change. When i3 is 2 the only choice is 1, which is set directly; the same
                    ' holds for i6 against i5.
                    i3 = rand(2, 10) 'a
                    If i3 > 2 Then
                        i4 = rand(1, i3 - 1, "a") 'b
                    Else : i4 = 1
                    End If
                    i5 = rand(2, 10) 'c
                    If i5 > 2 Then
                        i6 = rand(1, i5 - 1, "c") 'd
                    Else : i6 = 1
                    End If

                    ' The even family negates within each pair (never neither, as both masks start
                    ' at 1) and uses square brackets. The odd family keeps round ones.
                    If wr Mod 2 = 0 Then
                        i7 = rand(1, 3, "r1")
                        If (i7 And 1) <> 0 Then i3 = -i3
                        If (i7 And 2) <> 0 Then i4 = -i4

                        i7 = rand(1, 3, "r2")
                        If (i7 And 1) <> 0 Then i5 = -i5
                        If (i7 And 2) <> 0 Then i6 = -i6


                        Ba = "["
                        Bb = "]"
                    Else
                        Ba = "("
                        Bb = ")"
                    End If



                    ' Cases 1–4 repeat the same bracket forms, so g or the named rand draw only
                    ' changes which form is shown, never the answer.
                    i7 = rand(1, 6)

                    Select Case i7

                        ' e.g. i5=3, i3=7, i4=2 shows 3 × (5 + 2), with working 3 × 7 = 21.
                        Case 1
                            'A(B+C)

                            If rand(1, 2, "c1") = 1 Then
                                q(qq, counter) = num(i5) + " <#times> " + Ba + num(i3 - i4) + plus + num(i4) + Bb
                            Else
                                q(qq, counter) = num(i5) + " <#times> " + Ba + num(i3 + i4) + minus + num(i4) + Bb
                            End If

                            'ANSWER
                            an(qq, counter) = num(i5) + " <#times> " + num(i3) + Eq + f(i5 * i3)

                        ' ix is applied to the closing bracket so the exponent follows the whole
                        ' bracket; the working squares i3 directly.
                        Case 2

                            '(A+B)^2

                            If rand(1, 2, "c2") = 1 Then
                                q(qq, counter) = Ba + num(i3 - i4) + plus + num(i4) + Bb.ix(2)
                            Else
                                q(qq, counter) = Ba + num(i3 + i4) + minus + num(i4) + Bb.ix(2)
                            End If
                            'ANSWER
                            an(qq, counter) = num(i3).ix(2) + Eq + f(i3 ^ 2)

                        ' g chooses the plus or minus form of each bracket; whichever is chosen,
                        ' the brackets reduce to i3 and i5, so the working is their product.
                        Case 3
                            '(A+B)(C+D)
                            g = rand(1, 4, "c3")
                            Select Case g
                                Case 1
                                    q(qq, counter) = Ba + num(i3 - i4) + plus + num(i4) + Bb + " <#times> " + Ba + num(i5 - i6) + plus + num(i6) + Bb
                                Case 2
                                    q(qq, counter) = Ba + num(i3 - i4) + plus + num(i4) + Bb + " <#times> " + Ba + num(i5 + i6) + minus + num(i6) + Bb

                                Case 3
                                    q(qq, counter) = Ba + num(i3 + i4) + minus + num(i4) + Bb + " <#times> " + Ba + num(i5 - i6) + plus + num(i6) + Bb
                                Case 4
                                    q(qq, counter) = Ba + num(i3 + i4) + minus + num(i4) + Bb + " <#times> " + Ba + num(i5 + i6) + minus + num(i6) + Bb
                            End Select

                            'ANSWER
                            an(qq, counter) = num(i3) + " <#times> " + num(i5) + Eq + f(i3 * i5)

                        ' The numerator i3*i5 over a bracket equal to i5 always divides to i3. The
                        ' <F(>, <F\> and <F)> markers delimit numerator and denominator, e.g.
                        ' i3=4, i5=3, i6=1 shows 12 over (2 + 1), answer 4.
                        Case 4
                            'A/(B+C)

                            If rand(1, 2, "c4") = 1 Then
                                q(qq, counter) = "<F(>" + f(i3 * i5) + "<F\>" + num(i5 - i6) + plus + num(i6) + "<F)>"
                            Else
                                q(qq, counter) = "<F(>" + f(i3 * i5) + "<F\>" + num(i5 + i6) + minus + num(i6) + "<F)>"
                            End If

                            'ANSWER
                            an(qq, counter) = num(i3 * i5) + Divide + num(i5) + Eq + f(i3)

                        ' h is the numerator value i3*i5, split as (h - i4) + i4 using a fresh i4
                        ' from Ran, so the top still sums to h and the answer stays i3. E.g. i3=4,
                        ' i5=3, h=12, i4=5 shows (7 + 5) over (2 + 1), with working 12 ÷ 3 = 4.
                        Case 5
                            '(A+B)/(C+D)

                            h = i5 * i3
                            i4 = Ran(1, h - 1)

                            If rand(1, 2, "c5") = 1 Then
                                q(qq, counter) = "<F(>" + num(h - i4) + plus + num(i4) + "<F\>" + num(i5 - i6) + plus + num(i6) + "<F)>"
                            Else
                                q(qq, counter) = "<F(>" + num(h - i4) + plus + num(i4) + "<F\>" + num(i5 + i6) + minus + num(i6) + "<F)>"
                            End If
                            'ANSWER
                            an(qq, counter) = num(i3 * i5) + Divide + num(i5) + Eq + f(i3)

                        ' A squared bracket combined with a product. g picks the bracket form and
                        ' whether the product is added or subtracted, e.g. i3=3, i5=2, i6=1 with
                        ' g=3 gives working 9 - 2 = 7.
                        Case 6

                            g = rand(1, 4, "c6")
                            Select Case g
                                Case 1
                                    q(qq, counter) = Ba + num(i3 - i4) + plus + num(i4) + Bb.ix(2) + plus + num(i5) + " <#times> " + num(i6)
                                    an(qq, counter) = num(i3 * i3) + plus + num(i5 * i6) + Eq + f((i3 ^ 2) + (i5 * i6))
                                Case 2
                                    q(qq, counter) = Ba + num(i3 + i4) + minus + num(i4) + Bb.ix(2) + plus + num(i5) + " <#times> " + num(i6)
                                    an(qq, counter) = num(i3 * i3) + plus + num(i5 * i6) + Eq + f((i3 ^ 2) + (i5 * i6))
                                Case 3
                                    q(qq, counter) = Ba + num(i3 - i4) + plus + num(i4) + Bb.ix(2) + minus + num(i5) + " <#times> " + num(i6)
                                    an(qq, counter) = num(i3 * i3) + minus + num(i5 * i6) + Eq + f((i3 ^ 2) - (i5 * i6))
                                Case 4
                                    q(qq, counter) = Ba + num(i3 + i4) + minus + num(i4) + Bb.ix(2) + minus + num(i5) + " <#times> " + num(i6)
                                    an(qq, counter) = num(i3 * i3) + minus + num(i5 * i6) + Eq + f((i3 ^ 2) - (i5 * i6))
                            End Select
                    End Select
                End If

                ' Runs for each wr in 1–10 after the chosen case, appending the two-line answer
                ' space.
                q(qq, counter) = q(qq, counter) + AnsSpace(mpAnswerOptions.mp2lineMedium, True)

            End If

            ' Decimal fractions. The answer gives the fraction with both parts evaluated, then the
            ' quotient converted to Double and passed to SfRound with 10.
            If wr = 11 Or wr = 12 Then

                q(qq, 0) = TxWorkOutAllDigits

                ' Multiplying by 0.1 moves each drawn value one decimal place, e.g. 37 becomes
                ' 3.7.
                i3 = GD1("2digit") * 0.1
                i4 = GD1("2digit") * 0.1
                i5 = GD1("2digit") * 0.1
                i6 = GD1("2digit") * 0.1

                ' For wr 12 the four bits of i7 pick which values are negated, e.g. 10 = 2 + 8
                ' negates i4 and i6.
                If wr = 12 Then
                    i7 = GD1("ran1-15")
                    If (i7 And 1) <> 0 Then i3 = -i3
                    If (i7 And 2) <> 0 Then i4 = -i4
                    If (i7 And 4) <> 0 Then i5 = -i5
                    If (i7 And 8) <> 0 Then i6 = -i6
                End If

                ' Keeps the C + D denominator away from zero, since after negation C and D can
                ' cancel, e.g. 2.5 and -2.5; D then moves by 0.1.
                If i5 + i6 = 0 Then i6 = i6 + 0.1

                i7 = GD1("ran1-5")
                Select Case i7
                    Case 1

                        '(A+B)/(C+D)
                        'ANSWER
                        q(qq, counter) = FractBig(num(i3) + plus + num(i4), num(i5) + plus + num(i6))
                        an(qq, counter) = FractBig(f(i3 + i4), f(i5 + i6)) + Eq + SfRound(CDbl((i3 + i4) / (i5 + i6)), 10)
                    ' For wr 11 the larger value is put first so the difference is not negative,
                    ' e.g. i3=1.2, i4=3.4 swaps to 3.4 - 1.2 = 2.2.
                    Case 2
                        '(A-B)/(C+D)
                        'ANSWER
                        If wr = 11 And i4 > i3 Then Swap(i3, i4)
                        q(qq, counter) = FractBig(num(i3) + minus + num(i4), num(i5) + plus + num(i6))
                        an(qq, counter) = FractBig(f(i3 - i4), f(i5 + i6)) + Eq + SfRound(CDbl((i3 - i4) / (i5 + i6)), 10)
                    Case 3
                        '(A*B)/(C+D)
                        'ANSWER
                        q(qq, counter) = FractBig(num(i3) + " <#times> " + num(i4), num(i5) + plus + num(i6))
                        an(qq, counter) = FractBig(f(i3 * i4), f(i5 + i6)) + Eq + SfRound(CDbl((i3 * i4) / (i5 + i6)), 10)
                    Case 4
                        '(A+B)/(C*D)
                        q(qq, counter) = FractBig(num(i3) + plus + num(i4), num(i5) + " <#times> " + num(i6))
                        an(qq, counter) = FractBig(f(i3 + i4), f(i5 * i6)) + Eq + SfRound(CDbl((i3 + i4) / (i5 * i6)), 10)
                    Case 5
                        '(A-B)/(C*D)
                        'ANSWER
                        If wr = 11 And i4 > i3 Then Swap(i3, i4)
                        q(qq, counter) = FractBig(num(i3) + minus + num(i4), num(i5) + " <#times> " + num(i6))
                        an(qq, counter) = FractBig(f(i3 - i4), f(i5 * i6)) + Eq + SfRound(CDbl((i3 - i4) / (i5 * i6)), 10)
                End Select
                ' Decimal answers get the long answer space instead of the two-line one.
                q(qq, counter) = q(qq, counter) + AnsSpace(mpAnswerOptions.mpLongAnswer, True)
            End If

            ' Substitution: the two letters carry coefficients i5 and i6, and the question gives
            ' the values i3 and i4 to substitute for them.
            If wr.Between(21, 30) Then
                Na = RanLetter()
                Nb = RanLetter()

                q(qq, 0) = TxWorkOut
                'Generate details

                GD2("pair1-10", i3, i4)
                GD2("pair1-10", i5, i6)

                ' Only the substituted values can turn negative here. The mask is never 0, so in
                ' the even family at least one of i3 and i4 flips.
                If wr Mod 2 = 0 Then

                    'These are odd, they only make sense
                    'when doing a random.
                    i7 = GD1("ran1-3")

                    If (i7 And 1) <> 0 Then i3 = -i3
                    If (i7 And 2) <> 0 Then i4 = -i4

                End If

                i7 = rand(1, 2)
                Select Case i7

                    Case 1

                        ' aX+bY
                        '(substitute the values of both letters)

                        q(qq, counter) = T1(i5, Na) + T2(i6, Nb) + " when " + Na + Eq + f(i3) + " and " + Nb + Eq + f(i4) + "."

                        ' The working shows each coefficient times its value, e.g. i5=3, i3=2,
                        ' i6=4, i4=5 gives 6 + 20 = 26.
                        an(qq, counter) = num(i3 * i5) + plus + num(i4 * i6) + Eq + f((i3 * i5) + (i4 * i6))

                    Case 2

                        ' aX-bY

                        q(qq, counter) = T1(i5, Na) + minus + T1(i6, Nb) + " when " + Na + Eq + f(i3) + " and " + Nb + Eq + f(i4) + "."

                        ' The minus form builds both terms with T1, placing minus between them,
                        ' and the working subtracts the second product.
                        an(qq, counter) = num(i3 * i5) + minus + num(i4 * i6) + Eq + f((i3 * i5) - (i4 * i6))

                End Select
                ' Substitution questions get the same two-line answer space as families 1–10.
                q(qq, counter) = q(qq, counter) + AnsSpace(mpAnswerOptions.mp2lineMedium, True)
            End If

        Next

    End Sub

End Module
