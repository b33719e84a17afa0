' Generates differentiation exercises: for each section it reads the question type from wr, builds
' a random polynomial or formula, and writes the question text to q(qq, s) and the answer to
' an(qq, s), with q(qq, 0) holding the heading. Polynomial types collect terms with initpoly and
' appendpolyterm, render them with display, then call differentiate for the answer. The gradient
' types instead add up the derivative at a point as a fraction, term by term. Turning-point types
' choose the stationary x values first and build the coefficients from them, so the answers come
' out as whole numbers.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Module MathSet

#Region "Calculus - Differentiation"
    Sub differ1()
        Dim s, r1, r2, a, a1, i, p1, p2 As Integer
        Dim f, f1 As ModFractions.fraction
        Dim zz As String

        ' This is only the default heading; the gradient, turning-point, gradient-value and motion
        ' types overwrite q(qq, 0). After the loop it holds the heading set by the last section
        ' that changed it.
        q(qq, 0) = "Differentiate the following with respect to <x>:"
        For s = 1 To qsect
            GetQ(s)
            ' A fresh collection for each section, so terms from one question never carry into the
            ' next.
            Dim IN2 As New Collections.ObjectModel.Collection(Of Object)
            If wr.Between(1, 4) Then
                ' Set on every pass through types 1 to 4. Types 31, 32 and 61 to 66 never set it,
                ' so they keep whatever value the previous section left.
                If wr = 4 Then caDisplayReciprocals = True Else caDisplayReciprocals = False
                If wr = 1 Then
                    r1 = 1
                    r2 = GD1("ran1-15") - 1
                End If
                If wr = 2 Then
                    r1 = GD1("+-ran1-10")
                    r2 = GD1("ran1-10") - 1
                End If
                If wr = 3 Or wr = 4 Then
                    r1 = GD1("+-ran1-10")
                    r2 = -GD1("ran1-10")
                End If
                initpoly(IN2, "<x>")
                appendpolyterm(IN2, r1, r2)
                ' Type 4 uses a two-line answer space, matching the reciprocal display it switches
                ' on.
                q(qq, s) = "<y> = " & display(IN2) & AnsSpace(If(wr >= 4, mpAnswerOptions.mp2lineMedium, mpAnswerOptions.mpMediumAnswer), wr >= 4)
                Dim IN3 = IN2
                differentiate(IN3)
                an(qq, s) = display(IN3)
            End If
            If wr = 11 Or wr = 12 Then
                caDisplayReciprocals = True
                a = GD1("ran1-3") + 1
                initpoly(IN2, "<x>")
                For i = 1 To a
                    r1 = GD1("+-ran1-10")
                    r2 = GD1("ran1-10")
                    ' Type 11 keeps every index positive; for type 12 each term's index sign is
                    ' chosen separately.
                    If wr = 11 Or GD1("50-50") = 1 Then appendpolyterm(IN2, r1, r2) Else appendpolyterm(IN2, r1, -r2)
                Next
                ' A constant term is only possible when fewer than four terms were drawn.
                If a < 4 And GD1("50-50b") = 1 Then
                    r1 = GD1("+-ran1-10")
                    appendpolyterm(IN2, r1, 0)
                End If
                IN2 = polyNeaten(IN2)
                q(qq, s) = "<y> = " & display(IN2)
                Dim ANS = IN2
                differentiate(ANS)
                an(qq, s) = display(ANS)
                q(qq, s) = q(qq, s) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
            End If

            If wr.Between(21, 30) Then
                q(qq, 0) = "Find the gradient at the given point:"
                caDisplayReciprocals = True
                initpoly(IN2, "<x>")
                ' The running gradient starts at 0/1, so FractAdd can sum each term's
                ' contribution.
                f.numer = 0
                f.denom = 1
                a1 = GD1("ran1-8") - 4
                ' For types 22 and 24 any a1 below 1 is shifted down by one, so a1 is never 0 and
                ' the negative-index denominator a1 ^ (1 - r2) cannot be zero; a drawn 0 becomes
                ' -1.
                If a1 < 1 And (wr = 22 Or wr = 24) Then a1 -= 1
                If wr = 21 Or wr = 22 Then a = 1 Else a = GD1("ran1-3")

                For i = 1 To a
                    r1 = GD1("ran1-5") * GD1("+-b")
                    If wr = 21 Or wr = 23 Then r2 = GD1("ran1-4")
                    If wr = 22 Then r2 = GD1("50-50") - 2  'always a negative index
                    If wr = 24 Then   'always a negative index
                        r2 = GD1("ran1-6") - 2
                        ' A drawn index of 0 becomes -1, so the term is never a constant.
                        If r2 < 1 Then r2 -= 1
                    End If
                    appendpolyterm(IN2, r1, r2)

                    'differenciate and substitute x value
                    If r2 > 0 Then 'positive index
                        ' This is r1*r2*x^(r2-1) at x = a1; for example r1 = 3, r2 = 2, a1 = 2
                        ' gives 3*2*2 = 12.
                        f1.numer = r1 * r2 * (a1 ^ (r2 - 1))
                        f1.denom = 1
                    Else              'negative index
                        f1.numer = r1 * r2
                        ' The power is moved to the denominator to keep the result an exact
                        ' fraction; for example r1 = 3, r2 = -1, a1 = 2 gives -3 / 2^2 = -3/4.
                        f1.denom = a1 ^ (-r2 + 1)
                    End If
                    f1 = FractCheck(f1)
                    f = FractAdd(f, f1) 'accumulate answer
                Next i
                ' A constant does not change the gradient, so f is left as it is.
                If a < 3 And GD1("50-50b") = 1 And wr > 22 Then  'add a constant
                    r1 = GD1("+-ran1-10")
                    appendpolyterm(IN2, r1, 0)
                End If
                IN2 = polyNeaten(IN2)
                q(qq, s) = "<y> = " & display(IN2) & "  at <x> = " & NumericExtensions.f(a1)
                an(qq, s) = FractDisplayMS(f)
                q(qq, s) = q(qq, s) & AnsSpace(mpAnswerOptions.mp8lineMedium, True)
            End If

            If wr = 31 Or wr = 32 Then
                q(qq, 0) = "Find the co-ordinates and nature of any turning points:"
            End If

            ' Choosing b = -2*a*r1 makes dy/dx = 2*r1*(x - a1), so the turning point is at x = a1.
            ' For example r1 = 1, a1 = 3, a = 2 gives y = x^2 - 6x + 2 and a minimum at (3, -7).
            ' The sign of r1 decides whether it is a minimum or a maximum.
            If wr = 31 Then ' y ax^2 + bx + c
                r1 = GD1("+-")
                a1 = GD1("+-0ran1-10")
                r2 = -2 * a1 * r1
                a = GD1("+-ran1-10")
                q(qq, s) = "<y> = " & T1(r1, "<x>", 2) & T2(r2, "<x>") & T2(a, "")
                an(qq, s) = Coords2(NumericExtensions.f(a1), NumericExtensions.f(r1 * a1 * a1 + r2 * a1 + a), True) & If(r1 > 0, " min", " max")
                q(qq, s) = q(qq, s) & AnsSpace(mpAnswerOptions.mp8lineLong, True)
            End If

            ' The coefficients make dy/dx = 3*a1*(x - r1)*(x - r2), so the turning points are at x
            ' = r1 and x = r2.
            If wr = 32 Then  ' y ax^3 + bx^2 + cx + d
                a1 = GD1("+-")
                r1 = GD1("+-0ran1-10")
                ' r2 is moved away from r1 by a nonzero step, up when r1 <= 0 and down otherwise,
                ' so there are always two separate turning points.
                r2 = r1 + GD1("ran1-10") * If(r1 <= 0, 1, -1)
                a = GD1("+-ran1-10")
                ' Doubling a1 when (r1 + r2)*a1 is odd makes the x^2 coefficient -1.5*a1*(r1 + r2)
                ' a whole number.
                If Abs((r1 + r2) * a1) Mod 2 = 1 Then a1 = a1 * 2
                q(qq, s) = "<y> = " & T1(a1, "<x>", 3) & T2(-1.5 * a1 * (r1 + r2), "<x>", 2) &
                    T2(3 * a1 * r1 * r2, "<x>") & T2(a, "")
                ' These are y at r1 and r2, rearranged as a + a1*x*(2x^2 - 3(r1 + r2)x +
                ' 6*r1*r2)/2. For example a1 = 1, r1 = 0, r2 = 2, a = 1 gives p1 = 1 and p2 = -3,
                ' so (0, 1) is the max and (2, -3) the min.
                p1 = a + a1 * r1 * (6 * r1 * r2 + r1 * (-3 * (r1 + r2) + 2 * r1)) * 0.5
                p2 = a + a1 * r2 * (6 * r1 * r2 + r2 * (-3 * (r1 + r2) + 2 * r2)) * 0.5
                an(qq, s) = Coords2(NumericExtensions.f(r1), NumericExtensions.f(p1), True) & If(p1 > p2, " max", " min") & "; "
                an(qq, s) = an(qq, s) & Coords2(NumericExtensions.f(r2), NumericExtensions.f(p2), True) & If(p2 > p1, " max", " min")
                q(qq, s) = q(qq, s) & AnsSpace(mpAnswerOptions.mp8lineLong, True)
            End If

            If wr.Between(41, 50) Then
                q(qq, 0) = "Find where the gradient takes the given value:"
                caDisplayReciprocals = True
                initpoly(IN2, "<x>")
                f.numer = 0
                f.denom = 1
                a1 = GD1("ran1-8") - 4
                ' For type 42 a drawn 0 becomes -1, so the negative-index gradient never divides
                ' by zero.
                If a1 < 1 And wr = 42 Then a1 -= 1
                If wr = 41 Or wr = 42 Then
                    r1 = GD1("ran1-5") * GD1("+-b")
                    If wr = 41 Then r2 = GD1("ran1-3") + 1 Else r2 = GD1("50-50") - 2  'always a negative index
                    appendpolyterm(IN2, r1, r2)

                    'differenciate and substitute x value
                    If r2 > 0 Then 'positive index
                        f1.numer = r1 * r2 * (a1 ^ (r2 - 1))
                        f1.denom = 1
                    Else              'negative index
                        f1.numer = r1 * r2
                        f1.denom = a1 ^ (-r2 + 1)
                    End If
                    f1 = FractCheck(f1)
                    f = FractAdd(f, f1) 'accumulate answer
                    ' The shown gradient is worked out from a1, so a1 is always a solution.
                    an(qq, s) = "<x> = " & NumericExtensions.f(a1)
                    ' For an index of 3 or -1 the gradient depends only on <x>^2, so -a1 gives the
                    ' same gradient as a1, a second solution unless a1 is 0.
                    If (r2 = 3 Or r2 = -1) And a1 <> 0 Then an(qq, s) = an(qq, s) & ", <x> = " & NumericExtensions.f(-a1)
                End If

                If a < 3 And GD1("50-50b") = 1 And wr > 42 Then  'add a constant
                    r1 = GD1("+-ran1-10")
                    appendpolyterm(IN2, r1, 0)
                End If
                ' The question shows the gradient value f and asks for x; the answer is built on
                ' the lines above.
                q(qq, s) = "<y> = " & display(IN2) & ",  " & FractBig("d<y>", "d<x>") & Eq & FractDisplayMS(f)
                q(qq, s) = q(qq, s) & AnsSpace(mpAnswerOptions.mp8lineMedium, True)
            End If

            If wr.Between(61, 70) Then
                q(qq, 0) = "Work out the following:"
                ' This is the time value as text, passed to both the question and evaluate.
                zz = Trim(GD1("ran1-9") - 4)
                If wr = 61 Then
                    IN2 = caCubic("<t>", randZeroless(-4, 4, ""), Ran(-5, 5), Ran(-10, 10), Ran(-10, 10))
                    q(qq, s) = "If displacement <x> = " & display(IN2) & ", find velocity <v>."
                    ' Velocity is the first derivative of displacement.
                    differentiate(IN2)
                    an(qq, s) = "<v> = " & display(IN2)
                End If
                If wr = 62 Then
                    IN2 = caCubic("<t>", randZeroless(-4, 4, ""), Ran(-5, 5), Ran(-10, 10), Ran(-10, 10))
                    q(qq, s) = "If displacement <x> = " & display(IN2) & ", find acceleration <a>."
                    ' Acceleration from displacement needs two calls to differentiate.
                    differentiate(IN2)
                    differentiate(IN2)
                    an(qq, s) = "<a> = " & display(IN2)
                End If
                If wr = 63 Then
                    IN2 = caCubic("<t>", randZeroless(-4, 4, ""), Ran(-5, 5), Ran(-10, 10), Ran(-10, 10))
                    q(qq, s) = "If velocity <v> = " & display(IN2) & ", find acceleration <a>."
                    differentiate(IN2)
                    an(qq, s) = "<a> = " & display(IN2)
                End If
                If wr = 64 Then
                    IN2 = caCubic("<t>", randZeroless(-4, 4, ""), Ran(-5, 5), Ran(-10, 10), Ran(-10, 10))
                    q(qq, s) = "If displacement <x> = " & display(IN2) & ", find velocity <v> at <t> = " & zz & "."
                    differentiate(IN2)
                    ' The answer gives the general velocity and then its value at t = zz.
                    an(qq, s) = "<v> = " & display(IN2) & Eq & evaluate(IN2, zz, False)
                End If
                If wr = 65 Then
                    IN2 = caCubic("<t>", randZeroless(-4, 4, ""), Ran(-5, 5), Ran(-10, 10), Ran(-10, 10))
                    q(qq, s) = "If displacement <x> = " & display(IN2) & ", find acceleration <a> at <t> = " & zz & "."
                    differentiate(IN2)
                    differentiate(IN2)
                    an(qq, s) = "<a> = " & display(IN2) & Eq & evaluate(IN2, zz, False)
                End If
                If wr = 66 Then
                    IN2 = caCubic("<t>", randZeroless(-4, 4, ""), Ran(-5, 5), Ran(-10, 10), Ran(-10, 10))
                    q(qq, s) = "If velocity <v> = " & display(IN2) & ", find acceleration <a> at <t> = " & zz & "."
                    differentiate(IN2)
                    an(qq, s) = "<a> = " & display(IN2) & Eq & evaluate(IN2, zz, False)
                End If
                q(qq, s) = q(qq, s) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
            End If
        Next s
    End Sub
#End Region

End Module
