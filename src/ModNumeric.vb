'Module for routines concerned primarily with the generation of random numbers
Module ModNumeric
    ''' <summary>
    ''' Rounds half away from zero, prints 20 fixed decimals, then cuts the string just after the
    ''' separator plus n digits. Trailing zeros are kept this way, which a plain ToString would
    ''' drop. The separator is only found when MathSet.DecimalSeparator matches what ToString("F20")
    ''' produced. Example: x = -1.5, n = 0 rounds to -2, becomes "&lt;#minus&gt;2.000…", and the n =
    ''' 0 branch returns "&lt;#minus&gt;2".
    ''' </summary>
    Public Function DpRound(ByVal x As Double, ByVal n As Integer) As String 'round x to n decimal places-returns a string
        'using Math.Round and then padding with zeroes will usually do this, but not always: e.g. Math.Round(2.55,1)=2.5, not 2.6.
        'in some examples seems to be accurate to about 15sf: for instance DpRound(0.1+0.7,5) returns 0.80000, but DpRound(0.1+0.7,15) returns 0.800000000000000
        'there are also examples where DpRound will fail if it tries to round to 16sf or more
        'for this reason it might be prudent only to use DpRound to round 15sf maximum but unclear what it will do in some cases
        Dim m As Integer
        Dim s As String = Trim(Math.Round(x, n, MidpointRounding.AwayFromZero).ToString("F20"))
        ' The sign is swapped for the "<#minus>" token before the separator is searched for, so
        ' the later position arithmetic counts the token's characters too.
        s = Trim(Replace(s, "-", "<#minus>"))
        If n = 0 Then Return Left(s, InStr(1, s, MathSet.DecimalSeparator) - 1)
        ' The separator is appended only if the formatted text lacks one, so the padding below
        ' always lands after a separator.
        If InStr(1, s, MathSet.DecimalSeparator) = 0 Then s = s + MathSet.DecimalSeparator
        s = s + "000000000000000000000"
        m = InStr(1, s, MathSet.DecimalSeparator)
        ' m is the 1-based position of the separator, so Left keeps the separator and exactly n
        ' digits after it. Example: "3.14159…" has m = 2, so n = 2 keeps "3.14".
        DpRound = Left(s, m + n)
    End Function
    ''' <summary>
    ''' Applies the same half-away-from-zero rounding as DpRound but returns the number as a
    ''' Decimal, with no string padding.
    ''' </summary>
    Public Function DpRoundVal(ByVal x As Double, ByVal n As Integer) As Decimal
        Return Math.Round(x, n, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>
    ''' Works on the digit string rather than the number. It strips leading zeros so the first
    ''' character is the first significant digit, rounds on digit n+1, then reinserts the separator
    ''' using d, the power of ten of the leading digit. Example: 0.004567 with n = 2 gives d = -3
    ''' and digits "4567…". The next digit 6 rounds "45" up to "46", and the d &lt; 0 branch gives
    ''' "0.0046".
    ''' </summary>
    Public Function SfRound(ByVal x As Double, ByVal n As Integer) As String 'round x to n significant figures - can add check that n>0 etc and add problem reporting
        Dim t1, d As Integer
        Dim s, ss As String
        ' Zero has no significant digit, so it is answered before the digit stripping below runs.
        If x = 0 Then Return "0"
        ss = ""
        If x < 0 Then ss = "<#minus>"
        d = CInt(Int(Math.Log10(Math.Abs(x) + 1.0E-40))) 'adding this to prevent an error occurring in the case of 1e-32 or whatever
        ' Removing the separator joins the integer and fraction digits. The 21 zeros make sure the
        ' position n+1 exists for short numbers.
        s = Replace(Trim(Math.Abs(x).ToString("F20")), MathSet.DecimalSeparator, "") + "000000000000000000000"
        Do While Left(s, 1) = "0"
            s = Mid(s, 2)
        Loop
        ' t1 is the first dropped digit. The sign is kept apart in ss, so a 5 rounds the magnitude
        ' up, which is away from zero.
        t1 = CInt(Val(Mid(s, n + 1, 1)))
        If t1 < 5 Then
            s = Left(s, n)
        Else
            s = Trim(CStr(Val(Left(s, n)) + 1))
            ' A carry can add a digit. Example: 996 with n = 2 gives 99+1 = "100". d rises from 2
            ' to 3 and s becomes "10", which later pads to "1000".
            If Len(s) > n Then
                d = d + 1
                s = Left(s, n)
            End If
        End If
        ' The branches place the separator according to d. d = n-1 fits exactly, a larger d pads
        ' zeros, a negative d prefixes "0." and zeros, and otherwise the point sits after d+1
        ' digits, e.g. 12.34 with n = 3 gives "12.3".
        If d = n - 1 Then
            SfRound = ss + s
        ElseIf d > n - 1 Then
            SfRound = ss + s + New String("0", d - n + 1)
        ElseIf d < 0 Then
            SfRound = ss + "0" + MathSet.DecimalSeparator + New String("0", 0 - d - 1) + s
        Else
            SfRound = ss + Left(s, d + 1) + MathSet.DecimalSeparator + Mid(s, d + 2)
        End If
    End Function
    ''' <summary>
    ''' When a equals b, b is returned. The same tie rule holds for maxi, min and mini.
    ''' </summary>
    Public Function max(ByRef a As Double, ByRef b As Double) As Double
        If a > b Then
            Return a
        Else
            Return b
        End If
    End Function
    Public Function maxi(ByRef a As Integer, ByRef b As Integer) As Integer
        If a > b Then
            Return a
        Else
            Return b
        End If
    End Function
    Public Function min(ByRef a As Double, ByRef b As Double) As Double
        If a < b Then
            Return a
        Else
            Return b
        End If
    End Function
    Public Function mini(ByRef a As Integer, ByRef b As Integer) As Integer
        If a < b Then
            Return a
        Else
            Return b
        End If
    End Function
    ''' <summary>
    ''' Keeps a running minimum, starting from a. max3 below does the same with a running maximum.
    ''' </summary>
    Public Function min3(ByRef a As Double, ByRef b As Double, ByRef c As Double) As Double
        Dim d As Double = a
        If b < d Then d = b
        If c < d Then d = c
        Return d
    End Function
    Public Function max3(ByRef a As Double, ByRef b As Double, ByRef c As Double) As Double
        Dim d As Double = a
        If b > d Then d = b
        If c > d Then d = c
        Return d
    End Function
    ''' <summary>
    ''' Gives a value in [a, b] with both ends included. Reversed bounds are swapped first, and b+1
    ''' is passed because Random.Next excludes its upper bound. Example: Ran(3, 1) calls Next(1, 4)
    ''' and yields 1, 2 or 3.
    ''' </summary>
    Public Function Ran(ByVal a As Integer, ByVal b As Integer) As Integer
        If a > b Then Swap(a, b)
        Return MathSet.RandomClass.Next(a, b + 1)
    End Function
    ''' <summary>
    ''' When c lies in [a, b], it draws from one fewer value and shifts draws at or above c up by
    ''' one, so c is skipped and the others stay equally likely. Example: a = 1, b = 5, c = 3 draws
    ''' 1–4 and maps 3→4 and 4→5. If c is outside the range, the draw is a plain inclusive one.
    ''' </summary>
    Public Function RanX(ByVal a As Integer, ByVal b As Integer, Optional ByRef c As Integer = 0) As Integer
        If a > b Then Swap(a, b)
        Dim x As Integer
        If a <= c And b >= c Then
            x = MathSet.RandomClass.Next(a, b)
            If x >= c Then x = x + 1
        Else
            x = MathSet.RandomClass.Next(a, b + 1)
        End If
        Return x
    End Function
    ''' <summary>
    ''' Redraws from Ran(a, b) until the value's hcf with c is 1. It never returns if no value in
    ''' the range qualifies.
    ''' </summary>
    Public Function GetCoprime(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer) As Integer
        Do
            GetCoprime = Ran(a, b)
        Loop Until hcf(GetCoprime, c) = 1
    End Function
    ''' <summary>
    ''' x comes from [a, b] and y from [a+1, b], so y is never a. The loop ends only on hcf = 1, so
    ''' x and y can be equal only when both are 1. The pair is returned as {x, y}.
    ''' </summary>
    Public Function Coprime(ByRef a As Integer, ByRef b As Integer) As Integer() 'two coprimes
        Dim x, y As Integer
        Dim z(1) As Integer
        Do
            x = Ran(a, b)
            y = Ran(a + 1, b)
        Loop Until hcf(x, y) = 1
        z(0) = x
        z(1) = y
        Coprime = z
    End Function
    ''' <summary>
    ''' Euclid's algorithm on absolute values. Each pass leaves the remainder in b via Swap, and a
    ''' holds the answer when the remainder reaches 0. Example: hcf(12, 18) orders to 18, 12, then
    ''' goes 12, 6, then 6, 0 and returns 6. hcf(5, 0) is 5.
    ''' </summary>
    Public Function hcf(ByVal a As Long, ByVal b As Long) As Long 'highest common factor, needs long integers because of erratum warning on factorial weirdness
        a = Math.Abs(a)
        b = Math.Abs(b)
        If a < b Then Swap(a, b)
        Do While b <> 0
            a = a Mod b
            Swap(a, b)
        Loop
        Return a
    End Function
    Public Function lcm(ByVal a As Long, ByVal b As Long) As Long 'lowest common multiple
        ' Divides the product by the hcf using floating-point division, then converts back with
        ' CLng. No Abs is applied, so the sign of the product is kept: lcm(4, 6) = 12, lcm(-4, 6)
        ' = -12.
        Return CLng(a * b / hcf(a, b))
    End Function
    Public Function RanLetter() As String
        ' Wraps the GD1 result in angle brackets, in the same tag style as "<#minus>".
        RanLetter = "<" & GD1("tx") & ">"
    End Function
    Public Function RanLetterAtoT() As String
        RanLetterAtoT = "<" & GD1("tx2") & ">"
    End Function
    Public Function RanUpper() As String
        RanUpper = GD1("txupper")
    End Function
    ''' <summary>
    ''' NextDouble lies in [0, 1), so scaling by b gives true with chance a/b for 0 ≤ a ≤ b.
    ''' Example: Chance(1, 4) is true a quarter of the time. With a ≥ b &gt; 0 it is always true,
    ''' and with a = 0 it is always false.
    ''' </summary>
    Public Function Chance(ByRef a As Integer, ByRef b As Integer) As Boolean
        Return (a > MathSet.RandomClass.NextDouble * b)
    End Function
    Public Function Flip(ByRef a As String, ByRef b As String) As String
        ' Flip and Flip2 use the same "50-50x" key, while FlipStr2 and the Flip0101 variants each
        ' use their own key.
        If GD1("50-50x") Then Return a
        Return b
    End Function
    Public Function FlipStr2(ByRef a As String, ByRef b As String) As String
        If GD1("50-50f") Then Return a
        Return b
    End Function
    Public Function Flip0101() As Boolean
        Return GD1("50-50") 'random number with 50% chance of being either 0 or 1
    End Function
    Public Function Flip0101a() As Boolean
        Return GD1("50-50a") 'random number with 50% chance of being either 0 or 1
    End Function
    Public Function Flip0101b() As Boolean
        Return GD1("50-50b") 'random number with 50% chance of being either 0 or 1
    End Function
    Public Function Flip0101c() As Boolean
        Return GD1("50-50c") 'random number with 50% chance of being either 0 or 1
    End Function
    Public Function Flip0101d() As Boolean
        Return GD1("50-50d") 'random number with 50% chance of being either 0 or 1
    End Function
    Public Function Flip2() As Boolean
        Return GD1("50-50x") 'random number with 50% chance of being either 0 or 1
    End Function
    Public Function PlusMinusSign(ByVal a As Double) As String 'gives an if a<0 then " &lt;#minus&gt; " if a>=0 then " &lt;#plus&gt; "
        ' Zero counts as non-negative and gets the plus token. Both tokens carry spaces on each
        ' side.
        If a < 0 Then Return " <#minus> " Else Return " <#plus> "
    End Function
    Public Function coord(ByRef x As Double, ByRef y As Double, ByRef accur As Integer) As String
        ' Math.Round without a MidpointRounding argument rounds halves to even, unlike DpRound.
        ' The coordinates are joined by ListSeparator and a space.
        Return "(" & f(Math.Round(x, accur)) & ListSeparator & " " & f(Math.Round(y, accur)) & ")"
    End Function
    Public Function coord(ByRef x As String, ByRef y As String) As String
        Return "(" & x & ListSeparator & " " & y & ")"
    End Function
    Public Sub intersect(ByRef x As Double, ByRef y As Double, ByRef a1 As Double, ByRef b1 As Double, ByRef c1 As Double, ByRef a2 As Double, ByRef b2 As Double, ByRef c2 As Double)
        ' d is the determinant of the two line equations. Cramer's rule below divides by it.
        ' Example: x+y-2 = 0 and x-y = 0 give d = -2 and the point (1, 1).
        Dim d As Double = a1 * b2 - a2 * b1 'get the intersection of two lines given by a1x + b1y + c1 = 0 and a2x + b2y + c2 = 0
        ' Parallel or coincident lines have d = 0. They return (0, 0), which a caller cannot tell
        ' apart from a real crossing at the origin.
        If d = 0 Then
            x = 0
            y = 0
            Exit Sub
        End If
        x = (-c1 * b2 + b1 * c2) / d
        y = (a2 * c1 - a1 * c2) / d
    End Sub
    ''' <summary>
    ''' Values of 1 or less give an empty prefix. Every value above 3 uses the "th" suffix, e.g. 4
    ''' gives "the 4th power of ".
    ''' </summary>
    Public Function DoProportionName(ByRef a As Integer) As String
        Dim s As String = ""
        If a = 1 Then s = ""
        If a = 2 Then s = "the square of "
        If a = 3 Then s = "the cube of "
        If a > 3 Then s = "the " & a & "th power of "
        Return s
    End Function
    ''' <summary>
    ''' Compares the pairs (a, c) and (b, d). Each pair is ordered smaller-first, and the result is
    ''' true if either larger value is exactly 2 or 3 times its smaller one. Example: (2, 5, 6, 7)
    ''' is true because 6 = 3×2. A pair of equal values makes it false at once.
    ''' </summary>
    Public Function MultipleCheck23(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal d As Integer) As Boolean 'check if two numbers are multiples of each other with the multiple 2 or 3
        If a = c Or b = d Then Return False
        If a > c Then Swap(a, c)
        If b > d Then Swap(b, d)
        If c = a + a Or c = a + a + a Then Return True
        If d = b + b Or d = b + b + b Then Return True
        Return False
    End Function
    ''' <summary>
    ''' True when one pair is an exact multiple with ratio above 3, unless the other pair is an
    ''' exact multiple with ratio 3 or less. Example: (2, 3, 10, 6) is false because 10/2 = 5 but
    ''' 6/3 = 2. (2, 3, 10, 7) is true.
    ''' </summary>
    Public Function MultipleCheck4up(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal d As Integer) As Boolean 'check if two numbers are multiples of each other with the multiple between 4 and infinity
        If a = c Or b = d Then Return False
        If a > c Then Swap(a, c)
        If b > d Then Swap(b, d)
        If (c Mod a) = 0 And c / a > 3 Then
            If (d Mod b) = 0 And d / b <= 3 Then Return False
            Return True
        End If
        If (d Mod b) = 0 And d / b > 3 Then
            If (c Mod a) = 0 And c / a <= 3 Then Return False
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' True only when neither ordered pair divides evenly. Example: (2, 3, 5, 7) gives 5 mod 2 = 1
    ''' and 7 mod 3 = 1, so it is true.
    ''' </summary>
    Public Function MultipleNone(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal d As Integer) As Boolean 'check if two numbers are NOT multiples of each other
        If a = c Or b = d Then Return False
        If a > c Then Swap(a, c)
        If b > d Then Swap(b, d)
        If (c Mod a) = 0 Or (d Mod b) = 0 Then Return False
        Return True
    End Function
    Public Function Hrule(ByRef a As Single) As String 'for question 1557
        ' CStr formats the Single with the current culture, so a fractional a carries that
        ' culture's decimal mark into the tag.
        Return "<gg:" & "0,0," & CStr(a + 1) & ",0.1,-1>W`0.02`M`0`0`L`" & CStr(a) & "`0`S<\gg>"
    End Function
    ''' <summary>
    ''' Items are separated by "&lt;A\&gt;" inside the "&lt;Ac(" … "&lt;A)&gt;" group. Array2R
    ''' differs only in its opening tag.
    ''' </summary>
    Public Function Array2(ByRef a, ByRef b) As String
        Return "<Ac(>" & a & "<A\>" & b & "<A)>"
    End Function
    Public Function Array2R(ByRef a, ByRef b) As String
        Return "<Ar(>" & a & "<A\>" & b & "<A)>"
    End Function
    Public Function printVector2(ByRef a, ByRef b) As String
        ' Built as three side-by-side column groups: the opening bracket pieces, the centred
        ' entries, and the closing bracket pieces. printVector3 adds a middle piece for its third
        ' entry.
        Return "<AR(><#(top><A\><#(bot><A)>" & _
            String.Format("<AC(>{0}<A\>{1}<A)>", a, b) & _
            "<AL(><#)top><A\><#)bot><A)>"
    End Function
    Public Function printVector3(ByRef a, ByRef b, ByRef c) As String
        Return "<AR(><#(top><A\><#(mid><A\><#(bot><A)>" & _
            String.Format("<AC(>{0}<A\>{1}<A\>{2}<A)>", a, b, c) & _
            "<AL(><#)top><A\><#)mid><A\><#)bot><A)>"
    End Function
    ''' <summary>
    ''' With trimit, each value goes through CStr and Trim. Otherwise &amp; converts the objects as
    ''' they are.
    ''' </summary>
    Public Function Coords2(ByRef a As Object, ByRef b As Object, Optional ByRef trimit As Boolean = True) As String
        If trimit Then
            Return "(" & Trim(CStr(a)) & ListSeparator & " " & Trim(CStr(b)) & ")"
        Else
            Return "(" & a & ListSeparator & " " & b & ")"
        End If
    End Function
    Public Function XYc(ByRef x As Integer, ByRef y As Integer) As String '#c
        ' Unlike coord and Coords2, this uses a fixed ", " rather than ListSeparator.
        Return String.Format("({0}, {1})", T1(x, ""), T1(y, ""))
    End Function
    Public Function Matrix_2(ByRef a, ByRef b, ByRef c, ByRef d) As String
        ' The arguments read row by row (a b / c d), but the markup is emitted column by column,
        ' so the first column holds a and c. Matrix_3 follows the same rule with columns (a, d,
        ' g), (b, e, h), (c, f, i).
        Return "<AR(><#(top><A\><#(bot><A)><AC(>" & _
        a & "<A\>" & c & "<A)> " & _
        " <AC(>" & b & "<A\>" & d & "<A)>" & _
        "<AL(><#)top><A\><#)bot><A)>"
    End Function
    Public Function Matrix_3(ByRef a, ByRef b, ByRef c, ByRef d, ByRef e, ByRef f, ByRef g, ByRef h, ByRef i) As String
        Return "<AR(><#(top><A\><#(mid><A\><#(bot><A)><AC(>" & _
        a & "<A\>" & d & "<A\>" & g & _
        "<A)> " & _
        "<AC(>" & b & "<A\>" & e & "<A\>" & h & _
        "<A)> " & _
        "<AC(>" & c & "<A\>" & f & "<A\>" & i & _
        "<A)> " & _
        "<AL(><#)top><A\><#)mid><A\><#)bot><A)>"
    End Function
    Public Function Cplx(ByRef a As Single, ByRef b As Single, Optional ByRef sa As String = "", Optional ByRef sb As String = "") As String
        ' A zero real part prints only the imaginary term, both parts zero give "0", and a zero
        ' imaginary part leaves only the real term. "i" is added after the sb suffix.
        If a = 0 Then
            If b = 0 Then Return "0"
            Return T1(b, sb & "i")
        End If
        Cplx = T1(a, sa)
        If b = 0 Then Exit Function
        Cplx = Cplx & Term(b, sb & "i")
    End Function
    ''' <summary>
    ''' The mantissa's digits are read with the point after exponent+1 digits, so it must hold an
    ''' integer-valued digit string like those StdFormConvTo makes. Example: mantissa 345 gives
    ''' exponent 1 → "34.5", exponent 4 → "34500", exponent -2 → "0.0345".
    ''' </summary>
    Public Function StdFormDisplayN(ByRef a As StdForm) As String 'returns standard form as a normal number -> so 3e4 would be given as 30000 (as a string)
        Dim s As String = CStr(a.mantissa)
        If a.exponent >= 0 Then
            If Len(s) <= a.exponent + 1 Then Return s + New String("0", a.exponent + 1 - Len(s))
            Return Left(s, a.exponent + 1) + MathSet.DecimalSeparator + Mid(s, a.exponent + 2)
        End If
        Return "0" + MathSet.DecimalSeparator + New String("0", Math.Abs(a.exponent) - 1) + s
    End Function
    Public Function StdFormDisplayS(ByRef a As StdForm) As String 'returns standard form as string - e.g. 3e4 = "3 x 10^4"
        Dim b As StdForm
        b.mantissa = a.mantissa
        ' An exponent of 0 makes StdFormDisplayN show the mantissa as d.ddd. Example: 345 with
        ' exponent 4 becomes "3.45" before the times-ten part.
        b.exponent = 0
        Return StdFormDisplayN(b) & "<#times>10<^>" & f(a.exponent) & "<\^>"
    End Function
    Public Function StdFormMult(ByRef a As StdForm, ByRef b As StdForm) As StdForm
        ' The copies with exponent 0 give the d.ddd values used to detect a carry. The product's
        ' first digit moves up one power of ten when those values multiply to 10 or more.
        Dim a1 As StdForm = a, b1 As StdForm = b
        a1.exponent = 0
        b1.exponent = 0
        StdFormMult.mantissa = a.mantissa * b.mantissa
        ' Example: 2.5e3 × 4e2 has mantissas 25 and 4, giving 100, and 2.5×4 = 10 is not below 10.
        ' The exponent is therefore 3+2+1 = 6, and "100" with exponent 6 displays as "1000000".
        StdFormMult.exponent = a.exponent + b.exponent + If(CSng(StdFormDisplayN(a1)) * CSng(StdFormDisplayN(b1)) < 10, 0, 1)
    End Function
    Public Function StdFormAdd(ByRef a As StdForm, ByRef b As StdForm) As StdForm
        Dim a1 As StdForm = a, b1 As StdForm = b
        ' Both values are turned into plain number strings and added as Decimals. The sum is
        ' passed back through StdFormConvTo. Example: 3e4 + 2e3 = 32000.
        Dim ka = CDec(StdFormDisplayN(a1)), kb = CDec(StdFormDisplayN(b1)), kc As Double
        ka += kb
        kc = CDbl(ka)
        StdFormAdd = StdFormConvTo(kc)
    End Function
    Public Function StdFormSub(ByRef a As StdForm, ByRef b As StdForm) As StdForm
        Dim a1 As StdForm = a, b1 As StdForm = b
        Dim ka = CDec(StdFormDisplayN(a1)), kb = CDec(StdFormDisplayN(b1)), kc As Double
        ka -= kb
        kc = CDbl(ka)
        StdFormSub = StdFormConvTo(kc)
    End Function
    Public Function StdFormConvTo(ByRef a As Double) As StdForm
        ' The exponent is floor(log10 a), so a must be positive for it to be usable. Example:
        ' 32000 gives exponent 4 and scales to "3.2".
        Dim s As String, exp As Integer = CInt(Int(Math.Log10(a)))
        StdFormConvTo.exponent = exp
        s = CStr(a * 10 ^ (0 - exp))
        ' Joins the first digit with everything from the third character on, skipping the
        ' one-character separator. "3.2" becomes mantissa 32, and an exact power such as "1" stays
        ' 1.
        StdFormConvTo.mantissa = CDec(Val(Left(s, 1) + Mid(s, 3)))
        StdFormConvTo = StdFormStrip(StdFormConvTo)
    End Function
    Public Function StdFormStrip(ByRef a As StdForm) As StdForm
        StdFormStrip = a
        ' Divides the mantissa by 10 for as long as it stays whole, so 3200 becomes 32.
        ' StdFormDisplayN then reads only significant digits.
        Do While CDbl(StdFormStrip.mantissa) / 10 = Int(CDbl(StdFormStrip.mantissa) / 10) : StdFormStrip.mantissa /= 10 : Loop
    End Function
    Public Function SetFormat(ByRef s As String) As String
        If s = "" Then Return "<#emptyset>"
        ' Expects s to end with a two-character separator after its last element and drops it,
        ' e.g. "1, 2, 3, " becomes "{1, 2, 3}". An empty string gives the empty-set token.
        Return "{" & Left(s, Len(s) - 2) & "}"
    End Function
    Public Function DoBigRoot(ByVal s As String) As String 'for square roots where the inner surd goes over two or three lines
        Return String.Format("<bigroot>{0}<\bigroot>", s)
    End Function
    Public Function DoCurrency(ByVal a As Single) As String
        ' Two decimal places, and TriState.False for the parentheses option, so negatives keep a
        ' minus sign. Character 160 is turned into an ordinary space and character 128 into the
        ' <#euro> token.
        Dim s As String = FormatCurrency(a, 2, , TriState.False)
        If s.Contains(Chr(160)) Then s = s.Replace(Chr(160), " ")
        If s.Contains(Chr(128)) Then s = s.Replace(Chr(128), "<#euro>")
        Return s
    End Function
    ''' <summary>
    ''' Adds P(X = k) for each k that Between accepts against lower and upper. The default upper of
    ''' -99999 makes it a single point. Terms come from the recurrence P(k+1) =
    ''' P(k)·(n-k)/(k+1)·p/q, starting at q^n, so p must be below 1. Example: n = 2, p = 0.5 gives
    ''' 0.25, 0.5, 0.25.
    ''' </summary>
    Public Function Binom(ByVal n As Integer, ByVal p As Double, ByVal lower As Integer, Optional ByVal upper As Integer = -99999) As Double
        Dim pp As Double = 0, k As Integer
        If upper = -99999 Then upper = lower
        Dim q As Double = 1 - p, qn As Double = q ^ n
        For k = 0 To n
            If Between(k, lower, upper) Then pp += qn
            qn *= 1.0 * (n - k) / (k + 1) * p / q
        Next
        Return pp
    End Function
    Public Sub BinomCritVals(ByVal n As Integer, ByVal p As Double, ByVal sig As Single, ByVal closest As Boolean, ByRef lcrit As Integer, ByRef ucrit As Integer, ByRef lcritclosest As Integer, ByRef ucritclosest As Integer)
        Dim pp As Double = 0, k As Integer, dummyclose As Double, lcritp As Double = 999, ucritp As Double = 999
        Dim q As Double = 1 - p, qn As Double = q ^ n
        ' -1 means no critical value was found in that tail. 999 in lcritp and ucritp likewise
        ' marks that no tail probability was recorded.
        lcrit = -1 : ucrit = -1
        For k = 0 To n
            pp += qn
            ' Running cumulative probability. lcrit ends as the largest k with P(X ≤ k) ≤ sig.
            ' Example: n = 10, p = 0.5, sig = 0.05 gives P(X ≤ 1) ≈ 0.0107 and P(X ≤ 2) ≈ 0.0547,
            ' so lcrit = 1.
            If pp <= sig Then lcrit = k : lcritp = pp
            ' 1-pp is P(X ≥ k+1). The first time it reaches sig, that bound is recorded and the
            ' loop stops. In the example, P(X ≥ 9) ≈ 0.0107, so ucrit = 9.
            If 1 - pp <= sig Then ucrit = k + 1 : ucritp = 1 - pp : Exit For
            qn *= 1.0 * (n - k) / (k + 1) * p / q
        Next
        ' Steps each value one place inward and keeps whichever tail probability lies closer to
        ' sig. In the example, 0.0547 beats 0.0107, giving lcritclosest = 2 and ucritclosest = 8.
        ' When closest is False, these two outputs are left untouched.
        If closest = True Then 'find the closer one
            dummyclose = Math.Abs(Binom(n, p, 0, lcrit + 1) - sig)
            If dummyclose < Math.Abs(lcritp - sig) Then lcritclosest = lcrit + 1 Else lcritclosest = lcrit
            dummyclose = Math.Abs(1 - Binom(n, p, 0, ucrit - 2) - sig)
            If dummyclose < Math.Abs(ucritp - sig) Then ucritclosest = ucrit - 1 Else ucritclosest = ucrit
            If ucrit = n + 1 Then ucritclosest = n
        End If
    End Sub
    Public Function StdNormal_cdf(ByVal x As Double) As Double 'version for MatheSprint 4.0+
        'this is the standard normal cdf
        'NOTE that this routine will return the LEFT tail value for x
        'the left tail value for the standard normal curve is phi(x)
        Dim chart As New System.Web.UI.DataVisualization.Charting.Chart()
        ' A new Chart is built on each call just to reach its DataManipulator.Statistics
        ' functions. The same holds for the inverse and the pmcc routine below.
        Return chart.DataManipulator.Statistics.NormalDistribution(x)
    End Function


    Public Function StdNormalInv_cdf(ByVal p As Double) As Double
        Dim chart As New System.Web.UI.DataVisualization.Charting.Chart()
        ' Returns the z value whose left-tail standard normal probability is p.
        Return chart.DataManipulator.Statistics.InverseNormalDistribution(p)
    End Function

    ''' <summary>
    ''' var is the variance, so its square root is taken. Example: x = 12, mu = 10, var = 4 gives z
    ''' = 1.
    ''' </summary>
    Public Function Normal_cdf(ByVal x As Double, ByVal mu As Double, ByVal var As Double) As Double
        'maps a normal variable to the stdnormal cdf function
        Return StdNormal_cdf((x - mu) / Math.Sqrt(var))
    End Function


    Public Function CritVal_pmcc(ByVal n As Integer, ByVal p As Double, ByVal NumTails As Integer) As Double
        'only works for tables for 1 or 2 tails
        'lots of FORTRAN subroutines handle the other tables but they are much more complicated
        'p is the critical value for the appropriate t test derived from the 1 or 2 tailed significance level
        'n = the number of pairs of data so t test is based on the tdistribution with n-2 dofs
        Dim t0 As Double
        Dim chart As New System.Web.UI.DataVisualization.Charting.Chart()
        ' A one-tailed level is doubled so that the t value found matches the two-tailed table
        ' value at twice that level.
        If NumTails = 1 Then p = p * 2
        t0 = chart.DataManipulator.Statistics.InverseTDistribution(p, n - 2)
        ' Converts the t value to a correlation with r = sqrt(t²/(t²+ν)), where ν = n-2.
        Return Math.Sqrt(t0 * t0 / (t0 * t0 + n - 2))
    End Function

    ''' <summary>
    ''' The outputs are region probabilities: A only, B only, both, and neither. The marginals papv
    ''' and pbpv are rand(1, 9, "") scaled by 0.1. With indep, both = papv·pbpv, e.g. 0.4 and 0.5
    ''' give 0.2, 0.2, 0.3, 0.3. Otherwise pab is redrawn until it differs from that product and
    ''' every region is positive. A non-zero n sets nothing.
    ''' </summary>
    Public Sub FillVenn2(ByRef pa As Decimal, ByRef pb As Decimal, ByRef pab As Decimal, ByRef p0 As Decimal, Optional ByVal n As Integer = 0, Optional ByVal indep As Boolean = False)
        If n = 0 Then
            Dim papv, pbpv As Decimal
            papv = CDec(rand(1, 9, "") * 0.1)
            pbpv = CDec(rand(1, 9, "") * 0.1)
            If indep = True Then
                pab = papv * pbpv
                pa = papv - pab
                pb = pbpv - pab
                p0 = 1 - pa - pb - pab
            Else
                Do
                    pab = CDec(GD1("pabvals") * 0.01)
                    pa = papv - pab
                    pb = pbpv - pab
                    p0 = 1 - pa - pb - pab 'check all pavs and p0 are > 0
                Loop Until pab <> papv * pbpv And pa > 0 And pb > 0 And p0 > 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' For n = 0 it works like the dependent FillVenn2, with pab drawn in hundredths from 0.02 to
    ''' 0.99. For n &gt; 0 the outputs are counts instead.
    ''' </summary>
    Public Sub FillVenn2any(ByRef pa As Decimal, ByRef pb As Decimal, ByRef pab As Decimal, ByRef p0 As Decimal, Optional ByVal n As Integer = 0)
        Dim papv, pbpv As Decimal
        If n = 0 Then
            papv = CDec(rand(1, 9, "") * 0.1)
            pbpv = CDec(rand(1, 9, "") * 0.1)
            Do
                pab = CDec(Ran(2, 99) * 0.01)
                pa = papv - pab
                pb = pbpv - pab
                p0 = 1 - pa - pb - pab
            Loop Until pab <> papv * pbpv And pa > 0 And pb > 0 And p0 > 0
        Else
            ' Each marginal count lies between a quarter and three quarters of n. The intersection
            ' is kept 5 above max(A+B-n, 0) and 5 below min(A, B), so all four counts are at least
            ' 5. Example: n = 100, A = 40, B = 60 draws the intersection from 5 to 35.
            papv = CDec(Ran(Int(n * 0.25), Int(n * 0.75)))
            pbpv = CDec(Ran(Int(n * 0.25), Int(n * 0.75)))
            pab = CDec(Ran(max(CDbl(papv + pbpv - n), 0) + 5, min(CDbl(papv), CDbl(pbpv)) - 5))
            pa = papv - pab
            pb = pbpv - pab
            p0 = n - pa - pb - pab
        End If
    End Sub
    Public Sub FillVenn3(ByRef pa As Decimal, ByRef pb As Decimal, ByRef pab As Decimal, ByRef p0 As Decimal, ByRef pc As Decimal, ByRef pac As Decimal, ByRef pbc As Decimal, ByRef pabc As Decimal, Optional ByVal n As Integer = 0, Optional ByVal indep As Boolean = False)
        FillVenn2(pa, pb, pab, p0, n, indep)
        If n = 0 Then
            ' Moves a random part of each two-set region into its matching C region, in
            ' hundredths. Because Ran's top is region×100-1, at least 0.01 stays behind, and the
            ' total is unchanged. Nothing is set for C when n is non-zero, since FillVenn2 then
            ' fills nothing.
            pac = 0.01 * Ran(1, CInt(pa * 100 - 1)) : pa = pa - pac
            pbc = 0.01 * Ran(1, CInt(pb * 100 - 1)) : pb = pb - pbc
            pabc = 0.01 * Ran(1, CInt(pab * 100 - 1)) : pab = pab - pabc
            pc = 0.01 * Ran(1, CInt(p0 * 100 - 1)) : p0 = p0 - pc
        End If
    End Sub
    Public Sub FillVenn3any(ByRef pa As Decimal, ByRef pb As Decimal, ByRef pab As Decimal, ByRef p0 As Decimal, ByRef pc As Decimal, ByRef pac As Decimal, ByRef pbc As Decimal, ByRef pabc As Decimal, Optional ByVal n As Integer = 0)
        FillVenn2any(pa, pb, pab, p0, n)
        If n = 0 Then
            pac = 0.01 * Ran(1, CInt(pa * 100 - 1)) : pa = pa - pac
            pbc = 0.01 * Ran(1, CInt(pb * 100 - 1)) : pb = pb - pbc
            pabc = 0.01 * Ran(1, CInt(pab * 100 - 1)) : pab = pab - pabc
            pc = 0.01 * Ran(1, CInt(p0 * 100 - 1)) : p0 = p0 - pc
        Else
            ' The count case splits each region the same way, in whole units, leaving at least 1
            ' in the original region.
            pac = Ran(1, CInt(pa - 1)) : pa = pa - pac
            pbc = Ran(1, CInt(pb - 1)) : pb = pb - pbc
            pabc = Ran(1, CInt(pab - 1)) : pab = pab - pabc
            pc = Ran(1, CInt(p0 - 1)) : p0 = p0 - pc
        End If
    End Sub
    ''' <summary>
    ''' Swap trades the chosen argument with placeholder, so that argument takes the placeholder
    ''' text and its old value is returned. Example: if s2 is picked with placeholder "?", s2
    ''' becomes "?" and the old s2 comes back. blankit4 and blankit6 do the same with an empty
    ''' placeholder.
    ''' </summary>
    Public Function blankit3(ByRef s1 As String, ByRef s2 As String, ByRef s3 As String, Optional ByVal placeholder As String = "") As String
        Select Case rand(1, 3, "blank3")
            Case 1 : Swap(s1, placeholder)
            Case 2 : Swap(s2, placeholder)
            Case 3 : Swap(s3, placeholder)
        End Select
        Return placeholder
    End Function
    Public Function blankit4(ByRef s1 As String, ByRef s2 As String, ByRef s3 As String, ByRef s4 As String) As String
        Dim placeholder As String = ""
        Select Case rand(1, 4, "blank4")
            Case 1 : Swap(s1, placeholder)
            Case 2 : Swap(s2, placeholder)
            Case 3 : Swap(s3, placeholder)
            Case 4 : Swap(s4, placeholder)
        End Select
        Return placeholder
    End Function
    Public Function blankit6(ByRef s1 As String, ByRef s2 As String, ByRef s3 As String, ByRef s4 As String, ByRef s5 As String, ByRef s6 As String) As String
        Dim placeholder As String = ""
        Select Case rand(1, 6, "blank6")
            Case 1 : Swap(s1, placeholder)
            Case 2 : Swap(s2, placeholder)
            Case 3 : Swap(s3, placeholder)
            Case 4 : Swap(s4, placeholder)
            Case 5 : Swap(s5, placeholder)
            Case 6 : Swap(s6, placeholder)
        End Select
        Return placeholder
    End Function
    ''' <summary>
    ''' Holds a number as its significant digits in mantissa, with the point understood after the
    ''' first digit, and the power of ten of that first digit in exponent. Example: 3.45e4 is stored
    ''' as 345 and 4.
    ''' </summary>
    Public Structure StdForm
        Public mantissa As Decimal
        Public exponent As Integer
    End Structure
End Module
