' Extension methods and shared tables that build classroom maths content: number tests such as
' primality, factor lists and square parts, statistics on plain arrays and on frequency tables,
' angle conversions, and builders that turn numbers into display strings made of markup tokens
' such as <#minus>, <root>…<\root> and <^>…<\^>. Most frequency-table methods take a
' two-dimensional array whose column 0 is the frequency, followed by either one value or a lower
' and upper class bound, and they choose between the two by GetUpperBound(1). Surd formatting
' depends on MaxSquare, which reads PrimeTable for small inputs, and many string builders hand
' sign and index rendering to f and ix. Rounding, fractions, random picks and lookups go through
' DpRound, SfRound, fract, Ran, Swap, GD1, XFraction and MathSet.
Imports System.Math
Imports System.Runtime.CompilerServices

Module NumericExtensions
    ''' <summary>
    ''' Indexed directly by value for 0 to 50, which makes 51 entries. IsPrime, PrimeFactors and
    ''' MaxSquare return or branch on these entries for small inputs instead of computing, so each
    ''' entry must match the primality of its index and the table must keep all 51 entries.
    ''' </summary>
    Public PrimeTable() As Boolean = {False, False, True, True, False, True, False, True, False, False, False, _
                                      True, False, True, False, False, False, True, False, True, False, False, _
                                      False, True, False, False, False, False, False, True, False, True, False, _
                                      False, False, False, False, True, False, False, False, True, False, True, _
                                      False, False, False, True, False, False, False}
    Public FareyTable(,) As Integer = {{1, 5}, {1, 4}, {1, 3}, {2, 5}, {1, 2}, {3, 5}, {2, 3}, {3, 4}, {4, 5}}
    '############################################################################################################################################
    '############################################################################################################################################
    '############################################################################################################################################
    '########################################################Random Number Extensions############################################################
    '############################################################################################################################################
    '############################################################################################################################################
    '############################################################################################################################################

    <Extension()>
    Public Sub r(ByRef a As Integer, ByVal m As Integer, ByVal n As Integer, Optional ByVal t As String = "")
        a = MathSet.rand(m, n, t)
    End Sub

    ''' <summary>
    ''' Inclusive at both ends, so 5.Between(5, 10) and 10.Between(5, 10) are both True, while lo
    ''' greater than hi always gives False.
    ''' </summary>
    <Extension()>
    Public Function Between(ByRef a As Integer, ByVal lo As Integer, ByVal hi As Integer) As Boolean
        Return (a >= lo) AndAlso (a <= hi)
    End Function

    ''' <summary>
    ''' The same inclusive test for Long values. The Integer bounds widen to Long for the
    ''' comparison.
    ''' </summary>
    <Extension()>
    Public Function Between(ByRef a As Long, ByVal lo As Integer, ByVal hi As Integer) As Boolean
        Return (a >= lo) AndAlso (a <= hi)
    End Function

    <Extension()>
    Public Function Between(ByVal a As Double, ByVal lo As Double, ByVal hi As Double) As Boolean
        Return (a >= lo) AndAlso (a <= hi)
    End Function

    '############################################################################################################################################
    '########################################################Divisibility Extensions############################################################
    '############################################################################################################################################
    <Extension()>
    Public Function IsPrime(ByVal a As Long) As Boolean
        Dim Isp As Boolean
        Dim TestFactor0, TestFactor1 As Long

        ' Negative numbers are never prime, and 0 to 50 come straight from PrimeTable, so the
        ' trial division below only runs for a above 50.
        If a < 0 Then
            Return False
        ElseIf a <= 50 Then
            Return PrimeTable(a)
        ElseIf ((a Mod 2 = 0) Or (a Mod 3 = 0)) Then
            Return False
        Else
            'primes above 3 are always 1 or 5 more than a multiple of 6 (otherwise they are a multiple of 2 or 3), so only those test factors are used
            Isp = True
            ' TestFactor1 alternates between 2 and 4, so TestFactor0 walks 5, 7, 11, 13, 17, 19
            ' and so on. The exit test sits at the bottom of the Do loop, so 5 is always tried.
            ' Example: 221 tries 5, 7 and 11, then 13 divides it and the result is False. For 53
            ' the loop tries 5 and 7, then 11 exceeds √53 ≈ 7.28 and the result is True.
            TestFactor1 = 2
            TestFactor0 = 5
            Do
                If a Mod TestFactor0 = 0 Then
                    Isp = False : Exit Do
                End If
                TestFactor0 += TestFactor1
                TestFactor1 = 6 - TestFactor1
            Loop Until TestFactor0 > Sqrt(a)
            Return Isp
        End If
    End Function

    <Extension()>
    Public Function IsPrime(ByVal a As Integer) As Boolean
        Return IsPrime(CLng(a))
    End Function

    <Extension()>
    Public Function IsInTables(ByVal a As Long) As Boolean
        ' Array.IndexOf returns −1 when the decimal text of a, such as "30", is not among the
        ' entry values of the "in10xtables" item, so this is a string match rather than a numeric
        ' comparison.
        Return Array.IndexOf(MathSet.Dict("in10xtables").entry, CStr(a)) >= 0
    End Function
    <Extension()>
    Public Function IsInTables(ByVal a As Integer) As Boolean
        Return IsInTables(CLng(a))
    End Function

    <Extension()>
    Public Function IsPerfectSquare(ByVal a As Long) As Boolean
        ' Negatives return False before Math.Sqrt is reached, since Math.Sqrt would give NaN for
        ' them.
        If a < 0 Then Return False
        ' Int floors the root and the square is compared back with a. 49 gives 7 and 7·7 = 49, so
        ' True; 50 also gives 7, but 49 ≠ 50, so False.
        Dim sqt As Long = Int(Math.Sqrt(a))
        Return (sqt * sqt = a)
    End Function

    <Extension()>
    Public Function IsPerfectSquare(ByVal a As Integer) As Boolean
        If a < 0 Then Return False
        Dim sqt As Integer = Int(Math.Sqrt(a))
        Return (sqt * sqt = a)
    End Function

    ''' <summary>
    ''' Returns the prime factors with repetition, in ascending order: 84 gives {2, 2, 3, 7}. Values
    ''' of 1 or less give an empty array, and primes up to 50 give a one-element array straight from
    ''' PrimeTable. The working buffer has 101 slots, which bounds how many factors can be recorded.
    ''' </summary>
    <Extension()>
    Public Function PrimeFactors(ByVal a As Long) As Long()
        Dim primesFound(100) As Long
        If a <= 1 Then
            ReDim primesFound(-1)
        ElseIf (a <= 50) AndAlso (PrimeTable(a)) Then
            ReDim primesFound(0)
            primesFound(0) = a
        Else
            Dim ia As Long = a
            Dim j As Long = 0
            ' Dividing out every 2 and then every 3 first lets the later loop step only through
            ' 6k±1 candidates.
            While ia Mod 2 = 0
                ia \= 2 : primesFound(j) = 2 : j += 1
            End While
            Dim TestFactor0, TestFactor1 As Long
            While ia Mod 3 = 0
                ia \= 3 : primesFound(j) = 3 : j += 1
            End While

            TestFactor0 = 5 : TestFactor1 = 2
            ' Assigning Math.Sqrt to a Long rounds to the nearest whole number, so sqrtia can sit
            ' slightly above the true root. It is recomputed after each division because the
            ' remaining cofactor shrinks.
            Dim sqrtia As Long = Math.Sqrt(ia)
            Do
                While ia Mod TestFactor0 = 0
                    ia \= TestFactor0 : sqrtia = Math.Sqrt(ia) : primesFound(j) = TestFactor0 : j += 1
                End While
                TestFactor0 += TestFactor1 : TestFactor1 = 6 - TestFactor1
                ' Once the candidate passes √ia, whatever is left in ia is prime or 1, so the
                ' candidate jumps to ia itself and the next pass divides it out, which ends the
                ' loop. Trace for 84: after 2, 2 and 3, ia is 7 with sqrtia 3. The candidate 5
                ' fails, then 7 exceeds 3, so the candidate becomes 7. Dividing by 7 leaves ia at
                ' 1 and the loop stops.
                If TestFactor0 > sqrtia Then TestFactor0 = ia
            Loop Until ia = 1
            ' Trims the buffer to the j factors actually found.
            ReDim Preserve primesFound(j - 1)
        End If
        Return primesFound
    End Function
    <Extension()>
    Public Function PrimeFactors(ByVal a As Integer) As Long()
        Return PrimeFactors(CLng(a))
    End Function


    ''' <summary>
    ''' Returns the largest k such that k² divides a, so a = k²·r with r square-free: 72 gives 6
    ''' because 72 = 36·2. Inputs below 1 return −1, and primes up to 50 return 1.
    ''' </summary>
    <Extension()>
    Public Function MaxSquare(ByVal a As Long) As Long
        'Intended for the internal use of AsSurdAndSimplify et al.
        Dim k As Long = 1
        If a < 1 Then
            Return -1
        ElseIf (a <= 50) AndAlso (PrimeTable(a)) Then
            Return 1
        Else
            Dim ia As Long = a
            ' Removing 4 and then 9 over and over accounts for every square power of 2 and 3. For
            ' example, 16 takes two passes and contributes k = 4.
            While ia Mod 4 = 0
                ia \= 4 : k *= 2
            End While
            While ia Mod 9 = 0
                ia \= 9 : k *= 3
            End While

            Dim TestFactor0, TestFactor1 As Long
            TestFactor0 = 5 : TestFactor1 = 2
            Dim sqrtia As Long = Math.Sqrt(ia)
            ' Candidates step through 5, 7, 11, 13 and so on, as in IsPrime, and their squares are
            ' divided out. The loop ends once the candidate passes the rounded root of what
            ' remains. For 72: 72/4 = 18 with k = 2, then 18/9 = 2 with k = 6. Next, 25 does not
            ' divide 2 and 7 exceeds the rounded root 1, so 6 is returned.
            Do
                While ia Mod (TestFactor0 * TestFactor0) = 0
                    ia \= (TestFactor0 * TestFactor0) : sqrtia = Math.Sqrt(ia) : k *= TestFactor0
                End While
                TestFactor0 += TestFactor1 : TestFactor1 = 6 - TestFactor1
            Loop Until TestFactor0 > sqrtia
            Return k
        End If
    End Function

    <Extension()>
    Public Function MaxSquare(ByVal a As Integer) As Long
        'Intended for the internal use of AsSurdAndSimplify et al.
        Return MaxSquare(CLng(a))
    End Function

    ''' <summary>
    ''' Returns every positive divisor in ascending order, including 1 and a itself. Values below 1
    ''' give an empty array. The buffer holds 1025 divisors.
    ''' </summary>
    <Extension()>
    Public Function AllFactors(ByVal a As Long) As Long()
        Dim factorSet(1024) As Long
        If a < 1 Then
            ReDim factorSet(-1)
        Else
            Dim i As Long
            Dim j As Long = 0
            For i = 1 To a
                ' No divisor other than a lies above a/2, so the loop variable jumps straight to
                ' a, and Next then steps past a to end the loop. For 12 the loop tests 1 to 7 and
                ' records 1, 2, 3, 4 and 6. At 7 it jumps to 12, which is recorded last.
                If i > 0.5 * a Then i = a
                If a Mod i = 0 Then factorSet(j) = i : j += 1
            Next
            ReDim Preserve factorSet(j - 1)
        End If
        Return factorSet
    End Function
    <Extension()>
    Public Function AllFactors(ByVal a As Integer) As Long()
        Return AllFactors(CLng(a))
    End Function

    '############################################################################################################################################
    '########################################################Stats Extensions####################################################################
    '############################################################################################################################################
    <Extension()>
    Public Function Sum(ByVal a() As Double) As Double
        'Returns the sum of the data
        Dim j As Integer, i As Double
        Dim k As Double
        j = 0
        k = 0
        For Each i In a
            k += Val(a(j))
            j += 1
        Next
        ' An empty array throws DivideByZeroException here, the same guard Mean uses, so input
        ' with no data never comes back as 0.
        If j = 0 Then Throw New DivideByZeroException
        Return k
    End Function
    <Extension()>
    Public Function Sum(ByVal a() As Integer) As Integer
        'Returns the sum of the data
        Dim i, j, k As Integer
        j = 0
        k = 0
        For Each i In a
            k += Val(a(j))
            j += 1
        Next
        If j = 0 Then Throw New DivideByZeroException
        Return k
    End Function
    <Extension()>
    Public Function SumSq(ByVal a() As Double) As Double
        'Returns the sum of the squares of the data
        Dim j As Integer, i As Double
        Dim k As Double
        j = 0
        k = 0
        For Each i In a
            k += Val(a(j)) * Val(a(j))
            j += 1
        Next
        If j = 0 Then Throw New DivideByZeroException
        Return k
    End Function
    <Extension()>
    Public Function SumSq(ByVal a() As Integer) As Integer
        'Returns the sum of the squares of the data
        Dim i, j, k As Integer
        j = 0
        k = 0
        For Each i In a
            k += Val(a(j)) * Val(a(j))
            j += 1
        Next
        If j = 0 Then Throw New DivideByZeroException
        Return k
    End Function
    ''' <summary>
    ''' The mean is the total divided by the count j. Empty input throws DivideByZeroException
    ''' before the division.
    ''' </summary>
    <Extension()>
    Public Function Mean(ByVal a() As Double) As Double
        'Returns the mean of the data
        Dim j As Integer, k As Double
        Dim m As Double
        j = 0
        m = 0
        For Each k In a
            m += Val(a(j))
            j += 1
        Next
        If j = 0 Then Throw New DivideByZeroException
        Return m / j
    End Function
    ''' <summary>
    ''' m is a Double, so the division gives a fractional mean: {1, 2} gives 1.5.
    ''' </summary>
    <Extension()>
    Public Function Mean(ByVal a() As Integer) As Double
        'Returns the mean of the data
        Dim j, k As Integer
        Dim m As Double
        j = 0
        m = 0
        For Each k In a
            m += Val(a(j))
            j += 1
        Next
        If j = 0 Then Throw New DivideByZeroException
        Return m / j
    End Function
    ''' <summary>
    ''' Population variance by the shortcut Σx²/n − (Σx/n)², computed in one pass. Example {2, 4,
    ''' 6}: Σx = 12, Σx² = 56 and n = 3, so 56/3 − 4² ≈ 2.667.
    ''' </summary>
    <Extension()>
    Public Function Variance(ByVal a() As Double) As Double
        Dim j As Integer, i As Double
        Dim m, n, o, k As Double
        j = 0 : m = 0 : n = 0
        For Each i In a
            k = Val(a(j))
            m += k : n += k * k
            j += 1
        Next
        If j = 0 Then Throw New DivideByZeroException
        o = m / j
        Return n / j - o * o
    End Function
    ''' <summary>
    ''' Integer twin of the one-pass formula above. The mean and final result are formed in Double.
    ''' </summary>
    <Extension()>
    Public Function Variance(ByVal a() As Integer) As Double
        Dim j, k, l As Integer
        Dim m, n, o As Double
        j = 0 : m = 0 : n = 0
        For Each l In a
            k = Val(a(j))
            m += k : n += k * k
            j += 1
        Next
        If j = 0 Then Throw New DivideByZeroException
        o = m / j
        Return n / j - o * o
    End Function

    ''' <summary>
    ''' Works on a sorted copy, so the caller's array keeps its order. An odd n takes the middle
    ''' element, and an even n averages the two middle ones: {5, 1, 3, 2} sorts to {1, 2, 3, 5} and
    ''' gives 0.5·(2 + 3) = 2.5.
    ''' </summary>
    <Extension()>
    Public Function Median(ByVal arr() As Double) As Double
        Dim n As Integer = arr.GetLength(0)
        Dim a(n - 1) As Double
        Array.Copy(arr, a, n)
        Array.Sort(a)
        If n Mod 2 = 1 Then
            Return a((n - 1) / 2)
        Else
            Return 0.5 * (a((n / 2) - 1) + a(n / 2))
        End If
    End Function
    ''' <summary>
    ''' Returns a Double, so an even count can give a half: {1, 2} gives 1.5.
    ''' </summary>
    <Extension()>
    Public Function Median(ByVal arr() As Integer) As Double
        Dim n As Integer = arr.GetLength(0)
        Dim a(n - 1) As Integer
        Array.Copy(arr, a, n)
        Array.Sort(a)
        If n Mod 2 = 1 Then
            Return a((n - 1) / 2)
        Else
            Return 0.5 * (a((n / 2) - 1) + a(n / 2))
        End If
    End Function
    ''' <summary>
    ''' Upper quartile, taken as the median of the values above the median position, on a sorted
    ''' copy. With m = n \ 4, a remainder of 2 or 3 means that upper part has odd length and its
    ''' middle is index n−m−1; otherwise the two middle indices n−m−1 and n−m are averaged. For n =
    ''' 7, m = 1 and index 5 is used. For n = 8, m = 2 and indices 5 and 6 are averaged. A single
    ''' value indexes past the array and throws.
    ''' </summary>
    <Extension()>
    Public Function UQ(ByVal arr() As Double) As Double
        Dim n As Integer = arr.GetLength(0)
        Dim m As Integer = n \ 4
        Dim a(n - 1) As Double
        Array.Copy(arr, a, n)
        Array.Sort(a)
        If (n Mod 4) >= 2 Then
            Return a(n - m - 1)
        Else
            Return 0.5 * (a(n - m - 1) + a(n - m))
        End If
    End Function
    ''' <summary>
    ''' The Integer data is copied into a Double array. Array.Copy widens each element, so sorting
    ''' and averaging happen on Doubles.
    ''' </summary>
    <Extension()>
    Public Function UQ(ByVal arr() As Integer) As Double
        Dim n As Integer = arr.GetLength(0)
        Dim m As Integer = n \ 4
        Dim a(n - 1) As Double
        Array.Copy(arr, a, n)
        Array.Sort(a)
        If (n Mod 4) >= 2 Then
            Return a(n - m - 1)
        Else
            Return 0.5 * (a(n - m - 1) + a(n - m))
        End If
    End Function
    ''' <summary>
    ''' Mirror of UQ on the lower part: a remainder of 2 or 3 uses index m, otherwise indices m−1
    ''' and m are averaged. For n = 6, m = 1 and index 1 is used. For n = 8, m = 2 and indices 1 and
    ''' 2 are averaged. A single value reaches index −1 and throws.
    ''' </summary>
    <Extension()>
    Public Function LQ(ByVal arr() As Double) As Double
        Dim n As Integer = arr.GetLength(0)
        Dim m As Integer = n \ 4
        Dim a(n - 1) As Double
        Array.Copy(arr, a, n)
        Array.Sort(a)
        If (n Mod 4) >= 2 Then
            Return a(m)
        Else
            Return 0.5 * (a(m - 1) + a(m))
        End If
    End Function
    <Extension()>
    Public Function LQ(ByVal arr() As Integer) As Double
        Dim n As Integer = arr.GetLength(0)
        Dim m As Integer = n \ 4
        Dim a(n - 1) As Double
        Array.Copy(arr, a, n)
        Array.Sort(a)
        If (n Mod 4) >= 2 Then
            Return a(m)
        Else
            Return 0.5 * (a(m - 1) + a(m))
        End If
    End Function
    ''' <summary>
    ''' Counts each value only against later positions, so a value's first occurrence carries its
    ''' full count and its later copies count less and are not listed again. A tie with the current
    ''' best is appended after ", ", while a larger count restarts the list. Example {3, 5, 3, 5,
    ''' 7}: 3 reaches 2, then 5 ties at 2, giving "3, 5". If no value repeats, the result is "No
    ''' mode".
    ''' </summary>
    <Extension()>
    Public Function Mode(ByVal arr() As Double) As String
        'returns list of any modes
        Dim ub, count, maxcount As Integer
        Dim i, j As Integer
        ub = arr.GetUpperBound(0)
        maxcount = 1
        Mode = ""
        ' The last element never starts a scan and is only counted by earlier ones. That is
        ' enough, because a value first seen at the end has a count of 1.
        For I = 0 To ub - 1
            count = 1
            For j = I + 1 To ub
                If arr(I) = arr(j) Then count += 1
            Next
            If count = maxcount Then Mode = Mode & ", " & arr(I)
            If count > maxcount Then
                ' Assigning the number to the String result turns it into text and drops any
                ' earlier ties.
                maxcount = count : Mode = arr(I)
            End If
        Next
        If maxcount = 1 Then Mode = "No mode"
        Return Mode
    End Function
    <Extension()>
    Public Function Mode(ByVal arr() As Integer) As String
        'returns list of any modes
        Dim ub, count, maxcount As Integer
        Dim i, j As Integer
        ub = arr.GetUpperBound(0)
        maxcount = 1
        Mode = ""
        For I = 0 To ub - 1
            count = 1
            For j = I + 1 To ub
                If arr(I) = arr(j) Then count += 1
            Next
            If count = maxcount Then Mode = Mode & ", " & arr(I)
            If count > maxcount Then
                maxcount = count : Mode = arr(I)
            End If
        Next
        If maxcount = 1 Then Mode = "No mode"
        Return Mode
    End Function

    ''' <summary>
    ''' Finds both extremes in one pass. Starting from the opposite limits means the first element
    ''' sets both the minimum and the maximum.
    ''' </summary>
    <Extension()>
    Public Function Range(ByVal arr() As Double) As Double
        'extremes can be anywhere in order
        Dim i, ub As Integer
        Dim minval, maxval As Double
        ub = arr.GetUpperBound(0)
        minval = Double.MaxValue
        maxval = Double.MinValue

        For i = 0 To ub
            If arr(i) < minval Then minval = arr(i)
            If arr(i) > maxval Then maxval = arr(i)
        Next
        Return maxval - minval
    End Function
    <Extension()>
    Public Function Range(ByVal arr() As Integer) As Integer
        'extremes can be anywhere in order
        Dim i, ub As Integer
        Dim minval, maxval As Integer
        ub = arr.GetUpperBound(0)
        minval = Integer.MaxValue
        maxval = Integer.MinValue

        For i = 0 To ub
            If arr(i) < minval Then minval = arr(i)
            If arr(i) > maxval Then maxval = arr(i)
        Next
        Return maxval - minval
    End Function

    ''' <summary>
    ''' Shuffles in place by walking i down from the top index to lbound + 1 and swapping arr(i)
    ''' with the index that Ran(lbound, i) returns. The loop variable only covers the indices from
    ''' lbound + 1 upward.
    ''' </summary>
    <Extension()>
    Public Sub Scramble(ByRef arr() As Double, Optional ByRef lbound As Integer = 0)
        Dim r, i, ub As Integer
        ub = arr.GetUpperBound(0)
        For i = ub To lbound + 1 Step -1
            r = Ran(lbound, i)
            Swap(arr(i), arr(r))
        Next
    End Sub
    <Extension()>
    Public Sub Scramble(ByRef arr() As Integer, Optional ByRef lbound As Integer = 0)
        Dim r, i, ub As Integer
        ub = arr.GetUpperBound(0)
        For i = ub To lbound + 1 Step -1
            r = Ran(lbound, i)
            Swap(arr(i), arr(r))
        Next
    End Sub
    <Extension()>
    Public Sub Scramble(ByRef arr() As String, Optional ByRef lbound As Integer = 0)
        Dim r, i, ub As Integer
        ub = arr.GetUpperBound(0)
        For i = ub To lbound + 1 Step -1
            r = Ran(lbound, i)
            Swap(arr(i), arr(r))
        Next
    End Sub

    ''' <summary>
    ''' Returns the mean calculation of the dataset. Can calculate for ungrouped and grouped data
    ''' </summary>
    ''' <param name="a">Array of All values</param>
    ''' <param name="working">Indicates whether or not to include working in return value</param>
    ''' <param name="dps">Decimal places</param>
    <Extension()>
    Public Function Mean(ByVal a(,) As Double,
                         Optional ByVal working As Boolean = False,
                         Optional ByVal dps As Integer = 2) As String
        ' Column 0 is the frequency. With two columns (upper bound 1), each row contributes f·x;
        ' with more columns, it contributes f times the midpoint of columns 1 and 2. Example rows
        ' {2, 10} and {3, 20}: the products are 20 and 60, the total 80 over a frequency of 5, and
        ' the mean 16.
        Dim i, ub As Integer
        Dim m As Integer = a.GetUpperBound(1)
        Dim output As String
        Dim fx As Double
        Dim sum, sum_f As Double
        sum = 0 : sum_f = 0 : output = ""
        ub = a.GetUpperBound(0)
        For i = 0 To ub
            If m = 1 Then
                fx = Val(a(i, 0)) * Val(a(i, 1))
            Else
                fx = Val(a(i, 0)) * (Val(a(i, 1)) + Val(a(i, 2))) * 0.5
            End If
            ' The working joins the products with <#plus> tokens and becomes the numerator of the
            ' first fraction.
            output &= (If(i > 0, " <#plus> ", "")) & fx.ToString
            sum += fx
            sum_f += Val(a(i, 0))
        Next i
        ' The working is formed first. The DivideByZeroException for a total frequency of 0 is
        ' raised only after both fract calls.
        output = fract(output, sum_f) & " = " & fract(sum, sum_f)
        If sum_f = 0 Then Throw New DivideByZeroException
        If working Then
            Return output & " = " & DpRound(sum / sum_f, dps)
        Else
            Return DpRound(sum / sum_f, dps)
        End If
    End Function

    <Extension()>
    Public Function Mean(ByVal a(,) As Integer,
                         Optional ByVal working As Boolean = False,
                         Optional ByVal dps As Integer = 2) As String
        ' Same weighting as the Double version. Val reads each Integer cell and every sum is a
        ' Double, so the mean can be fractional.
        Dim i, ub As Integer
        Dim m As Integer = a.GetUpperBound(1)
        Dim output As String
        Dim fx As Double
        Dim sum, sum_f As Double
        sum = 0 : sum_f = 0 : output = ""
        ub = a.GetUpperBound(0)
        For i = 0 To ub
            If m = 1 Then
                fx = Val(a(i, 0)) * Val(a(i, 1))
            Else
                fx = Val(a(i, 0)) * (Val(a(i, 1)) + Val(a(i, 2))) * 0.5
            End If
            output &= (If(i > 0, " <#plus> ", "")) & fx.ToString
            sum += fx
            sum_f += Val(a(i, 0))
        Next i
        output = fract(output, sum_f) & " = " & fract(sum, sum_f)
        If sum_f = 0 Then Throw New DivideByZeroException
        If working Then
            Return output & " = " & DpRound(sum / sum_f, dps)
        Else
            Return DpRound(sum / sum_f, dps)
        End If
    End Function
    ''' <summary>
    ''' Returns Σf·x²/Σf − (Σf·x/Σf)² as a string, optionally preceded by fract-built working. Here
    ''' the variable x holds the column-0 frequency and fx holds the value or class midpoint. Rows
    ''' {2, 10} and {3, 20}: Σ of products = 80, Σ with squared values = 1400 and Σf = 5, so 1400/5
    ''' − 16² = 24.
    ''' </summary>
    <Extension()>
    Public Function Variance(ByVal a(,) As Double,
                         Optional ByVal working As Boolean = False,
                         Optional ByVal dps As Integer = 2) As String
        'Calculation of variance may take one of three forms: ungrouped, discrete grouped, class grouped
        Dim i, ub As Integer
        Dim m As Integer = a.GetUpperBound(1)
        Dim x As Integer
        Dim fx, fx2, V As Double
        Dim output As String
        Dim sum, sum_f As Double
        sum = 0 : fx2 = 0 : sum_f = 0 : output = ""
        ub = a.GetUpperBound(0)
        For i = 0 To ub
            ' x is an Integer, so a fractional frequency is rounded for the products while sum_f
            ' keeps the exact Val.
            x = Val(a(i, 0)) ' this value for both Single and Class data
            If m = 1 Then ' single data
                fx = Val(a(i, 1))
            Else ' class data
                fx = (Val(a(i, 1)) + Val(a(i, 2))) * 0.5
            End If
            sum += x * fx
            fx2 += x * fx * fx
            sum_f += Val(a(i, 0))
        Next i
        ' The working shows the mean of the squares minus the bracketed mean; the <2> after the
        ' bracket stands for the squaring in V.
        output = fract(fx2, sum_f) & " <#minus> (" & fract(sum, sum_f) & ")<2>"
        If sum_f = 0 Then Throw New DivideByZeroException
        V = fx2 / sum_f - (sum / sum_f) * (sum / sum_f)
        If working Then
            Return output & " = " & DpRound(V, dps)
        Else
            Return DpRound(V, dps)
        End If
    End Function
    ''' <summary>
    ''' Uses the same sums as Variance and returns the square root of V, and the working wraps the
    ''' variance expression in &lt;root&gt;…&lt;\root&gt;. For rows {2, 10} and {3, 20}, V = 24, so
    ''' the result is DpRound(√24, dps), about 4.90 at two places.
    ''' </summary>
    <Extension()>
    Public Function SD(ByVal a(,) As Double,
                         Optional ByVal working As Boolean = False,
                         Optional ByVal dps As Integer = 2) As String
        'Calculation of SD may take one of three forms: ungrouped, discrete grouped, class grouped
        Dim i, ub As Integer
        Dim m As Integer = a.GetUpperBound(1)
        Dim x As Integer
        Dim fx, fx2, V As Double
        Dim output As String
        Dim sum, sum_f As Double
        sum = 0 : fx2 = 0 : sum_f = 0 : output = ""
        ub = a.GetUpperBound(0)
        For i = 0 To ub
            x = Val(a(i, 0)) ' this value for both Single and Class data
            If m = 1 Then ' single data
                fx = Val(a(i, 1))
            Else ' class data
                fx = (Val(a(i, 1)) + Val(a(i, 2))) * 0.5
            End If
            sum += x * fx
            fx2 += x * fx * fx
            sum_f += Val(a(i, 0))
        Next i
        output = "<root>" & fract(fx2, sum_f) & " <#minus> (" & fract(sum, sum_f) & ")<2><\root>"
        If sum_f = 0 Then Throw New DivideByZeroException
        V = fx2 / sum_f - (sum / sum_f) * (sum / sum_f)
        If working Then
            Return output & " = " & DpRound(Sqrt(V), dps)
        Else
            Return DpRound(Sqrt(V), dps)
        End If
    End Function

    ''' <summary>
    ''' Returns the sum of the data in which the X- and F-columns have been multiplied together. Can calculate for ungrouped and grouped data
    ''' </summary>
    ''' <param name="a">Array of All values</param>
    ''' <param name="working">Indicates whether or not to include working in return value</param>
    <Extension()>
    Public Function Sum(ByVal a(,) As Double, Optional ByVal working As Boolean = False) As String
        ' Multiplies column 0 by column 1, or by the midpoint of columns 1 and 2, and adds the
        ' products; total starts at 0 because VB initialises locals. The Double total is converted
        ' to String on return. Rows {2, 10} and {3, 20} with working give "2 <#times> 10 <#plus> 3
        ' <#times> 20 = 80".
        Dim i, m, ub As Integer
        Dim total, fx, x, f As Double
        Dim output As String = ""
        m = a.GetUpperBound(1)
        ub = a.GetUpperBound(0)
        For i = 0 To ub
            x = Val(a(i, 0))
            If m = 1 Then
                f = Val(a(i, 1))
            Else
                f = (Val(a(i, 1)) + Val(a(i, 2))) * 0.5
            End If
            fx = x * f
            output &= (If(i > 0, " <#plus> ", "")) & x.ToString & " <#times> " & f.ToString
            total += fx
        Next i
        If working Then
            Return output & " = " & total
        Else
            Return total
        End If
    End Function
    ''' <summary>
    ''' Like Sum, but the second factor is squared and shown with a &lt;2&gt; suffix: rows {2, 10}
    ''' and {3, 20} total 2·100 + 3·400 = 1400.
    ''' </summary>
    <Extension()>
    Public Function SumSq(ByVal a(,) As Double, Optional ByVal working As Boolean = False) As String
        Dim i, m, ub As Integer
        Dim total, fx, x, f As Double
        Dim output As String = ""
        m = a.GetUpperBound(1)
        ub = a.GetUpperBound(0)
        For i = 0 To ub
            x = Val(a(i, 0))
            If m = 1 Then
                f = Val(a(i, 1))
            Else
                f = (Val(a(i, 1)) + Val(a(i, 2))) * 0.5
            End If
            fx = x * f * f
            output &= (If(i > 0, " <#plus> ", "")) & x.ToString & " <#times> " & f.ToString & "<2>"
            total += fx
        Next i
        If working Then
            Return output & " = " & total
        Else
            Return total
        End If
    End Function
    ''' <summary>
    ''' For single data, walks the cumulative frequencies to the middle position or positions and
    ''' returns that value without rounding or working. For class data, finds the median class and
    ''' interpolates linearly within it. Any other column count returns "Error".
    ''' </summary>
    <Extension()>
    Public Function Median(ByVal a(,) As Double,
                           Optional ByVal working As Boolean = False,
                           Optional ByVal dps As Integer = 2) As String
        Dim i, m As Integer
        Dim sum_f As Double = 0
        Dim l, n, prev, med_f, width, lb_aux As Double
        Dim aux As String = ""
        m = a.GetUpperBound(1) ' 1 = single data, 2 = class data
        For i = 0 To a.GetUpperBound(0)
            sum_f += Val(a(i, 0))
        Next i

        If m = 1 Then
            l = 0
            ' An odd total uses position (n+1)/2. Rows {1, 10}, {2, 20} and {2, 30} have n = 5:
            ' the cumulative count is 1, then 3 ≥ 3, so the result is 20.
            If sum_f Mod 2 = 1 Then ' odd total: the (n+1)/2 th value
                For i = 0 To a.GetUpperBound(0)
                    l += Val(a(i, 0))
                    If l >= (sum_f + 1) / 2 Then
                        Return a(i, 1) 'exit the whole function
                    End If
                Next i
            Else ' even total: mean of the n/2 th and (n/2+1) th values
                ' An even total takes two separate scans to find the values at positions n/2 and
                ' n/2 + 1, which may lie in different rows. Rows {2, 10} and {2, 20} reach
                ' position 2 at 10 and position 3 at 20, so the result is 15.
                l = 0
                For i = 0 To a.GetUpperBound(0)
                    l += Val(a(i, 0))
                    If l >= sum_f / 2 Then ' first one half of total data
                        prev = a(i, 1) : Exit For
                    End If
                Next i
                l = 0
                For i = 0 To a.GetUpperBound(0)
                    l += Val(a(i, 0))
                    If l >= sum_f / 2 + 1 Then
                        med_f = a(i, 1) : Exit For
                    End If
                Next i
                Return 0.5 * (prev + med_f)
            End If
        End If

        If m = 2 Then
            l = 0
            ' Half the gap between the second class's lower bound and the first class's upper
            ' bound turns the stated bounds into class boundaries, so at least two rows are
            ' needed. Classes 10–19 and 20–29 give 0.5.
            lb_aux = (a(1, 1) - a(0, 2)) / 2
            For i = 0 To a.GetUpperBound(0)
                l += Val(a(i, 0))
                ' Stops at the first class whose cumulative frequency passes half the total. l
                ' then includes that class, so l minus its frequency is the count before it.
                If l > sum_f / 2 Then Exit For
            Next i
            n = Val(a(i, 1)) - lb_aux
            width = Val(a(i, 2)) - Val(a(i, 1)) + lb_aux * 2
            If working Then
                aux = n & " <#plus> " & width &
           " <#times> " & fract((sum_f / 2) & " <#minus> " & (l - Val(a(i, 0))), Val(a(i, 0))) & " = "
            Else
                aux = ""
            End If
            ' Interpolation is lower boundary + width × (n/2 − frequency before) / class
            ' frequency. Classes 10–19 with f 4, 20–29 with f 6 and 30–39 with f 2: n/2 = 6 falls
            ' in class 20–29 with boundary 19.5 and width 10, so 19.5 + 10 × (6 − 4)/6 ≈ 22.83.
            Return aux & DpRound(n + width * (sum_f / 2 - (l - Val(a(i, 0)))) / Val(a(i, 0)), dps)
        End If
        ' Reached for a column count other than 1 or 2, or when the odd single-data scan ends
        ' without reaching its position.
        Return "Error"
    End Function
    <Extension()>
    Public Function Median(ByVal a(,) As Integer) As String
        'See the Double version for explanation.

        Dim i As Integer
        ' Single-data form only. The column count is not checked, and results are returned
        ' unrounded.
        Dim sum_f As Double = 0
        Dim l, prev, med_f As Double
        For i = 0 To a.GetUpperBound(0)
            sum_f += Val(a(i, 0))
        Next i

        l = 0

        If sum_f Mod 2 = 1 Then ' odd total: the (n+1)/2 th value
            For i = 0 To a.GetUpperBound(0)
                l += Val(a(i, 0))
                If l >= (sum_f + 1) / 2 Then
                    Return a(i, 1)
                End If
            Next i

        Else ' even total: mean of the n/2 th and (n/2+1) th values

            l = 0
            For i = 0 To a.GetUpperBound(0)
                l += Val(a(i, 0))
                If l >= sum_f / 2 Then ' first one half of total data
                    prev = a(i, 1)
                    Exit For
                End If
            Next i

            l = 0
            For i = 0 To a.GetUpperBound(0)
                l += Val(a(i, 0))
                If l >= sum_f / 2 + 1 Then
                    med_f = a(i, 1)
                    Exit For
                End If
            Next i

            Return 0.5 * (prev + med_f)
        End If
        Return "Error"
    End Function
    <Extension()>
    Public Function UQ(ByVal a(,) As Double, Optional ByVal working As Boolean = False, Optional ByVal dps As Integer = 2) As String
        'See the Median version for explanation.
        Dim i, m, pos As Integer
        Dim sum_f As Double = 0
        Dim l, prev, uq_f, n, width, lb_aux As Double
        Dim aux As String = ""
        m = a.GetUpperBound(1)
        For i = 0 To a.GetUpperBound(0)
            sum_f += Val(a(i, 0))
        Next i

        ' pos = n \ 4 plays the role of m in the array UQ, with sum_f converted to a whole number
        ' for the \ operator. A remainder of 2 or 3 takes the value at position n − pos; otherwise
        ' the values at positions n − pos and n − pos + 1 are averaged. n = 6 gives position 5,
        ' and n = 8 gives the mean of positions 6 and 7.
        pos = sum_f \ 4

        If m = 1 Then ' single data
            l = 0

            If sum_f Mod 4 >= 2 Then
                For i = 0 To a.GetUpperBound(0)
                    l += Val(a(i, 0))
                    If l >= sum_f - pos Then
                        Return a(i, 1)
                    End If
                Next i

            Else
                l = 0
                For i = 0 To a.GetUpperBound(0)
                    l += Val(a(i, 0))
                    If l >= sum_f - pos Then
                        prev = a(i, 1)
                        Exit For
                    End If
                Next i

                l = 0
                For i = 0 To a.GetUpperBound(0)
                    l += Val(a(i, 0))
                    If l >= sum_f - pos + 1 Then
                        uq_f = a(i, 1)
                        Exit For
                    End If
                Next i

                Return 0.5 * (prev + uq_f)
            End If
        End If

        ' Class data targets position 0.75·n with the same interpolation as the median: lower
        ' boundary + width × (0.75n − frequency before) / class frequency.
        If m = 2 Then  ' class data should always be in this format: lb-ub, lb-ub. So type is 2
            l = 0
            lb_aux = (a(1, 1) - a(0, 2)) / 2
            For i = 0 To a.GetUpperBound(0)
                l += Val(a(i, 0))
                If l > 0.75 * sum_f Then Exit For
            Next i
            n = Val(a(i, 1)) - lb_aux
            width = Val(a(i, 2)) - Val(a(i, 1)) + lb_aux * 2
            If working Then
                aux = n & " <#plus> " & width &
           " <#times> " & fract((0.75 * sum_f) & " <#minus> " & (l - Val(a(i, 0))), Val(a(i, 0))) & " = "
            Else
                aux = ""
            End If
            Return aux & DpRound(n + width * (0.75 * sum_f - (l - Val(a(i, 0)))) / Val(a(i, 0)), dps)
        End If
        Return "Error"
    End Function
    <Extension()>
    Public Function LQ(ByVal a(,) As Double, Optional ByVal working As Boolean = False, Optional ByVal dps As Integer = 2) As String
        'See the Median version for explanation.
        Dim i, m, pos As Integer
        Dim sum_f As Double = 0
        Dim l, prev, lq_f, n, width, lb_aux As Double
        Dim aux As String = ""
        m = a.GetUpperBound(1)
        For i = 0 To a.GetUpperBound(0)
            sum_f += Val(a(i, 0))
        Next i

        ' Single data mirrors the array LQ: a remainder of 2 or 3 takes position pos + 1,
        ' otherwise positions pos and pos + 1 are averaged. For n = 6, pos is 1 and position 2 is
        ' used. For n = 8, pos is 2 and positions 2 and 3 are averaged.
        pos = sum_f \ 4

        If m = 1 Then ' single data
            l = 0

            If sum_f Mod 4 >= 2 Then
                For i = 0 To a.GetUpperBound(0)
                    l += Val(a(i, 0))
                    If l >= pos + 1 Then
                        Return a(i, 1)
                    End If
                Next i

            Else
                l = 0
                For i = 0 To a.GetUpperBound(0)
                    l += Val(a(i, 0))
                    If l >= pos Then
                        prev = a(i, 1)
                        Exit For
                    End If
                Next i

                l = 0
                For i = 0 To a.GetUpperBound(0)
                    l += Val(a(i, 0))
                    If l >= pos + 1 Then
                        lq_f = a(i, 1)
                        Exit For
                    End If
                Next i

                Return 0.5 * (prev + lq_f)
            End If
        End If

        ' Class data interpolates at position 0.25·n, using the same boundary and width as the
        ' median.
        If m = 2 Then  ' class data should always be in this format: lb-ub, lb-ub. So type is 2
            l = 0
            lb_aux = (a(1, 1) - a(0, 2)) / 2
            For i = 0 To a.GetUpperBound(0)
                l += Val(a(i, 0))
                If l > 0.25 * sum_f Then Exit For
            Next i
            n = Val(a(i, 1)) - lb_aux
            width = Val(a(i, 2)) - Val(a(i, 1)) + lb_aux * 2
            If working Then
                aux = n & " <#plus> " & width &
           " <#times> " & fract((0.25 * sum_f) & " <#minus> " & (l - Val(a(i, 0))), Val(a(i, 0))) & " = "
            Else
                aux = ""
            End If
            Return aux & DpRound(n + width * (0.25 * sum_f - (l - Val(a(i, 0)))) / Val(a(i, 0)), dps)
        End If
        Return "Error"
    End Function
    ''' <summary>
    ''' Two passes: the first finds the largest frequency, the second lists every row that has it,
    ''' as a value for single data and as "lb-ub" for classes. Mid(Mode, 3) drops the ", " added
    ''' before the first entry. Rows {3, 10}, {5, 20} and {5, 30} give "20, 30".
    ''' </summary>
    <Extension()>
    Public Function Mode(ByVal a(,) As Double) As String
        'Returns the value(s) or class(es) with the highest frequency
        Dim i, m As Integer
        Dim upper_f As Integer
        m = a.GetUpperBound(1)
        Mode = ""
        ' upper_f is an Integer and starts at 0, so if every frequency is 0, each row matches and
        ' all are listed.
        upper_f = 0
        For i = 0 To a.GetUpperBound(0)
            If Val(a(i, 0)) > upper_f Then upper_f = Val(a(i, 0))
        Next i
        For i = 0 To a.GetUpperBound(0)
            If Val(a(i, 0)) = upper_f Then
                If m = 1 Then 'single data
                    Mode &= ", " & a(i, 1)
                Else
                    Mode &= ", " & a(i, 1) & "-" & a(i, 2)
                End If
            End If
        Next i
        Mode = Mid(Mode, 3)
        Return Mode
    End Function
    <Extension()>
    Public Function Mode(ByVal a(,) As Integer) As String
        'Returns the value(s) or class(es) with the highest frequency
        Dim i, m As Integer
        Dim upper_f As Integer
        m = a.GetUpperBound(1)
        Mode = ""
        upper_f = 0
        For i = 0 To a.GetUpperBound(0)
            If Val(a(i, 0)) > upper_f Then upper_f = Val(a(i, 0))
        Next i
        For i = 0 To a.GetUpperBound(0)
            If Val(a(i, 0)) = upper_f Then
                If m = 1 Then 'single data
                    Mode &= ", " & a(i, 1)
                Else
                    Mode &= ", " & a(i, 1) & "-" & a(i, 2)
                End If
            End If
        Next i
        Mode = Mid(Mode, 3)
        Return Mode
    End Function
    ''' <summary>
    ''' Skips zero-frequency rows at both ends. The lower end is column 1 of the first row with a
    ''' positive frequency; the upper end is column 1 (single data) or column 2 (class data) of the
    ''' last such row. Classes 10–19 with f 0, 20–29 with f 3 and 30–39 with f 2 give 39 − 20 = 19.
    ''' l and u are Integers, so values are rounded, and with no positive row the result is 0.
    ''' </summary>
    <Extension()>
    Public Function Range(ByVal a(,) As Double) As String
        'Range between the lowest and highest values with a non-zero frequency
        Dim i, m As Integer
        Dim l, u As Integer
        m = a.GetUpperBound(1)
        Range = ""
        l = 0
        u = 0

        For i = 0 To a.GetUpperBound(0)
            If Val(a(i, 0)) > 0 Then
                l = Val(a(i, 1))
                Exit For
            End If
        Next i

        For i = a.GetUpperBound(0) To 0 Step -1
            If Val(a(i, 0)) > 0 And m = 1 Then
                u = Val(a(i, 1))
                Exit For
            ElseIf Val(a(i, 0)) > 0 And m = 2 Then
                u = Val(a(i, 2))
                Exit For
            End If
        Next i
        Return u - l
    End Function
    <Extension()>
    Public Function Range(ByVal a(,) As Integer) As String
        'Range between the lowest and highest values with a non-zero frequency
        Dim i, m As Integer
        Dim l, u As Integer
        m = a.GetUpperBound(1)
        Range = ""
        l = 0
        u = 0

        For i = 0 To a.GetUpperBound(0)
            If Val(a(i, 0)) > 0 Then
                l = Val(a(i, 1))
                Exit For
            End If
        Next i

        For i = a.GetUpperBound(0) To 0 Step -1
            If Val(a(i, 0)) > 0 And m = 1 Then
                u = Val(a(i, 1))
                Exit For
            ElseIf Val(a(i, 0)) > 0 And m = 2 Then
                u = Val(a(i, 2))
                Exit For
            End If
        Next i
        Return u - l
    End Function
    'Correlation
    <Extension()>
    Public Function pmcc(ByVal a(,) As Double) As Double


        ' n is the top row index and m the number of rows.
        Dim n As Integer = a.GetUpperBound(0)
        Dim m As Integer = n + 1
        Dim i As Integer
        Dim x, y, sum_x, sum_y, sum_x2, sum_y2, sum_xy As Double
        For i = 0 To n
            x = a(i, 0)
            y = a(i, 1)
            sum_x += x : sum_y += y
            sum_x2 += x * x : sum_y2 += y * y
            sum_xy += x * y
        Next
        Return (sum_xy - sum_x * sum_y / m) / (Math.Sqrt((sum_x2 - sum_x * sum_x / m) * (sum_y2 - sum_y * sum_y / m)))
    End Function

    '############################################################################################################################################
    '########################################################Trig Extensions#####################################################################
    '############################################################################################################################################

    <Extension()>
    Public Function ToDeg(ByVal a As Double) As Double
        Return a * 180 / PI
    End Function
    ''' <summary>
    ''' PI is a Double, so the arithmetic runs in Double and is narrowed back to Single on return.
    ''' </summary>
    <Extension()>
    Public Function ToDeg(ByVal a As Single) As Single
        Return a * 180 / PI
    End Function

    <Extension()>
    Public Function ToRad(ByVal a As Double) As Double
        Return a * PI / 180
    End Function
    <Extension()>
    Public Function ToRad(ByVal a As Single) As Single
        Return a * PI / 180
    End Function

    ''' <summary>
    ''' Pads to three digits by keeping the last three characters of "000" &amp; a, so 45 gives
    ''' "045&lt;#degree&gt;". Values of 1000 or more keep only their last three digits.
    ''' </summary>
    <Extension()>
    Public Function ToBearing(ByVal a As Integer) As String
        Return Right("000" & a, 3) & "<#degree>"
    End Function
    <Extension()>
    Public Function ToBearing(ByVal a As Long) As String
        Return Right("000" & a, 3) & "<#degree>"
    End Function
    ''' <summary>
    ''' CInt rounds to the nearest whole number, with ties going to even, before padding, so 44.5
    ''' gives "044".
    ''' </summary>
    <Extension()>
    Public Function ToBearing(ByVal a As Double) As String
        Return Right("000" & CInt(a), 3) & "<#degree>"
    End Function
    <Extension()>
    Public Function ToBearing(ByVal a As Single) As String
        Return Right("000" & CInt(a), 3) & "<#degree>"
    End Function

    '############################################################################################################################################
    '########################################################DP/SF/Surd/Frac Extension############################################################
    '############################################################################################################################################
    <Extension()>
    Public Function ToDP(ByVal a As Double, ByVal n As Integer, Optional ByVal units As String = "") As String
        'Rounds a float to n decimal places and returns result as a string - only to be used for classroom appearance
        If units <> "" Then units = " " & units
        Return DpRound(a, Abs(n)) & units & (If(n < 0, " (" & Abs(n) & " d.p.)", ""))
    End Function
    <Extension()>
    Public Function ToDP(ByVal a As Single, ByVal n As Integer, Optional ByVal units As String = "") As String
        'Rounds a float to n decimal places and returns result as a string - only to be used for classroom appearance
        If units <> "" Then units = " " & units
        Return DpRound(a, Abs(n)) & units & (If(n < 0, " (" & Abs(n) & " d.p.)", ""))
    End Function

    ''' <summary>
    ''' Same convention with SfRound: a negative n appends " (|n| s.f.)".
    ''' </summary>
    <Extension()>
    Public Function ToSF(ByVal a As Double, ByVal n As Integer, Optional ByVal units As String = "") As String
        'Rounds a float to n significant figures and returns result as a string - only to be used for classroom appearance
        If units <> "" Then units = " " & units
        Return SfRound(a, Abs(n)) & units & (If(n < 0, " (" & Abs(n) & " s.f.)", ""))
    End Function
    <Extension()>
    Public Function ToSF(ByVal a As Single, ByVal n As Integer, Optional ByVal units As String = "") As String
        'Rounds a float to n significant figures and returns result as a string - only to be used for classroom appearance
        If units <> "" Then units = " " & units
        Return SfRound(a, Abs(n)) & units & (If(n < 0, " (" & Abs(n) & " s.f.)", ""))
    End Function
    ''' <summary>
    ''' Writes √a in simplest surd form, k&lt;root&gt;r&lt;\root&gt;, taking k from MaxSquare so
    ''' that r is square-free. 72 gives "6&lt;root&gt;2&lt;\root&gt;", −12 gives
    ''' "&lt;#minus&gt;2&lt;root&gt;3&lt;\root&gt;" and 49 gives "7". With coeff set, 1 and −1
    ''' return only the sign, so the result can prefix another term.
    ''' </summary>
    <Extension()>
    Function AsSurd(ByVal a As Long, Optional ByVal coeff As Boolean = False) As String
        Dim neg As String = ""
        If a < 0 Then
            neg = "<#minus>"
            a = Abs(a)
        End If
        If a = 0 Then
            Return "0"
        ElseIf a = 1 Then
            If coeff Then Return neg Else Return neg & a
        Else
            Dim m As Long = MaxSquare(a)
            ' The division is exact because m² divides a, and the Double quotient is assigned back
            ' to the Long parameter.
            a /= (m * m)
            If a = 1 Then Return neg & m
            If m = 1 Then
                Return neg & root(a)
            Else
                Return neg & m & root(a)
            End If
        End If
    End Function

    <Extension()>
    Function AsSurd(ByVal a As Integer, Optional ByVal coeff As Boolean = False) As String
        Return AsSurd(CLng(a), coeff)
    End Function
    ''' <summary>
    ''' Single and Double inputs are rounded to a whole number by CLng before simplifying, so 12.4
    ''' is treated as 12.
    ''' </summary>
    <Extension()>
    Function AsSurd(ByVal a As Single, Optional ByVal coeff As Boolean = False) As String
        Return AsSurd(CLng(a), coeff)
    End Function
    <Extension()>
    Function AsSurd(ByVal a As Double, Optional ByVal coeff As Boolean = False) As String
        Return AsSurd(CLng(a), coeff)
    End Function
    ''' <summary>
    ''' Examples: 12 gives "&lt;root&gt;12&lt;\root&gt; = 2&lt;root&gt;3&lt;\root&gt;", 16 gives
    ''' "&lt;root&gt;16&lt;\root&gt; = 4", and 7 gives just "&lt;root&gt;7&lt;\root&gt;" because
    ''' MaxSquare returns 1. For −12, &lt;#minus&gt; appears before the first root only.
    ''' </summary>
    <Extension()>
    Function AsSurdAndSimplify(ByVal a As Long) As String
        'Returns √a, followed by the simplified surd where one exists
        Dim neg As String = ""
        If a < 0 Then
            neg = "<#minus>"
            a = Abs(a)
        End If
        neg &= root(a)
        If a = 0 Then
            Return neg & " = 0"
        Else
            Dim maxsq As Long = MaxSquare(a)
            ' The division is exact, since maxsq² divides a by construction.
            Dim rad As Long = a / (maxsq * maxsq)
            If rad = 1 Then
                Return neg & " = " & maxsq
            ElseIf maxsq = 1 Then
                Return neg
            Else
                Return neg & " = " & maxsq & root(rad)
            End If
        End If
    End Function
    <Extension()>
    Function AsSurdAndSimplify(ByVal a As Integer) As String
        Return AsSurdAndSimplify(CLng(a))
    End Function

    ''' <summary>
    ''' Always shows the fraction of the two formatted integers. When num is positive, denom is
    ''' above 1 and XFraction reports the fraction as simplified, that is the whole result.
    ''' Otherwise, including negative values, zero and a denominator of 1, " = " and the simplified
    ''' XFraction's ToString(False) are appended.
    ''' </summary>
    <Extension()>
    Function AsFractAndSimplify(ByVal num As Integer,
                                ByVal denom As Integer) As String
        Dim fl = fract(T1(num), T1(denom))
        Dim f As XFraction = New XFraction(num, denom)
        If num > 0 And denom > 1 And f.IsSimplified Then
            'Do Nothing
        Else
            fl &= " = " & f.Simplify.ToString(False)
        End If
        Return fl
    End Function

    '############################################################################################################################################
    '########################################################String Display Extension############################################################
    <Extension()>
    Public Function Factorial(ByVal n As Integer) As Long
        ' A negative n returns −1 as a marker, while 0 and 1 skip the loop and give 1. The product
        ' is a Long, so 20! is the largest value that fits.
        Dim ans As Long
        If n < 0 Then Return -1
        ans = 1
        If n > 1 Then
            For m As Integer = 2 To n
                ans = ans * m
            Next
        End If
        Return ans
    End Function

    ''' <summary>
    ''' The sign is written as the &lt;#minus&gt; markup token and the magnitude as plain text: −3.5
    ''' gives "&lt;#minus&gt;3.5" and 0 gives "0".
    ''' </summary>
    <Extension()>
    Public Function f(ByVal a As Double) As String
        Return (If(a < 0, "<#minus>", "")) & Math.Abs(a)
    End Function
    <Extension()>
    Public Function f(ByVal a As Single) As String
        Return (If(a < 0, "<#minus>", "")) & Math.Abs(a)
    End Function
    <Extension()>
    Public Function f(ByVal a As Long) As String
        Return (If(a < 0, "<#minus>", "")) & Math.Abs(a)
    End Function
    <Extension()>
    Public Function f(ByVal a As Integer) As String
        Return (If(a < 0, "<#minus>", "")) & Abs(a)
    End Function
    <Extension()>
    Public Function f(ByVal a As Decimal) As String
        Return (If(a < 0, "<#minus>", "")) & Math.Abs(a)
    End Function
    ''' <summary>
    ''' Formats a leading term as the coefficient followed by the suffix s, dropping a coefficient
    ''' of 1 or −1 when s is not empty. With "x", 1 gives "x", −1 gives "&lt;#minus&gt;x" and 3
    ''' gives "3x". Zero gives "0" without the suffix, so a zero term stays visible.
    ''' </summary>
    <Extension()>
    Public Function T1(ByVal a As Double, Optional ByVal s As String = "") As String
        Dim T1Term As String = ""
        If a < 0 Then T1Term = "<#minus>" & ((If(a = -1 And s <> "", "", Math.Abs(a)) & s))
        If a > 0 Then T1Term = (If(a = 1 And s <> "", "", Math.Abs(a)) & s)
        If a = 0 Then T1Term = "0"
        Return T1Term
    End Function
    <Extension()>
    Public Function T1(ByVal a As Decimal, Optional ByVal s As String = "") As String
        Return T1(CDbl(a), s)
    End Function
    <Extension()>
    Public Function T1(ByVal a As Single, Optional ByVal s As String = "") As String
        Return T1(CDbl(a), s)
    End Function
    <Extension()>
    Public Function T1(ByVal a As Integer, Optional ByVal s As String = "") As String
        Dim T1Term As String = ""
        If a < 0 Then T1Term = "<#minus>" & (If(a = -1 And s <> "", "", Math.Abs(a)) & s)
        If a > 0 Then T1Term = (If(a = 1 And s <> "", "", Math.Abs(a)) & s)
        If a = 0 Then T1Term = "0"
        Return T1Term
    End Function
    <Extension()>
    Public Function T1(ByVal a As String, Optional ByVal s As String = "") As String
        'Applies to an expression and converts it to another expression. 
        Dim T1Term As String = ""
        ' Spaces are removed, and both <#minus> and <#neg> become a plain "-" so the sign can be
        ' read from the first character. An empty or all-space string makes Substring(0, 1) throw.
        a = a.Trim.Replace(" ", "").Replace("<#minus>", "-").Replace("<#neg>", "-")
        Dim b As String = a
        Dim c As String = a.Substring(0, 1)
        ' A leading + or − is stripped into b. A "+" is then dropped and a "-" comes back as
        ' <#minus>, so "-1" with s = "x" gives "<#minus>x".
        If (c = "-") Or (c = "+") Then b = a.Substring(1)
        If c = "-" Then
            T1Term = "<#minus>" & ((If(b = "1" And s <> "", "", b)) & s)
        Else
            T1Term = ((If(b = "1" And s <> "", "", b)) & s)
        End If

        If a = "0" Then T1Term = "0"
        Return T1Term
    End Function

    ''' <summary>
    ''' Formats a following term with a spaced operator: 2 with "x" gives " &lt;#plus&gt; 2x" and −1
    ''' with "y" gives " &lt;#minus&gt; y". Zero returns "", so T1(2, "x") &amp; T2(−1, "y") &amp;
    ''' T2(0) &amp; T2(5) reads "2x &lt;#minus&gt; y &lt;#plus&gt; 5".
    ''' </summary>
    <Extension()>
    Public Function T2(ByVal a As Double, Optional ByVal s As String = "") As String
        Dim T2Term As String = ""
        If a < 0 Then T2Term = " <#minus> " & (If(a = -1 And s <> "", "", Math.Abs(a)) & s)
        If a > 0 Then T2Term = " <#plus> " & (If(a = 1 And s <> "", "", Math.Abs(a)) & s)
        If a = 0 Then T2Term = ""
        Return T2Term
    End Function
    <Extension()>
    Public Function T2(ByVal a As Decimal, Optional ByVal s As String = "") As String
        Return T2(CDbl(a), s)
    End Function
    <Extension()>
    Public Function T2(ByVal a As Single, Optional ByVal s As String = "") As String
        Return T2(CDbl(a), s)
    End Function
    <Extension()>
    Public Function T2(ByVal a As Integer, Optional ByVal s As String = "") As String
        'XmlRe: <#times>, <#divide>, <root>...<//root>, <\root>, </frac>...<f/>...<//frac>
        Dim T2Term As String = ""
        If a < 0 Then T2Term = " <#minus> " & (If(a = -1 And s <> "", "", Math.Abs(a)) & s)
        If a > 0 Then T2Term = " <#plus> " & (If(a = 1 And s <> "", "", Math.Abs(a)) & s)
        If a = 0 Then T2Term = ""
        Return T2Term
    End Function
    <Extension()>
    Public Function T2(ByVal a As String, Optional ByVal s As String = "") As String
        'Applies to an expression and converts it to another expression. 
        Dim T2Term As String = ""
        ' Same normalisation as the String T1. An unsigned expression is treated as positive and
        ' gets <#plus>, and "0" yields "", so the term vanishes.
        a = a.Trim.Replace(" ", "").Replace("<#minus>", "-").Replace("<#neg>", "-")
        Dim b As String = a
        Dim c As String = a.Substring(0, 1)
        If (c = "-") Or (c = "+") Then b = a.Substring(1)
        If c = "-" Then
            T2Term = " <#minus> " & ((If(b = "1" And s <> "", "", b)) & s)
        Else
            T2Term = " <#plus> " & ((If(b = "1" And s <> "", "", b)) & s)
        End If
        If a = "0" Then T2Term = ""
        Return T2Term
    End Function

    ''' <summary>
    ''' Leading term with a power. Index 0 leaves only the coefficient, since base⁰ is 1. Otherwise
    ''' the result is the coefficient (dropped when it is ±1 and base is not empty), then base, then
    ''' ix(indx), where ix(1) is empty. T1(3, "x", 2) gives "3x&lt;^&gt;2&lt;\^&gt;", T1(−1, "x", 1)
    ''' gives "&lt;#minus&gt;x", and a zero coefficient gives "0".
    ''' </summary>
    <Extension()>
    Public Function T1(ByVal coeff As Integer, ByVal base As String, ByVal indx As Integer) As String
        'To be used in generating A level style mathematical conext which includes indexes.
        Dim T As String = ""
        If indx = 0 Then
            If coeff < 0 Then T = "<#minus>" & Math.Abs(coeff)
            If coeff > 0 Then T = Math.Abs(coeff)
        Else
            If coeff < 0 Then T = "<#minus>" & (If(coeff = -1 And base <> "", "", Math.Abs(coeff)) & base) & ix(indx)
            If coeff > 0 Then T = ((If(coeff = 1 And base <> "", "", Math.Abs(coeff))) & base) & ix(indx)
        End If
        If coeff = 0 Then T = "0"
        Return T
    End Function
    <Extension()>
    Public Function T1(ByVal coeff As Double, ByVal base As String, ByVal indx As Integer) As String
        Dim T As String = ""
        If indx = 0 Then
            If coeff < 0 Then T = "<#minus>" & Math.Abs(coeff)
            If coeff > 0 Then T = Math.Abs(coeff)
        Else
            If coeff < 0 Then T = "<#minus>" & (If(coeff = -1 And base <> "", "", Math.Abs(coeff)) & base) & ix(indx)
            If coeff > 0 Then T = ((If(coeff = 1 And base <> "", "", Math.Abs(coeff))) & base) & ix(indx)
        End If
        If coeff = 0 Then T = "0"
        Return T
    End Function
    <Extension()>
    Public Function T1(ByVal coeff As Decimal, ByVal base As String, ByVal indx As Integer) As String
        'To be used in generating A level style mathematical conext which includes indexes.
        Dim T As String = ""
        If indx = 0 Then
            If coeff < 0 Then T = "<#minus>" & Math.Abs(coeff)
            If coeff > 0 Then T = Math.Abs(coeff)
        Else
            If coeff < 0 Then T = "<#minus>" & (If(coeff = -1 And base <> "", "", Math.Abs(coeff)) & base) & ix(indx)
            If coeff > 0 Then T = ((If(coeff = 1 And base <> "", "", Math.Abs(coeff))) & base) & ix(indx)
        End If
        If coeff = 0 Then T = "0"
        Return T
    End Function
    <Extension()>
    Public Function T1(ByVal coeff As Single, ByVal base As String, ByVal indx As Integer) As String
        'To be used in generating A level style mathematical conext which includes indexes.
        Dim T As String = ""
        If indx = 0 Then
            If coeff < 0 Then T = "<#minus>" & Math.Abs(coeff)
            If coeff > 0 Then T = Math.Abs(coeff)
        Else
            If coeff < 0 Then T = "<#minus>" & (If(coeff = -1 And base <> "", "", Math.Abs(coeff)) & base) & ix(indx)
            If coeff > 0 Then T = ((If(coeff = 1 And base <> "", "", Math.Abs(coeff))) & base) & ix(indx)
        End If
        If coeff = 0 Then T = "0"
        Return T
    End Function
    ''' <summary>
    ''' String coefficients are used as given. Only the exact texts "1" and "&lt;#minus&gt;1" are
    ''' shortened when an index is present, and "0" replaces the whole term with "0".
    ''' </summary>
    <Extension()>
    Public Function T1(ByVal coeff As String, ByVal base As String, ByVal indx As Integer) As String
        'To be used in generating A level style mathematical conext which includes indexes.
        Dim t As String = ""
        If indx = 0 Then
            t = coeff
        Else
            t = coeff & base & ix(indx)
            If coeff = "1" Then t = base & ix(indx)
            If coeff = "<#minus>1" Then t = "<#minus>" & base & ix(indx)
        End If
        If coeff = "0" Then t = "0"
        Return t
    End Function
    ''' <summary>
    ''' Following-term version of T1 with a power: the result is prefixed with a spaced
    ''' &lt;#plus&gt; or &lt;#minus&gt;, and a zero coefficient gives "", so the term disappears.
    ''' T2(−2, "x", 3) gives " &lt;#minus&gt; 2x&lt;^&gt;3&lt;\^&gt;".
    ''' </summary>
    <Extension()>
    Public Function T2(ByVal coeff As Integer, ByVal base As String, ByVal indx As Integer) As String
        'To be used in generating A level style mathematical conext which includes indexes.
        Dim T As String = ""
        If indx = 0 Then
            If coeff < 0 Then T = " <#minus> " & Math.Abs(coeff)
            If coeff > 0 Then T = " <#plus> " & Math.Abs(coeff)
        Else
            If coeff < 0 Then T = " <#minus> " &
                (If(coeff = -1 And base <> "", "", Math.Abs(coeff)) & base) & ix(indx)
            If coeff > 0 Then T = " <#plus> " & (If(coeff = 1 And base <> "",
                                                    "", Math.Abs(coeff)) & base) & ix(indx)
        End If
        If coeff = 0 Then T = ""
        Return T
    End Function
    <Extension()>
    Public Function T2(ByVal coeff As Double, ByVal base As String, ByVal indx As Integer) As String
        Dim T As String = ""
        If indx = 0 Then
            If coeff < 0 Then T = " <#minus> " & Math.Abs(coeff)
            If coeff > 0 Then T = " <#plus> " & Math.Abs(coeff)
        Else
            If coeff < 0 Then T = " <#minus> " &
                (If(coeff = -1 And base <> "", "", Math.Abs(coeff)) & base) & ix(indx)
            If coeff > 0 Then T = " <#plus> " & (If(coeff = 1 And base <> "",
                                                    "", Math.Abs(coeff)) & base) & ix(indx)
        End If
        If coeff = 0 Then T = ""
        Return T
    End Function
    <Extension()>
    Public Function T2(ByVal coeff As Decimal, ByVal base As String, ByVal indx As Integer) As String
        'To be used in generating A level style mathematical conext which includes indexes.
        Dim T As String = ""
        If indx = 0 Then
            If coeff < 0 Then T = " <#minus> " & Math.Abs(coeff)
            If coeff > 0 Then T = " <#plus> " & Math.Abs(coeff)
        Else
            If coeff < 0 Then T = " <#minus> " &
                (If(coeff = -1 And base <> "", "", Math.Abs(coeff)) & base) & ix(indx)
            If coeff > 0 Then T = " <#plus> " & (If(coeff = 1 And base <> "",
                                                    "", Math.Abs(coeff)) & base) & ix(indx)
        End If
        If coeff = 0 Then T = ""
        Return T
    End Function
    <Extension()>
    Public Function T2(ByVal coeff As Single, ByVal base As String, ByVal indx As Integer) As String
        'To be used in generating A level style mathematical conext which includes indexes.
        Dim T As String = ""
        If indx = 0 Then
            If coeff < 0 Then T = " <#minus> " & Math.Abs(coeff)
            If coeff > 0 Then T = " <#plus> " & Math.Abs(coeff)
        Else
            If coeff < 0 Then T = " <#minus> " &
                (If(coeff = -1 And base <> "", "", Math.Abs(coeff)) & base) & ix(indx)
            If coeff > 0 Then T = " <#plus> " & (If(coeff = 1 And base <> "",
                                                    "", Math.Abs(coeff)) & base) & ix(indx)
        End If
        If coeff = 0 Then T = ""
        Return T
    End Function
    ''' <summary>
    ''' The sign is read only from a leading &lt;#minus&gt; token, and anything else is treated as
    ''' positive. With an index, a magnitude of "1" is blanked, giving " &lt;#plus&gt; x" rather
    ''' than " &lt;#plus&gt; 1x". A magnitude of "0", with or without the sign, gives "".
    ''' </summary>
    <Extension()>
    Public Function T2(ByVal coeff As String, ByVal base As String, ByVal indx As Integer) As String
        Dim T As String = ""
        Dim Positive1 As Boolean = True
        If coeff.StartsWith("<#minus>") Then
            Positive1 = False
            coeff = coeff.Substring("<#minus>".Length)
        End If

        If indx = 0 Then
            If Positive1 = True Then
                T = " <#plus> " & coeff
            Else
                T = " <#minus> " & coeff
            End If

        Else
            If coeff = "1" Then coeff = ""
            If Positive1 = True Then
                T = " <#plus> " & coeff & base & ix(indx)
            Else
                T = " <#minus> " & coeff & base & ix(indx)
            End If
        End If
        If coeff = "0" Then T = ""
        Return T
    End Function

    ''' <summary>
    ''' Index markup: 1 is left implicit as "", and other values are wrapped in
    ''' &lt;^&gt;…&lt;\^&gt;, with f supplying &lt;#minus&gt; for negatives. So −2 gives
    ''' "&lt;^&gt;&lt;#minus&gt;2&lt;\^&gt;" and 0 gives "&lt;^&gt;0&lt;\^&gt;".
    ''' </summary>
    <Extension()>
    Public Function ix(ByVal a As Integer) As String
        Return (If(a = 1, "", "<^>" & f(a) & "<\^>"))
    End Function
    <Extension()>
    Public Function ix(ByVal a As Long) As String
        Return (If(a = 1, "", "<^>" & f(a) & "<\^>"))
    End Function
    ''' <summary>
    ''' Fractional indices are rendered by the fraction's own ToIndexInline.
    ''' </summary>
    <Extension()>
    Public Function ix(ByVal a As XFraction) As String
        Return a.ToIndexInline
    End Function
    <Extension()>
    Public Function ix(ByVal a As String) As String
        Return (If(a = "1", "", "<^>" & a & "<\^>"))
    End Function
    ''' <summary>
    ''' A power with its base: a = 0 gives "1" (b⁰), a = 1 gives b alone, and ix1("x", 3) gives
    ''' "x&lt;^&gt;3&lt;\^&gt;".
    ''' </summary>
    <Extension()>
    Public Function ix1(ByVal b As String, ByVal a As Integer) As String 'gives index=0 for a=0 rather than ""
        If a = 0 Then Return "1"
        Return b & (If(a = 1, "", "<^>" & f(a) & "<\^>"))
    End Function
    ''' <summary>
    ''' Differs from ix1 only at a = 0, where the whole term becomes "", so it can be dropped from a
    ''' sum.
    ''' </summary>
    <Extension()>
    Public Function ix(ByVal b As String, ByVal a As Integer) As String 'removes index=0 (or 1) term
        If a = 0 Then Return ""
        Return b & (If(a = 1, "", "<^>" & f(a) & "<\^>"))
    End Function
    ''' <summary>
    ''' String index version, in which only the exact texts "0" and "1" are treated specially.
    ''' </summary>
    <Extension()>
    Public Function ix(ByVal b As String, ByVal a As String) As String 'removes index=0 (or 1) term
        If a = "0" Then Return ""
        Return b & (If(a = "1", "", "<^>" & a & "<\^>"))
    End Function
    <Extension()>
    Public Function ix(ByVal b As Integer, ByVal a As String) As String 'removes index=0 (or 1) term
        Return ix(CStr(b), a)
    End Function
    <Extension()>
    Public Function ix(ByVal b As Double, ByVal a As String) As String 'removes index=0 (or 1) term
        Return ix(CStr(b), a)
    End Function
    ''' <summary>
    ''' Builds "b = value". The Integer overload formats through T1 and the others through f; with
    ''' no suffix passed, the two give the same text.
    ''' </summary>
    <Extension()>
    Public Function equ(ByVal b As String, ByVal a As Integer) As String
        Return b & " = " & T1(a)
    End Function
    <Extension()>
    Public Function equ(ByVal b As String, ByVal a As Decimal) As String
        Return b & " = " & f(a)
    End Function
    <Extension()>
    Public Function equ(ByVal b As String, ByVal a As Single) As String
        Return b & " = " & f(a)
    End Function
    <Extension()>
    Public Function equ(ByVal b As String, ByVal a As Long) As String
        Return b & " = " & f(a)
    End Function

    ''' <summary>
    ''' fl runs from −2 (strictly less) through 0 (equal) to 2 (strictly greater), and any other
    ''' value returns b with no relation.
    ''' </summary>
    <Extension()>
    Public Function ineq(ByVal b As String, ByVal fl As Integer, ByVal a As Integer) As String
        Select Case fl
            Case -2 : Return b & " <#less> " & T1(a)
            Case -1 : Return b & " <#lessequal> " & T1(a)
            Case 0 : Return b & " = " & T1(a)
            Case 1 : Return b & " <#greaterequal> " & T1(a)
            Case 2 : Return b & " <#greater> " & T1(a)
            Case Else : Return b
        End Select
    End Function
    <Extension()>
    Public Function ineq(ByVal b As String, ByVal fl As Integer, Optional ByVal a As String = "") As String
        Dim t As String
        ' An empty a skips T1, whose String form cannot take an empty string, so the relation is
        ' left with nothing after it.
        If a = "" Then t = "" Else t = T1(a)
        Select Case fl
            Case -2 : Return b & " <#less> " & t
            Case -1 : Return b & " <#lessequal> " & t
            Case 0 : Return b & " = " & t
            Case 1 : Return b & " <#greaterequal> " & t
            Case 2 : Return b & " <#greater> " & t
            Case Else : Return b
        End Select
    End Function
    ''' <summary>
    ''' Brackets negatives so they can follow an operator: −3 gives "(&lt;#minus&gt;3)" and 3 gives
    ''' "3".
    ''' </summary>
    <Extension()>
    Public Function negbra(ByVal a As Integer) As String
        Return (If(a < 0, "(" & T1(a) & ")", T1(a)))
    End Function
    <Extension()>
    Public Function negbra(ByVal a As Single) As String
        Return (If(a < 0, "(" & T1(a) & ")", T1(a)))
    End Function
    Public Function big(ByVal a As Integer) As String
        Return "<big>" & f(a) & "<\big>"
    End Function
    Public Function big(ByVal a As String) As String
        Return "<big>" & a & "<\big>"
    End Function
    ''' <summary>
    ''' Square roots carry no index, while n above 2 prefixes "&lt;bs&gt;" and n, so root(8, 3)
    ''' gives "&lt;bs&gt;3&lt;root&gt;8&lt;\root&gt;". f marks negative radicands with
    ''' &lt;#minus&gt;.
    ''' </summary>
    <Extension()>
    Public Function root(ByVal a As Integer, Optional ByVal n As Integer = 2) As String
        Dim r = (If(n > 2, "<bs>" & n, ""))
        r &= "<root>" & f(a) & "<\root>"
        Return r
    End Function
    <Extension()>
    Public Function root(ByVal a As Long, Optional ByVal n As Integer = 2) As String
        Dim r = (If(n > 2, "<bs>" & n, ""))
        r &= "<root>" & f(a) & "<\root>"
        Return r
    End Function
    <Extension()>
    Public Function root(ByVal a As Double, Optional ByVal n As Integer = 2) As String
        Dim r = (If(n > 2, "<bs>" & n, ""))
        r &= "<root>" & f(a) & "<\root>"
        Return r
    End Function
    <Extension()>
    Public Function root(ByVal a As String, Optional ByVal n As Integer = 2) As String
        Dim r = (If(n > 2, "<bs>" & n, ""))
        r &= "<root>" & a & "<\root>"
        Return r
    End Function


    ''' <summary>
    ''' Returns the largest entry of L that does not exceed n. For 35 the scan stops at 40 (index
    ''' 14) and returns L(13) = 30. Values of 1000 or more run the loop to completion, leaving i one
    ''' past the top, so L(i − 1) is 1000. The early return for n ≤ 1 keeps i − 1 from being −1.
    ''' </summary>
    <Extension()>
    Public Function PrevNiceDivisor(ByVal n As Integer) As Integer
        If n <= 1 Then Return 1
        Dim i As Integer
        Dim L As Integer() = {1, 2, 3, 4, 5, 6, 8, 10, 12, 15, 20, 24, 25, 30, 40, 50, 60, 80, 100, 120, 150, 200, 240, 250, 300, 400, 500, 600, 800, 1000}
        For i = 0 To L.GetUpperBound(0) ' DON'T use linq because you need to know the upper bound
            If L(i) > n Then Exit For
        Next
        Return L(i - 1)
    End Function
    ''' <summary>
    ''' Collects the divisors of n from 1, or from 2 when trivial is False, up to and including n,
    ''' and picks one at index Ran(1, count) − 1. n = 12 with trivial False gives the candidates 2,
    ''' 3, 4, 6 and 12, while a prime gives only itself.
    ''' </summary>
    <Extension()>
    Public Function RanFactor(ByVal n As Integer, Optional ByVal trivial As Boolean = True) As Integer
        If n <= 1 Then Return 1 ' which seems a v weird thing to do as it is considered a trivial factor
        Dim i As Integer
        Dim Flist As List(Of Integer)
        Flist = New List(Of Integer)
        For i = (If(trivial, 1, 2)) To n
            If n Mod i = 0 Then Flist.Add(i)
        Next
        Return Flist(Ran(1, Flist.Count) - 1)
    End Function

    ''' <summary>
    ''' Works on |n|, and primes above 10 are mapped to 1. Any n up to 20 picks its value through
    ''' GD1 with the key "coprimeto" followed by n, such as "coprimeto9", while larger n return 1.
    ''' With eithersign, the value is multiplied by GD1("+-coprime").
    ''' </summary>
    <Extension()>
    Public Function Coprime(ByVal n As Integer, Optional ByVal eithersign As Boolean = False) As Integer
        Dim L As Integer
        n = Math.Abs(n)
        If (n > 10 And n.IsPrime) Then n = 1

        If n <= 20 Then
            L = GD1("coprimeto" & n.ToString)
        Else
            L = 1
        End If
        If eithersign Then
            L *= GD1("+-coprime")
        End If
        Return L
    End Function
    ''' <summary>
    ''' Adds the decimal digits by repeated Mod 10 and \ 10: 4729 gives 22 and 0 gives 0. For
    ''' negatives, VB's Mod keeps the dividend's sign, so −123 gives −6.
    ''' </summary>
    <Extension()>
    Public Function DigitSum(ByVal n As Long) As Integer
        Dim ans As Integer = 0
        Do
            ans += n Mod 10 : n = n \ 10
        Loop Until n = 0
        Return ans
    End Function
    ''' <summary>
    ''' Alternating digit sum starting from the units digit, returned as an absolute value; a number
    ''' is divisible by 11 exactly when this sum is. For 918082: 2 − 8 + 0 − 8 + 1 − 9 = −22, which
    ''' gives 22.
    ''' </summary>
    <Extension()>
    Public Function AltDigitSum(ByVal n As Long) As Integer
        Dim ans As Integer = 0, p As Integer = 1
        Do
            ans += (n Mod 10) * p : n = n \ 10 : p = -p
        Loop Until n = 0
        Return Math.Abs(ans)
    End Function
    ''' <summary>
    ''' Words are given only for 0 to 10 inclusive, and other numbers come back as digits through
    ''' the implicit conversion of n to String. CapFlag upper-cases the first letter, so 3 gives
    ''' "Three".
    ''' </summary>
    <Extension()>
    Public Function ToCardinal(ByVal n As Integer, Optional ByVal CapFlag As Boolean = False) As String
        If n.Between(0, 10) Then
            Dim ar = {"zero", "one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten"}
            ToCardinal = ar(n)
            If CapFlag Then ToCardinal = ToCardinal.Substring(0, 1).ToUpper & ToCardinal.Substring(1)
        Else
            Return n
        End If
    End Function
    ''' <summary>
    ''' Same range and fallback: 2 gives "second" and 11 gives "11".
    ''' </summary>
    <Extension()>
    Public Function ToOrdinal(ByVal n As Integer, Optional ByVal CapFlag As Boolean = False) As String
        If n.Between(0, 10) Then
            Dim ar = {"zeroth", "first", "second", "third", "fourth", "fifth", "sixth", "seventh", "eighth", "ninth", "tenth"}
            ToOrdinal = ar(n)
            If CapFlag Then ToOrdinal = ToOrdinal.Substring(0, 1).ToUpper & ToOrdinal.Substring(1)
        Else
            Return n
        End If
    End Function
    ''' <summary>
    ''' Index n names the fraction 1/n in words, with 0 as "none" and 1 as "all". Outside 0 to 10
    ''' the number itself is returned.
    ''' </summary>
    <Extension()>
    Public Function ToFractional(ByVal n As Integer, Optional ByVal CapFlag As Boolean = False) As String
        If n.Between(0, 10) Then
            Dim ar = {"none", "all", "half", "a third", "a quarter", "a fifth", "a sixth", "a seventh", "an eighth", "a ninth", "a tenth"}
            ToFractional = ar(n)
            If CapFlag Then ToFractional = ToFractional.Substring(0, 1).ToUpper & ToFractional.Substring(1)
        Else
            Return n
        End If
    End Function
    ''' <summary>
    ''' Index n gives "n times" in words, with 2 as "twice" and 0 and 1 as "none of" and "all of".
    ''' </summary>
    <Extension()>
    Public Function ToMultiple(ByVal n As Integer, Optional ByVal CapFlag As Boolean = False) As String
        If n.Between(0, 10) Then
            Dim ar = {"none of", "all of", "twice", "three times", "four times", "five times", "six times", "seven times", "eight times", "nine times", "ten times"}
            ToMultiple = ar(n)
            If CapFlag Then ToMultiple = ToMultiple.Substring(0, 1).ToUpper & ToMultiple.Substring(1)
        Else
            Return n
        End If
    End Function

    ' Cube root that also works for negative numbers, where Math.Pow(x, 1/3) gives NaN
    <Extension()>
    Public Function cbrt(ByVal x As Double) As Double
        ' Math.Sign gives 0 for 0, so cbrt(0) is 0, and cbrt(−8) is the negative of 8^(1/3), about
        ' −2.
        Return Math.Sign(x) * Math.Pow(Math.Abs(x), 1 / 3)
    End Function
End Module
