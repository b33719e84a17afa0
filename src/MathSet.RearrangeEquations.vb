' Generates two question sections into the shared q and an arrays at row qq. One asks for a
' function formula rearranged to make x the subject; the other asks for a linear equation in a
' random letter to be solved. Each routine loops over the qsect questions and calls GetQ(i) to set
' the variant code wr, which picks the kind of question. It then writes the question text and the
' answer text. Equations are built backwards from a chosen integer solution, so their answers come
' out whole, and most multi-step variants include bracketed working lines separated by <cr>.
Option Strict Off
Option Explicit On

Partial Module MathSet

    ''' <summary>
    ''' Only wr values 1 to 4 produce a question, so wr Mod 10 equals wr in each test below.
    ''' </summary>
    Sub rearrange()
        Dim e As Integer, ft As ModAlgebra.Func
        For i = 1 To qsect
            GetQ(i)
            If wr.Between(1, 4) Then
                q(qq, 0) = TxMakeXSubject
                Dim neg As Boolean = False
                ' Each wr maps the draw into its own band, with tens digit wr - 1, and sends the
                ' upper draws negative. For wr = 1 a draw of 3 stays 3 and 6 becomes -2. For wr =
                ' 3 a draw of 2 becomes 22 and 8 becomes -22.
                If wr Mod 10 = 1 Then
                    e = GD1("ran1-8") : If e > 4 Then e = 4 - e
                End If
                If wr Mod 10 = 2 Then
                    e = GD1("ran1-12")
                    If e > 6 Then e = -4 - e Else e += 10
                End If
                If wr Mod 10 = 3 Then
                    e = GD1("ran1-10")
                    If e > 6 Then e = -14 - e Else e += 20
                End If
                If wr Mod 10 = 4 Then
                    e = GD1("ran1-8")
                    If e > 4 Then e = -26 - e Else e += 30
                End If
                ' DoFunction turns the code e into a Func. Its Formula is shown as y = ..., and
                ' its Inverse, written in <x>, is relabelled in <y> so the answer reads x = g(y).
                ft = DoFunction(e, 0, neg)
                q(qq, i) = "<y> = " & ft.Formula
                an(qq, i) = "<x> = " & ft.Inverse.Replace("<x>", "<y>")
                q(qq, i) &= AnsSpace(mpAnswerOptions.mp8lineLong, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each variant chooses the solution evv first and derives the other side from it. The answer
    ''' starts with the unswapped equation, then any working steps, then the solution line.
    ''' </summary>
    Sub equations1()
        Dim ev, ev2, den, coef, eo, evv As Integer, gv, s As String
        ' mine and other live outside the loop, so a wr matching no branch keeps the previous
        ' question's sides.
        Dim mine As String = ""
        Dim other As String = ""
        q(qq, 0) = TxSolve
        For i = 1 To qsect
            s = RanLetter()
            GetQ(i)
            ' Odd wr gives a solution from rand(0, 10, ""); even wr negates rand(1, 10, "").
            If wr Mod 2 = 1 Then evv = rand(0, 10, "") Else evv = -rand(1, 10, "")

            If wr = 1 Or wr = 2 Then
                ' Example: evv = 3, ev = -5 gives s - 5 = -2, step [ +5 ], answer s = 3.
                ev = GD1("+-ran1-10") : If Flip0101a Then mine = s & T2(ev, "") Else mine = f(ev) & Plus & s
                other = f(evv + ev)
                gv = T2(-ev, "")
                an(qq, i) = mine & Eq & other & "   [" & gv & " ]<cr>" & s & Eq & f(evv)
            End If

            If wr = 3 Or wr = 4 Then
                coef = rand(2, 10, "")
                mine = T1(coef, s)
                other = f(evv * coef)
                gv = Divide & f(coef)
                an(qq, i) = mine & Eq & other & "   [" & gv & " ]<cr>" & s & Eq & f(evv)
            End If

            If wr = 5 Or wr = 6 Then
                ' Here s/den = evv, so the answer is evv * den rather than evv.
                den = rand(2, 10, "") : mine = FractBig(s, den)
                other = f(evv)
                gv = " <#times> " & f(den)
                an(qq, i) = mine & Eq & other & "   [" & gv & " ]<cr>" & s & Eq & f(evv * den)
            End If

            If wr = 11 Or wr = 12 Then
                coef = rand(2, 10, "")
                ev = GD1("+-ran1-10") : mine = T1(coef, s) + T2(ev, "")
                other = f(coef * evv + ev)

                ' Working is subtract ev, then divide by coef. With coef = 4, ev = 2, evv = -3
                ' this gives 4s + 2 = -10, then 4s = -12, then s = -3.
                gv = "   [" & T2(-ev, "") & " ]<cr>" & T1(coef, s) & Eq & f(coef * evv) & "   [ <#divide> " & coef & " ]<cr>"
                an(qq, i) = mine & Eq & other & gv & s & Eq & f(evv)
            End If

            If wr = 13 Or wr = 14 Then
                ' The equation is ev - coef·s = ev - coef·evv. Only the final answer is given,
                ' with no working.
                coef = rand(2, 10, "") : ev = GD1("+-ran1-10") : mine = T1(ev, "") + T2(-coef, s)
                other = f(ev - coef * evv)
                an(qq, i) = s & Eq & f(evv)
            End If

            If wr = 15 Or wr = 16 Then
                den = rand(2, 10, "") : ev = GD1("+-ran1-10") : mine = FractBig(s, den) + T2(ev, "")
                other = f(evv + ev)
                gv = "   [" & T2(-ev, "") & " ]<cr>" & FractBig(s, den) & Eq & f(evv) & "   [ <#times> " & den & " ]<cr>"
                an(qq, i) = mine & Eq & other & gv & s & Eq & f(evv * den)
            End If

            If wr = 17 Or wr = 18 Then
                den = rand(2, 10, "") : ev = GD1("+-ran1-10")
                mine = T1(ev, "") & Minus & FractBig(s, den)
                other = f(ev - evv)
                an(qq, i) = s & Eq & f(evv * den)
            End If

            If wr = 19 Or wr = 20 Then
                den = rand(2, 10, "") : ev = GD1("+-ran1-10")
                ' The solution becomes a divisor in (evv·den)/s, so zero is replaced. Example: evv
                ' = 3, den = 4 gives 12/s + ev = 4 + ev.
                If evv = 0 Then evv = rand(1, 10, "")
                mine = FractBig(f(evv * den), s) & T2(ev, "")
                other = f(den + ev)
                an(qq, i) = s & Eq & f(evv)
            End If

            If wr = 21 Or wr = 22 Then
                coef = rand(2, 10, "")
                ' Redraws the offset until the right-hand value coef·(evv + ev) lies between -80
                ' and 80.
                Do
                    ev = GD1("+-ran1-10")
                Loop Until (coef * (evv + ev)).Between(-80, 80)
                mine = T1(coef, "(" & s & T2(ev, "") & ")")
                other = f(coef * (evv + ev))
                gv = "   [ <#divide> " & f(coef) & " ]<cr>" & s & T2(ev, "") & Eq & f(evv + ev) & "   [" & T2(-ev, "") & " ]<cr>"
                an(qq, i) = mine & Eq & other & gv & s & Eq & f(evv)
            End If

            If wr = 23 Or wr = 24 Then
                den = rand(2, 10, "") : ev = GD1("+-ran1-10")
                ' The numerator offset ev·den - evv makes s = evv satisfy the equation. Example:
                ' den = 3, ev = 2, evv = 4 gives (s + 2)/3 = 2, then s + 2 = 6, then s = 4.
                mine = FractBig(s & T2(ev * den - evv, ""), den)
                other = f(ev)
                gv = "   [ <#times> " & f(den) & " ]<cr>" & s & T2(ev * den - evv, "") & Eq & f(ev * den) & "   [" & T2(-ev * den + evv, "") & " ]<cr>"
                an(qq, i) = mine & Eq & other & gv & s & Eq & f(evv)
            End If

            If wr = 31 Or wr = 32 Then
                ' The equation is eo·s = coef·s + evv·(eo - coef), and the working divides by eo -
                ' coef.
                GD2("lo<hi1-10", coef, eo)
                mine = T1(eo, s)
                other = T1(coef, s) + T2(evv * (eo - coef), "")

                gv = "   [" & T2(-coef, s) & " ]<cr>" & T1(eo - coef, s) & Eq & f(evv * (eo - coef)) & "   [ <#divide> " & f(eo - coef) & " ]<cr>"
                an(qq, i) = mine & Eq & other & gv & s & Eq & f(evv)
            End If

            If wr = 33 Or wr = 34 Then
                GD2("lo<hi1-10", coef, eo)
                ' Same as 31/32 with ev added to both sides. Redraws until the right-hand constant
                ' evv·(eo - coef) + ev is non-zero.
                Do : ev = GD1("+-ran1-10")
                Loop Until evv * (eo - coef) + ev <> 0
                mine = T1(eo, s) + T2(ev, "")
                other = T1(coef, s) + T2(evv * (eo - coef) + ev, "")

                gv = "   [" & T2(-coef, s) & " ]<cr>" & T1(eo - coef, s) & T2(ev, "") & Eq & f(evv * (eo - coef) + ev) & "   [" & T2(-ev, "") & " ]<cr>" &
                            T1(eo - coef, s) & Eq & f(evv * (eo - coef)) & "   [ <#divide> " & f(eo - coef) & " ]<cr>"
                an(qq, i) = mine & Eq & other & gv & s & Eq & f(evv)
            End If

            If wr = 41 Or wr = 42 Then
                GD2("lo<hi1-10", coef, eo)
                Do : ev = GD1("+-ran1-10")
                Loop Until (evv * (eo - coef) + eo * ev).Between(-80, 80)

                mine = T1(eo, "(" & s & T2(ev, "") & ")")
                other = T1(coef, s) + T2(evv * (eo - coef) + eo * ev, "")

                ' Working expands eo(s + ev), moves coef·s left, removes eo·ev, then divides by eo
                ' - coef.
                gv = "   [ expand ]<cr>" & T1(eo, s) & T2(eo * ev, "") & Eq & other & "   [" & T2(-coef, s) & " ]<cr>" &
                     T1(eo - coef, s) & T2(eo * ev, "") & Eq & f(evv * (eo - coef) + eo * ev) & "   [" & T2(-eo * ev, "") & " ]<cr>" &
                     T1(eo - coef, s) & Eq & f(evv * (eo - coef)) & "   [ <#divide> " & f(eo - coef) & " ]<cr>"

                an(qq, i) = mine & Eq & other & gv & s & Eq & f(evv)
            End If

            If wr = 43 Or wr = 44 Then
                GD2("lo<hi2-10", coef, eo)
                If wr Mod 2 = 1 Then
                    ' Any offsets ev = k·eo - evv and ev2 = k·coef - evv make coef(s + ev) = eo(s
                    ' + ev2) reduce to (eo - coef)s = (eo - coef)evv. Odd wr tries k = 1, 2, 3 and
                    ' even wr tries k = -1, -2, -3, until no offset is zero.
                    ev = eo - evv : ev2 = coef - evv
                    If ev = 0 Or ev2 = 0 Then ev = 2 * eo - evv : ev2 = 2 * coef - evv
                    ' When evv = eo = 2coef the doubled offset is zero as well; tripling avoids it.
                    If ev2 = 0 Then ev = 3 * eo - evv : ev2 = 3 * coef - evv
                Else
                    ev = -eo - evv : ev2 = -coef - evv
                    If ev = 0 Or ev2 = 0 Then ev = -2 * eo - evv : ev2 = -2 * coef - evv
                    If ev2 = 0 Then ev = -3 * eo - evv : ev2 = -3 * coef - evv
                End If

                mine = T1(coef, "(" & s & T2(ev, "") & ")")
                other = T1(eo, "(" & s & T2(ev2, "") & ")")

                ' The constant coef·ev - eo·ev2 equals evv·(eo - coef). Example: coef = 2, eo = 5,
                ' evv = 3, k = 1 gives 2(s + 2) = 5(s - 1), then 4 = 3s - 5, then 9 = 3s.
                gv = "   [ expand ]<cr>" & T1(coef, s) & T2(coef * ev, "") & Eq & T1(eo, s) & T2(eo * ev2, "") & "   [" & T2(-coef, s) & " ]<cr>" &
                     f(coef * ev) & Eq & T1(eo - coef, s) & T2(eo * ev2, "") & "   [" & T2(-eo * ev2, "") & " ]<cr>" &
                     f(coef * ev - eo * ev2) & Eq & T1(eo - coef, s) & "   [ <#divide> " & f(eo - coef) & " ]<cr>"

                an(qq, i) = mine & Eq & other & gv & s & Eq & f(evv)
            End If

            If wr = 45 Or wr = 48 Then
                ' den serves as a second bracket offset here, not a denominator. The right-hand
                ' total is kept between -80 and 80.
                GD2("sum4-10", coef, eo)
                Do
                    ev = GD1("+-ran1-10") : den = GD1("+-ran1-10")
                Loop Until (eo * (evv + ev) + coef * (evv + den)).Between(-80, 80)

                If Flip0101a() Then
                    mine = T1(eo, "(" & s & T2(ev, "") & ")") + T2(coef, "(" & s & T2(den, "") & ")")
                    other = f(eo * (evv + ev) + coef * (evv + den))
                Else
                    mine = T1(eo, "(" & s & T2(ev, "") & ")")
                    ' This is the same equation with the coef bracket moved to the right, negated,
                    ' beside the constant.
                    other = T1(-coef, "(" & s & T2(den, "") & ")") + T2(eo * (evv + ev) + coef * (evv + den), "")
                End If

                an(qq, i) = s & Eq & f(evv)
            End If

            ' This is the difference form eo(s + ev) - coef(s + den), handled like 45/48.
            If wr = 47 Or wr = 46 Then
                GD2("lo<hi2-10", coef, eo)
                Do
                    ev = GD1("+-ran1-10") : den = GD1("+-ran1-10")
                Loop Until (eo * (evv + ev) - coef * (evv + den)).Between(-80, 80)

                If Flip0101a() Then
                    mine = T1(eo, "(" & s & T2(ev, "") & ")") + T2(-coef, "(" & s & T2(den, "") & ")")
                    other = f(eo * (evv + ev) - coef * (evv + den))
                Else
                    mine = T1(eo, "(" & s & T2(ev, "") & ")")
                    other = T1(coef, "(" & s & T2(den, "") & ")") + T2(eo * (evv + ev) - coef * (evv + den), "")
                End If

                an(qq, i) = s & Eq & f(evv)
            End If

            If wr = 51 Or wr = 52 Then
                GD2("lo<hi1-10", coef, eo)
                Do : ev = GD1("+-ran1-10")
                Loop Until (evv * (eo - coef) + eo * ev).Between(-80, 80)
                mine = s & T2(ev, "")
                ' Multiplying by eo gives eo·s + eo·ev = coef·s + evv(eo - coef) + eo·ev, so s =
                ' evv. Only the answer is given.
                other = FractBig(T1(coef, s) + T2(evv * (eo - coef) + eo * ev, ""), eo)
                an(qq, i) = s & Eq & f(evv)
            End If

            If wr.Between(53, 56) Then
                GD2("lo<hi2-10", coef, eo)
                If wr Mod 2 = 1 Then
                    ev = eo - evv : ev2 = coef - evv
                    If ev = 0 Or ev2 = 0 Then ev = 2 * eo - evv : ev2 = 2 * coef - evv
                    ' When evv = eo = 2coef the doubled offset is zero as well; tripling avoids it.
                    If ev2 = 0 Then ev = 3 * eo - evv : ev2 = 3 * coef - evv
                Else
                    ev = -eo - evv : ev2 = -coef - evv
                    If ev = 0 Or ev2 = 0 Then ev = -2 * eo - evv : ev2 = -2 * coef - evv
                    If ev2 = 0 Then ev = -3 * eo - evv : ev2 = -3 * coef - evv
                End If

                If wr.Between(53, 54) Then
                    ' Cross-multiplying (s + ev)/eo = (s + ev2)/coef gives coef(s + ev) = eo(s +
                    ' ev2), the same equation as 43/44.
                    mine = FractBig(s & T2(ev, ""), eo)
                    other = FractBig(s & T2(ev2, ""), coef)
                Else
                    ' eo/(s + ev) = coef/(s + ev2) cross-multiplies to (eo - coef)s = (eo -
                    ' coef)evv. At the solution, s + ev equals eo, -eo, or twice or three times one
                    ' of them.
                    mine = FractBig(eo, s & T2(ev, ""))
                    other = FractBig(coef, s & T2(ev2, ""))
                End If
                an(qq, i) = s & Eq & f(evv)
            End If

            ' The swap affects only the question; the answer's first line keeps the order mine =
            ' other.
            If Flip0101b() Then Swap(mine, other)

            ' Multi-step variants (wr > 10) get the taller answer space.
            q(qq, i) = mine & Eq & other & If(wr > 10, AnsSpace(mpAnswerOptions.mp6lineLong, True), AnsSpace(mpAnswerOptions.mp4lineMedium, True))
        Next
    End Sub

End Module
