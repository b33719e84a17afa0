' Builds the inequality questions of one question set. It writes each part's question markup to
' q(qq, iPart), its answer to an(qq, iPart), and the shared heading to q(qq, 0). For each part,
' GetQ(iPart) is called first, and the wr value read afterwards selects a band: 1–10 linear
' inequalities, 21–30 the same graphed, 51–60 drawing or reading a number line, 81–89 a square
' term against a constant, and 91–99 quadratic and reciprocal forms. Two number-line drawings are
' built once before the loop and reused, and each answer's marks are placed in the same units as
' the line they sit on.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Module MathSet

    Sub inequals()

        '       **************************
        '       *     Inequalities      *
        '       **************************

        Dim g, h As Integer
        ' Receives the pair of strings from GD("randominequal"). In bands 1–30 coln(1) is used
        ' only when the x coefficient is negative, so it takes the place of coln(0) once both
        ' sides are divided by a negative number.
        Dim coln() As String
        Dim Aa, Cc, D, Ee, Ff, iPart As Integer
        ' Most of these strings, and Aa, Cc and Ee, are reused across the bands with a different
        ' meaning in each. They also keep their values from one part to the next.
        Dim list, Ans, S1, S2, s, NumLine5, NumLine10 As String

        'Number line showing -5 to 5.
        Dim dia As String = grLine(-3.6, 0.5, 3.6, 0.5)
        ' Ticks sit 0.6 units apart, so the integers -5 to 5 span -3.0 to 3.0 inside the -3.6 to
        ' 3.6 axis. Any mark meant for NumLine5 must multiply its value by 0.6.
        For h = -5 To 5
            dia &= grLine(h * 0.6, 0.3, h * 0.6, 0.5) & grText(h * 0.6, 0, h.ToString)
        Next h
        NumLine5 = dia

        dia = grLine(-3.6, 0.5, 3.6, 0.5)
        ' Here the spacing is 0.3 per integer, so -10 to 10 again spans -3.0 to 3.0. Even ticks
        ' are longer, starting at 0.3 rather than 0.4, and only they are labelled.
        For h = -10 To 10
            dia &= grLine(h * 0.3, If(h Mod 2 = 0, 0.3, 0.4), h * 0.3, 0.5)
            If h Mod 2 = 0 Then dia &= grText(h * 0.3, 0, h.ToString)
        Next h
        NumLine10 = dia

        ' These start empty so the first part reads defined strings before any band sets them.
        list = ""
        Ans = ""
        S1 = ""
        S2 = ""

        ' This is the default heading. The 21–30, 51–60, 81–89 and 91–99 bands overwrite it for
        ' the whole question.
        q(qq, 0) = TxSolve

        For iPart = 1 To qsect
            GetQ(iPart)
            If wr >= 1 And wr <= 10 Then
                ' The parity of wr fixes the sign of the x coefficient Aa, which decides whether
                ' the answer keeps S1 or switches to S2.
                If wr Mod 2 = 1 Then
                    Aa = GD1("ran1-9") + 1
                Else
                    Aa = -(GD1("ran1-9") + 1)
                End If
                ' Ee is the boundary of the solution. Each right-hand value below is the left-hand
                ' form with Ee put in for x. For example, wr = 5 with Aa = 3, Cc = 2 and Ee = 4
                ' gives 3x + 2 S1 14, whose answer is x S1 4.
                Cc = GD1("+-ran1-10")
                Ee = GD1("+-0ran1-10")
                coln = GD("randominequal")
                S1 = coln(0)
                S2 = coln(1)

                If wr = 1 Or wr = 2 Then
                    ' Sign(Aa) makes the coefficient +1 or -1, so only the parity of wr, not the
                    ' size of Aa, affects this form.
                    list = display(caL("<x>", Sign(Aa), Cc)) & S1 & f(Cc + Sign(Aa) * Ee)
                End If
                If wr = 3 Or wr = 4 Then
                    list = display(caL("<x>", Aa, 0)) & S1 & f(Aa * Ee)
                End If
                If wr = 5 Or wr = 6 Then
                    list = display(caL("<x>", Aa, Cc)) & S1 & f(Aa * Ee + Cc)
                End If
                If wr = 7 Or wr = 8 Then
                    list = display(caPrd(caC("<x>", Aa), caL("<x>", 1, Cc), "1", "1")) & S1 & f(Aa * (Ee + Cc))
                End If

                ' Dividing by a negative Aa reverses the inequality, which is why the answer then
                ' uses S2.
                If Aa > 0 Then
                    Ans = "<x>" & S1 & f(Ee)
                Else
                    Ans = "<x>" & S2 & f(Ee)
                End If
                q(qq, iPart) = list
                an(qq, iPart) = Ans
                ' The answer space is appended after the answer has been stored, so it appears
                ' only on the question side.
                q(qq, iPart) &= AnsSpace(mpAnswerOptions.mp4lineMedium, True)
            End If

            If wr >= 21 And wr <= 30 Then
                q(qq, 0) = "Solve the following and show on a number line:"
                If wr Mod 2 = 1 Then
                    Aa = GD1("ran1-9") + 1
                Else
                    Aa = -(GD1("ran1-9") + 1)
                End If
                Cc = GD1("+-ran1-10")
                Ee = GD1("+-0ran1-10")
                coln = GD("randominequal")
                S1 = coln(0)
                S2 = coln(1)

                If wr = 21 Or wr = 22 Then
                    list = display(caL("<x>", Sign(Aa), Cc)) & S1 & f(Cc + Sign(Aa) * Ee)
                End If
                If wr = 23 Or wr = 24 Then
                    list = display(caL("<x>", Aa, 0)) & S1 & f(Aa * Ee)
                End If
                If wr = 25 Or wr = 26 Then
                    list = display(caL("<x>", Aa, Cc)) & S1 & f(Aa * Ee + Cc)
                End If
                If wr = 27 Or wr = 28 Then
                    list = display(caPrd(caC("<x>", Aa), caL("<x>", 1, Cc), "1", "1")) & S1 & f(Aa * (Ee + Cc))
                End If
                ' Matching on the words "equal" and "less" depends on the text GD("randominequal")
                ' returns. An inclusive symbol gets a filled disc and a strict one an open circle.
                If S1.Contains("equal") Then
                    ' Ee * 0.3 puts the point on NumLine10's scale, and 0.2 is the marker radius.
                    s = grDisc(Ee * 0.3, 1, 0.2)
                Else
                    s = grCircle(Ee * 0.3, 1, 0.2)
                End If
                ' The arrow follows the direction of the answer, not of S1. When Aa is negative
                ' the answer uses S2, so a "less" S1 draws the arrow to the right.
                If Aa > 0 Then
                    Ans = "<x>" & S1 & f(Ee)
                    If S1.Contains("less") Then
                        ' The arrow starts 0.2 from the centre, at the edge of the marker, and
                        ' runs to the end of the axis at ±3.6.
                        s &= grLineArrow(Ee * 0.3 - 0.2, 1, -3.6, 1, 1)
                    Else
                        s &= grLineArrow(Ee * 0.3 + 0.2, 1, 3.6, 1, 1)
                    End If
                Else
                    Ans = "<x>" & S2 & f(Ee)
                    If S1.Contains("less") Then
                        s &= grLineArrow(Ee * 0.3 + 0.2, 1, 3.6, 1, 1)
                    Else
                        s &= grLineArrow(Ee * 0.3 - 0.2, 1, -3.6, 1, 1)
                    End If
                End If

                q(qq, iPart) = list
                ' The answer draws the solution on the number line, while the question gets the
                ' same line with no marks for the student to fill in.
                an(qq, iPart) = Ans & "<cr><gg:-3.6,-0.5,7.2,2,-1>W`0.02`" & NumLine10 & s & "<\gg>"
                q(qq, iPart) &= AnsSpace(mpAnswerOptions.mp4lineMedium, True) & "<cr><gg:-3.6,-0.5,7.2,2,-1>W`0.02`" & NumLine10 & "<\gg>"
            End If

            'show on number line
            If Between(wr, 51, 60) Then
                ' Values from -5 to 5 fit NumLine5, so every mark in this band is scaled by 0.6.
                Cc = rand(-5, 5)
                s = ""
                ' wr 51–55 ask the student to draw the inequality, and wr 56–60 show the drawing
                ' and ask for the inequality. Each drawing kind therefore appears once in each
                ' half.
                If wr = 51 Or wr = 56 Then
                    S1 = FlipStr2(Less, Greater)
                    list = "<x>" & S1 & f(Cc)
                    s = grCircle(Cc * 0.6, 1, 0.2)
                    If S1 = Less Then
                        s &= grLineArrow(Cc * 0.6 - 0.2, 1, -3.6, 1, 1)
                    Else
                        s &= grLineArrow(Cc * 0.6 + 0.2, 1, 3.6, 1, 1)
                    End If
                End If

                If wr = 52 Or wr = 57 Then
                    S1 = FlipStr2(LessEq, GreaterEq)
                    list = "<x>" & S1 & f(Cc)
                    s = grDisc(Cc * 0.6, 1, 0.2)
                    If S1 = LessEq Then
                        s &= grLineArrow(Cc * 0.6 - 0.2, 1, -3.6, 1, 1)
                    Else
                        s &= grLineArrow(Cc * 0.6 + 0.2, 1, 3.6, 1, 1)
                    End If
                End If

                If wr = 53 Or wr = 58 Then
                    S1 = FlipStr2(Less, LessEq)
                    S2 = FlipStr2(Less, LessEq)
                    Ee = rand(-5, 5)
                    ' Swapping makes Cc the left end, so the written chain Cc S1 x S2 Ee reads in
                    ' increasing order and the segment below runs left to right.
                    If Cc > Ee Then Swap(Cc, Ee)
                    list = f(Cc) & S1 & "<x>" & S2 & f(Ee)
                    If S1 = Less Then
                        s = grCircle(Cc * 0.6, 1, 0.2)
                    Else
                        s = grDisc(Cc * 0.6, 1, 0.2)
                    End If
                    If S2 = Less Then
                        s &= grCircle(Ee * 0.6, 1, 0.2)
                    Else
                        s &= grDisc(Ee * 0.6, 1, 0.2)
                    End If
                    ' The segment joins the two markers, trimmed by the 0.2 radius at each end.
                    s &= grLine(Cc * 0.6 + 0.2, 1, Ee * 0.6 - 0.2, 1)
                End If

                ' This is the "or" form: x is below Cc or above Ee, drawn as two arrows pointing
                ' outward from the two markers.
                If wr = 54 Or wr = 59 Then
                    S1 = FlipStr2(Less, LessEq)
                    S2 = FlipStr2(Greater, GreaterEq)
                    Ee = rand(-5, 5)
                    If Cc > Ee Then Swap(Cc, Ee)
                    list = "<x>" & S1 & f(Cc) & "  or  <x>" & S2 & f(Ee)
                    If S1 = Less Then
                        s = grCircle(Cc * 0.6, 1, 0.2)
                    Else
                        s = grDisc(Cc * 0.6, 1, 0.2)
                    End If
                    If S2 = Greater Then
                        s &= grCircle(Ee * 0.6, 1, 0.2)
                    Else
                        s &= grDisc(Ee * 0.6, 1, 0.2)
                    End If
                    s &= grLineArrow(Cc * 0.6 - 0.2, 1, -3.6, 1, 1) & grLineArrow(Ee * 0.6 + 0.2, 1, 3.6, 1, 1)
                End If

                ' The drawing s goes into the answer in the first half and into the question in
                ' the second half.
                If Between(wr, 51, 55) Then
                    q(qq, 0) = "Show on a number line:"
                    q(qq, iPart) = list & "<cr><gg:-3.6,-0.5,7.2,2,-1>W`0.02`" & NumLine5 & "<\gg>"
                    an(qq, iPart) = list & "<cr><gg:-3.6,-0.5,7.2,2,-1>W`0.02`" & NumLine5 & s & "<\gg>"
                Else
                    'inequality on number line
                    q(qq, 0) = "Write the inequality or inequalities shown on the number line using <x>:"
                    q(qq, iPart) = "<gg:-3.6,-0.5,7.2,2,-1>W`0.02`" & NumLine5 & s & "<\gg><cr><cr>"
                    an(qq, iPart) = list
                End If

            End If

            'solve basic pairs of inequalities.
            If Between(wr, 81, 89) Then
                ' The three sub-bands share one generator and differ only in the heading and the
                ' way the answer is shown.
                If Between(wr, 81, 83) Then
                    q(qq, 0) = "Solve the following inequalities:"
                End If
                If Between(wr, 84, 86) Then
                    q(qq, 0) = "Solve the following and show on a number line:"
                End If
                If Between(wr, 87, 89) Then
                    q(qq, 0) = "List the integer solutions:"
                End If

                ' Aa is the boundary value ±Aa, Cc picks one of four inequality kinds, and D is
                ' the x² coefficient.
                Aa = GD1("ran1-10")
                Cc = GD1("ran1-4")
                D = GD1("ran1-3") + 1
                Ee = ModNumeric.RanX(-20, 20)
                If wr = 81 Or wr = 84 Or wr = 87 Then
                    list = "<x><2>"
                    Ff = Aa * Aa
                End If
                ' The right side is D·Aa² + Ee, so the boundaries are again ±Aa. For example, D =
                ' 2, Aa = 3 and Ee = -5 give 2x² - 5 < 13 when Cc = 1, and the answer is -3 < x <
                ' 3.
                If wr = 82 Or wr = 85 Or wr = 88 Then
                    list = display(caQ("<x>", D, 0, Ee))
                    Ff = D * Aa * Aa + Ee
                End If
                s = ""
                Select Case Cc

                    Case 1
                        '< , >
                        list = list & Less & f(Ff)
                        Ans = f(-Aa) & " <#less> <x> <#less> " & f(Aa)
                        S1 = ""
                        ' For larger Aa the list is cut short. After three integers the loop
                        ' writes "..." and jumps h to Aa - 4, and Next moves on to Aa - 3, so the
                        ' last three are listed too. For example, Aa = 6 gives -5, -4, -3, ..., 3,
                        ' 4, 5.
                        For h = (-Aa + 1) To (Aa - 1)
                            S1 = S1 & ", " & f(h)
                            If Aa > 4 And h = (-Aa + 3) Then
                                S1 &= ", ..."
                                h = Aa - 4
                            End If
                        Next h
                        ' This drops the leading ", " that the first pass of the loop adds.
                        S1 = Mid(S1, 3)
                        s = grCircle(-Aa * 0.3, 1, 0.2) & grCircle(Aa * 0.3, 1, 0.2)
                        s &= grLine(-Aa * 0.3 + 0.2, 1, Aa * 0.3 - 0.2, 1)

                    Case 2
                        '<= , =>
                        list = list & LessEq & f(Ff)
                        Ans = f(-Aa) & " <#lessequal> <x> <#lessequal> " & f(Aa)
                        S1 = ""
                        ' Here the bounds are inclusive. For example, Aa = 5 jumps after h = -3 to
                        ' h = 2, and Next gives 3, 4 and 5.
                        For h = -Aa To Aa
                            S1 = S1 & ", " & f(h)
                            If Aa > 3 And h = (-Aa + 2) Then
                                S1 &= ", ..."
                                h = Aa - 3
                            End If
                        Next h
                        S1 = Mid(S1, 3)
                        s = grDisc(-Aa * 0.3, 1, 0.2) & grDisc(Aa * 0.3, 1, 0.2)
                        s &= grLine(-Aa * 0.3 + 0.2, 1, Aa * 0.3 - 0.2, 1)

                    Case 3
                        '> or >
                        list = list & Greater & f(Ff)
                        Ans = "<x> <#less> " & f(-Aa) & "  or  <x> <#greater> " & f(Aa)
                        ' Outside the bounds the solutions are unbounded, so three integers beyond
                        ' each boundary are listed between ellipses. The strict case starts at -Aa
                        ' - 1 and Aa + 1.
                        S1 = "..., " & f(-Aa - 3) & ", " & f(-Aa - 2) & ", " & f(-Aa - 1) & "  or  " & f(Aa + 1) & ", " & f(Aa + 2) & ", " & f(Aa + 3) & ", ..."
                        s = grCircle(-Aa * 0.3, 1, 0.2) & grCircle(Aa * 0.3, 1, 0.2)
                        s &= grLineArrow(-Aa * 0.3 - 0.2, 1, -3.6, 1, 1) & grLineArrow(Aa * 0.3 + 0.2, 1, 3.6, 1, 1)

                    Case 4
                        '>= or >=
                        list = list & GreaterEq & f(Ff)
                        Ans = "<x> <#lessequal> " & f(-Aa) & "  or  <x> <#greaterequal> " & f(Aa)
                        ' The inclusive case starts at ±Aa itself.
                        S1 = "..., " & f(-Aa - 2) & ", " & f(-Aa - 1) & ", " & f(-Aa) & "  or  " & f(Aa) & ", " & f(Aa + 1) & ", " & f(Aa + 2) & ", ..."
                        s = grDisc(-Aa * 0.3, 1, 0.2) & grDisc(Aa * 0.3, 1, 0.2)
                        s &= grLineArrow(-Aa * 0.3 - 0.2, 1, -3.6, 1, 1) & grLineArrow(Aa * 0.3 + 0.2, 1, 3.6, 1, 1)
                End Select
                q(qq, iPart) = list
                If Between(wr, 81, 83) Then
                    an(qq, iPart) = Ans
                    q(qq, iPart) &= AnsSpace(mpAnswerOptions.mp4lineMedium, True)
                End If

                If Between(wr, 84, 86) Then
                    an(qq, iPart) = Ans & "<cr><gg:-3.6,-0.5,7.2,2,-1>W`0.02`" & NumLine10 & s & "<\gg>"
                    q(qq, iPart) &= AnsSpace(mpAnswerOptions.mp4lineMedium, True) & "<cr><gg:-3.6,-0.5,7.2,2,-1>W`0.02`" & NumLine10 & "<\gg>"
                End If

                ' Integer answers can run long, so a longer answer space is used.
                If Between(wr, 87, 89) Then
                    an(qq, iPart) = S1
                    q(qq, iPart) &= AnsSpace(mpAnswerOptions.mp4lineLong, True)
                End If

            End If


            'Quadratic inequalities
            If Between(wr, 91, 99) Then
                q(qq, 0) = "Solve the following inequalities:"
                ' Aa and Cc are the two roots of the quadratic.
                Aa = GD1("+-0ran1-10")
                Cc = GD1("+-0ran1-10")

                ' When only one root is zero, it ends up in Aa and Cc stays nonzero. Case 4 of wr
                ' 97 later replaces Aa with zero and keeps only Cc.
                If Cc = 0 Then Swap(Aa, Cc)

                If wr = 91 Then
                    ' With Option Strict Off the integer becomes the string "0", which is the
                    ' right side for wr 91–94.
                    S1 = 0
                    S2 = ""
                    list = display(caPrd(caL("<x>", 1, -Aa), caL("<x>", 1, -Cc), "1", "1"))
                    Ans = ""
                    ' Ff records the sign of the x² coefficient, which later decides how the
                    ' working lines compare the quadratic with 0.
                    Ff = 1
                End If

                If wr = 92 Then
                    S1 = 0
                    S2 = ""
                    list = Neg & display(caPrd(caL("<x>", 1, -Aa), caL("<x>", 1, -Cc), "1", "1"))
                    Ans = ""
                    Ff = -1
                End If

                If wr = 93 Then
                    S1 = 0
                    S2 = ""
                    ' The expanded form is x² - (Aa + Cc)x + Aa·Cc. For example, roots -2 and 3
                    ' give x² - x - 6, and the factored form follows as the first working line.
                    list = display(caQ("<x>", 1, -Aa - Cc, Aa * Cc))
                    Ans = display(caPrd(caL("<x>", 1, -Aa), caL("<x>", 1, -Cc), "1", "1"))
                    Ff = 1
                End If

                If wr = 94 Then
                    S1 = 0
                    S2 = ""
                    list = display(caQ("<x>", -1, Aa + Cc, -Aa * Cc))
                    Ans = Neg & display(caPrd(caL("<x>", 1, -Aa), caL("<x>", 1, -Cc), "1", "1"))
                    Ff = -1
                End If

                If wr = 95 Then
                    S1 = 0
                    S2 = ""
                    ' Each case splits the same quadratic between list and S1, so list minus S1 is
                    ' always x² - (Aa + Cc)x + Aa·Cc. For example, case 2 puts x² against (Aa +
                    ' Cc)x - Aa·Cc.
                    Select Case rand(1, 4, "doo")
                        Case 1
                            list = display(caQ("<x>", 1, -Aa - Cc, 0))
                            S1 = T1(-Aa * Cc)
                        Case 2
                            list = display(caQ("<x>", 1, 0, 0))
                            S1 = display(caL("<x>", Aa + Cc, -Aa * Cc))
                        Case 3
                            list = display(caQ("<x>", 1, 0, Aa * Cc))
                            S1 = display(caL("<x>", Aa + Cc, 0))
                        Case 4
                            list = display(caPrd(caL("<x>", 1, 0), caL("<x>", 1, -Aa - Cc), "1", "1"))
                            S1 = T1(-Aa * Cc)
                    End Select
                    S2 = display(caQ("<x>", 1, -Aa - Cc, Aa * Cc))
                    Ans = display(caPrd(caL("<x>", 1, -Aa), caL("<x>", 1, -Cc), "1", "1"))
                    Ff = 1
                End If

                If wr = 97 Then
                    S1 = 0
                    S2 = ""
                    ' These forms have x and x² in denominators, and each case is the quadratic of
                    ' wr 95 divided through by x².
                    Select Case rand(1, 4, "duu")
                        Case 1
                            list = "1" & DoSign(-Aa - Cc, FractBig(Abs(Aa + Cc), "<x>"))
                            S1 = DoLeadingSign(-Aa * Cc, FractBig(Abs(Aa * Cc), "<x><2>"))
                        Case 2
                            list = "1"
                            If Aa + Cc = 0 Then
                                S1 = DoLeadingSign(-Aa * Cc, FractBig(Abs(Aa * Cc), "<x><2>"))
                            Else
                                S1 = DoLeadingSign(Aa + Cc, FractBig(Abs(Aa + Cc), "<x>")) & DoSign(-Aa * Cc, FractBig(Abs(Aa * Cc), "<x><2>"))
                            End If
                        Case 3
                            list = "1" & DoSign(Aa * Cc, FractBig(Abs(Aa * Cc), "<x><2>"))
                            S1 = DoLeadingSign(Aa + Cc, FractBig(Abs(Aa + Cc), "<x>"))
                        Case 4
                            ' Setting Aa to 0 makes the roots 0 and Cc, so S2 and Ans below, which
                            ' are computed after this case, match the form D compared with D·Cc/x.
                            D = rand(2, 5)
                            Aa = 0
                            list = CStr(D)
                            S1 = DoLeadingSign(Aa + Cc, FractBig(D * Abs(Aa + Cc), "<x>"))
                    End Select
                    S2 = display(caQ("<x>", 1, -Aa - Cc, Aa * Cc))
                    Ans = display(caPrd(caL("<x>", 1, -Aa), caL("<x>", 1, -Cc), "1", "1"))
                    Ff = 1
                End If
                ' g holds the direction of the question's symbol, and Ff keeps the direction used
                ' in the working lines.
                g = Ff
                ' Swapping the two sides also reverses the symbol through g, so the solution set
                ' stays the same.
                If Between(wr, 95, 98) And ModNumeric.Flip0101() Then Swap(list, S1) : g = -g

                ' Ee is reused here only to choose one of the four symbols.
                Ee = GD1("ran1-4")
                ' Sorting the roots lets the answers name Aa as the lower root and Cc as the upper
                ' root.
                If Aa > Cc Then Swap(Aa, Cc)
                Select Case Ee
                    Case 1
                        ' With g negative the symbol flips, so a downward quadratic still gives
                        ' the solution between the roots. For example, -(x - a)(x - c) > 0 is the
                        ' same as (x - a)(x - c) < 0.
                        q(qq, iPart) = list & If(g > 0, Less, Greater) & S1
                        If S2 <> "" Then S2 &= If(Ff > 0, Less, Greater) & "0<cr>"
                        If Ans <> "" Then Ans &= If(Ff > 0, Less, Greater) & "0<cr>"
                        ' The answer stacks the rearranged quadratic S2, then the factored form,
                        ' then the solution, with S2 and Ans left out when they are empty.
                        an(qq, iPart) = S2 & Ans & T1(Aa) & " <#less> <x> <#less> " & T1(Cc)

                    Case 2
                        q(qq, iPart) = list & If(g > 0, LessEq, GreaterEq) & S1
                        If S2 <> "" Then S2 &= If(Ff > 0, LessEq, GreaterEq) & "0<cr>"
                        If Ans <> "" Then Ans &= If(Ff > 0, LessEq, GreaterEq) & "0<cr>"
                        an(qq, iPart) = S2 & Ans & T1(Aa) & " <#lessequal> <x> <#lessequal> " & T1(Cc)

                    Case 3
                        q(qq, iPart) = list & If(g > 0, Greater, Less) & S1
                        If S2 <> "" Then S2 &= If(Ff > 0, Greater, Less) & "0<cr>"
                        If Ans <> "" Then Ans &= If(Ff > 0, Greater, Less) & "0<cr>"
                        ' A strict "greater" symbol on an upward quadratic gives the two outer
                        ' rays beyond the sorted roots.
                        an(qq, iPart) = S2 & Ans & "<x> <#less> " & T1(Aa) & " or <x> <#greater> " & T1(Cc)

                    Case 4
                        q(qq, iPart) = list & If(g > 0, GreaterEq, LessEq) & S1
                        If S2 <> "" Then S2 &= If(Ff > 0, GreaterEq, LessEq) & "0<cr>"
                        If Ans <> "" Then Ans &= If(Ff > 0, GreaterEq, LessEq) & "0<cr>"
                        an(qq, iPart) = S2 & Ans & "<x> <#lessequal> " & T1(Aa) & " or <x> <#greaterequal> " & T1(Cc)

                End Select
                ' The answer space is appended after the symbol and right side, so it follows the
                ' whole inequality.
                q(qq, iPart) &= AnsSpace(mpAnswerOptions.mp4lineMedium, True)
            End If

        Next iPart
    End Sub


End Module
