' Builds a trigonometry question section. For each of the qsect questions it calls GetQ(n), then
' uses the value in wr to fill the section heading q(qq, 0), the question text q(qq, n) and the
' answer text an(qq, n). The wr values 1, 2, 6 and 7 give Pythagoras questions, 20 naming sides,
' 21-23 ratio fractions, 24-29 calculator values, 31-39 basic right-triangle solutions, 51-55 sine
' rule, cosine rule and area, and 81-89 exact values. These blocks test values that do not
' overlap, so at most one runs per question. Each triangle question draws its triangle by passing
' it through BoundTriangle, DoBlankGrid and TrigTriangle, then appends an answer space with
' AnsSpace.
Imports System.Math

Partial Module MathSet

#Region "Trigonometry"

    ''' <summary>
    ''' Each block that runs for a question writes the shared heading row q(qq, 0), so the heading
    ''' left at the end comes from the last question that matched a block. The same z, tri and
    ''' scratch variables are reused on every pass.
    ''' </summary>
    Sub trig1()

        ' Random no. of specific type of questions

        Dim n As Integer
        Dim mult As Integer
        Dim a, b, c As Double
        Dim t, u As Double
        Dim txtAns As String = ""
        Dim txtAng As String
        Dim txt As String
        Dim grid As GridInfo
        Dim tri As trig
        Dim part, parent As Integer
        Dim z As GridMetric
        Dim s As String
        Dim ta As Double
        Dim xdim, ydim, zdim As Double

        ' A wr value that matches none of the blocks leaves q(qq, n) and an(qq, n) untouched for
        ' that question.
        For n = 1 To qsect    ' Do each question

            ' The blocks below are chosen only from wr as it stands after this call.
            GetQ(n)

            ' Solve pythagoras
            If wr = 1 Or wr = 2 Or wr = 6 Or wr = 7 Then
                q(qq, 0) = "Find the unknown quantity (correct to 1 decimal place):"
                s = RanLetter()
                tri = ratgen(5)
                ' All angle labels and marks are cleared, so the drawing shows only the three
                ' sides, one of which becomes the unknown.
                tri.anga = ""
                tri.angb = ""
                tri.angc = ""
                tri.markA = angtype.None
                tri.markB = angtype.None
                If wr = 1 Or wr = 2 Then    ' use pythag triples
                    Dim tt() As String = GD("pythagtriples")
                    Dim a1 As Integer = 1                    ' Min multiplier
                    ' The upper bound keeps the scaled third triple value at or below 100. For
                    ' example, a triple ending in 13 gives Int(100 / 13) = 7, so the multiplier
                    ' runs from 1 to 7 and that side is at most 91.
                    Dim a2 As Integer = Int(100 / tt(2))     ' Max multiplier
                    mult = Ran(a1, a2)               ' Calculate multiplier
                    a = tt(0) * mult
                    b = tt(1) * mult
                    c = tt(2) * mult
                    ' When the drawn triangle's sidea is longer than its sideb, a and b are
                    ' exchanged, so the numbers written on the legs follow the drawing's
                    ' proportions rather than the triple's order.
                    If CSng(tri.sidea) > CSng(tri.sideb) Then
                        Swap(a, b)    ' Make sides match
                    End If
                Else
                    a = tri.sidea
                    b = tri.sideb
                    c = tri.sidec
                    ' The smallest multiplier grows as the hypotenuse approaches the longer leg,
                    ' so that after scaling and rounding the two still differ. For example, a gap
                    ' of 0.25 gives Int(4 + 2) = 6, so the scaled gap is at least 1.5.
                    Dim a1 As Integer = Int(1 / (c - max(a, b)) + 2)
                    Dim a2 As Integer = 100
                    mult = Ran(a1, a2)
                    ' Rounding to whole numbers means the triangle is no longer exactly
                    ' right-angled. The answer below is worked from these rounded values, so it
                    ' matches the numbers printed on the drawing.
                    a = Round(a * mult, 0)
                    b = Round(b * mult, 0)
                    c = Round(c * mult, 0)
                End If
                tri.sidea = a
                tri.sideb = b
                tri.sidec = c
                ' For wr 2 and 7 a leg is unknown and Flip2 picks which one. For wr 1 and 6 the
                ' hypotenuse is unknown. The unknown side's label is replaced by the random letter
                ' s.
                If wr = 2 Or wr = 7 Then
                    If Flip2() Then
                        ' The value under the root is the hypotenuse squared minus the known leg
                        ' squared. For example, c = 13 and b = 12 give 169 - 144 = 25, and the
                        ' rounded value after Eq is 5.
                        an(qq, n) = root(c * c - b * b, 2) & Eq & Round(Sqrt(c * c - b * b), 1)
                        tri.sidea = s
                    Else
                        an(qq, n) = root(c * c - a * a, 2) & Eq & Round(Sqrt(c * c - a * a), 1)
                        tri.sideb = s
                    End If
                Else
                    an(qq, n) = root(a * a + b * b, 2) & Eq & Round(Sqrt(b * b + a * a), 1)
                    tri.sidec = s
                End If
                ' z goes to BoundTriangle first and is then used by DoBlankGrid and TrigTriangle.
                ' The drawing is the grid head, the triangle and the grid tail joined in that
                ' order.
                BoundTriangle(z, tri, 7.5, 5, True)
                grid = DoBlankGrid(z)
                q(qq, n) = grid.head & TrigTriangle(z, tri, False) & grid.tail
                q(qq, n) = q(qq, n) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
            End If

            ' Name sides
            If wr = 20 Then
                q(qq, 0) = "Give the name of the side marked X:"
                tri = ratgen(5)
                tri.sidea = ""
                tri.sideb = ""
                tri.sidec = ""
                tri.angc = ""
                ' Flip2 decides which acute angle is the reference. The branch that clears angle A
                ' names the sides against angle B, so side b is opposite and side a is adjacent.
                ' The other branch swaps those two roles, and side c is always the hypotenuse.
                If Flip2() Then
                    tri.markA = angtype.None
                    tri.anga = ""
                    ' The number returned by GD1("ran1-3") picks which side is labelled X and sets
                    ' the matching answer word.
                    Select Case CInt(GD1("ran1-3"))
                        Case 1
                            tri.sideb = "X"
                            an(qq, n) = "Opposite"
                        Case 2
                            tri.sidea = "X"
                            an(qq, n) = "Adjacent"
                        Case 3
                            tri.sidec = "X"
                            an(qq, n) = "Hypotenuse"
                    End Select
                Else
                    tri.markB = angtype.None
                    tri.angb = ""
                    Select Case CInt(GD1("ran1-3"))
                        Case 1
                            tri.sidea = "X"
                            an(qq, n) = "Opposite"
                        Case 2
                            tri.sideb = "X"
                            an(qq, n) = "Adjacent"
                        Case 3
                            tri.sidec = "X"
                            an(qq, n) = "Hypotenuse"
                    End Select
                End If
                BoundTriangle(z, tri, 7.5, 5, True)
                grid = DoBlankGrid(z)
                q(qq, n) = grid.head & TrigTriangle(z, tri, False) & grid.tail
                q(qq, n) = q(qq, n) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
            End If

            ' Find sin/cos/tan
            If Between(wr, 21, 23) Then
                q(qq, 0) = "Find the following (answer as a simplified fraction):"
                s = RanUpper()
                tri = ratgen(5)
                tri.anga = ""
                tri.angb = ""
                tri.angc = ""
                tri.markA = angtype.None
                tri.markB = angtype.None
                Dim tt() As String = GD("pythagtriples")
                Dim a1 As Integer = 1                    ' Min multiplier
                Dim a2 As Integer = Int(100 / tt(2))     ' Max multiplier
                mult = Ran(a1, a2)               ' Calculate multiplier
                ' a, b and c keep the unscaled triple while the drawing shows the scaled sides.
                ' The ratio is the same either way, so the multiplier never reaches the answer.
                a = tt(0)
                b = tt(1)
                c = tt(2)
                If CSng(tri.sidea) > CSng(tri.sideb) Then
                    Swap(a, b)    ' Make sides match
                End If
                tri.sidea = a * mult
                tri.sideb = b * mult
                tri.sidec = c * mult
                ' When angle B is the marked angle, a and b are swapped so that a holds the side
                ' opposite the marked angle and b the side adjacent to it. The fractions below
                ' then serve both orientations.
                If Flip2() Then
                    tri.markA = angtype.Arc
                    tri.anga = s
                Else
                    tri.markB = angtype.Arc
                    tri.angb = s
                    Swap(a, b)
                End If
                BoundTriangle(z, tri, 7.5, 5, True)
                grid = DoBlankGrid(z)
                If wr = 21 Then
                    q(qq, n) = "sin(" & s & ")<cr>" & grid.head & TrigTriangle(z, tri, False) & grid.tail
                    ' The answers are opposite over hypotenuse, adjacent over hypotenuse and
                    ' opposite over adjacent, passed to fract. For example, a 3, 4, 5 triple with
                    ' angle A marked gives sin as fract(3, 5), whatever multiplier was drawn.
                    an(qq, n) = fract(a, c)
                End If
                If wr = 22 Then
                    q(qq, n) = "cos(" & s & ")<cr>" & grid.head & TrigTriangle(z, tri, False) & grid.tail
                    an(qq, n) = fract(b, c)
                End If
                If wr = 23 Then
                    q(qq, n) = "tan(" & s & ")<cr>" & grid.head & TrigTriangle(z, tri, False) & grid.tail
                    an(qq, n) = fract(a, b)
                End If
                q(qq, n) = q(qq, n) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
            End If

            ' Numbers without a calculator
            If Between(wr, 24, 29) Then
                q(qq, 0) = "Work out the value of the following (correct to 3 sig figs):"
                If Between(wr, 24, 26) Then
                    ' part is 0, 1 or 2, and the same index goes to trigname and to trigit, so the
                    ' function named in the question is the one evaluated. The second argument of
                    ' 1 is the same scale used in the divided form of Case 1 further down.
                    part = wr - 24
                    t = Ran(1, 89)
                    q(qq, n) = trigname(part) & "(" & t & Deg & ")"
                    an(qq, n) = SfRound(trigit(t, 1, part), 3)
                End If
                If Between(wr, 27, 29) Then
                    part = wr - 27
                    If wr = 27 Or wr = 28 Then
                        ' For wr 27 and 28 the argument lies between 0.018 and 0.999. For wr 29 it
                        ' is either 1.1 to 57.3 or 0.02 to 1.00, chosen by Flip2.
                        u = 0.001 * Ran(18, 999)
                    Else
                        If Not Flip2() Then
                            u = 0.1 * Ran(11, 573)
                        Else
                            u = 0.01 * Ran(2, 100)
                        End If
                    End If
                    q(qq, n) = trigname(part) & ix(-1) & "(" & u & ")"
                    ' The inverse-function answer is given in degrees, so Deg is appended after
                    ' rounding to 3 significant figures.
                    an(qq, n) = SfRound(invtrigit(1, u, part), 3) & Deg
                End If
                q(qq, n) = q(qq, n) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
            End If

            ' Complete basic solution
            If Between(wr, 31, 39) Then
                ' Nine wr values map onto a 3-by-3 layout. For example, wr 31 gives (30 Mod 3,
                ' Int(30 / 3) - 10) = (0, 0), wr 35 gives (1, 1) and wr 39 gives (2, 2). part
                ' picks the function and parent picks the unknown: a side in the numerator, a side
                ' in the denominator, or the angle.
                part = (wr - 1) Mod 3
                parent = Int((wr - 1) / 3) - 10    ' Parent one
                tri = ratgen(5)
                q(qq, 0) = "Find the unknown quantity (correct to 1 decimal place):"
                ' Angle unknowns (parent 2) get an upper-case label and side unknowns get a random
                ' letter.
                txt = If(parent = 2, RanUpper(), RanLetter())
                Select Case parent
                    Case 0
                        t = Ran(5, 85)
                        u = Ran(10, 100)
                        ' The unknown side is trigit of angle t scaled by the known side u.
                        txtAns = DpRound(trigit(t, u, part), 1)
                        ' The given angle goes at A when t and the drawn angle A fall on the same
                        ' side of 45 degrees, otherwise at B. This keeps the figure's shape close
                        ' to the stated angle.
                        If (t < 45 And Val(tri.anga) < 45) Or (t >= 45 And Val(tri.anga) >= 45) Then
                            tri.anga = t & Deg
                            tri.angb = ""
                            tri.angc = ""
                            ' With the angle at A, part 0 shows a and c, part 1 shows b and c, and
                            ' part 2 shows a and b. The unknown is on a for parts 0 and 2 and on b
                            ' for part 1. The B branch mirrors this with a and b exchanged.
                            tri.sidea = If(part = 1, "", txt)
                            tri.sideb = If(part = 1, txt, If(part = 2, CStr(u), ""))
                            tri.sidec = If(part = 2, "", CStr(u))
                        Else
                            tri.angb = t & Deg
                            tri.anga = ""
                            tri.angc = ""
                            tri.sideb = If(part = 1, "", txt)
                            tri.sidea = If(part = 1, txt, If(part = 2, CStr(u), ""))
                            tri.sidec = If(part = 2, "", CStr(u))
                        End If
                        an(qq, n) = txt & Eq & txtAns
                    Case 1
                        t = Ran(5, 85)
                        u = Ran(10, 100)
                        ' Here the known side u sits where the unknown stood in Case 0, and the
                        ' unknown is u divided by the ratio. So parts 0 and 1 ask for the
                        ' hypotenuse and part 2 asks for side b.
                        txtAns = DpRound(u / trigit(t, 1, part), 1)
                        If (t < 45 And Val(tri.anga) < 45) Or (t >= 45 And Val(tri.anga) >= 45) Then
                            tri.anga = t & Deg
                            tri.angb = ""
                            tri.angc = ""
                            tri.sidea = If(part = 1, "", CStr(u))
                            tri.sideb = If(part = 1, CStr(u), If(part = 2, txt, ""))
                            tri.sidec = If(part = 2, "", txt)
                        Else
                            tri.angb = t & Deg
                            tri.anga = ""
                            tri.angc = ""
                            tri.sideb = If(part = 1, "", CStr(u))
                            tri.sidea = If(part = 1, CStr(u), If(part = 2, txt, ""))
                            tri.sidec = If(part = 2, "", txt)
                        End If
                        an(qq, n) = txt & Eq & txtAns
                    Case 2
                        t = Ran(5, 85)
                        u = Ran(10, 100)
                        ' The shown side is truncated to a whole number, so the angle is
                        ' recomputed from u and ta and is usually not t. For example, 32.14 is
                        ' shown as 32, and the answer is the angle that fits 32 and 50. A side under
                        ' 1 is shown as 1, not 0.
                        ta = Math.Max(1, Int(trigit(t, u, part)))
                        txtAng = DpRound(invtrigit(u, ta, part), 1)
                        ' t is replaced by the recomputed angle, so the 45-degree placement test
                        ' below uses the angle that the shown sides give.
                        t = txtAng
                        If (t < 45 And Val(tri.anga) < 45) Or (t >= 45 And Val(tri.anga) >= 45) Then
                            tri.anga = txt
                            tri.angb = ""
                            tri.angc = ""
                            tri.sidea = If(part = 1, "", CStr(ta))
                            tri.sideb = If(part = 1, CStr(ta), If(part = 2, CStr(u), ""))
                            tri.sidec = If(part = 2, "", CStr(u))
                        Else
                            tri.angb = txt
                            tri.anga = ""
                            tri.angc = ""
                            tri.sideb = If(part = 1, "", CStr(ta))
                            tri.sidea = If(part = 1, CStr(ta), If(part = 2, CStr(u), ""))
                            tri.sidec = If(part = 2, "", CStr(u))
                        End If
                        ' Only the angle label txt appears on the drawing; the rounded angle value
                        ' and Deg appear in the answer.
                        an(qq, n) = txt & Eq & txtAng & Deg
                End Select
                BoundTriangle(z, tri, 7.5, 5, True)
                grid = DoBlankGrid(z)
                q(qq, n) = grid.head & TrigTriangle(z, tri, False) & grid.tail
                q(qq, n) = q(qq, n) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
            End If

            ' Non-right angled Triangle Questions
            If Between(wr, 51, 55) Then
                q(qq, 0) = "Find the unknown quantity (correct to 1 decimal place):"
                txt = If(wr = 52 Or wr = 54, RanUpper(), RanLetter())
                tri = nonratgen(5)
                ' Increase sides by random factor
                a = tri.sidea
                b = tri.sideb
                c = tri.sidec
                ' Sides are scaled by 30 to 100 and rounded to whole numbers, while the angles
                ' keep their generated values. The rounding leaves sides and angles only
                ' approximately consistent, and the answers use the rounded sides.
                mult = Ran(30, 100)
                a = Round(a * mult, 0)
                b = Round(b * mult, 0)
                c = Round(c * mult, 0)
                tri.sidea = a
                tri.sideb = b
                tri.sidec = c
                ' Convert angles to radian for calculations
                xdim = ToRad(Val(tri.anga))
                ydim = ToRad(Val(tri.angb))
                zdim = ToRad(Val(tri.angc))
                '------------------------------------------------------
                Select Case wr
                    Case 51 ' Sine Rule
                        Select Case CInt(GD1("ran1-6"))
                            'x, a, y, b
                            Case 1
                                tri.sidea = txt
                                tri.sidec = ""
                                tri.angc = ""
                                ' Each sine-rule case blanks one side and its opposite angle,
                                ' labels the target side with txt, and scales a known side by the
                                ' ratio of sines of the opposite angles. In case 1, for example, a
                                ' = b / sin B * sin A.
                                txtAns = DpRound(b / Sin(ydim) * Sin(xdim), 1)
                                'x, a, z, c
                            Case 2
                                tri.sidea = txt
                                tri.sideb = ""
                                tri.angb = ""
                                txtAns = DpRound(c / Sin(zdim) * Sin(xdim), 1)
                                'y, b, x, a
                            Case 3
                                tri.sideb = txt
                                tri.sidea = ""
                                tri.anga = ""
                                txtAns = DpRound(c / Sin(zdim) * Sin(ydim), 1)
                                'y, b, z, c
                            Case 4
                                tri.sideb = txt
                                tri.sidec = ""
                                tri.angc = ""
                                txtAns = DpRound(a / Sin(xdim) * Sin(ydim), 1)
                                'z, c, x, a
                            Case 5
                                tri.sidec = txt
                                tri.sideb = ""
                                tri.angb = ""
                                txtAns = DpRound(a / Sin(xdim) * Sin(zdim), 1)
                                'z, c, y, b
                            Case 6
                                tri.sidec = txt
                                tri.sidea = ""
                                tri.anga = ""
                                txtAns = DpRound(b / Sin(ydim) * Sin(zdim), 1)
                        End Select
                        '-----------------------------------
                    Case 52 ' Find angle
                        Select Case CInt(GD1("ran1-4"))
                            'angle x, opp side a, angle y, side b
                            Case 1
                                tri.anga = txt
                                tri.sidec = ""
                                tri.angc = ""
                                ' The angle cases keep two sides and one angle, and get the
                                ' unknown angle from the sine ratio with asinDeg, which gives
                                ' degrees directly.
                                txtAns = DpRound(asinDeg(Sin(ydim) / b * a), 1)
                                'x, a,z,c
                            Case 2
                                tri.anga = txt
                                tri.sideb = ""
                                tri.angb = ""
                                txtAns = DpRound(asinDeg(Sin(zdim) / c * a), 1)
                                'y,b,x,a
                            Case 3
                                tri.angb = txt
                                tri.sidea = ""
                                tri.anga = ""
                                txtAns = DpRound(asinDeg(Sin(zdim) / c * b), 1)
                                'y,b,z,c
                            Case 4
                                tri.angb = txt
                                tri.sidec = ""
                                tri.angc = ""
                                txtAns = DpRound(asinDeg(Sin(xdim) / a * b), 1)
                        End Select
                        '-------------------------------------------------
                    Case 53 ' Cosine Rule
                        Select Case CInt(GD1("ran1-3"))
                            ' x , b,c,a
                            Case 1
                                tri.sidea = txt
                                tri.angb = ""
                                tri.angc = ""
                                ' Each cosine-rule case keeps two sides and the angle between
                                ' them, blanks the other two angles, and labels the third side as
                                ' the unknown.
                                txtAns = DpRound(Sqrt(b * b + c * c - 2 * b * c * Cos(xdim)), 1)
                                ' x , a, c, b
                            Case 2
                                tri.sideb = txt
                                tri.angc = ""
                                tri.anga = ""
                                txtAns = DpRound(Sqrt(c * c + a * a - 2 * c * a * Cos(ydim)), 1)
                                ' x, a, b, c
                            Case 3
                                tri.sidec = txt
                                tri.anga = ""
                                tri.angb = ""
                                txtAns = DpRound(Sqrt(a * a + b * b - 2 * a * b * Cos(zdim)), 1)
                        End Select
                        '------------------------------------------------
                    Case 54
                        ' Find angle
                        Select Case CInt(GD1("ran1-3"))
                            ' a, x
                            Case 1
                                tri.anga = txt
                                tri.angb = ""
                                tri.angc = ""
                                ' All three sides stay shown, and the unknown angle comes from the
                                ' rearranged cosine rule. The label txt replaces the one angle
                                ' being asked for.
                                txtAns = DpRound(acosDeg((b * b + c * c - a * a) / (2 * b * c)), 1)   ' find arccos
                            ' b, y
                            Case 2
                                tri.angb = txt
                                tri.angc = ""
                                tri.anga = ""
                                txtAns = DpRound(acosDeg((c * c + a * a - b * b) / (2 * c * a)), 1)   ' find arccos
                            ' c, z
                            Case 3
                                tri.angc = txt
                                tri.anga = ""
                                tri.angb = ""
                                txtAns = DpRound(acosDeg((a * a + b * b - c * c) / (2 * a * b)), 1)   ' find arccos
                        End Select
                        '------------------------------------------------------------------
                    Case 55 ' Area of Triangle
                        ' The label for the answer becomes the word Area instead of a letter. Each
                        ' case keeps two sides and the angle between them, blanking the third side
                        ' and the other two angles.
                        txt = "Area"
                        Select Case CInt(GD1("ran1-3"))
                            ' x,y, a
                            Case 1
                                tri.sidea = ""
                                tri.angb = ""
                                tri.angc = ""
                                ' The area is half the product of the two shown sides times the
                                ' sine of the angle between them, for example 0.5 * b * c * sin A.
                                txtAns = DpRound(0.5 * b * c * Sin(xdim), 1)
                                ' z,y, c
                            Case 2
                                tri.sideb = ""
                                tri.angc = ""
                                tri.anga = ""
                                txtAns = DpRound(0.5 * c * a * Sin(ydim), 1)
                                ' x, z, b
                            Case 3
                                tri.sidec = ""
                                tri.anga = ""
                                tri.angb = ""
                                txtAns = DpRound(0.5 * a * b * Sin(zdim), 1)
                        End Select
                End Select
                BoundTriangle(z, tri, 7.5, 5, True)
                grid = DoBlankGrid(z)
                q(qq, n) = If(wr = 55, "Calculate the area:<cr>", "") & grid.head & TrigTriangle(z, tri, False) & grid.tail
                ' Only the angle-finding types 52 and 54 add the degree sign, and only the area
                ' type 55 adds units.
                an(qq, n) = txt & Eq & txtAns & If(wr = 52 Or wr = 54, Deg, "") & If(wr = 55, " units<2>", "")
                q(qq, n) = q(qq, n) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
            End If

            If Between(wr, 81, 89) Then
                q(qq, 0) = "Give the following as exact values:"
                ' part runs 1 to 9. GD2 fills both the angle t and the exact answer txtAns from
                ' the named list, so question and answer always come from the same entry.
                part = wr - 80
                txt = ""
                Select Case part
                    ' sin and cos 90<=x<=180
                    Case 1 : GD2("sin90", t, txtAns) : txt = "sin " & t & Deg
                    Case 2 : GD2("cos90", t, txtAns) : txt = "cos " & t & Deg
                    Case 3 : GD2("tan90", t, txtAns) : txt = "tan " & t & Deg
                    ' sin and cos 180<=x<=360
                    Case 4 : GD2("sin360", t, txtAns) : txt = "sin " & t & Deg
                    Case 5 : GD2("cos360", t, txtAns) : txt = "cos " & t & Deg
                    Case 6 : GD2("tan360", t, txtAns) : txt = "tan " & t & Deg
                    ' sin and cos  -30<=x<=-360
                    Case 7 : GD2("sin30-360", t, txtAns)
                        ' The stored angle t is written as the negative angle -(360 - t). That
                        ' angle has the same sine as t, so the stored exact answer still holds.
                        ' For example, t = 300 is asked as sin(-60 degrees).
                        t = 360 - t : txt = "sin(<#minus>" & t & "<#degree>)"
                    Case 8 : GD2("cos30-360", t, txtAns)
                        ' No conversion is needed for cosine, since cos(-t) equals cos(t), and the
                        ' stored t is shown negated as it stands.
                        txt = "cos(<#minus>" & t & "<#degree>)"
                    Case 9 : GD2("tan30-360", t, txtAns)
                        ' Tangent repeats every 180 degrees, so -(360 - t) again shares the stored
                        ' answer for t.
                        t = 360 - t : txt = "tan(<#minus>" & t & "<#degree>)"
                End Select
                ' Exact-value questions have no drawing and use the shorter answer space.
                q(qq, n) = txt & AnsSpace(mpAnswerOptions.mpShortAnswer, True)
                an(qq, n) = txt & Eq & txtAns
            End If
        Next
    End Sub

#End Region

End Module
