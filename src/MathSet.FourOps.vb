' Builds one worksheet of four-operations questions: slot 0 of row qq gets the heading, then each
' section from 1 to qsect is read with GetQ and the type code wr picks how that section's question
' q(qq, sect) and answer an(qq, sect) are made. The wr ranges cover mental sums with optional
' signs, column setouts, decimal multiplication, lattice multiplication, partitioned grid
' multiplication and short division. Numbers come from the Ran, rand and GD helpers. The grid and
' division types draw a layout once and reuse its head and tail for both the blank question and
' the worked answer.
Option Explicit On

Partial Module MathSet


    Public Sub fourops()
        Dim sect, pos, sel, num1, num2 As Integer
        Dim factor1, factor2, product As Long
        Dim text1, text2, text3 As String
        Dim shift1, shift2 As Integer
        q(qq, 0) = TxWorkOut
        For sect = 1 To qsect
            GetQ(sect)
            If wr.Between(1, 8) Then
                If wr = 2 Or wr = 6 Then 'subtraction
                    ' Subtraction draws from a separate pair key, while the other three operations
                    ' share one key.
                    GD2("hilo1-10", num1, num2)
                Else
                    GD2("pair1-10", num1, num2)
                End If
                If wr.Between(5, 8) Then
                    sel = GD1("ran1-3")
                    ' Each bit of sel flips one operand's sign, so a value of 3 negates both and
                    ' types 5 to 8 can mix positive and negative operands.
                    If sel And 1 Then num1 = 0 - num1
                    If sel And 2 Then num2 = 0 - num2
                End If
                If wr = 1 Or wr = 5 Then
                    q(qq, sect) = num(num1) & Plus & num(num2)
                    an(qq, sect) = CStr(num1 + num2)
                End If
                If wr = 2 Or wr = 6 Then
                    q(qq, sect) = num(num1) & Minus & num(num2)
                    an(qq, sect) = CStr(num1 - num2)
                End If
                If wr = 3 Or wr = 7 Then
                    q(qq, sect) = num(num1) & " <#times> " & num(num2)
                    an(qq, sect) = CStr(num1 * num2)
                End If
                If wr = 4 Or wr = 8 Then
                    ' The dividend is built as num1*num2, so the division is always exact with
                    ' quotient num1; for example 6 and 4 give 24 divided by 4 with answer 6.
                    q(qq, sect) = num(num1 * num2) & Divide & num(num2)
                    an(qq, sect) = CStr(num1)
                End If
                ' Every type from 1 to 8 gets the same short answer space after the expression.
                q(qq, sect) &= AnsSpace(mpAnswerOptions.mpShortAnswer, True)
            End If
            If wr.Between(11, 21) Then
                text1 = ""
                text2 = ""
                ' text1 is the rule used under sums and differences, text2 the rule used for
                ' products; the Hrule widths grow with the digit count of the operands.
                If wr.Between(11, 13) Then
                    ' 2 digt long on short
                    num1 = Ran(10, 99)
                    num2 = Ran(10, 99)
                    text1 = Hrule(2)
                    text2 = Hrule(2.5)
                End If

                If wr.Between(14, 15) Then
                    '3digit plus on short
                    num1 = Ran(100, 999)
                    num2 = Ran(100, 999)
                    text1 = Hrule(2.5)
                End If

                If wr = 16 Then
                    '3digit times2 digit
                    num1 = Ran(100, 999)
                    num2 = Ran(10, 99)
                    text2 = Hrule(3.1)
                End If

                If wr.Between(17, 18) Then
                    '4 digt long on short
                    num1 = Ran(1000, 9999)
                    num2 = Ran(1000, 9999)
                    text1 = Hrule(3)
                End If

                If wr = 19 Then
                    '4 digit t time2 digit
                    num1 = Ran(1000, 9999)
                    num2 = Ran(10, 99)
                    text2 = Hrule(3.8)
                End If
                If wr = 20 Then
                    num1 = Ran(100, 999)
                    num2 = Ran(100, 999)
                    text2 = Hrule(3.8)
                End If

                If wr = 21 Then
                    num1 = Ran(1000, 9999)
                    num2 = Ran(100, 999)
                    text2 = Hrule(4.5)
                End If

                ' Subtraction types put the larger number on top so the answer is never negative,
                ' e.g. 345 and 812 swap to give 812 - 345 = 467.
                If (wr = 12 Or wr = 15 Or wr = 18) And num2 > num1 Then Swap(num1, num2)
                If wr = 11 Or wr = 14 Or wr = 17 Then 'plus
                    text3 = Array2("", "+") & " " & Array2(num1.f, num2.f)
                    ' With working space on, a rule and blank lines are appended and the block
                    ' goes through big; otherwise the question is only the stacked numbers.
                    If optWorkingSpace > 0 Then text3 = big(text3 & NL & text1 & "<cr><cr>")
                    q(qq, sect) = text3
                    an(qq, sect) = CStr(num1 + num2)
                End If
                If wr = 12 Or wr = 15 Or wr = 18 Then 'minus
                    text3 = Array2("", Neg) & " " & Array2(num1.f, num2.f)
                    If optWorkingSpace > 0 Then text3 = big(text3 & NL & text1 & "<cr><cr>")
                    q(qq, sect) = text3
                    an(qq, sect) = CStr(num1 - num2)
                End If
                If wr = 13 Or wr = 16 Or wr = 19 Then 'times
                    text3 = " " & Array2("", "<#times>") & " " & Array2R(num1.f, num2.f)
                    ' Multiplication gets the rule twice with blank lines between, leaving room
                    ' for partial products above the final total.
                    If optWorkingSpace > 0 Then text3 = big(text3 & NL & text2 & "<cr><cr><cr><cr>" & text2 & "<cr><cr>")
                    q(qq, sect) = text3
                    an(qq, sect) = CStr(num1 * num2)
                End If
                If wr = 20 Or wr = 21 Then 'times
                    text3 = "    " & Array2("", "<#times>") & " " & Array2R(num1.f, num2.f)
                    ' Three-digit multipliers get six blank lines instead of four, one more pair
                    ' for the extra partial product row.
                    If optWorkingSpace > 0 Then text3 = big(text3 & NL & text2 & "<cr><cr><cr><cr><cr><cr>" & text2 & "<cr><cr>")
                    q(qq, sect) = text3
                    an(qq, sect) = CStr(num1 * num2)
                End If

            End If
            ' Types 31 to 35 multiply whole numbers; 41 to 45 use the same shapes but show the
            ' factors as decimals by scaling with negative powers of ten.
            If wr.Between(31, 35) Or wr.Between(41, 45) Then
                sel = wr Mod 10
                ' Decimal types start with one place in each factor; the longer shapes below may
                ' override these shifts.
                If wr > 40 Then shift1 = 1 : shift2 = 1 Else shift1 = 0 : shift2 = 0
                If sel = 1 Then
                    ' Every factor ends in a digit from 1 to 9, so a shifted factor never ends in
                    ' a zero, e.g. 34 with shift 1 shows as 3.4.
                    factor1 = 10 * Ran(1, 9) + Ran(1, 9)
                    factor2 = 10 * Ran(1, 9) + Ran(1, 9)
                    q(qq, sect) = CStr(factor1 * 10 ^ -shift1) & " <#times> " & CStr(factor2 * 10 ^ -shift2) & AnsSpace(mpAnswerOptions.mp8lineLong, True)
                End If
                If sel = 2 Then
                    factor1 = 10 * Ran(10, 99) + Ran(1, 9)
                    factor2 = 10 * Ran(1, 9) + Ran(1, 9)
                    ' Longer first factors get a random number of places, overriding the single
                    ' place set above.
                    If wr > 40 Then shift1 = Ran(1, 2)
                    q(qq, sect) = CStr(factor1 * 10 ^ -shift1) & " <#times> " & CStr(factor2 * 10 ^ -shift2) & AnsSpace(mpAnswerOptions.mp8lineLong, True)
                End If
                If sel = 3 Then
                    factor1 = 10 * Ran(100, 999) + Ran(1, 9)
                    factor2 = 10 * Ran(1, 9) + Ran(1, 9)
                    If wr > 40 Then shift1 = Ran(1, 3)
                    q(qq, sect) = CStr(factor1 * 10 ^ -shift1) & " <#times> " & CStr(factor2 * 10 ^ -shift2) & AnsSpace(mpAnswerOptions.mp8lineLong, True)
                End If
                If sel = 4 Then
                    factor1 = 10 * Ran(10, 99) + Ran(1, 9)
                    factor2 = 10 * Ran(10, 99) + Ran(1, 9)
                    If wr > 40 Then shift1 = Ran(1, 2) : shift2 = Ran(1, 2)
                    q(qq, sect) = CStr(factor1 * 10 ^ -shift1) & " <#times> " & CStr(factor2 * 10 ^ -shift2) & AnsSpace(mpAnswerOptions.mp10lineLong, True)
                End If
                If sel = 5 Then
                    factor1 = 10 * Ran(100, 999) + Ran(1, 9)
                    factor2 = 10 * Ran(10, 99) + Ran(1, 9)
                    If wr > 40 Then shift1 = Ran(1, 3) : shift2 = Ran(1, 2)
                    q(qq, sect) = CStr(factor1 * 10 ^ -shift1) & " <#times> " & CStr(factor2 * 10 ^ -shift2) & AnsSpace(mpAnswerOptions.mp10lineLong, True)
                End If
                product = factor1 * factor2
                ' The whole-number product is shifted by both place counts; e.g. 3.4 times 5.7
                ' comes from 34 * 57 = 1938 and is shown as 19.38.
                an(qq, sect) = CStr(product * 10 ^ (-shift1 - shift2))
            End If

            If wr.Between(51, 59) Or wr.Between(61, 69) Then '2 , 3, 4 dig square

                Dim asl(8, 6), asr(8, 6) As String
                Dim D1, D2, digit As Integer
                Dim gr As ModGraphics.GridInfo
                Dim Tabinfo As ModGraphics.GridMetric
                Dim digitsText, leftText, rightText As String
                ' Each wr maps to a digit count pair: 51 gives 2 by 2, 52 gives 3 by 2, 56 gives 5
                ' by 3, 59 gives 6 by 4, and 61 to 69 repeat these as decimals.
                If wr.Between(51, 53) Or wr.Between(61, 63) Then 'L dig 
                    D1 = (wr Mod 10) + 1 : D2 = 2
                End If
                If wr.Between(54, 56) Or wr.Between(64, 66) Then 'L dig
                    D1 = (wr Mod 10) - 1 : D2 = 3
                End If
                If wr.Between(57, 59) Or wr.Between(67, 69) Then 'L dig
                    D1 = (wr Mod 10) - 3 : D2 = 4
                End If

                With Tabinfo
                    ' The lattice has two spare columns and rows around it for factor digits and
                    ' product digits, which the (8, 6) arrays can hold for up to 6 by 4 digits.
                    .xmin = 0 : .ymin = 0 : .xmax = D1 + 2 : .ymax = D2 + 2
                    .xstep = 1 : .ystep = 1
                    .boxwidth = D1 + 2 : .boxheight = D2 + 2
                    gr = DoLatticeMult(Tabinfo, True)
                End With

                factor1 = 0
                For pos = 1 To D1
                    ' Digits run from 1 to 9 and are built most significant first, so no factor
                    ' holds a zero.
                    digit = rand(1, 9, "n1") : factor1 = 10 * factor1 + digit
                    asl(pos, 0) = CStr(digit)
                Next
                factor2 = 0
                For pos = 1 To D2
                    digit = rand(1, 9, "n2") : factor2 = 10 * factor2 + digit
                    ' Factor1 digits run across row 0 and factor2 digits down column D1 + 1.
                    asl(D1 + 1, pos) = CStr(digit)
                Next
                product = factor1 * factor2
                ' The product is padded with zeros to exactly D1 + D2 characters; e.g. 12 * 34 =
                ' 408 becomes "0408".
                digitsText = Right("00" & Str(product).Trim, D1 + D2)

                asl(D1 + 1, 0) = "<#times>"
                For pos = 1 To D1
                    For digit = 1 To D2
                        ' Each cell holds the product of its column digit and row digit, e.g. 4
                        ' and 3 give "12".
                        asr(pos, digit) = CStr(CDbl(asl(pos, 0)) * CDbl(asl(D1 + 1, digit)))
                    Next
                Next
                For pos = 1 To D1
                    asr(pos, D2 + 1) = Mid(digitsText, D2 + pos, 1)
                Next
                ' The first D2 product digits go down the left edge and the remaining D1 along the
                ' bottom; with "0408" the left gets 0 and 4, the bottom 0 and 8.
                For pos = 1 To D2
                    asr(0, pos) = Mid(digitsText, pos, 1)
                Next
                If wr >= 61 Then
                    ' Shifts run from 1 to one less than the digit count, so each decimal factor
                    ' keeps at least one digit before the point.
                    shift1 = Ran(1, D1 - 1)
                    shift2 = Ran(1, D2 - 1)
                Else
                    shift1 = 0 : shift2 = 0
                End If
                leftText = DoMultGridText(Tabinfo, asl, False, False, shift1, shift2)
                rightText = DoMultGridText(Tabinfo, asr, False, True, shift1, shift2)
                q(qq, sect) = gr.head & gr.grid & leftText & gr.tail & "<cr><cr>" &
                              CStr(factor1 * 10 ^ -shift1) & " <#times> " &
                              CStr(factor2 * 10 ^ -shift2) & AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
                ' The answer redraws the lattice with cell and edge values and prints the product
                ' to shift1 + shift2 places, e.g. 1.2 times 3.4 gives 408 shown as 4.08.
                an(qq, sect) = gr.head & gr.grid & leftText & rightText & gr.tail & NL &
                    (product * 10 ^ (-shift1 - shift2)).ToDP(shift1 + shift2, "")
            End If
            If wr.Between(71, 79) Then ' 1 ,2 ,3 dig plain
                Dim asl(8, 6), asr(8, 6) As String
                Dim D1, D2, digit As Integer
                Dim gr As ModGraphics.GridInfo
                Dim Tabinfo As ModGraphics.GridMetric
                Dim leftText, rightText As String

                ' Digit counts here: 71 gives 2 by 1, 74 gives 2 by 2, 79 gives 4 by 3.
                If wr.Between(71, 73) Then 'L dig 
                    D1 = (wr Mod 10) + 1 : D2 = 1
                End If
                If wr.Between(74, 76) Then 'L dig
                    D1 = (wr Mod 10) - 2 : D2 = 2
                End If
                If wr.Between(77, 79) Then 'L dig
                    D1 = (wr Mod 10) - 5 : D2 = 3
                End If

                With Tabinfo
                    .xmin = 0 : .ymin = 0 : .xmax = D1 + 1 : .ymax = D2 + 1
                    .xstep = 1 : .ystep = 1
                    ' Boxes are twice as wide as the digit count because cells hold multi-digit
                    ' partial products.
                    .boxwidth = 2 * (D1 + 1) : .boxheight = D2 + 1
                    gr = DoTable(Tabinfo)

                End With

                factor1 = 0
                For pos = 1 To D1
                    digit = rand(1, 9, "n1") : factor1 = 10 * factor1 + digit
                    ' Header cells hold each digit at its place value, so 47 splits into "40" and
                    ' "7".
                    asl(pos, 0) = CStr(digit * 10 ^ (D1 - pos))
                Next
                factor2 = 0
                For pos = 1 To D2
                    digit = rand(1, 9, "n2") : factor2 = 10 * factor2 + digit
                    asl(0, pos) = CStr(digit * 10 ^ (D2 - pos))
                Next
                product = factor1 * factor2
                asl(0, 0) = "<#times>"

                For pos = 1 To D1
                    For digit = 1 To D2
                        ' Each cell is a partial product, e.g. 40 times 3 gives 120, and all cells
                        ' together sum to the product.
                        asr(pos, digit) = CStr(CDbl(asl(pos, 0)) * CDbl(asl(0, digit)))
                    Next
                Next
                leftText = DoTableText(Tabinfo, asl, False)
                rightText = DoTableText(Tabinfo, asr, False)
                q(qq, sect) = gr.head & gr.grid & leftText & gr.tail & "<cr><cr>" & CStr(factor1) & " <#times> " &
                    CStr(factor2) & AnsSpace(mpAnswerOptions.mpMediumAnswer, True)

                an(qq, sect) = gr.head & gr.grid & leftText & rightText & gr.tail & NL & CStr(product)
            End If

            ' Short division: the question shows the divisor and dividend under the bracket, and
            ' the answer adds the quotient above the line and the carried remainders.
            If wr.Between(81, 99) Then
                Dim xx, yy, dv, carry As Integer
                Dim gr As ModGraphics.GridInfo
                Dim Tabinfo As ModGraphics.GridMetric
                With Tabinfo
                    .boxwidth = 7 : .boxheight = 2 : .xmin = -1 : .xmax = 6 : .ymin = -1 : .ymax = 1
                    gr = DoBlankGrid(Tabinfo)

                    ' Odd sel values use divisors 2 to 5 and even ones 6 to 9, while yy is the
                    ' dividend's digit count.
                    sel = wr Mod 10
                    Select Case sel
                        Case 1
                            dv = rand(2, 5, "") : xx = Ran(110, 999) : yy = 3
                        Case 2
                            dv = rand(6, 9, "") : xx = Ran(110, 999) : yy = 3
                        Case 3
                            dv = rand(2, 5, "") : xx = Ran(1010, 9999) : yy = 4
                        Case 4
                            dv = rand(6, 9, "") : xx = Ran(1010, 9999) : yy = 4
                        Case 5
                            dv = rand(2, 5, "") : xx = Ran(10010, 99999) : yy = 5
                        Case 6
                            dv = rand(6, 9, "") : xx = Ran(10010, 99999) : yy = 5
                        Case 7
                            dv = rand(2, 5, "") : xx = Ran(100010, 999999) : yy = 6
                        Case 8
                            dv = rand(6, 9, "") : xx = Ran(100010, 999999) : yy = 6
                    End Select
                    xx = xx - xx Mod dv
                    ' The dividend is rounded down to a multiple of dv and, if it then ends in 0,
                    ' raised by dv; e.g. 523 with dv 5 gives 520 and then 525.
                    If xx Mod 10 = 0 Then xx += dv
                    ' These two lines draw the bracket: one along the top of the dividend's yy
                    ' columns, one down its left side, with the divisor written outside it.
                    text1 = DoLineOnly(Tabinfo, 0, 0, yy, 0)
                    text1 &= DoLineOnly(Tabinfo, 0, 0, 0, -1)
                    text1 &= DoText(Tabinfo, -0.5, -0.5, CStr(dv))
                    num1 = xx
                    ' Dividend digits go in right to left, one per column centred at pos - 0.5.
                    For pos = yy To 1 Step -1
                        text1 &= DoText(Tabinfo, pos - 0.5, -0.5, CStr(num1 Mod 10))
                        num1 = num1 \ 10 : If num1 = 0 Then pos = 0
                    Next
                    ' text3 starts as a copy of the question drawing and becomes the answer.
                    text3 = text1

                    If wr > 90 Then 'remainder quotients
                        ' The point falls between two digits of the dividend, and the answer
                        ' repeats it above the line at the same place.
                        sel = rand(1, yy - 1, "")
                        text1 &= DoText(Tabinfo, sel, -0.35, "<bb>.<nn>")
                        text3 &= DoText(Tabinfo, sel, -0.35, "<bb>.<nn>") & DoText(Tabinfo, sel, 0.65, "<bb>.<nn>")
                    End If

                    num1 = xx \ dv
                    carry = 0
                    For pos = yy To 1 Step -1
                        text3 &= DoText(Tabinfo, pos - 0.5, 0.5, CStr(num1 Mod 10))
                        ' Each carry is the quotient digit times dv plus the remainder carried
                        ' from the right, and its tens part is the remainder written before that
                        ' dividend digit; for 912 / 8 = 114 it gives 32 then 11, so "<3>" and
                        ' "<1>" are written.
                        carry = (num1 Mod 10) * dv + (carry \ 10)
                        If carry >= 10 Then
                            text3 &= DoText(Tabinfo, pos - 0.75, -0.5, "<" & CStr((carry \ 10)) & ">")
                        End If
                        num1 = num1 \ 10
                        ' Setting pos to 0 ends the loop once quotient digits run out, except in
                        ' decimal types with the point after column 1, where a leading 0 can still
                        ' be written ahead of the point.
                        If num1 = 0 And (wr <= 90 Or sel > 1) Then pos = 0
                    Next
                    q(qq, sect) = gr.head & text1 & gr.tail
                    an(qq, sect) = gr.head & text3 & gr.tail

                End With

            End If

        Next

    End Sub

End Module
