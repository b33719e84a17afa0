' Builds three question sets (trigonometric equations, unit conversions and 2D vector
' calculations) by looping a from 1 to qsect. Each pass calls GetQ(a), then branches on wr to
' write a question into q(qq, a) and its worked answer into an(qq, a). Each routine first writes
' its section heading into q(qq, 0). wr is read only after GetQ(a) in every pass. Values come from
' the GD, GD1, GD2 and GDvector2 lookups and the rand, Ran and RanX helpers, and the text carries
' markup tokens such as <#theta> and <cr>.
Partial Module MathSet

    ''' <summary>
    ''' For each question, GD2 supplies a principal angle n and its displayed form i. All solutions
    ''' in 0 to 360 are derived from n by symmetry, and for wr 4 to 6 the block at the end of the
    ''' loop divides them by m.
    ''' </summary>
    Sub trig2()
        'solving trigonometric equations
        Dim a, k, m, n1, n2, n As Integer, i As String
        ' sh and sw are declared outside the loop, so their text carries into the next pass unless
        ' a branch reassigns them.
        Dim sh, sw As String
        sh = ""
        sw = "" 'with trig functions
        i = ""
        q(qq, 0) = "Solve the following equations for <#theta> in the interval 0 <#lessequal> <#theta> <#less> 360<#degree>:" 'heading for this section
        For a = 1 To qsect
            GetQ(a)

            If wr = 1 Then
                GD2("sinprincipal", n, i)
                sh = "sin <#theta> = " & i
                sw = sh & "<cr>sin" & super(Neg & "1") & "(" & i & ") = " & f(n) & Deg & NL
                'two solutions between 0 and 360
                If n < 0 Then
                    sw = sw & "<#theta> = 180 <#plus> " & Math.Abs(n) & Eq & b(180 - n & Deg) & NL
                    If Not n = -90 Then sw = sw & "<#theta> = 360 <#minus> " & Math.Abs(n) & Eq & b(360 + n & Deg)
                Else
                    ' For n = 30 the solutions are 30 and 150. At n = 90 the second would repeat
                    ' 90, so it is dropped.
                    sw = sw & "<#theta> = " & b(n & Deg) & NL
                    If Not n = 90 Then sw = sw & "<#theta> = 180 <#minus> " & Math.Abs(n) & Eq & b(180 - n & Deg)
                End If
            End If

            If wr = 2 Then
                GD2("cosprincipal", n, i)
                sh = "cos <#theta> = " & i
                sw = sh & "<cr>cos" & super(Neg & "1") & "(" & i & ") = " & f(n) & Deg & NL
                sw = sw & "<#theta> = " & b(n & Deg) & NL
                ' n = 0 would give 360, which lies outside the interval, and n = 180 would repeat
                ' 180, so in those cases only one solution is written.
                If Not n = 180 And Not n = 0 Then sw = sw & "<#theta> = 360 <#minus> " & Math.Abs(n) & Eq & b(360 - n & Deg)
            End If

            If wr = 3 Then
                GD2("tanprincipal", n, i)
                sh = "tan <#theta> = " & i
                sw = sh & "<cr>tan" & super(Neg & "1") & "(" & i & ") = " & f(n) & Deg & NL
                ' Tangent repeats every 180, so there are always two solutions: n = -45 gives 135
                ' and 315, and n = 45 gives 45 and 225.
                If n < 0 Then
                    sw = sw & "<#theta> = 180 <#minus> " & Math.Abs(n) & Eq & b(180 + n & Deg) & NL
                    sw = sw & "<#theta> = 360 <#minus> " & Math.Abs(n) & Eq & b(360 + n & Deg) 'note that between 0 and 360 tan will always give two solutions
                Else
                    sw = sw & "<#theta> = " & b(n & Deg) & NL
                    sw = sw & "<#theta> = 180 <#plus> " & Math.Abs(n) & Eq & b(180 + n & Deg) 'note that between 0 and 360 tan will always give two solutions
                End If
            End If
            If wr = 4 Then
                GD2("sinprincipal", n, i)
                m = rand(2, 5, "")
                sh = "sin " & m & "<#theta> = " & i
                ' Substituting X = m theta widens the range to 0 to 360m, which is why the general
                ' solutions below are written for X with +360n.
                sw = sh & ",  0 <#lessequal> <#theta> <#less> 360<#degree>" & NL & "Let <X> = " & m & "<#theta>,  0 <#lessequal> <X> <#less> " & 360 * m & Deg
                sw = sw & "<cr>sin" & super(Neg & "1") & "(" & i & ") = " & f(n) & Deg & NL

                'two solutions between 0 and 360
                If n < 0 Then
                    ' 9999 marks that there is no second solution family, and the dividing block
                    ' tests for it before using n2.
                    n1 = 180 - n : n2 = 9999
                    sw = sw & "<X> = (" & n1 & "+360<n>)<#degree>"
                    If Not n = -90 Then
                        n2 = 360 + n
                        sw = sw & ", <X> = (" & n2 & " <#plus> 360<n>)<#degree>"

                    End If
                Else
                    n1 = n : n2 = 9999
                    sw = sw & "<X> = (" & n1 & "+360<n>)<#degree>"
                    If Not n = 90 Then
                        n2 = 180 - n
                        sw = sw & ", <X> = (" & n2 & " <#plus> 360<n>)<#degree>"
                    End If
                End If
            End If

            If wr = 5 Then
                GD2("cosprincipal", n, i)
                m = rand(2, 5, "")
                sh = "cos " & m & "<#theta> = " & i
                sw = sh & ",  0 <#lessequal> <#theta> <#less> 360<#degree>" & NL & "Let <X> = " & m & "<#theta>,  0 <#lessequal> <X> <#less> " & 360 * m & Deg
                sw = sw & "<cr>cos" & super(Neg & "1") & "(" & i & ") = " & f(n) & Deg & NL

                n1 = n : n2 = 9999
                sw = sw & "<X> = (" & n1 & "+360<n>)<#degree>"
                ' As in the single-angle cosine case, n = 0 or 180 yields only one family, so n2
                ' keeps the 9999 marker.
                If Not n = 180 And n <> 0 Then
                    n2 = 360 - n
                    sw = sw & ", <X> = (" & n2 & "+360<n>)<#degree>"
                End If
                'two solutions between 0 and 360
            End If

            If wr = 6 Then
                GD2("tanprincipal", n, i)
                m = rand(2, 5, "")

                sh = "tan " & m & "<#theta> = " & i
                sw = sh & ",  0 <#lessequal> <#theta> <#less> 360<#degree>" & NL & "Let <X> = " & m & "<#theta>,  0 <#lessequal> <X> <#less> " & 360 * m & Deg
                sw = sw & "<cr>tan" & super(Neg & "1") & "(" & i & ") = " & f(n) & Deg & NL

                'two solutions between 0 and 360
                If n < 0 Then
                    ' A negative tangent angle is shifted up: n = -60 gives n1 = 120 and n2 = 300.
                    n1 = 180 + n : n2 = 360 + n
                Else
                    n1 = n : n2 = 180 + n
                End If
                sw = sw & "<X> = (" & n1 & "+360<n>)<#degree>"
                sw = sw & ", <X> = (" & n2 & "+360<n>)<#degree>"
                'negatives are turned to their positive equivalents
            End If
            ' This block relies on n1, n2 and m set by the wr 4 to 6 branch. Dividing by m gives
            ' period 360/m. With m = 3 and sin n = 30, n1 = 30 and n2 = 150, so theta = 10, 130,
            ' 250 and 50, 170, 290. The / operator yields a Double, so a result such as 30/4 = 7.5
            ' shows decimals.
            If Between(wr, 4, 6) Then
                sw = sw & "<cr><#theta> = (" & n1 / m & "+" & 360 / m & "<n>)<#degree>"
                If Not n2 = 9999 Then sw = sw & ", <#theta> = (" & n2 / m & "+" & 360 / m & "<n>)<#degree>"
                sw = sw & "<cr><#theta> = " & b(n1 / m & Deg)
                ' k stops at m - 1 because (n1 + 360m)/m = n1/m + 360, which is already outside 0
                ' <= theta < 360.
                For k = 1 To m - 1
                    sw = sw & ", " & b((n1 + 360 * k) / m & Deg)
                Next
                If Not n2 = 9999 Then
                    sw = sw & "<cr><#theta> = " & b(n2 / m & Deg)
                    For k = 1 To m - 1
                        sw = sw & ", " & b((n2 + 360 * k) / m & Deg)
                    Next
                End If
                sh = sh & AnsSpace(mpAnswerOptions.mp8lineLong, True)
            End If

            q(qq, a) = sh
            an(qq, a) = sw

        Next
    End Sub

    ''' <summary>
    ''' wr 1 to 6 are metric conversions done with the StdForm helpers, and wr 11 to 16 are imperial
    ''' conversions done in Decimal arithmetic.
    ''' </summary>
    Sub convert1()
        Dim a As Integer, i, j As String, n1, n2, c As ModNumeric.StdForm, f1, f2, f3, f4 As Decimal
        ' NS3 holds a table row read by index 0 to 3: the source unit, the target unit and the two
        ' parts of the factor.
        Dim NS3() As String = {"", "", "", ""}
        q(qq, 0) = "Convert the following:"
        For a = 1 To qsect
            GetQ(a)
            If Between(wr, 1, 6) Then

                If wr = 1 Then
                    NS3 = GD("metriclinear")
                End If
                If wr = 2 Then
                    NS3 = GD("metricarea")
                End If
                If wr = 3 Then
                    NS3 = GD("metricvolume")
                End If
                If wr = 5 Then
                    NS3 = GD("metriccapacity")
                End If
                If wr = 6 Then
                    NS3 = GD("metricmass")
                End If
                ' Speed has no table row, so the units and the factor (mantissa 36, exponent 3)
                ' are set directly.
                If wr = 4 Then
                    i = "m/s"
                    j = "km/h"
                    n2.mantissa = 36
                    n2.exponent = 3
                Else
                    i = NS3(0)
                    j = NS3(1)
                    n2.mantissa = NS3(2)
                    n2.exponent = NS3(3)
                End If
                ' The mantissa is built from two random digits. Its exponent is drawn by Ran
                ' between 0 and the negated factor exponent.
                n1.mantissa = rand(1, 9, "conv1") * 10 + rand(1, 9, "conv2")
                n1.exponent = Ran(0, -n2.exponent)

                ' c is computed before any swap, so the question and answer values always stay
                ' paired.
                c = StdFormMult(n1, n2)

                ' Only speed questions can be reversed. Swapping both the values and the unit
                ' names asks for c in j and answers with the original n1 in i.
                If wr = 4 And Flip0101() Then Swap(n1, c) : Swap(i, j)

                q(qq, a) = StdFormDisplayN(n1) & " " & i & " (" & StdFormDisplayS(n1) & " " & i & ") to " & j & AnsSpace(mpAnswerOptions.mp2lineMedium, True)


                an(qq, a) = StdFormDisplayN(c) & " " & j & " (" & StdFormDisplayS(c) & " " & j & ")"
            End If


            If Between(wr, 11, 16) Then

                If wr = 11 Then
                    NS3 = GD("convertinches")
                End If
                If wr = 12 Then
                    NS3 = GD("convertfeet")
                End If
                If wr = 13 Then
                    NS3 = GD("convertmiles")
                End If
                If wr = 14 Then
                    NS3 = GD("convertUKpints")
                End If
                If wr = 15 Then
                    NS3 = GD("convertUKgallons")
                End If
                If wr = 16 Then
                    NS3 = GD("convertUKpounds")
                End If

                i = NS3(0)
                j = NS3(1)
                ' Val parses with . as the decimal separator regardless of culture, and its result
                ' is stored as Decimal.
                f3 = Val(NS3(2))
                f4 = Val(NS3(3))

                ' For example, with f4 = 1, f3 = 2.5 and rand giving 4, f1 = 4 and f2 = 10.
                f1 = rand(2, 9, "") * f4
                f2 = f1 * f3

                ' Swapping both the values and the unit names reverses the direction while keeping
                ' each number with its unit.
                If Flip0101() Then
                    Swap(f1, f2)
                    Swap(i, j)
                End If

                ' The format 0.#### shows up to four decimals with no trailing zeros.
                q(qq, a) = Format(f1, "0.####") & " " & i & " to " & j & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                an(qq, a) = Format(f2, "0.####") & " " & j


            End If

        Next
    End Sub

    Sub vectors1()
        Dim a, b As Integer, u, v As Vector2
        q(qq, 0) = "Calculate the following:"


        For a = 1 To qsect
            GetQ(a)
            If wr = 1 Then
                u = GDvector2("+-0pair1-10")
                v = GDvector2("+-0pair1-10")
                q(qq, a) = u.ToString & Plus & v.ToString
                an(qq, a) = (u + v).ToString
            End If

            If wr = 2 Then
                u = GDvector2("+-0pair1-10")
                v = GDvector2("+-0pair1-10")
                q(qq, a) = u.ToString & Minus & v.ToString
                an(qq, a) = (u - v).ToString
            End If

            If wr = 3 Then
                u = GDvector2("+-0pair1-10")
                b = RanX(-10, 10, 1)
                ' The displayed question is formed by TermElim1 from b and u, while the answer is
                ' the scaled vector b * u.
                q(qq, a) = TermElim1(b, u.ToString)
                an(qq, a) = (b * u).ToString
            End If

            If wr = 4 Then
                u = GDvector2("+-0pair1-10")
                v = GDvector2("+-0pair1-10")
                If Flip0101() Then
                    ' The vector from A to B is B - A, so the two wordings use opposite
                    ' subtraction orders.
                    q(qq, a) = "If A = " & u.Coords & " and B = " & v.Coords & ", find the vector from A to B."
                    an(qq, a) = (v - u).ToString
                Else
                    q(qq, a) = "If A = " & u.Coords & " and B = " & v.Coords & ", find the vector from B to A."
                    an(qq, a) = (u - v).ToString
                End If
            End If

            If wr = 5 Then
                ' Zero vectors are redrawn so that the parallel question is only asked about
                ' nonzero vectors.
                Do
                    u = GDvector2("+-0pair1-10")
                Loop Until Not u.Magnitude = 0
                Do
                    v = GDvector2("+-0pair1-10")
                Loop Until Not v.Magnitude = 0
                b = GD1("ran1-5") * GD1("+-") 'the sign
                ' Cases 1 and 2 make v a multiple of u. Case 3 negates x after scaling, which is
                ' not parallel unless a component of u is zero. Case 4 scales the independently
                ' drawn v. The answer always comes from Parallel, so it matches whichever case
                ' ran.
                Select Case GD1("ran1-4")
                    Case 1, 2
                        v = u * b
                    Case 3
                        v = u * b : v.x = -v.x
                    Case 4
                        v *= b
                End Select
                ' Swapping the pair randomises which vector is shown first.
                If Flip0101() Then
                    Swap(u, v)
                End If

                q(qq, a) = "Are vectors " & u.ToString & " and " & v.ToString & " parallel? "
                an(qq, a) = If(u.Parallel(v), "Yes", "No")
            End If

            If wr = 6 Then 'magnitude
                u = GDvector2("+-0pair1-10")
                q(qq, a) = "Find the magnitude of the vector " & u.ToString & "."
                ' The answer shows the exact root of the squared magnitude, followed by the value
                ' rounded to 3 significant figures.
                an(qq, a) = root(u.MagnitudeSquared, 2) & Eq & SfRound(u.Magnitude, 3)
            End If

            ' This is appended to every question after its branch, and the second argument is True
            ' only for wr 1 to 3.
            q(qq, a) &= AnsSpace(mpAnswerOptions.mpMediumAnswer, wr <= 3)

        Next


    End Sub

End Module
