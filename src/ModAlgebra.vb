''' <summary>
''' Builds display strings for algebra questions in a tag markup (&lt;#minus&gt;, &lt;#plus&gt;,
''' &lt;x&gt;, &lt;2&gt; and so on), and sets up random functions together with their inverses. The
''' sign helpers at the top turn a number and an optional variable into a signed term, dropping a
''' coefficient of 1 and choosing whether a leading or inner sign is written. The builders for
''' circle, line and quadratic equations join terms through the helpers T1 and T2. DoFunction draws
''' random coefficients and picks a function type from fnSelect. It fills a Func with formula,
''' inverse, domain and range text, a sample point x with its image as a fraction, and step-by-step
''' Flow and UnFlow operations. A negative fnSelect exchanges the function and its inverse in that
''' result.
''' </summary>
Module ModAlgebra

    'forms one term of a series due to the sign required
    Function Term(ByRef n As Single, Optional ByRef s As String = "") As String
        ' A sign and its spaces are always written, because the term follows earlier ones. A
        ' coefficient of ±1 is dropped only when a variable s is given: n = -3, s = "<x>" gives "
        ' <#minus> 3<x>", n = -1, s = "<x>" gives " <#minus> <x>", and n = 1 with no s gives "
        ' <#plus> 1". A zero term vanishes completely.
        Dim T As String = ""
        If n < 0 Then T = " <#minus> " & If(n = -1 And s <> "", "", Math.Abs(n)) & If(s = "", "", s)
        If n > 0 Then T = " <#plus> " & If(n = 1 And s <> "", "", Math.Abs(n)) & If(s = "", "", s)
        If n = 0 Then T = ""

        Return T
    End Function
    Function Soleterm(ByRef n As Single, Optional ByRef s As String = "") As String
        ' Used when the term stands alone, so a positive value gets no sign and a negative one
        ' gets "<#minus>" without spaces. Zero shows as "0" and discards s, so an expression never
        ' ends up empty.
        Dim T As String = "0"
        If n < 0 Then T = "<#minus>" & If(n = -1 And s <> "", "", Math.Abs(n)) & If(s = "", "", s)
        If n > 0 Then T = If(n = 1 And s <> "", "", Math.Abs(n)) & If(s = "", "", s)
        If n = 0 Then T = "0"

        Return T
    End Function
    Function NextTerm(ByRef n As Single, Optional ByRef s As String = "") As String
        ' Same as Term, except that zero is kept as " <#plus> 0" rather than removed, so the
        ' series keeps a visible place for it.
        Dim T As String = ""
        If n < 0 Then T = " <#minus> " & If(n = -1 And s <> "", "", Math.Abs(n)) & If(s = "", "", s)
        If n > 0 Then T = " <#plus> " & If(n = 1 And s <> "", "", Math.Abs(n)) & If(s = "", "", s)
        If n = 0 Then T = " <#plus> 0"

        Return T
    End Function
    Function LCoeff(ByRef n As Single) As String
        'no + at the beginning
        If n = 1 Then
            Return ""
        ElseIf n = -1 Then
            Return "<#minus>"
        ElseIf n >= 0 Then
            Return n
        ElseIf n < 0 Then
            Return "<#minus>" & Math.Abs(n)
        End If
        Return ""
    End Function
    Function Coeff(ByRef n As Single) As String
        'a number with no x
        'leave this alone without brackets
        If n = 1 Then
            Return " <#plus> "
        ElseIf n = -1 Then
            Return " <#minus> "
        ElseIf n >= 0 Then
            Return " <#plus> " & n
        ElseIf n < 0 Then
            Return " <#minus> " & Math.Abs(n)
        End If
        Return ""
    End Function
    Function TermElim1(ByRef n As Single, Optional ByRef s As String = "") As String
        'forms one term of a series due to the sign required
        'used to eliminate a single 1 as in '1x'
        Dim T As String = ""
        ' Zero falls into the non-negative branch, so n = 0 gives "0" followed by s, not an empty
        ' string.
        If n < 0 Then T = "<#minus>" & If(n = -1 And s <> "", "", Math.Abs(n)) & If(s = "", "", s)
        If n >= 0 Then T = If(n = 1 And s <> "", "", Math.Abs(n)) & If(s = "", "", s)

        Return T
    End Function
    Function DoSign(ByRef n As Single, Optional ByRef s As String = "") As String
        Dim T As String = ""
        ' Only the sign of n is used; its size is ignored, and s is appended as given. Zero yields
        ' "" and also drops s.
        If n < 0 Then T = " <#minus> " & s
        If n > 0 Then T = " <#plus> " & s
        If n = 0 Then T = ""
        Return T
    End Function
    Function DoLeadingSign(ByRef n As Single, Optional ByRef s As String = "") As String
        Dim T As String = ""
        ' A positive leading value has no sign. A negative one still carries the spaced " <#minus>
        ' ". Zero returns "0" and drops s.
        If n < 0 Then T = " <#minus> " & s
        If n > 0 Then T = s
        If n = 0 Then T = "0"
        Return T
    End Function
    Function num(ByRef n As Single) As String
        Dim T As String = ""
        'brackets if negative
        If Val(n) < 0 Then
            T = "(<#minus>" & Math.Abs(n) & ")"
        Else
            T = n
        End If

        Return T
    End Function

    Function EqnCircle(ByRef a As Integer, ByRef b As Integer, ByRef r2 As Integer) As String
        ' Centre form (x − a)² + (y − b)² = r2, with a and b negated before T2 so that the centre
        ' reads with the opposite sign. When nothing is appended after <x> or <y>, the text is
        ' exactly "(<x>)" or "(<y>)", and the Replace calls strip those brackets, leaving
        ' "<x><2>".
        Return _
         ("(<x>" & T2(-a) & ")<2> + " & _
         "(<y>" & T2(-b) & ")<2> = " & T1(r2)).Replace("(<x>)", "<x>").Replace("(<y>)", "<y>")
    End Function
    Function EqnCircle(ByRef a As Integer, ByRef b As Integer, ByRef r2 As String) As String
        Return _
         ("(<x>" & T2(-a) & ")<2> + " & _
         "(<y>" & T2(-b) & ")<2> = " & T1(r2)).Replace("(<x>)", "<x>").Replace("(<y>)", "<y>")
    End Function
    ''' <summary>
    ''' Here a is text, so it is negated by prefixing a literal "-" to it instead of by arithmetic.
    ''' The text handed to T2 therefore always starts with "-", even when a already has a sign.
    ''' </summary>
    Function EqnCircle(ByRef a As String, ByRef b As Integer, ByRef r2 As Integer) As String
        'a is string holds both preceding sign and number
        Return _
         ("(<x>" & T2("-" & a) & ")<2> + " & _
         "(<y>" & T2(-b) & ")<2> = " & T1(r2)).Replace("(<x>)", "<x>").Replace("(<y>)", "<y>")
    End Function
    ''' <summary>
    ''' Same approach for b: a literal "-" is prefixed to the text of b, while a and r2 are handled
    ''' as integers.
    ''' </summary>
    Function EqnCircle(ByRef a As Integer, ByRef b As String, ByRef r2 As Integer) As String
        'b is string holds both preceding sign and number
        Return _
         ("(<x>" & T2(-a) & ")<2> + " & _
         "(<y>" & T2("-" & b) & ")<2> = " & T1(r2)).Replace("(<x>)", "<x>").Replace("(<y>)", "<y>")
    End Function
    Function EqnCircleExp(ByRef a As Integer, ByRef b As Integer, ByRef r2 As Integer) As String
        ' Expanded circle form x² + y² − 2a x − 2b y + (a² + b² − r2) = 0. With a = 2, b = -1, r2
        ' = 9 the coefficients passed on are -4, 2 and 4 + 1 − 9 = -4. The products are Integer
        ' arithmetic and overflow for large inputs.
        Return _
         "<x><2> + <y><2>" & T2(-a * 2, "<x>") & _
          T2(-b * 2, "<y>") & _
          T2(a * a + b * b - r2) & " = 0"
    End Function

    Function EqnLinabc(ByRef a As Integer, ByRef b As Integer, ByRef c As Integer) As String
        ' General line a x + b y + c = 0. When a is zero the x term is omitted and the y term
        ' leads, passing through T1 so that it is formatted as a first term.
        If a <> 0 Then
            Return T1(a, "<x>") & T2(b, "<y>") & T2(c) & " = 0"
        Else
            Return T1(b, "<y>") & T2(c) & " = 0"
        End If
    End Function
    Function EqnLinabc(ByRef a As Integer, ByRef b As Integer, ByRef c As String) As String
        'letter exponent involved 
        If a <> 0 Then
            Return T1(a, "<x>") & T2(b, "<y>") & T2(c) & " = 0"
        Else
            Return T1(b, "<y>") & T2(c) & " = 0"
        End If
    End Function
    Function EqnLinmc(ByRef m As Integer, ByRef c As Integer) As String
        '<y> = m<x> + c
        If m <> 0 Then
            ' Gradient–intercept form. A zero gradient leaves only y = c, with c formatted as the
            ' sole term.
            Return "<y> = " & T1(m, "<x>") & T2(c)
        Else
            Return "<y> = " & T1(c)
        End If
    End Function
    Function EqnLinmc(ByRef m As Single, ByRef c As Single) As String
        If m <> 0 Then
            Return "<y> = " & T1(m, "<x>") & T2(c)
        Else
            Return "<y> = " & T1(c)
        End If
    End Function
    Function EqnLinmc(ByRef m As XFraction, ByRef c As XFraction) As String
        ' Fractions are tested for zero through their double value. The gradient is written by the
        ' fraction's own ToCoeff, not by T1, and the intercept goes in as the text of c.
        If m.ToDbl <> 0 Then
            Return "<y> = " & m.ToCoeff(0) & "<x>" & T2(c.ToString(0))
        Else
            Return "<y> = " & T1(c.ToString(0))
        End If
    End Function
    Function EqnLinmc(ByRef m As String, ByRef c As Integer) As String
        '<y> = m<x> + c
        If m <> "0" Then
            Return "<y> = " & T1(m, "<x>") & T2(c)
        Else
            Return "<y> = " & T1(c)
        End If
    End Function
    Function EqnLinmc(ByRef m As Integer, ByRef c As String) As String
        'm as exponent
        If m <> 0 Then
            Return "<y> = " & T1(m, "<x>") & T2(c)
        Else
            Return "<y> = " & T1(c)
        End If
    End Function
    Function EqnLinmcYX(ByRef m As Integer, ByRef c As Integer) As String
        '<x> = m<y> + c
        If m <> 0 Then
            ' Same as EqnLinmc with the roles of x and y exchanged, giving x = m y + c.
            Return "<x> = " & T1(m, "<y>") & T2(c)
        Else
            Return "<x> = " & T1(c)
        End If
    End Function
    Function EqnLinmcYX(ByRef m As Single, ByRef c As Single) As String
        If m <> 0 Then
            Return "<x> = " & T1(m, "<y>") & T2(c)
        Else
            Return "<x> = " & T1(c)
        End If
    End Function
    Function EqnLinmcYX(ByRef m As Integer, ByRef c As String) As String
        'm as exponent
        If m <> 0 Then
            Return "<x> = " & T1(m, "<y>") & T2(c)
        Else
            Return "<x> = " & T1(c)
        End If
    End Function
    Function EqnLinmcYX(ByRef m As String, ByRef c As Integer) As String
        'm as exponent
        If m <> 0 Then
            Return "<x> = " & T1(m, "<y>") & T2(c)
        Else
            Return "<x> = " & T1(c)
        End If
    End Function
    Function EqnLiny1x1(ByRef y1 As Integer, ByRef m As XFraction, ByRef x1 As Integer) As String

        ' Point–gradient form y − y1 = m(x − x1). The point coordinates pass through negbra, and
        ' the fraction gradient is written by its own ToString.
        Return "<y> <#minus> " & negbra(y1) & " = " & m.ToString(0) & "(<x> <#minus> " & negbra(x1) & ")"
    End Function
    Function EqnLiny1x1(ByRef y1 As Integer, ByRef m As Integer, ByRef x1 As Integer) As String

        Return "<y> <#minus> " & negbra(y1) & " = " & T1(m) & "(<x> <#minus> " & negbra(x1) & ")"
    End Function
    Function ExpQuad(ByRef var As String, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer) As String
        ' Writes a x² + b x + c in the variable var. Leading zero coefficients are skipped so that
        ' the first nonzero term goes through T1. When a and b are both zero, only the constant
        ' remains.
        If a = 0 Then
            If b = 0 Then
                Return T1(c)
            Else
                Return T1(b, var) & T2(c)
            End If

        Else
            Return T1(a, ix(var, 2)) & T2(b, var) & T2(c)
        End If
    End Function

    Function ExpQuadFact(ByRef var As String, ByRef root1 As Integer, ByRef root2 As Integer) As String

        'two roots
        If root1 = root2 Then
            If root1 = 0 Then
                Return ((var) & "<2>")
            Else
                Return ("(" & var & T2(-root1) & ")<2>")
            End If

        Else
            If root1 = 0 Then
                Return (var) & "(" & var & T2(-root2) & ")"
            ElseIf root2 = 0 Then
                Return (var) & "(" & var & T2(-root1) & ")"
            Else
                Return ("(" & var & T2(-root1) & ")(" & var & T2(-root2) & ")")
            End If
        End If
    End Function

    'defines a function f(x) together with its inverse g(x)
    'fnSelect is the function type. If negative, f and its inverse are swapped
    'x = range of f(x) = domain of g(x)
    'f is general in form a<x> + b for linear functions: fnSelect is the type of function
    'g is the inverse op f, integer ops only
    'x is the starting point of f and the end point of g in fn flow: this number must be integer for linear fns
    Function DoFunction(ByRef fnSelect As Integer, ByRef x As Integer, Optional ByRef pos As Boolean = False) As Func

        'D(f) = R(g)  x=D(g)=R(f) for function and inverse
        'Flow1 operates first, Flow2 after Flow1, Flow3 after Flow2
        'UnFlow1 and UnFlow2 etc are inverses

        Dim RangeF As New XFraction(1, 1)
        ' a and b are the random coefficients of f, f2 a further factor used by types 25 and 26.
        ' Type 34 overwrites e and f2 with its own draw.
        Dim a, b, e, f2 As Integer
        Dim FNtype As Integer = Math.Abs(fnSelect)
        ' Only the size of fnSelect picks the type, and its sign just decides the swap at the end.
        Dim reversed As Boolean = fnSelect < 0

        'D(f) = R(g)  
        DoFunction.Domain = ""
        ' Every text field starts empty, so a type number with no branch returns empty texts, and
        ' RangeF stays 1/1, giving RangeN = RangeD = 1.
        DoFunction.Range = ""
        DoFunction.Formula = ""
        DoFunction.Inverse = ""
        ' The sample point starts as x/1. Branches whose domain is restricted replace DomainN with
        ' another point that has the same image.
        DoFunction.DomainN = x
        DoFunction.DomainD = 1

        'flow default for 2 flow functions
        DoFunction.Flow1 = "X"
        ' Flow steps a type does not use keep the marker "X". The rational types 31 to 34 set
        ' none, so all six keep it.
        DoFunction.Flow2 = "X"
        DoFunction.Flow3 = "X"
        DoFunction.UnFlow1 = "X"
        DoFunction.UnFlow2 = "X"
        DoFunction.UnFlow3 = "X"

        ' a and b are filled here before the branches read them, and f2 is drawn from rand(2, 10).
        GD2("+-pair2-10", a, b) 'af<x>, bf
        f2 = rand(2, 10)

        ' Only a is forced non-negative; b keeps its sign.
        If pos = True Then
            a = Math.Abs(a)
        End If

        'X IS DOMAIN/RANGE POINT

        If FNtype = 1 Then
            'mx
            'one flow 
            DoFunction.Formula = T1(a, "<x>")
            'y=mx
            RangeF = New XFraction(a * x, 1)
            ' y = a x with a sample image of a·x: a = 3, x = 2 gives 6/1. The inverse divides x by
            ' |a| and carries the sign of a in the numerator.
            DoFunction.Domain = "<#element> R"
            DoFunction.Inverse = FractBig(T1(Math.Sign(a), "<x>"), Math.Abs(a))
            DoFunction.Range = "<#element> R"

            DoFunction.Flow1 = " <#times> " & negbra(a)
            DoFunction.UnFlow1 = " <#divide> " & negbra(a)

        ElseIf FNtype = 2 Then
            '<x> + c
            DoFunction.Formula = "<x>" & T2(a)
            ' Translation: x = 5, a = -2 gives image 3/1. The inverse subtracts a again.
            RangeF = New XFraction(x + a, 1)
            DoFunction.Domain = "<#element> R"
            DoFunction.Inverse = "<x>" & T2(-a)
            DoFunction.Range = "<#element> R"

            DoFunction.Flow1 = T2(a)
            DoFunction.UnFlow1 = T2(-a)

        ElseIf FNtype = 3 Then
            '<x><2>
            DoFunction.Formula = "<x><2>"
            RangeF = New XFraction(x * x, 1)
            DoFunction.Domain = "<#greaterequal> 0"
            DoFunction.Inverse = root("<x>", 2)
            ' The domain is x ≥ 0, so the sample point becomes |x| while the image x² is
            ' unchanged: x = -3 gives DomainN 3 and RangeN 9.
            DoFunction.DomainN = Math.Abs(x)
            DoFunction.Range = "<#greaterequal> 0"

            DoFunction.Flow1 = ix("", 2)
            DoFunction.UnFlow1 = root(" ", 2)

        ElseIf FNtype = 4 Then
            '<x><3>
            DoFunction.Formula = "<x><3>"
            RangeF = New XFraction(x * x * x, 1)
            DoFunction.Domain = "<#element> R"
            DoFunction.Inverse = root("<x>", 3)
            DoFunction.Range = "<#element> R"

            DoFunction.Flow1 = ix("", 3)
            DoFunction.UnFlow1 = root(" ", 3)

        ElseIf FNtype = 11 Then
            'mx+c
            DoFunction.Formula = T1(a, "<x>") & T2(b)
            ' With a = -2, b = 5, x = 3 the image is -6 + 5 = -1. Multiplying the numerator terms
            ' by Sign(a) keeps the inverse's denominator positive: the numerator is built from
            ' −1·x and +5 over 2, which is (5 − x)/2.
            RangeF = New XFraction(a * x + b, 1)
            DoFunction.Domain = "<#element> R"
            DoFunction.Inverse = FractBig(T1(Math.Sign(a), "<x>") & T2(-Math.Sign(a) * b), Math.Abs(a))
            DoFunction.Range = "<#element> R"

            'linear (notation does not include coeffs) can flow on singly:
            DoFunction.Flow1 = " <#times> " & negbra(a)
            DoFunction.UnFlow1 = " <#divide> " & negbra(a)
            DoFunction.Flow2 = T2(b)
            DoFunction.UnFlow2 = T2(-b)

        ElseIf FNtype = 12 Then
            'm(x+c)
            'multiply after add
            DoFunction.Formula = T1(a, "(<x>" & T2(b) & ")")
            ' The add happens before the multiply, so Flow1 is the shift by b and Flow2 the factor
            ' a, the reverse order of type 11.
            RangeF = New XFraction(a * (x + b), 1)
            DoFunction.Domain = "<#element> R"
            DoFunction.Inverse = FractBig(T1(Math.Sign(a), "<x>"), Math.Abs(a)) & T2(-b)
            DoFunction.Range = "<#element> R"

            'linear flows on singly:
            DoFunction.Flow1 = T2(b)
            DoFunction.UnFlow1 = T2(-b)

            DoFunction.Flow2 = " <#times> " & negbra(a)
            DoFunction.UnFlow2 = " <#divide> " & negbra(a)

        ElseIf FNtype = 13 Then
            '(x+c)<2>
            DoFunction.Formula = "(<x>" & T2(b) & ")<2>"
            RangeF = New XFraction((x + b) * (x + b), 1)
            DoFunction.Domain = "<#greaterequal> " & T1(-b)
            DoFunction.Inverse = root("<x>", 2) & T2(-b)
            ' The point is moved onto the branch x ≥ −b with the same image: b = 4, x = -7 gives x
            ' + b = -3, so DomainN = -4 + 3 = -1, and (−1 + 4)² = 9 = (−7 + 4)².
            DoFunction.DomainN = -b + Math.Abs(x + b)
            DoFunction.Range = "<#greaterequal> 0"

            DoFunction.Flow1 = T2(b)
            DoFunction.UnFlow1 = T2(-b)
            DoFunction.Flow2 = ix("", 2)
            DoFunction.UnFlow2 = root(" ", 2)

        ElseIf FNtype = 14 Then
            '<x><2> + c
            DoFunction.Formula = "<x><2>" & T2(b)
            RangeF = New XFraction(x * x + b, 1)
            DoFunction.Domain = "<#greaterequal> 0"
            DoFunction.Inverse = root("<x>" & T2(-b), 2)
            DoFunction.DomainN = Math.Abs(x)
            ' x² is at least 0, so the range starts at b.
            DoFunction.Range = "<#greaterequal> " & T1(b)

            DoFunction.Flow1 = ix("", 2)
            DoFunction.UnFlow1 = root(" ", 2)
            DoFunction.Flow2 = T2(b)
            DoFunction.UnFlow2 = T2(-b)

        ElseIf FNtype = 15 Then
            'm<x><2>
            DoFunction.Formula = T1(a, "<x><2>")
            ' The sign of a decides the direction of the range: a = -2, x = 3 gives image -18 and
            ' range ≤ 0. a = 0 also takes the ≤ text.
            RangeF = New XFraction(a * x * x, 1)
            DoFunction.Domain = "<#greaterequal> 0"
            DoFunction.Inverse = DoBigRoot(FractBig(T1(Math.Sign(a), "<x>"), T1(Math.Abs(a))))
            DoFunction.DomainN = Math.Abs(x)
            '<#lessequal> if a is negative, <#greaterequal> if positive
            Dim letter As String = "<#greaterequal> 0"
            If a <= 0 Then letter = "<#lessequal> 0"
            DoFunction.Range = letter

            DoFunction.Flow1 = ix("", 2)
            DoFunction.UnFlow1 = root(" ", 2)
            DoFunction.Flow2 = " <#times> " & negbra(a)
            DoFunction.UnFlow2 = " <#divide> " & negbra(a)

        ElseIf FNtype = 16 Then
            '(mx)<2>
            '<2> is static

            DoFunction.Formula = "(" & T1(a, "<x>") & ")<2>"
            ' Image (a x)² = a²x². The flows multiply by a first and then square, matching the
            ' bracket.
            RangeF = New XFraction(a * a * x * x, 1)
            DoFunction.Domain = "<#greaterequal> 0"
            DoFunction.Inverse = FractBig(root("<x>", 2), T1(Math.Abs(a)))
            DoFunction.DomainN = Math.Abs(x)

            'range positive function
            DoFunction.Range = "<#greaterequal> 0"

            'static <2> is part of a double flow function
            DoFunction.Flow1 = " <#times> " & negbra(a)
            DoFunction.UnFlow1 = " <#divide> " & negbra(a)

            DoFunction.Flow2 = ix("", 2)
            DoFunction.UnFlow2 = root(" ", 2)

        ElseIf FNtype = 21 Then
            'm<x><2> + c
            DoFunction.Formula = T1(a, "<x>", 2) & T2(b)
            ' The flows run in the order square, times a, plus b, so the range is bounded by b: ≥
            ' b for positive a and ≤ b otherwise.
            RangeF = New XFraction(a * x * x + b, 1)
            DoFunction.Domain = "<#greaterequal> 0"
            DoFunction.Inverse = DoBigRoot(FractBig(T1(Math.Sign(a), "<x>") & T2(-Math.Sign(a) * b), Math.Abs(a)))
            DoFunction.DomainN = Math.Abs(x)
            'different letter if negative m
            Dim letter As String = "<#greaterequal> " & T1(b)
            If a <= 0 Then letter = "<#lessequal> " & T1(b)
            DoFunction.Range = letter

            DoFunction.Flow1 = ix("", 2)
            DoFunction.UnFlow1 = root(" ", 2)

            DoFunction.Flow2 = " <#times> " & negbra(a)
            DoFunction.UnFlow2 = " <#divide> " & negbra(a)
            DoFunction.Flow3 = T2(b)
            DoFunction.UnFlow3 = T2(-b)

        ElseIf FNtype = 22 Then
            'm(x+c)<2>
            'find inv of (mx) first then add c
            DoFunction.Formula = T1(a, "(<x>" & T2(b) & ")", 2)
            RangeF = New XFraction(a * (x + b) * (x + b), 1)
            DoFunction.Domain = "<#greaterequal> " & T1(-b)
            DoFunction.Inverse = DoBigRoot(FractBig(T1(Math.Sign(a), "<x>"), T1(Math.Abs(a)))) & T2(-b)
            ' Same shift onto x ≥ −b as type 13, keeping the image a(x + b)².
            DoFunction.DomainN = -b + Math.Abs(x + b)
            Dim letter As String = "<#greaterequal> 0"
            If a <= 0 Then letter = "<#lessequal> 0"
            DoFunction.Range = letter

            DoFunction.Flow1 = T2(b)
            DoFunction.UnFlow1 = T2(-b)
            DoFunction.Flow2 = ix("", 2)
            DoFunction.UnFlow2 = root(" ", 2)
            DoFunction.Flow3 = " <#times> " & negbra(a)
            DoFunction.UnFlow3 = " <#divide> " & negbra(a)

        ElseIf FNtype = 23 Then
            '((x+c)/m)<2> for m positive
            a = Math.Abs(a)
            DoFunction.Formula = "<AR(><#(top><A\><#(bot><A)>" & _
           FractBig("<x>" & T2(b), a) & _
           "<AL(><#)top><A\><#)bot><A)>" & _
           "<AC(><2><A\> <A)>"

            ' a is made non-negative just above, so the image is (x + b)²/a² with a positive
            ' denominator: a = 3, b = 1, x = 2 gives 9/9 before simplification.
            RangeF = New XFraction((x + b) * (x + b), a * a)
            RangeF.Simplify()

            Dim letter As String = "<#greaterequal> " & T1(-b)
            If a <= 0 Then letter = "<#lessequal> " & T1(-b)
            DoFunction.Domain = letter

            DoFunction.Inverse = T1(a, root("<x>", 2)) & T2(-b)
            DoFunction.DomainN = -b + Math.Abs(x + b)
            DoFunction.Range = "<#greaterequal> 0"

            DoFunction.Flow1 = T2(b)
            DoFunction.UnFlow1 = T2(-b)
            DoFunction.Flow2 = " <#divide> " & negbra(a)
            DoFunction.UnFlow2 = " <#times> " & negbra(a)
            DoFunction.Flow3 = ix("", 2)
            DoFunction.UnFlow3 = root(" ", 2)

        ElseIf FNtype = 24 Then
            '(<x><2> + c)/m

            DoFunction.Formula = FractBig(T1(Math.Sign(a), "<x>", 2) & T2(Math.Sign(a) * b), T1(Math.Abs(a)))
            ' The image (x² + b)/a is kept as a fraction: a = -2, b = 6, x = 2 gives 10/-2 before
            ' Simplify.
            RangeF = New XFraction(x * x + b, a)
            RangeF.Simplify()

            DoFunction.Domain = "<#greaterequal> 0"
            DoFunction.Inverse = root(T1(a, "<x>") & T2(-b), 2)
            DoFunction.DomainN = Math.Abs(x)
            Dim letter As String = "<#greaterequal> "
            If a <= 0 Then letter = "<#lessequal> "
            ' The bound is b/a, reached at x = 0, and it points downward when a is not positive.
            DoFunction.Range = letter & New XFraction(b, a).Simplify().ToString(False)

            DoFunction.Flow1 = ix("", 2)
            DoFunction.UnFlow1 = root(" ", 2)
            DoFunction.Flow2 = T2(b)
            DoFunction.UnFlow2 = T2(-b)
            DoFunction.Flow3 = " <#divide> " & negbra(a)
            DoFunction.UnFlow3 = " <#times> " & negbra(a)

        ElseIf FNtype = 25 Then
            '(mx+c)/e
            'D(f)=R(f)=R
            DoFunction.Formula = FractBig(T1(a, "<x>") & T2(b), T1(f2))
            ' Flows: times a, plus b, divide by f2. a = -3, b = 2, f2 = 5, x = 1 gives (−3 + 2)/5
            ' = -1/5. The inverse multiplies by f2, removes b, and takes the sign of a into the
            ' numerator so that |a| is the denominator.
            RangeF = New XFraction(a * x + b, f2)
            RangeF.Simplify()
            DoFunction.Domain = "<#element> R"

            DoFunction.Inverse = FractBig(T1(Math.Sign(a) * f2, "<x>") & T2(-b * Math.Sign(a)), T1(Math.Abs(a)))
            DoFunction.Range = "<#element> R"

            DoFunction.Flow1 = " <#times> " & negbra(a)
            DoFunction.UnFlow1 = " <#divide> " & negbra(a)
            DoFunction.Flow2 = T2(b)
            DoFunction.UnFlow2 = T2(-b)
            DoFunction.Flow3 = " <#divide> " & negbra(f2)
            DoFunction.UnFlow3 = " <#times> " & negbra(f2)

        ElseIf FNtype = 26 Then
            'e(x/m+c)
            'D(f)=R(f)=R
            DoFunction.Formula = T1(f2, "<AR(><#(top><A\><#(bot><A)>" & _
           FractBig(T1(Math.Sign(a), "<x>"), T1(Math.Abs(a))) & _
           T2(b) & _
            "<AL(><#)top><A\><#)bot><A)>")

            ' f2(x/a + b) is rewritten over the single denominator a as f2(x + a b)/a: a = 2, b =
            ' 3, f2 = 4, x = 1 gives 28/2, which equals 4·(0.5 + 3) = 14.
            RangeF = New XFraction(f2 * (x + b * a), a)
            RangeF.Simplify()
            DoFunction.Domain = "<#element> R"

            DoFunction.Inverse = T1(a,
           "<AR(><#(top><A\><#(bot><A)>" & _
           FractBig(T1(Math.Sign(f2), "<x>"), T1(Math.Abs(f2))) & _
           T2(-b) & _
           "<AL(><#)top><A\><#)bot><A)>")

            DoFunction.Range = "<#element> R"

            'sequence order defined here
            DoFunction.Flow1 = " <#divide> " & negbra(a)
            DoFunction.UnFlow1 = " <#times> " & negbra(a)
            DoFunction.Flow2 = T2(b)
            DoFunction.UnFlow2 = T2(-b)
            DoFunction.Flow3 = " <#times> " & negbra(f2)
            DoFunction.UnFlow3 = " <#divide> " & negbra(f2)


        ElseIf FNtype = 31 Then
            '1/(c+mx)
            'avoid a zero denominator at x
            If x * b + a = 0 Then
                ' The formula's denominator is a + b x. If it is zero at the sample x, b is pushed
                ' one step further from zero: x = 2, a = -4, b = 2 makes b = 3, and the
                ' denominator becomes 2.
                b = b + Math.Sign(b)
            End If
            DoFunction.Formula = FractBig(1, T1(a) & T2(b, "<x>"))
            RangeF = New XFraction(1, a + x * b)
            RangeF.Simplify()
            ' The excluded value is the root −a/b of the denominator, computed with the possibly
            ' adjusted b.
            DoFunction.Domain = "<#notequal> " & New XFraction(-a, b).Simplify().ToString(False)
            DoFunction.Inverse = FractBig(T1(Math.Sign(b)) & T2(Math.Sign(b) * -a, "<x>"), T1(Math.Abs(b), "<x>"))
            DoFunction.Range = "<#notequal> 0"

        ElseIf FNtype = 32 Then
            'm/(x+c)
            'avoid a zero denominator at x
            If x + b = 0 Then
                ' A zero denominator x + b at the sample point is avoided by moving b one further
                ' from zero: x = -3, b = 3 becomes b = 4.
                b = b + Math.Sign(b)
            End If
            DoFunction.Formula = FractBig(T1(a), "<x>" & T2(b))
            RangeF = New XFraction(a, x + b)
            RangeF.Simplify()
            DoFunction.Domain = "<#notequal> " & T1(-b)
            DoFunction.Inverse = FractBig(T1(a), "<x>") & T2(-b)
            DoFunction.Range = "<#notequal> 0"


        ElseIf FNtype = 33 Then
            '(x+a)/(x+c)
            'avoid a zero denominator at x and the constant function 1

            If x + b = 0 Then
                ' b is adjusted first and the check for a = b runs afterwards, so that the
                ' equality test sees the final b: x = -2, b = 2, a = 3 makes b = 3, and then a =
                ' -3.
                b = b + Math.Sign(b)
            End If
            ' Equal constants would make the fraction identically 1, which has no inverse;
            ' flipping the sign of a prevents that.
            If a = b Then
                a = -a
            End If
            DoFunction.Formula = FractBig("<x>" & T2(a), "<x>" & T2(b))
            RangeF = New XFraction(x + a, x + b)
            RangeF.Simplify()

            DoFunction.Domain = "<#notequal> " & T1(-b)
            ' Solving y = (x + a)/(x + b) for x gives (a − b y)/(y − 1), so 1 is excluded from the
            ' range.
            DoFunction.Inverse = FractBig(T1(-b, "<x>") & T2(a), "<x> <#minus> 1")
            DoFunction.Range = "<#notequal> 1"

        ElseIf FNtype = 34 Then
            '(mx+c)/(nx+e)
            'avoid a zero denominator at x and a constant function

            GD2("coprime2-6", f2, e)

            ' The formula is (f2 x + a)/(e x + b). A zero denominator at x is avoided by moving b,
            ' as in the other rational types.
            If x * e + b = 0 Then
                b = b + Math.Sign(b)
            End If
            ' b·f2 = a·e means both linear parts are proportional and f would be constant.
            ' Negating a breaks that equality when a is nonzero.
            If b * f2 = a * e Then
                a = -a
            End If
            DoFunction.Formula = FractBig(T1(f2, "<x>") & T2(a), T1(e, "<x>") & T2(b))
            RangeF = New XFraction(f2 * x + a, e * x + b)
            RangeF.Simplify()

            DoFunction.Domain = "<#notequal> " & New XFraction(-b, e).Simplify().ToString(False)
            DoFunction.Inverse = FractBig(T1(-b, "<x>") & T2(a), T1(e, "<x>") & T2(-f2))
            ' The domain excludes the denominator's root −b/e, and the range excludes the ratio
            ' f2/e of the leading coefficients.
            DoFunction.Range = "<#notequal> " & New XFraction(f2, e).Simplify().ToString(False)

        End If

        ' The image fraction is converted with CInt, so its numerator and denominator must fit in
        ' Integer. Types that skip Simplify keep denominator 1.
        DoFunction.RangeN = CInt(RangeF.n)
        DoFunction.RangeD = CInt(RangeF.d)


        'switch range and inversed range to save inverse calcs giving ranges and domains in questions
        If reversed Then
            ' The inverse is presented as the main function: points, domain and range texts, and
            ' formula and inverse are exchanged. The Flow and UnFlow steps are not swapped and
            ' still describe the original f.
            Swap(DoFunction.RangeN, DoFunction.DomainN)
            Swap(DoFunction.RangeD, DoFunction.DomainD)
            Swap(DoFunction.Domain, DoFunction.Range)
            Swap(DoFunction.Formula, DoFunction.Inverse)
        End If

    End Function

    'build the function directly matching with the domain
    Function DoFn(ByRef ftype As Integer, ByRef x As Double) As Double
        ' Types 1 to 3 give x, x² and x³. Any other type falls out of the Select and returns the
        ' default value 0.
        Select Case ftype
            Case 1
                Return x
            Case 2
                Return x * x
            Case 3
                Return x * x * x
        End Select
    End Function

    ''' <summary>
    ''' Result of DoFunction: the texts of a function and its inverse, one sample point and its
    ''' image as fractions, and up to three flow steps.
    ''' </summary>
    Structure Func
        'function f(x)
        Dim Formula As String
        Dim Inverse As String
        Dim Domain As String
        Dim Range As String
        ''' <summary>
        ''' The image of the sample point as numerator and denominator. Before a swap it comes from
        ''' RangeF; after one it holds the former sample point.
        ''' </summary>
        Dim RangeN As Integer
        Dim RangeD As Integer
        ''' <summary>
        ''' The sample point. DoFunction sets DomainD to 1, so a non-unit denominator only appears
        ''' here after the reversal swap.
        ''' </summary>
        Dim DomainN As Integer
        Dim DomainD As Integer
        'flows
        Dim Flow1 As String
        Dim Flow2 As String
        Dim Flow3 As String
        ''' <summary>
        ''' Each UnFlowk is the inverse step of Flowk, so undoing the chain takes UnFlow3, then
        ''' UnFlow2, then UnFlow1, skipping steps left at "X".
        ''' </summary>
        Dim UnFlow1 As String
        Dim UnFlow2 As String
        Dim UnFlow3 As String
    End Structure


End Module
