''' <summary>
''' Represents a rational number as a signed Int64 numerator n over a positive Int64 denominator d,
''' and renders it into a tagged markup string in which &lt;f(&gt;, &lt;f\&gt; and &lt;f)&gt; wrap a
''' fraction and &lt;#minus&gt; marks a sign. The constructor fixes the sign but does not reduce.
''' The arithmetic operators cross-multiply and then call Simplify, which divides by ModNumeric.hcf.
''' The Working functions combine these operators with ToString, Equiv and Flip to produce
''' step-by-step working strings. Because n and d are public and mutable, the formatting methods
''' copy the value with Me + 0 before altering a sign.
''' </summary>
Public Class XFraction
    Public n As Int64
    ''' <summary>
    ''' Kept positive by the constructor, and the comparison operators rely on that; direct writes
    ''' to this public field bypass the check.
    ''' </summary>
    Public d As Int64
    ''' <summary>
    ''' A zero denominator throws. A negative one moves its sign to the numerator, so New
    ''' XFraction(3, -6) stores -3/6. No reduction happens here.
    ''' </summary>
    Public Sub New(ByVal a As Int64, ByVal b As Int64)
        If b = 0 Then Throw New System.DivideByZeroException
        If b < 0 Then b = -b : a = -a
        n = a : d = b
    End Sub
    ''' <summary>
    ''' Shows the stored, unreduced improper form, and whole numbers keep their denominator; -3/6
    ''' gives "&lt;#minus&gt;&lt;f(&gt;3&lt;f\&gt;6&lt;f)&gt;".
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return If(.n < 0, "<#minus>", "") + "<f(>" + CStr(Math.Abs(.n)) + "<f\>" + CStr(.d) + "<f)>"
        End With
    End Function
    Public Overloads Function ToString(ByVal Mixed As Boolean) As String
        Dim ans As String
        Dim [rem] As Int64
        Dim v As XFraction
        ' Me + 0 yields a new, simplified instance, so taking the absolute value of v.n leaves Me
        ' untouched; the sign is captured first.
        v = Me + 0 : ans = If(v.n < 0, "<#minus>", "") : v.n = Math.Abs(v.n)
        If Mixed Then
            ' Mixed form splits off the whole part. For -7/3, v is 7/3, giving "<#minus>2" and
            ' then the remainder fraction 1/3.
            If v.n >= v.d Then
                ans += CStr(v.n \ v.d)
                [rem] = v.n Mod v.d
                If [rem] > 0 Then ans += "<f(>" + CStr([rem]) + "<f\>" + CStr(v.d) + "<f)>"
            Else
                If v.n = 0 Then
                    ' Zero replaces any sign prefix with a bare "0".
                    ans = "0"
                Else
                    ans = ans + "<f(>" + CStr(v.n) + "<f\>" + CStr(v.d) + "<f)>"
                End If
            End If
        Else
            ' Since v is already reduced, an exact whole number here has d = 1 and prints as a
            ' plain integer; 6/3 gives "2".
            If v.n Mod v.d = 0 Then
                ans += CStr(v.n / v.d)
            Else
                ans = ans + "<f(>" + CStr(v.n) + "<f\>" + CStr(v.d) + "<f)>"
            End If
        End If
        Return ans
    End Function
    ''' <summary>
    ''' Formats the value as a coefficient in front of a term. A magnitude of 1 is dropped, and zero
    ''' gives "". With trail the text gets a leading " + " or " &lt;#minus&gt; ", so -1/2 gives "
    ''' &lt;#minus&gt; &lt;f(&gt;1&lt;f\&gt;2&lt;f)&gt;". Without trail, -1 gives just
    ''' "&lt;#minus&gt;".
    ''' </summary>
    Public Function ToCoeff(Optional ByVal trail As Boolean = False) As String
        Dim s As String
        Dim v As XFraction
        v = Me + 0 : v.n = Math.Abs(v.n)
        s = v.Simplify().ToString(False)
        If trail Then
            If s = "1" Then s = ""
            ' The sign tests read Me's own n, because v holds only the magnitude.
            If n < 0 Then s = " <#minus> " + s
            If n > 0 Then s = " + " + s
            If n = 0 Then s = ""
            Return s
        Else
            If s = "1" Then
                If n > 0 Then s = ""
                If n < 0 Then s = "<#minus>"
            Else
                If n < 0 Then s = "<#minus>" + s
                If n = 0 Then s = ""
            End If
            Return s
        End If
    End Function
    Public Function T1(Optional ByVal s As String = "") As String
        ' Passes the simplified non-mixed text to the string's own T1 extension.
        Dim ss As String = Simplify().ToString(False)
        Return ss.T1(s)
    End Function
    Public Function T2(Optional ByVal s As String = "") As String
        Dim ss As String = Simplify().ToString(False)
        Return ss.T2(s)
    End Function
    Public Function ToIndexInline() As String
        Dim v As XFraction
        Dim v1 As Int32
        Dim v2 As Int32
        Dim s As String
        ' Simplify returns a new instance, so Me is not changed.
        v = Me : v = v.Simplify()
        ' CInt throws OverflowException if either reduced part is outside the Int32 range.
        v1 = CInt(v.n) : v2 = CInt(v.d)
        If v2 <> 1 Then
            s = f(v1) + "/" + CStr(v2)
        Else
            s = f(v1)
        End If
        ' A value of exactly 1 yields "", and any other value is wrapped in <^> and <\^> tags.
        Return If(s = "1", "", "<^>" + s + "<\^>")
    End Function
    Public Function ToInline() As String
        Dim v As XFraction
        Dim v1 As Int32
        Dim v2 As Int32
        Dim s As String
        v = Me : v = v.Simplify()
        v1 = CInt(v.n) : v2 = CInt(v.d)
        If v2 <> 1 Then
            s = f(v1) + "/" + CStr(v2)
        Else
            s = f(v1)
        End If
        Return s
    End Function
    ''' <summary>
    ''' Uses the reduced value as an exponent on m. The denominator goes to root. The numerator goes
    ''' to NumericExtensions.ix unless it is 1, and when d is also not 1 the root is parenthesised
    ''' before it.
    ''' </summary>
    Public Function IndexToSurd(ByVal m As String) As String
        Dim v As XFraction
        Dim surdstr As String
        v = Me : v = v.Simplify()
        If v.d <> 1 Then
            If v.n = 1 Then
                surdstr = root(m, CInt(v.d))
            Else
                surdstr = "(" + root(m, CInt(v.d)) + ")" + NumericExtensions.ix(v.n)
            End If
        Else
            surdstr = m + NumericExtensions.ix(v.n)
        End If
        Return surdstr
    End Function
    ''' <summary>
    ''' Cross-multiplying compares values without reducing them first, which is valid only because
    ''' both denominators are positive; 1/2 = 2/4 since 1·4 = 2·2.
    ''' </summary>
    Public Shared Operator =(ByVal x1 As XFraction, ByVal x2 As XFraction) As Boolean
        Return x1.n * x2.d = x2.n * x1.d
    End Operator
    Public Shared Operator <>(ByVal x1 As XFraction, ByVal x2 As XFraction) As Boolean
        Return x1.n * x2.d <> x2.n * x1.d
    End Operator
    Public Shared Operator >(ByVal x1 As XFraction, ByVal x2 As XFraction) As Boolean
        Return x1.n * x2.d > x2.n * x1.d
    End Operator
    Public Shared Operator <(ByVal x1 As XFraction, ByVal x2 As XFraction) As Boolean
        Return x1.n * x2.d < x2.n * x1.d
    End Operator
    Public Shared Operator >=(ByVal x1 As XFraction, ByVal x2 As XFraction) As Boolean
        Return x1.n * x2.d >= x2.n * x1.d
    End Operator
    Public Shared Operator <=(ByVal x1 As XFraction, ByVal x2 As XFraction) As Boolean
        Return x1.n * x2.d <= x2.n * x1.d
    End Operator
    ''' <summary>
    ''' Returns the same instance rather than a copy, unlike Me + 0.
    ''' </summary>
    Public Shared Operator +(ByVal x1 As XFraction) As XFraction
        Return x1
    End Operator
    ''' <summary>
    ''' a/b + c/d becomes (ad + cb)/bd, then reduced; 1/6 + 1/4 = 10/24 → 5/12.
    ''' </summary>
    Public Shared Operator +(ByVal x1 As XFraction, ByVal x2 As XFraction) As XFraction
        Return New XFraction(x1.n * x2.d + x2.n * x1.d, x1.d * x2.d).Simplify
    End Operator
    Public Shared Operator +(ByVal x1 As XFraction, ByVal n As Int64) As XFraction
        Return New XFraction(x1.n + x1.d * n, x1.d).Simplify
    End Operator
    Public Shared Operator +(ByVal n As Int64, ByVal x1 As XFraction) As XFraction
        Return New XFraction(x1.n + x1.d * n, x1.d).Simplify
    End Operator
    ''' <summary>
    ''' Unlike the other operators this does not simplify, so the operand's form is kept.
    ''' </summary>
    Public Shared Operator -(ByVal x1 As XFraction) As XFraction
        Return New XFraction(-x1.n, x1.d)
    End Operator
    Public Shared Operator -(ByVal x1 As XFraction, ByVal x2 As XFraction) As XFraction
        Return New XFraction(x1.n * x2.d - x2.n * x1.d, x1.d * x2.d).Simplify
    End Operator
    Public Shared Operator -(ByVal x1 As XFraction, ByVal n As Int64) As XFraction
        Return New XFraction(x1.n - x1.d * n, x1.d).Simplify
    End Operator
    Public Shared Operator -(ByVal n As Int64, ByVal x1 As XFraction) As XFraction
        Return New XFraction(x1.d * n - x1.n, x1.d).Simplify
    End Operator
    Public Shared Operator *(ByVal x1 As XFraction, ByVal x2 As XFraction) As XFraction
        Return New XFraction(x1.n * x2.n, x1.d * x2.d).Simplify
    End Operator
    Public Shared Operator *(ByVal x1 As XFraction, ByVal n As Int64) As XFraction
        Return New XFraction(x1.n * n, x1.d).Simplify
    End Operator
    Public Shared Operator *(ByVal n As Int64, ByVal x1 As XFraction) As XFraction
        Return New XFraction(x1.n * n, x1.d).Simplify
    End Operator
    ''' <summary>
    ''' Multiplies by the reciprocal and moves x2's sign onto the numerator. For example,
    ''' (1/2)/(-3/4) = (1·4·-1)/(2·3) = -4/6 → -2/3.
    ''' </summary>
    Public Shared Operator /(ByVal x1 As XFraction, ByVal x2 As XFraction) As XFraction
        If x2.n = 0 Then Throw New System.DivideByZeroException
        Return New XFraction(x1.n * x2.d * Math.Sign(x2.n), x1.d * Math.Abs(x2.n)).Simplify
    End Operator
    Public Shared Operator /(ByVal x1 As XFraction, ByVal n As Int64) As XFraction
        If n = 0 Then Throw New System.DivideByZeroException
        Return New XFraction(x1.n * Math.Sign(n), x1.d * Math.Abs(n)).Simplify
    End Operator
    Public Shared Operator /(ByVal n As Int64, ByVal x1 As XFraction) As XFraction
        If x1.n = 0 Then Throw New System.DivideByZeroException
        Return New XFraction(x1.d * n * Math.Sign(x1.n), Math.Abs(x1.n)).Simplify
    End Operator
    ''' <summary>
    ''' Multiplies |power| times, simplifying at each step. A negative power takes the reciprocal,
    ''' which throws for a zero base. A zero power returns 1 even for zero.
    ''' </summary>
    Public Shared Operator ^(ByVal x1 As XFraction, ByVal power As Int32) As XFraction
        Dim term As New XFraction(1, 1)
        Dim x As Integer
        If power = 0 Then
            Return New XFraction(1, 1)
        Else
            For x = 1 To Math.Abs(power)
                term = term * x1
            Next
            If power > 0 Then Return term Else Return 1 / term
        End If
    End Operator
    ''' <summary>
    ''' Divides both parts by their highest common factor and returns a new instance.
    ''' </summary>
    Public Function Simplify() As XFraction
        Dim h As Int64
        h = ModNumeric.hcf(Me.n, Me.d)
        Return New XFraction(Me.n / h, Me.d / h)
    End Function
    ''' <summary>
    ''' Scales both parts by h without reducing, so 2/3 with h = 4 gives 8/12. If h ≤ 0 it returns
    ''' Me itself.
    ''' </summary>
    Public Function Equiv(ByVal h As Int64) As XFraction
        If h <= 0 Then Return Me
        Return New XFraction(Me.n * h, Me.d * h)
    End Function
    ''' <summary>
    ''' Reciprocal that keeps the sign on the numerator; -2/3 becomes -3/2.
    ''' </summary>
    Public Function Flip() As XFraction
        If Me.n = 0 Then Throw New System.DivideByZeroException
        Return New XFraction(Me.d * Math.Sign(Me.n), Math.Abs(Me.n))
    End Function
    Public Shared Function AddWorking(ByVal f1 As XFraction, ByVal f2 As XFraction) As String
        Dim f3 As XFraction
        Dim mult1 As Int64
        Dim mult2 As Int64
        Dim mult3 As Int64
        Dim mult As Int64
        f3 = f1 + f2
        ' mult is the common denominator. mult1 and mult2 scale each operand up to it, and mult3
        ' is how far the reduced result's denominator falls below it. For 1/6 + 1/3: mult = 6,
        ' mult1 = 1, mult2 = 2, f3 = 1/2 and mult3 = 3.
        mult = ModNumeric.lcm(f1.d, f2.d)
        mult1 = CLng(mult / f1.d)
        mult2 = CLng(mult / f2.d)
        mult3 = CLng(mult / f3.d)
        ' When the sum needs no reduction, as in 1/6 + 1/4 = 5/12 (mult3 = 1), the intermediate
        ' step is left out.
        If mult3 = 1 Then
            Return f1.Equiv(mult1).ToString(True) + " <#plus> " + f2.Equiv(mult2).ToString(True) + " = " + f3.ToString(True)
        Else
            Return f1.Equiv(mult1).ToString(True) + " <#plus> " + f2.Equiv(mult2).ToString(True) + " = " + f3.Equiv(mult3).ToString(True) + " = " + f3.ToString(True)
        End If
    End Function
    Public Shared Function SubtractWorking(ByVal f1 As XFraction, ByVal f2 As XFraction) As String
        Dim f3 As XFraction
        Dim mult1 As Int64
        Dim mult2 As Int64
        Dim mult3 As Int64
        Dim mult As Int64
        f3 = f1 - f2
        ' Same scheme as AddWorking; for 1/2 − 1/6, mult = 6 and f3 = 1/3, so mult3 = 2.
        mult = ModNumeric.lcm(f1.d, f2.d)
        mult1 = CLng(mult / f1.d)
        mult2 = CLng(mult / f2.d)
        mult3 = CLng(mult / f3.d)
        If mult3 = 1 Then
            Return f1.Equiv(mult1).ToString(True) + " <#minus> " + f2.Equiv(mult2).ToString(True) + " = " + f3.ToString(True)
        Else
            Return f1.Equiv(mult1).ToString(True) + " <#minus> " + f2.Equiv(mult2).ToString(True) + " = " + f3.Equiv(mult3).ToString(True) + " = " + f3.ToString(True)
        End If
    End Function
    Public Shared Function MultiplyWorking(ByVal f1 As XFraction, ByVal f2 As XFraction) As String
        Dim f3 As XFraction
        Dim f4 As XFraction
        Dim f5 As XFraction
        Dim hcf1 As Int64
        Dim hcf2 As Int64
        Dim t As Int64
        f3 = f1 * f2
        ' Cross-cancellation factors between each numerator and the opposite denominator. For 2/3
        ' × 9/4: hcf1 = 2 and hcf2 = 3, so f4 = 1/1 and f5 = 3/2.
        hcf1 = ModNumeric.hcf(f1.n, f2.d)
        hcf2 = ModNumeric.hcf(f2.n, f1.d)
        f4 = New XFraction(f1.n / hcf1, f1.d / hcf2)
        f5 = New XFraction(f2.n / hcf2, f2.d / hcf1)
        ' t is the product of the unreduced denominators over the reduced one (12/2 = 6 in that
        ' example). A value of 1 means nothing cancelled, so the cancelled step is omitted. A
        ' top-heavy result also gets its mixed form appended.
        t = CLng((f1.d * f2.d) / f3.d)
        If t = 1 Then
            Return f1.ToString + " <#times> " + f2.ToString + " = " + f3.ToString + If(f3.IsTopHeavy, " = " + f3.ToString(True), "")
        Else
            Return f1.ToString + " <#times> " + f2.ToString + " = " + f4.ToString + " <#times> " + f5.ToString + " = " + f3.ToString + If(f3.IsTopHeavy, " = " + f3.ToString(True), "")
        End If
    End Function
    Public Shared Function DivideWorking(ByVal f1 As XFraction, ByVal f2 As XFraction) As String
        Dim f3 As XFraction
        Dim f4 As XFraction
        Dim f5 As XFraction
        Dim hcf1 As Int64
        Dim hcf2 As Int64
        Dim t As Int64
        f3 = f1 / f2
        ' Flipping f2 puts f2.n in the denominator, so cancellation is between the two numerators
        ' and between the two denominators. For 2/3 ÷ 4/9: f4 = 1/1, f5 = 3/2 and f3 = 3/2, with t
        ' = 3·4/2 = 6.
        hcf1 = ModNumeric.hcf(f1.n, f2.n)
        hcf2 = ModNumeric.hcf(f2.d, f1.d)
        f4 = New XFraction(f1.n / hcf1, f1.d / hcf2)
        f5 = New XFraction(f2.d / hcf2, f2.n / hcf1)
        t = CLng((f1.d * f2.n) / f3.d)
        ' t is -1 when dividing by a negative fraction leaves nothing to cancel.
        If Math.Abs(t) = 1 Then
            Return f1.ToString + " <#divide> " + f2.ToString + " = " + f1.ToString + " <#times> " + f2.Flip.ToString + " = " + f3.ToString + If(f3.IsTopHeavy, " = " + f3.ToString(True), "")
        Else
            Return f1.ToString + " <#divide> " + f2.ToString + " = " + f1.ToString + " <#times> " + f2.Flip.ToString + " = " + f4.ToString + " <#times> " + f5.ToString + " = " + f3.ToString + If(f3.IsTopHeavy, " = " + f3.ToString(True), "")
        End If
    End Function
    Public Function AsSurd() As String
        Dim mx As Int64
        Dim mx2 As Int64
        Dim lud As Int64
        Dim lud2 As Int64
        Dim mx3 As Int64
        Dim f1 As XFraction
        Dim f2 As XFraction
        Dim under As Int64
        ' Zero returns at once and skips the square-factor extraction.
        If Me.n = 0 Then Return "0"
        mx = MaxSquare(Me.n)
        ' With the square factors taken out, √(n/d) = mx·mx3·√under / (mx2·lud2), which leaves the
        ' denominator rational. For example, 8/3 with mx = 2, mx2 = 1 and mx3 = 1 gives 2/3 and
        ' √6.
        lud = CLng(Me.n / (mx * mx))
        ' The denominator's square-free part lud2 goes into the radicand as lud·lud2, and mx3
        ' removes any square factor that product then contains.
        mx2 = MaxSquare(Me.d)
        lud2 = CLng(Me.d / (mx2 * mx2))
        mx3 = NumericExtensions.MaxSquare(lud * lud2)
        f1 = New XFraction(mx * mx3, mx2 * lud2)
        under = CLng((lud * lud2) / (mx3 * mx3))
        f2 = f1.Simplify()

        ' A radicand of 1 means the root is rational. A coefficient of 1 or −1 is written as
        ' nothing or a minus sign before the surd.
        If under = 1 Then Return f2.ToString(False)
        If f2.n = 1 And f2.d = 1 Then Return NumericExtensions.AsSurd(under, False)
        If f2.n = -1 And f2.d = 1 Then Return " <#minus> " + NumericExtensions.AsSurd(under, False)
        Return f2.ToString(False) + NumericExtensions.AsSurd(under, False)
    End Function
    ''' <summary>
    ''' Counts exact whole numbers as well, so 4/2 and 1/1 are top-heavy.
    ''' </summary>
    Public ReadOnly Property IsTopHeavy() As Boolean
        Get
            Return Math.Abs(n) >= d
        End Get
    End Property
    Public ReadOnly Property IsMixed() As Boolean
        Get
            ' True only for values with a non-zero remainder: 5/2 is mixed, 4/2 is not.
            Return Math.Abs(n) >= d And Math.Abs(n) Mod d <> 0
        End Get
    End Property
    Public ReadOnly Property IsSimplified() As Boolean
        Get
            ' Uses |n| so a negative value is judged the same way; 2/4 is false.
            Return ModNumeric.hcf(Math.Abs(n), d) = 1
        End Get
    End Property
    Public Function ToDbl() As Double
        ' The Double multiplier keeps the division in floating point, so 1/4 gives 0.25.
        Return 1.0R * n / d
    End Function
End Class
