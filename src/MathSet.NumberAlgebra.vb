Option Strict Off
Option Explicit On

Partial Module MathSet

    '**** number and algebra: bounds, expand1, proportion, sequence, functions ****

    ''' <summary>
    ''' Upper and lower bounds. 1 to the nearest 1, 10 or 100; 2 to 1 to 3 d.p.; 3 to 2 s.f.;
    ''' 11 error interval of a rounded value; 12 of a truncated value; 21 to 24 bounds of a + b,
    ''' a − b, a × b and a ÷ b, both to the nearest whole number; 25 bounds of a speed.
    ''' The drawn value is k × 10^e with k from "2digit", so its last digit is never 0.
    ''' </summary>
    Public Sub bounds()
        Dim n, k, e, m, a, b As Integer
        Dim v, lo, hi, al, ah, bl, bh As Decimal
        Dim u, s, acc As String
        ' Each part is built in turn, and wr, read after GetQ(n), picks which of the blocks below
        ' fills row qq at column n.
        For n = 1 To qsect
            GetQ(n)
            ' Types 1 to 3 and the two error-interval types share one drawn value k × 10^e, so
            ' they share the code that makes it.
            If wr.Between(1, 3) Or wr = 11 Or wr = 12 Then
                k = GD1("2digit")
                ' m is the kind of accuracy: 1 nearest 1, 10 or 100, 2 decimal places, 3 two s.f.
                ' Error intervals use all three, truncation only the last two.
                m = wr
                If wr = 11 Then m = rand(1, 3, "bounds")
                If wr = 12 Then m = rand(2, 3, "bounds")
                Select Case m
                    ' With k = 37, e = 1 gives the value 370 and the text "to the nearest 10".
                    Case 1 : e = rand(0, 2) : acc = "to the nearest " & 10 ^ e
                    ' The exponent is negative, so k is scaled down, e.g. k = 37 and e = −2 give
                    ' 0.37 to 2 decimal places; "place" stays singular only for one place.
                    Case 2 : e = -rand(1, 3) : acc = "to " & -e & " decimal place" & If(e = -1, "", "s")
                    ' Because k has two digits, k × 10^e always has exactly two significant
                    ' figures, e.g. 37 × 10^−3 = 0.037.
                    Case 3 : e = rand(-3, 2) : acc = "to 2 significant figures"
                End Select
                acc = If(wr = 12, "truncated ", "correct ") & acc
                ' The ^ operator gives a Double, so the product is rounded to the value's own
                ' number of decimal places (none when e ≥ 0).
                v = DpRoundVal(k * 10 ^ e, Math.Max(0, -e))
                If wr = 12 Then
                    lo = v
                    ' A truncated value only loses digits, so the upper bound is one step above
                    ' it, e.g. 0.37 truncated to 2 d.p. has bounds 0.37 and 0.38.
                    hi = DpRoundVal((k + 1) * 10 ^ e, Math.Max(0, -e))
                Else
                    ' Rounded bounds lie half a step either side and need one more decimal place
                    ' than v, e.g. 370 to the nearest 10 gives 365 and 375, and 0.37 gives 0.365
                    ' and 0.375.
                    lo = DpRoundVal((k - 0.5) * 10 ^ e, Math.Max(0, 1 - e))
                    hi = DpRoundVal((k + 0.5) * 10 ^ e, Math.Max(0, 1 - e))
                End If
                If wr < 10 Then
                    q(qq, 0) = "Find the lower and upper bounds:"
                    u = " " & GD1("units")
                    ' The unit is repeated after the accuracy only for the "nearest" kind, so the
                    ' text reads "to the nearest 10 m".
                    q(qq, n) = f(v) & u & ", " & acc & If(m = 1, u, "") & AnsSpace(mpAnswerOptions.mp2lineLong, False)
                    an(qq, n) = "lower bound " & f(lo) & u & ", upper bound " & f(hi) & u
                Else
                    q(qq, 0) = "Write down the error interval for each value:"
                    s = RanLetter()
                    q(qq, n) = s & " = " & f(v) & ", " & acc & AnsSpace(mpAnswerOptions.mp2lineLong, False)
                    an(qq, n) = ineq(f(lo) & " <#lessequal> " & s, -2, f(hi))
                End If
            End If

            If wr.Between(21, 24) Then
                q(qq, 0) = "Find the lower and upper bounds:"
                a = GD1("2digit")
                b = GD1("2digit")
                ' a is made the larger value, so a − b is never negative and a ÷ b is at least 1.
                If a < b Then Swap(a, b)
                al = a - 0.5D : ah = a + 0.5D : bl = b - 0.5D : bh = b + 0.5D
                q(qq, n) = "<a> = " & a & " and <b> = " & b & ", to the nearest whole number. Find the bounds of "
                If wr = 21 Then
                    q(qq, n) &= "<a>" & Plus & "<b>"
                    s = Plus : lo = al + bl : hi = ah + bh
                End If
                If wr = 22 Then
                    ' The smallest difference takes the largest b from the smallest a.
                    q(qq, n) &= "<a>" & Minus & "<b>"
                    s = Minus : lo = al - bh : hi = ah - bl
                    ' The answer line prints al s bl and ah s bh, so the b bounds are swapped to
                    ' show the ones actually used, e.g. a = 47 and b = 23 give 46.5 − 23.5 = 23
                    ' and 47.5 − 22.5 = 25.
                    Swap(bl, bh)
                End If
                If wr = 23 Then
                    q(qq, n) &= "<a>" & Times & "<b>"
                    s = Times : lo = al * bl : hi = ah * bh
                End If
                If wr = 24 Then
                    q(qq, n) &= "<a>" & Divide & "<b>, to 3 d.p."
                    ' Division pairs bounds the same way as subtraction, e.g. 46.5 ÷ 23.5 = 1.979
                    ' and 47.5 ÷ 22.5 = 2.111, to 3 d.p.
                    s = Divide : lo = al / bh : hi = ah / bl
                    Swap(bl, bh)
                End If
                q(qq, n) &= AnsSpace(mpAnswerOptions.mp4lineLong, False)
                ' All four types round to 3 places here; for sums, differences and products of
                ' half-units the rounding changes nothing.
                an(qq, n) = "lower bound " & al & s & bl & " = " & DpRoundVal(lo, 3) & ", upper bound " & ah & s & bh & " = " & DpRoundVal(hi, 3)
            End If

            If wr = 25 Then
                q(qq, 0) = "Find the lower and upper bounds:"
                ' A multiple of 10 to the nearest 10 has bounds ±5, and b ÷ 10 is a time to 1 d.p.
                ' with bounds ±0.05.
                a = 10 * GD1("2digit")
                b = GD1("2digit")
                ' Speed is distance ÷ time, so its upper bound is the longest distance over the
                ' shortest time.
                lo = (a - 5) / (b / 10D + 0.05D)
                ' With a = 370 and b = 23, the time is 2.3 h, so the bounds are 365 ÷ 2.35 =
                ' 155.32 and 375 ÷ 2.25 = 166.67 km/h.
                hi = (a + 5) / (b / 10D - 0.05D)
                q(qq, n) = "A car travels " & a & " km, to the nearest 10 km, in " & b / 10D & " hours, to 1 d.p. Find the bounds of its average speed, to 2 d.p." & AnsSpace(mpAnswerOptions.mp4lineLong, False)
                an(qq, n) = "lower bound " & a - 5 & Divide & b / 10D + 0.05D & " = " & DpRoundVal(lo, 2) & " km/h, upper bound " & a + 5 & Divide & b / 10D - 0.05D & " = " & DpRoundVal(hi, 2) & " km/h"
            End If
        Next n
    End Sub

    ''' <summary>
    ''' Single brackets. 1 a(x + b); 2 −a(x − b); 3 x(x + b); 4 ax(bx + c); 5 a(bx + cy);
    ''' expand and simplify 11 a(x + b) + c(x + d), 12 a(x + b) − c(x + d), 13 x(x + a) + b(x + c).
    ''' </summary>
    Public Sub expand1()
        Dim i, a, b, c, d As Integer
        Dim alph, v2, s As String
        ' ai holds the product that caPrd builds for types 1 to 4, while sumTx and sumAn collect
        ' the terms of the question and the answer for types 11 to 13.
        Dim ai As New System.Collections.ObjectModel.Collection(Of Object)
        Dim sumTx As New System.Collections.ObjectModel.Collection(Of Object)
        Dim sumAn As New System.Collections.ObjectModel.Collection(Of Object)
        q(qq, 0) = TxMultiplyOutSimplify
        For i = 1 To qsect
            GetQ(i)
            alph = RanLetter()
            If wr.Between(1, 4) Then
                a = GD1("ran2-10")
                b = GD1("+-ran1-10")
                If wr = 1 Then ai = caPrd(caC(alph, a), caL(alph, 1, b))
                ' Negating a and using −|b| forces the −a(x − b) shape whatever sign b drew.
                If wr = 2 Then ai = caPrd(caC(alph, -a), caL(alph, 1, -Math.Abs(b)))
                If wr = 3 Then ai = caPrd(caL(alph, 1, 0), caL(alph, 1, b))
                ' The outer term gets a random sign, and the letter's coefficient inside the
                ' bracket is drawn from 2 to 5.
                If wr = 4 Then ai = caPrd(caL(alph, a * GD1("+-"), 0), caL(alph, GD1("ran2-5"), b))
                ' The question is displayed before Expand(ai), because the answer line then
                ' displays the same ai in its expanded form.
                q(qq, i) = Disp(ai)
                Expand(ai)
                an(qq, i) = Disp(ai)
            End If
            If wr = 5 Then
                a = GD1("ran2-10") * GD1("+-")
                b = GD1("ran2-5")
                c = GD1("+-ran1-10")
                v2 = RanLetter()
                q(qq, i) = T1(a) & "(" & T1(b, alph) & T2(c, v2) & ")"
                ' Each term is multiplied by a, e.g. −3(2x + 5y) gives −6x − 15y.
                an(qq, i) = T1(a * b, alph) & T2(a * c, v2)
            End If
            If wr.Between(11, 13) Then
                a = GD1("ran2-10")
                b = GD1("+-ran1-10")
                c = GD1("ran2-10")
                d = GD1("+-ran1-10")
                ' 12 subtracts the second bracket; 13 has the letter itself outside the first.
                If wr = 12 Then c = -c
                ' The two collections are reused for every part, so each is reset before its terms
                ' are added.
                sumTx.NewSum : sumAn.NewSum
                If wr = 13 Then
                    sumTx.SumX(1, alph & "(" & alph & T2(b) & ")")
                    sumAn.SumX(1, ix(alph, 2)).SumX(b, alph)
                Else
                    sumTx.SumX(a, "(" & alph & T2(b) & ")")
                    sumAn.SumX(a, alph).SumX(a * b, "1")
                End If
                ' SumX returns the collection, so terms can be chained before Disp shows them.
                q(qq, i) = sumTx.SumX(c, "(" & alph & T2(d) & ")").Disp
                ' s keeps the expanded but uncollected line; sumAn is then reset and refilled with
                ' the collected terms.
                s = sumAn.SumX(c, alph).SumX(c * d, "1").Disp
                sumAn.NewSum
                If wr = 13 Then
                    sumAn.SumX(1, ix(alph, 2)).SumX(b + c, alph).SumX(c * d, "1")
                Else
                    ' For type 12, 3(x + 2) − 4(x − 5) has c = −4 and d = −5, so the result is (3
                    ' − 4)x + (6 + 20), that is −x + 26.
                    sumAn.SumX(a + c, alph).SumX(a * b + c * d, "1")
                End If
                an(qq, i) = s & Eq & sumAn.Disp
            End If
            ' The expand-and-simplify types get a four-line space, since their working runs to two
            ' steps.
            q(qq, i) = q(qq, i) & AnsSpace(If(wr > 10, mpAnswerOptions.mp4lineMedium, mpAnswerOptions.mpMediumAnswer), True)
        Next i
    End Sub

    ''' <summary>
    ''' y from a proportion found from one pair of values. 1 to 3 y ∝ x, x², x³; 4 y ∝ √x;
    ''' 11 to 13 y ∝ 1/x, 1/x², 1/x³; 21 x from y when y ∝ x² or x³.
    ''' </summary>
    Public Sub proportion()
        Dim n, p, k, x1, x2, y1, y2 As Integer
        Dim xp As String
        For n = 1 To qsect
            GetQ(n)
            q(qq, 0) = "Find the formula for <y> in terms of <x>, then answer the question:"
            GD2("pairdiff1-10", x1, x2)
            ' The power comes from the last digit of wr, so types 11 to 13 reuse powers 1 to 3;
            ' type 4's value is replaced inside its own block.
            p = wr Mod 10
            If wr = 21 Then p = rand(2, 3)
            If wr.Between(1, 4) Or wr.Between(11, 13) Or wr = 21 Then
                ' Direct proportion with a power above 1 draws k only up to 5, keeping y small;
                ' all other cases use 2 to 10.
                k = GD1(If(p = 1 Or wr > 10, "ran2-10", "ran2-5"))
                xp = ix("<x>", p)
                If wr = 4 Then
                    ' Square numbers, so the roots are whole.
                    xp = root("<x>")
                    p = 1
                    ' x is given as x1², so √x is the whole number x1 and y = k × x1.
                    q(qq, n) = "<y> is directly proportional to the square root of <x>. When <x> = " & x1 * x1 & ", <y> = " & k * x1 & ". Find <y> when <x> = " & x2 * x2 & "."
                End If
                If wr < 4 Or wr = 21 Then
                    y1 = k * DoFn(p, x1)
                    y2 = k * DoFn(p, x2)
                    q(qq, n) = "<y> is directly proportional to " & DoProportionName(p) & "<x>. When <x> = " & x1 & ", <y> = " & y1 & ". "
                    q(qq, n) &= If(wr = 21, "Find <x> when <y> = " & y2 & ".", "Find <y> when <x> = " & x2 & ".")
                End If
                ' With x = x2², √x = x2, so y2 = k × x2.
                If wr = 4 Then y2 = k * x2
                ' For example, y ∝ x² with k = 3 and x1 = 2 gives y1 = 12, and x2 = 5 then gives y
                ' = 75.
                If wr < 10 Then an(qq, n) = "<y> = " & T1(k, xp) & ", so <y> = " & y2
                If wr = 21 Then
                    ' The integer division is exact, since y2 was built as k times a power of x2.
                    xp = ix("<x>", p) & " = " & y2 & Divide & k & " = " & y2 \ k
                    ' Math.Round takes the real root back to the whole x2, e.g. k = 2, p = 3 and
                    ' x2 = 4 give y2 = 128, 128 ÷ 2 = 64 and x = 4.
                    an(qq, n) = "<y> = " & T1(k, ix("<x>", p)) & ", so " & xp & " and <x> = " & root(y2 \ k, p) & " = " & Math.Round(If(p = 3, cbrt(y2 / k), Math.Sqrt(y2 / k)))
                End If
                If wr > 10 And wr < 20 Then
                    ' y × x^p is the same for every pair, so k = y1 × x1^p.
                    y1 = k
                    ' The drawn value becomes y1 and k becomes the product, e.g. y1 = 6, x1 = 2
                    ' and p = 2 give k = 24.
                    k = y1 * DoFn(p, x1)
                    q(qq, n) = "<y> is inversely proportional to " & DoProportionName(p) & "<x>. When <x> = " & x1 & ", <y> = " & y1 & ". Find <y> when <x> = " & x2 & "."
                    ' The answer is k over x2^p, so it may be a fraction, e.g. 24 ÷ 4² = 3/2.
                    an(qq, n) = "<y> = " & FractBig(k, xp) & ", so <y> = " & New XFraction(k, CLng(DoFn(p, x2))).ToString(True)
                End If
                q(qq, n) &= AnsSpace(mpAnswerOptions.mp4lineMedium, False)
            End If
        Next n
    End Sub

    ''' <summary>
    ''' Sequences. 1 next two terms and the term-to-term rule; 2 terms from the nth term; 3 nth
    ''' term of a linear sequence; 4 is N a term?; 11 nth term of a quadratic sequence;
    ''' 21 geometric: ratio, next term and nth term.
    ''' </summary>
    Public Sub sequence()
        Dim n, i, a, d, c, k, m As Integer
        Dim s As String
        Dim p As System.Collections.ObjectModel.Collection(Of Object)
        For n = 1 To qsect
            GetQ(n)
            ' Terms are appended to s, so it is cleared for every part.
            s = ""
            If wr = 1 Or wr = 3 Then
                a = GD1("+-ran1-10")
                d = GD1("+-ran1-10")
                ' The first five terms run a, a + d, and so on, e.g. a = 3 and d = 4 give 3, 7,
                ' 11, 15, 19.
                For i = 0 To 4
                    s &= f(a + i * d) & ", "
                Next
                If wr = 1 Then
                    q(qq, 0) = "Write down the next two terms and the term-to-term rule:"
                    q(qq, n) = s & "..." & AnsSpace(mpAnswerOptions.mp2lineMedium, False)
                    ' The next two terms are indices 5 and 6 from a, i.e. the 6th and 7th terms.
                    an(qq, n) = f(a + 5 * d) & ", " & f(a + 6 * d) & "; rule:" & NextTerm(d)
                Else
                    q(qq, 0) = "Find the nth term of each sequence:"
                    q(qq, n) = s & "..." & AnsSpace(mpAnswerOptions.mp2lineMedium, False)
                    ' The nth term is dn + (a − d), e.g. 4n − 1 for 3, 7, 11, ….
                    an(qq, n) = display(caL("<n>", d, a - d))
                End If
            End If
            If wr = 2 Then
                q(qq, 0) = "Work out the terms of each sequence:"
                d = GD1("+-ran1-10")
                c = GD1("+-0ran1-10")
                k = rand(4, 10)
                p = caL("<n>", d, c)
                q(qq, n) = "The nth term is " & display(p) & ". Write down the first three terms and the " & ToOrdinal(k) & " term." & AnsSpace(mpAnswerOptions.mp2lineMedium, False)
                ' The kth term is d × k + c, and dispPolyWorking shows k put into the formula.
                an(qq, n) = f(d + c) & ", " & f(2 * d + c) & ", " & f(3 * d + c) & "; " & ToOrdinal(k) & " term " & dispPolyWorking(p, k) & " = " & f(d * k + c)
            End If
            If wr = 4 Then
                q(qq, 0) = "Answer each question, giving a reason:"
                d = GD1("ran2-10")
                c = GD1("+-0ran1-10")
                k = rand(5, 30)
                ' Half the numbers are terms; the others miss a term by 1 to d − 1.
                m = d * k + c + If(Flip0101(), 0, rand(1, d - 1))
                p = caL("<n>", d, c)
                q(qq, n) = "Is " & m & " a term of the sequence with nth term " & display(p) & "?" & AnsSpace(mpAnswerOptions.mp2lineLong, False)
                ' Solving dn + c = m gives n = (m − c) ÷ d, shown as a fraction when it is not
                ' whole.
                s = New XFraction(m - c, d).ToString(True)
                ' The yes or no is read from the text: a fraction tag in s means n is not a whole
                ' number.
                an(qq, n) = display(p) & " = " & m & " gives <n> = " & s & If(s.Contains("<f("), ", not a whole number, so no", ", so yes, term " & s)
            End If
            If wr = 11 Then
                q(qq, 0) = "Find the nth term of each quadratic sequence:"
                a = GD1("+-ran1-5")
                d = GD1("+-0ran1-10")
                c = GD1("+-0ran1-10")
                ' Terms are an² + dn + c for n = 1 to 5, e.g. a = 2, d = −3 and c = 1 give 0, 3,
                ' 10, 21, 36, with second difference 4.
                For i = 1 To 5
                    s &= f(a * i * i + d * i + c) & ", "
                Next
                q(qq, n) = s & "..." & AnsSpace(mpAnswerOptions.mp4lineMedium, False)
                an(qq, n) = "second difference " & f(2 * a) & ", nth term " & display(caQ("<n>", a, d, c))
            End If
            If wr = 21 Then
                q(qq, 0) = "For each geometric sequence find the common ratio, the next term and the nth term:"
                a = GD1("ran1-5")
                ' A negative ratio makes the terms alternate in sign.
                d = GD1("ran2-5") * GD1("+-")
                For i = 0 To 3
                    s &= f(a * d ^ i) & ", "
                Next
                q(qq, n) = s & "..." & AnsSpace(mpAnswerOptions.mp4lineMedium, False)
                ' The nth term is a × r^(n−1), with a dropped when it is 1, e.g. 3, −6, 12, −24
                ' has next term 48.
                an(qq, n) = "ratio " & f(d) & ", next term " & f(a * d ^ 4) & ", nth term " & If(a = 1, "", a & Times) & negbra(d) & "<^><n> <#minus> 1<\^>"
            End If
        Next n
    End Sub

    ''' <summary>
    ''' Functions through DoFunction and DoFn. 1 function machine, output from input; 2 input from
    ''' output; 11 evaluate f(a); 12 inverse function; 13 composite fg and gf with g(x) = x² or x³;
    ''' 21 range from the domain.
    ''' </summary>
    Public Sub functions()
        Dim n, x, a, b, p, g As Integer
        Dim ft As ModAlgebra.Func
        Dim s, t As String
        For n = 1 To qsect
            GetQ(n)
            If wr = 1 Or wr = 2 Then
                ' Types whose steps are all whole-number operations.
                ft = DoFunction(Choose(rand(1, 8, "fnmachine"), 1, 2, 4, 11, 12, 14, 16, 21), rand(1, 10))
                ' A step holding "X" is not used, so only the steps present are joined with ",
                ' then".
                s = Trim(ft.Flow1) & If(ft.Flow2 = "X", "", ", then " & Trim(ft.Flow2)) & If(ft.Flow3 = "X", "", ", then " & Trim(ft.Flow3))
                ' Undoing runs the inverse steps in reverse order, from the last step to the
                ' first.
                t = If(ft.UnFlow3 = "X", "", Trim(ft.UnFlow3) & ", then ") & If(ft.UnFlow2 = "X", "", Trim(ft.UnFlow2) & ", then ") & Trim(ft.UnFlow1)
                ' Powers and roots are named, since a lone index or root sign reads badly.
                s = s.Replace(ix("", 2), "square").Replace(ix("", 3), "cube")
                t = t.Replace(root(" ", 3), "cube root").Replace(root(" ", 2), "square root")
                If wr = 1 Then
                    q(qq, 0) = "Each function machine does the steps in order. Find the output:"
                    ' Type 1 shows the input and asks for the output; type 2 uses the same machine
                    ' the other way round.
                    q(qq, n) = "input " & f(ft.DomainN) & ": " & s & AnsSpace(mpAnswerOptions.mp2lineMedium, False)
                    an(qq, n) = "output " & f(ft.RangeN)
                Else
                    q(qq, 0) = "Each function machine does the steps in order. Find the input:"
                    q(qq, n) = "output " & f(ft.RangeN) & ": " & s & AnsSpace(mpAnswerOptions.mp2lineMedium, False)
                    an(qq, n) = "undo the steps: " & t & "; input " & f(ft.DomainN)
                End If
            End If
            If wr = 11 Then
                q(qq, 0) = "Work out the value of the function:"
                ft = DoFunction(Choose(rand(1, 8, "fneval"), 11, 12, 13, 14, 15, 21, 22, 25), GD1("+-0ran1-10"))
                s = "f(" & f(ft.DomainN) & ")"
                q(qq, n) = "f(<x>) = " & ft.Formula & ". Find " & s & AnsSpace(mpAnswerOptions.mp2lineMedium, False)
                ' The value is shown as RangeN over RangeD, since it may not be whole.
                an(qq, n) = s & " = " & New XFraction(ft.RangeN, ft.RangeD).ToString(False)
            End If
            If wr = 12 Then
                q(qq, 0) = "Find the inverse function:"
                ft = DoFunction(Choose(rand(1, 8, "fninverse"), 1, 2, 11, 12, 25, 26, 32, 33), 1)
                q(qq, n) = "f(<x>) = " & ft.Formula & AnsSpace(mpAnswerOptions.mp4lineMedium, False)
                an(qq, n) = "f<^><#minus>1<\^>(<x>) = " & ft.Inverse
            End If
            If wr = 13 Then
                q(qq, 0) = "Work out the composite functions:"
                GD2("+-pair2-10", a, b)
                p = rand(2, 3)
                x = GD1("+-ran1-5")
                ' fg(x) is f(g(x)): g acts first.
                g = DoFn(p, x)
                ' For example, f(x) = 2x + 3, g(x) = x² and x = −2 give fg(−2) = f(4) = 11.
                s = "fg(" & f(x) & ") = f(" & f(g) & ") = " & f(a * g + b)
                ' g is reused to hold f(x), so gf(−2) = g(−1) = 1 in the same example.
                g = a * x + b
                t = "gf(" & f(x) & ") = g(" & f(g) & ") = " & f(CLng(DoFn(p, g)))
                q(qq, n) = "f(<x>) = " & T1(a, "<x>") & T2(b) & ", g(<x>) = " & ix("<x>", p) & ". Find fg(" & f(x) & ") and gf(" & f(x) & ")" & AnsSpace(mpAnswerOptions.mp4lineMedium, False)
                an(qq, n) = s & "; " & t
            End If
            If wr = 21 Then
                q(qq, 0) = "Find the range of each function:"
                ft = DoFunction(Choose(rand(1, 8, "fnrange"), 3, 13, 14, 15, 21, 22, 32, 33), 1)
                q(qq, n) = "f(<x>) = " & ft.Formula & ", <x> " & ft.Domain & AnsSpace(mpAnswerOptions.mp2lineMedium, False)
                an(qq, n) = "f(<x>) " & ft.Range
            End If
        Next n
    End Sub

End Module
