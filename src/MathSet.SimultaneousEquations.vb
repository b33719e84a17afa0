' Builds a section of simultaneous-equation questions: a heading, then qsect questions, each a
' pair of linear equations in two random letters. For each question the difficulty code wr is
' folded into a level. The level decides how the two coefficient pairs relate and which list the
' solution is drawn from. Draws repeat until the right-hand sides stay small. Codes above 50 then
' turn the solution into halves, and the equations and answer are written into q and an at row qq.
Partial Module MathSet


    Sub simeqn() 'pages 38-41 simultaneous equations
        q(qq, 0) = TxSolve

        For a = 1 To qsect
            GetQ(a)

            Dim va2 As String = ModNumeric.RanLetter()
            Dim va As String = ModNumeric.RanLetter()

            ' For wr of 10 and above this gives 10 to 49: wr 13 and wr 53 both give level 13, so
            ' codes above 50 reuse the same bands and only add the halving step further down.
            Dim level = (wr - 10) Mod 40 + 10

            Dim b As Integer, c As Integer
            Dim d As Integer, e As Integer
            Dim x As Decimal, y As Decimal

            If level.Between(11, 14) Then
                GD2("simeqnpair", b, c)
                ' Exactly one coefficient is shared, so the same pair drawn twice is drawn again.
                Do
                    GD2("simeqnpair", d, e)
                Loop Until d = b Xor e = c

                ' On even codes the shared coefficient is given opposite signs, so adding the
                ' equations removes a letter; odd codes keep equal signs. When the shared value is
                ' b, d is negated and both pairs swapped: pairs (3,5) and (3,2) become (5,3) and
                ' (2,-3).
                If wr Mod 2 = 0 And e = c Then
                    e = -c
                ElseIf wr Mod 2 = 0 Then
                    d = -b
                    Swap(b, c)
                    Swap(d, e)
                End If

                ' Levels 11 and 12 draw from the first list, 13 and 14 from the second, and the
                ' draw repeats until both right-hand sides are at most 30 in size and the solution
                ' is not 0, 0.
                Do
                    If level.Between(11, 12) Then
                        GD2("pair1-10", x, y)
                    Else
                        GD2("+-0pair1-10", x, y)
                    End If
                Loop Until Math.Abs(b * x + c * y) <= 30 And Math.Abs(d * x + e * y) <= 30 And Not (x = 0 And y = 0)
            End If

            ' No coefficient is shared here; the first pair needs a value of at most 3, and the
            ' second pair is redrawn until ModNumeric.MultipleCheck23 accepts all four values.
            If level.Between(21, 24) Then
                Do
                    GD2("simeqnpair", b, c)
                Loop Until b <= 3 Or c <= 3

                Do
                    GD2("simeqnpair", d, e)
                Loop Until ModNumeric.MultipleCheck23(b, c, d, e)

                ' Even codes negate e when c and e divide one another; otherwise they negate d and
                ' swap columns as above.
                If wr Mod 2 = 0 And (e Mod c = 0 Or c Mod e = 0) Then
                    e = -e
                ElseIf wr Mod 2 = 0 Then
                    d = -d
                    Swap(b, c)
                    Swap(d, e)
                End If

                Do
                    If level.Between(21, 22) Then
                        GD2("pair1-10", x, y)
                    Else
                        GD2("+-0pair1-10", x, y)
                    End If

                Loop Until Math.Abs(b * x + c * y) <= 30 And Math.Abs(d * x + e * y) <= 30 And Not (x = 0 And y = 0)


            End If

            ' Same scheme, with a first-pair value of at most 2 and ModNumeric.MultipleCheck4up
            ' judging the second pair.
            If level.Between(31, 34) Then
                Do
                    GD2("simeqnpair", b, c)
                Loop Until b <= 2 Or c <= 2

                Do
                    GD2("simeqnpair", d, e)
                Loop Until ModNumeric.MultipleCheck4up(b, c, d, e)

                If wr Mod 2 = 0 And (e Mod c = 0 Or c Mod e = 0) Then
                    e = -e
                ElseIf wr Mod 2 = 0 Then
                    d = -d
                    Swap(b, c)
                    Swap(d, e)
                End If

                Do
                    If level.Between(31, 32) Then
                        GD2("pair1-10", x, y)
                    Else
                        GD2("+-0pair1-10", x, y)
                    End If

                Loop Until Math.Abs(b * x + c * y) <= 30 And Math.Abs(d * x + e * y) <= 30 And Not (x = 0 And y = 0)

            End If

            ' Pairs come from simeqnpair2 and must pass ModNumeric.MultipleNone, and the
            ' right-hand sides are limited to 20 rather than 30.
            If level.Between(41, 44) Then
                GD2("simeqnpair2", b, c)
                Do
                    GD2("simeqnpair2", d, e)
                Loop Until ModNumeric.MultipleNone(b, c, d, e)

                If wr Mod 2 = 0 And (e Mod c = 0 Or c Mod e = 0) Then
                    e = -e
                ElseIf wr Mod 2 = 0 Then
                    d = -d
                    Swap(b, c)
                    Swap(d, e)
                End If


                Do
                    If level.Between(41, 42) Then
                        GD2("pair1-10", x, y)
                    Else
                        GD2("+-0pair1-10", x, y)
                    End If

                Loop Until Math.Abs(b * x + c * y) <= 20 And Math.Abs(d * x + e * y) <= 20 And Not (x = 0 And y = 0)

            End If


            ' If both right-hand sides are even, halving x and y keeps them whole. Otherwise a
            ' letter is halved only where both its coefficients are at most 4, and those
            ' coefficients are doubled so each product is kept: b 3, d 2, x 5 become b 6, d 4, x
            ' 2.5, still giving 15 and 10.
            If wr > 50 Then
                If (Math.Abs(b * x + c * y) Mod 2 = 0) And (Math.Abs(d * x + e * y) Mod 2 = 0) Then
                    x = x / 2
                    y = y / 2
                Else
                    If b <= 4 And d <= 4 Then
                        x = x / 2
                        b = b * 2
                        d = d * 2
                    End If
                    If c <= 4 And e <= 4 Then
                        y = y / 2
                        c = c * 2
                        e = e * 2
                    End If
                End If
            End If


            Dim qtemp As String = "<Ar(>" & b.T1(va2) & c.T2(va) & "<A\>" & d.T1(va2) & e.T2(va) & "<A)>" 'first line
            qtemp += "<Ac(> = <A\> = <A)>"
            ' The right-hand sides come from the final coefficients and solution, so they match
            ' the answer stored below.
            qtemp += "<Al(>" & (b * x + c * y).T1("") & "<A\>" & (d * x + e * y).T1("") & "<A)>" 'third line
            q(qq, a) = qtemp
            ' The answer pairs va2 with x and va with y, the same letters written after the b, d
            ' and c, e columns.
            an(qq, a) = va2 & Eq & x.f & ", " & va & Eq & y.f
            q(qq, a) += AnsSpace(mpAnswerOptions.mp8lineLong, True)


        Next

    End Sub

End Module
