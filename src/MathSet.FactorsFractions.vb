' Generates worksheet questions and answers on factors, divisibility tests, cancelling fractions
' and fraction arithmetic, writing into the shared q and an arrays at row qq. Each routine loops
' n1 from 1 to qsect, calls GetQ(n1) and then tests wr to choose a variant. q(qq, 0) holds the
' section heading, q(qq, n1) the question text followed by AnsSpace padding, and an(qq, n1) the
' answer or worked solution. Inputs come from random helpers such as GD, GD1, GDfraction and Ran,
' and are often built from the intended answer so that it comes out exact. In fractions, a wr
' above 40 reuses variant wr - 40 as a "show that" statement ending in the computed result.
Partial Module MathSet





    ''' <summary>
    ''' Builds factor, prime-factor, HCF, LCM and divisibility questions from independent If blocks,
    ''' so a wr that matches no block leaves that question untouched.
    ''' </summary>
    Sub factors()
        Dim n1 As Integer, n2 As Integer, a As Integer
        Dim n6 As Integer, ch As String()

        For n1 = 1 To qsect
            GetQ(n1)
            If wr = 1 Then
                ' Variants 1 and 2 show one number a and put either its factor list or its prime
                ' factors, joined by times signs, in the answer.
                q(qq, 0) = TxListAllFactors
                a = CInt(GD1("richcomposite100"))
                q(qq, n1) = CStr(a)
                an(qq, n1) = String.Join(", ", AllFactors(a))
                q(qq, n1) += AnsSpace(mpAnswerOptions.mp6lineLong, True)
            End If

            If wr = 2 Then
                q(qq, 0) = TxWriteAsProductOfPrimeFactors
                a = CInt(GD1("richcomposite100"))
                q(qq, n1) = CStr(a)
                an(qq, n1) = String.Join(" <#times> ", PrimeFactors(a))
                q(qq, n1) += AnsSpace(mpAnswerOptions.mp6lineLong, True)
            End If

            If wr = 3 Then
                q(qq, 0) = TxFindHCF
                a = CInt(GD1("richcomposite50"))
                ch = GD("coprime2-10")
                ' Both numbers are a times a pair from the coprime list, so when the pair shares
                ' no factor the HCF is exactly a; a = 12 with 3 and 5 gives 36 and 60, HCF 12.
                n6 = a * CInt(ch(0)) : n2 = a * CInt(ch(1))
                q(qq, n1) = CStr(n6) & " and " & CStr(n2)
                an(qq, n1) = CStr(a)
                q(qq, n1) += AnsSpace(mpAnswerOptions.mp8lineMedium, True)
            End If

            If wr = 4 Then
                q(qq, 0) = TxFindLCM
                a = CInt(GD1("nice2-20"))
                ch = GD("coprime2-6")
                n6 = a * CInt(ch(0)) : n2 = a * CInt(ch(1))
                q(qq, n1) = CStr(n6) & " and " & CStr(n2)
                ' With a coprime pair x and y the LCM is a*x*y, computed as n6 times n2/a; n2 is a
                ' multiple of a, so the Double division is exact, e.g. a = 6 with 2 and 5 gives 12
                ' and 30, answer 12 * 5 = 60.
                an(qq, n1) = CStr(n6 * (n2 / a))
                q(qq, n1) += AnsSpace(mpAnswerOptions.mp8lineMedium, True)
            End If

            If wr.Between(11, 30) Then
                ' ZZ decides whether the number shown is divisible; each branch rounds ig down to
                ' a multiple of div and, for the not-divisible case, adds an offset that is never
                ' a multiple of div.
                Dim ZZ As Boolean = (GD1("+-b") = "1")
                ' Rounding down by at most 24 and adding at most 20 keeps ig between 100001 and
                ' 999995 when Ran stays within its bounds, so the number always has six digits.
                Dim ig As Long = Ran(100025, 999975)
                Dim div As Integer
                Dim sMsg As String = ""

                If wr = 11 Then
                    ' ig - ig Mod k is the largest multiple of k not above ig; 123457 becomes
                    ' 123456 for k = 2.
                    ig = ig - ig Mod 2
                    div = 2
                    If ZZ = False Then
                        ig += 1
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 2: final digit is not even.", ig)
                    Else
                        sMsg = String.Format("{0} is divisible by 2: final digit is even.", ig)
                    End If
                End If

                If wr = 12 Then
                    ig = ig - ig Mod 3
                    div = 3
                    If ZZ = False Then
                        ig = ig + Ran(1, 2)
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 3: digit sum {1} is not a multiple of 3.", ig, DigitSum(ig))
                    Else
                        sMsg = String.Format("{0} is divisible by 3: digit sum {1} is a multiple of 3.", ig, DigitSum(ig))
                    End If
                End If

                If wr = 13 Then
                    ig = ig - ig Mod 4
                    div = 4
                    If ZZ = False Then
                        ' Adding 2 keeps the number even but leaves remainder 2 mod 4, so only the
                        ' last-two-digits test fails; 123456 becomes 123458, ending in 58.
                        ig += 2
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 4: final two digits are not divisible by 4.", ig)
                    Else
                        sMsg = String.Format("{0} is divisible by 4: final two digits are divisible by 4.", ig)
                    End If
                End If

                If wr = 14 Then
                    ig = ig - ig Mod 5
                    div = 5
                    If ZZ = False Then
                        ig = ig + Ran(1, 4)
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 5: final digit is not 0 or 5.", ig)
                    Else
                        sMsg = String.Format("{0} is divisible by 5: final digit is 0 or 5.", ig)

                    End If
                End If

                If wr = 15 Then
                    ig = ig - ig Mod 6
                    div = 6
                    If ZZ = False Then
                        ' Offsets of 2 or 4 keep the number even, so the failure comes only from
                        ' the digit sum, which then leaves remainder 2 or 1 mod 3.
                        ig = ig + Ran(1, 2) * 2
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 6: digit sum {1} is not a multiple of 3 (or not even).", ig, DigitSum(ig))
                    Else
                        sMsg = String.Format("{0} is divisible by 6: digit sum {1} is a multiple of 3 <bb>and<nn> the final digit is even.", ig, DigitSum(ig))
                    End If
                End If

                If wr = 17 Then
                    ig = ig - ig Mod 8
                    div = 8
                    If ZZ = False Then
                        ' Even offsets of 2, 4 or 6 keep divisibility by 2 while breaking
                        ' divisibility by 8.
                        ig = ig + Ran(1, 3) * 2
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 8: final three digits are not divisible by 8.", ig)
                    Else
                        sMsg = String.Format("{0} is divisible by 8: final three digits are divisible by 8.", ig)
                    End If
                End If

                If wr = 18 Then
                    ig = ig - ig Mod 9
                    div = 9
                    If ZZ = False Then
                        ig = ig + Ran(1, 8)
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 9: digit sum {1} is not a multiple of 9.", ig, DigitSum(ig))
                    Else
                        sMsg = String.Format("{0} is divisible by 9: digit sum {1} is a multiple of 9.", ig, DigitSum(ig))
                    End If
                End If

                If wr = 19 Then
                    ig = ig - ig Mod 10
                    div = 10
                    If ZZ = False Then
                        ig = ig + Ran(1, 9)
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 10: final digit is not 0.", ig)
                    Else
                        sMsg = String.Format("{0} is divisible by 10: final digit is 0.", ig)
                    End If
                End If

                If wr = 20 Then
                    ig = ig - ig Mod 11
                    div = 11
                    If ZZ = False Then
                        ' Offsets 1 to 10 give a remainder of 1 to 10 mod 11, so the number is
                        ' never a multiple of 11.
                        ig = ig + Ran(1, 10)
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 11: alternating digit sum {1} is not a multiple of 11.", ig, AltDigitSum(ig))
                    Else
                        sMsg = String.Format("{0} is divisible by 11: alternating digit sum {1} is a multiple of 11.", ig, AltDigitSum(ig))
                    End If
                End If

                If wr = 21 Then
                    ig = ig - ig Mod 12
                    div = 12
                    If ZZ = False Then
                        ' Adding 4 or 8 keeps the number a multiple of 4, so only the digit-sum
                        ' part of the test fails, as the message says.
                        ig = ig + Ran(1, 2) * 4
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 12: digit sum {1} is not a multiple of 3 (or not <#divide> by 4).", ig, DigitSum(ig))
                    Else
                        sMsg = String.Format("{0} is divisible by 12: digit sum {1} is a multiple of 3 <bb>and<nn> the final two digits <#divide> by 4.", ig, DigitSum(ig))
                    End If
                End If

                If wr = 22 Then
                    ig = ig - ig Mod 15
                    div = 15
                    If ZZ = False Then
                        ' Adding 5 or 10 keeps a final digit of 0 or 5, leaving the digit-sum test
                        ' as the one that fails.
                        ig = ig + Ran(1, 2) * 5
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 15: digit sum {1} is not a multiple of 3 (or not <#divide> by 5).", ig, DigitSum(ig))
                    Else
                        sMsg = String.Format("{0} is divisible by 15: digit sum {1} is a multiple of 3 <bb>and<nn> the final digit is 0 or 5.", ig, DigitSum(ig))
                    End If
                End If

                If wr = 23 Then
                    ig = ig - ig Mod 18
                    div = 18
                    If ZZ = False Then
                        ' Even offsets 2 to 16 keep the number even and leave a remainder of 1 to
                        ' 8 mod 9, so only the digit-sum test fails.
                        ig = ig + Ran(1, 8) * 2
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 18: digit sum {1} is not a multiple of 9 (or not even).", ig, DigitSum(ig))
                    Else
                        sMsg = String.Format("{0} is divisible by 18: digit sum {1} is a multiple of 9 <bb>and<nn> the final digit is even.", ig, DigitSum(ig))
                    End If
                End If

                If wr = 24 Then
                    ig = ig - ig Mod 25
                    div = 25
                    If ZZ = False Then
                        ' Offsets of 5 to 20 in steps of 5 keep a final 0 or 5 but never make the
                        ' last two digits a multiple of 25.
                        ig = ig + Ran(1, 4) * 5
                        sMsg = String.Format("{0} is <bb>not<nn> divisible by 25: final two digits are not divisible by 25.", ig)
                    Else
                        sMsg = String.Format("{0} is divisible by 25: final two digits are divisible by 25.", ig)
                    End If
                End If

                ' All divisibility variants share this heading and question shape; only ig, div
                ' and the explanation in sMsg differ.
                q(qq, 0) = "Use divisibility tests to answer the following:"
                q(qq, n1) = String.Format("Is {0} divisible by {1} with no remainder?", ig, div) + AnsSpace(mpAnswerOptions.mp4lineLong, True)
                an(qq, n1) = sMsg
            End If

        Next n1
    End Sub

    Sub cancelfractions()
        Dim f As XFraction = New XFraction(1, 1), f2 As XFraction = New XFraction(1, 1), a As Integer

        For n1 = 1 To qsect
            GetQ(n1)
            If wr = 1 Then
                ' a is the pick plus 1 (plus 5 in variant 2), converted with CInt, and is the
                ' scale factor passed to Equiv.
                f = GDfraction("coprime10") : a = CInt(GD1("ran1-4") + 1)
            End If

            If wr = 2 Then
                f = GDfraction("coprime10") : a = CInt(GD1("ran1-5") + 5)
            End If

            If wr = 3 Then
                f = GDfraction("coprime20") : a = CInt(GD1("ran1-4") + 1)
            End If

            If wr.Between(1, 3) Then 'coprime, no negs
                q(qq, 0) = TxCancelDownFraction
                ' The swap puts the smaller number on top so the question and answer are proper
                ' fractions.
                If f.n > f.d Then Swap(f.n, f.d)
                f2 = f.Equiv(a)
                ' The scaled fraction f2 is the question and the starting fraction f is the
                ' expected answer.
                q(qq, n1) = f2.ToString
                an(qq, n1) = f.ToString
                q(qq, n1) += AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
            End If

            If wr = 11 Then
                q(qq, 0) = TxFillInMissingNumber
                f = GDfraction("coprime10")
                    If f.n > f.d Then Swap(f.n, f.d)
                a = CInt(GD1("ran1-9") + 1)
                f2 = f.Equiv(a)
                ' The unknown numerator shows as "?" only when optWorkingSpace is zero or less and
                ' is blank otherwise; the answer is the whole of f2.
                q(qq, n1) = FractBig(f.n, f.d) & Eq & FractBig(If(optWorkingSpace <= 0, "?", " "), f2.d)
                an(qq, n1) = f2.ToString

            End If

            If wr.Between(21, 22) Then 'Convert top heavy fractions to mixed numbers and vice versa
                q(qq, 0) = TxConvertFractions
                f = GDfraction("coprime10") : a = CInt(GD1("ran1-10"))
                ' Adding a whole multiples of the denominator makes f top-heavy with whole part a;
                ' 2/3 with a = 4 becomes 14/3, which is 4 2/3.
                f.n += a * f.d
                ' Variant 21 shows the top-heavy form and expects the ToString(True) form; variant
                ' 22 swaps question and answer.
                If wr = 21 Then
                    q(qq, n1) = f.ToString & TxToMixed
                    an(qq, n1) = f.ToString(True)
                Else
                    q(qq, n1) = f.ToString(True) & TxToTopHeavy
                    an(qq, n1) = f.ToString
                End If
                q(qq, n1) += AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Each branch picks operands under limits on the numerators, keeps the result in f3 and uses
    ''' the matching Working method's text as the answer.
    ''' </summary>
    Sub fractions()
        Dim ZZ As Boolean, ch As String()
        Dim f As XFraction = New XFraction(1, 1), f2 As XFraction = New XFraction(1, 1), f3 As XFraction = New XFraction(1, 1)

        ' The heading is set once before the loop and is shared by every question in the section.
        q(qq, 0) = "Work out the following, showing your method and simplifying your answer:"

        For n1 = 1 To qsect
            GetQ(n1)

            ' wr is reduced in place, so the variant tests below see 1 to 26 and only ZZ remembers
            ' the show-that form.
            If wr > 40 Then
                ZZ = True : wr -= 40
            Else
                ZZ = False
            End If

            If wr = 1 Or wr = 2 Then 'Addition and subtraction +ve common denominators
                f.d = GD1("prime4-100") : f2.d = f.d
                ' Capping the first numerator at half the denominator leaves room for the second;
                ' with d = 7 it is 1 to 3.
                f.n = Ran(1, CInt((f.d - 1) / 2))
                If wr = 1 Then
                    'Avoid an answer of 1:
                    f2.n = Ran(1, CInt(f.d - f.n - 1))
                Else
                    f2.n = RanX(1, CInt(f.d - f.n), CInt(f.n))
                End If
                ' Flip0101 randomises which numerator comes first in the sum.
                If wr = 1 Then
                    If Flip0101() Then Swap(f.n, f2.n)
                    f3 = f + f2
                    q(qq, n1) = f.ToString & Plus & f2.ToString
                    an(qq, n1) = XFraction.AddWorking(f, f2)
                Else
                    ' The denominators are equal, so comparing numerators is enough to put the
                    ' larger fraction first and keep the difference non-negative.
                    If f.n < f2.n Then Swap(f, f2)
                    f3 = f - f2
                    q(qq, n1) = f.ToString & Minus & f2.ToString
                    an(qq, n1) = XFraction.SubtractWorking(f, f2)
                End If
            End If

            If wr = 3 Or wr = 4 Then 'Addition and subtraction, one denominator a multiple of the other
                f.d = GD1("ran1-9") + 1
                f.n = GetCoprime(1, CInt(f.d - 1), CInt(f.d)) : f2.d = f.d * (GD1("ran1-4") + 1)

                If wr = 3 Then
                    ' The bound is f2.d - 1 minus f rewritten over f2.d, which keeps the sum below
                    ' 1; f = 2/3 and f2.d = 12 give 12 - 1 - 8 = 3, so the sum is at most 11/12.
                    f2.n = GetCoprime(1, CInt(f2.d - 1 - (f.n * f2.d / f.d)), CInt(f2.d))
                    If Flip0101() Then Swap(f, f2)
                    f3 = f + f2
                    q(qq, n1) = f.ToString & Plus & f2.ToString
                    an(qq, n1) = XFraction.AddWorking(f, f2)
                Else
                    f2.n = GetCoprime(1, CInt(f2.d - 1), CInt(f2.d))
                    ' Cross-multiplying compares the fractions without division; swapping when f2
                    ' is larger keeps the difference non-negative, and the later subtraction
                    ' variants use the same test.
                    If f2.n * f.d > f.n * f2.d Then Swap(f, f2)
                    f3 = f - f2
                    q(qq, n1) = f.ToString & Minus & f2.ToString
                    an(qq, n1) = XFraction.SubtractWorking(f, f2)
                End If

            End If

            If wr = 5 Or wr = 6 Then 'Addition and subtraction coprime unlike denominators
                ch = GD("denompair10")
                f.d = ch(0) : f2.d = ch(1)
                If wr = 5 Then
                    f2.n = GetCoprime(1, CInt(f2.d - 1), CInt(f2.d))
                    ' f.n is capped at Int((1 - f2) * f.d), so f is at most 1 - f2 and the sum
                    ' cannot exceed 1; f2 = 3/5 and f.d = 4 give Int(1.6) = 1, so f.n can only be
                    ' 1, giving 1/4 + 3/5 = 17/20.
                    f.n = GetCoprime(1, CInt(Int((1 - f2.n / f2.d) * f.d)), CInt(f.d))
                    If CInt(GD1("50-50")) = 1 Then Swap(f, f2)
                    f3 = f + f2
                    q(qq, n1) = f.ToString & Plus & f2.ToString
                    an(qq, n1) = XFraction.AddWorking(f, f2)
                Else
                    f.n = GetCoprime(1, CInt(f.d - 1), CInt(f.d))
                    f2.n = GetCoprime(1, CInt(f2.d - 1), CInt(f2.d))
                    If f2.n * f.d > f.n * f2.d Then Swap(f, f2)
                    f3 = f - f2
                    q(qq, n1) = f.ToString & Minus & f2.ToString
                    an(qq, n1) = XFraction.SubtractWorking(f, f2)
                End If
            End If

            If wr = 13 Or wr = 14 Then 'Addition and subtraction of mixed numbers, one denominator a multiple of the other

                f.d = GD1("ran1-9") + 1
                f.n = GetCoprime(1, CInt(f.d - 1), CInt(f.d))
                f2.d = f.d * (GD1("ran1-4") + 1)
                ' Adding a multiple of the denominator adds whole units, turning f into a mixed
                ' number; 2/3 with 2 units becomes 8/3.
                f.n += f.d * rand(1, 4, "")
                If wr = 13 Then
                    f2.n = GetCoprime(1, CInt(f2.d - 1), CInt(f2.d)) + f2.d * rand(1, 4, "")
                        If Flip0101() Then Swap(f, f2)
                    f3 = f + f2
                    q(qq, n1) = f.ToString(True) & Plus & f2.ToString(True)
                    an(qq, n1) = XFraction.AddWorking(f, f2)
                Else
                    f2.n = GetCoprime(1, CInt(f2.d - 1), CInt(f2.d)) + f2.d * rand(1, 4, "")
                    If f2.n * f.d > f.n * f2.d Then Swap(f, f2)
                    f3 = f - f2
                    q(qq, n1) = f.ToString(True) & Minus & f2.ToString(True)
                    an(qq, n1) = XFraction.SubtractWorking(f, f2)
                End If

            End If

            If wr = 15 Or wr = 16 Then 'Addition and subtraction of mixed numbers, unlike denominators
                ch = GD("denompair10")
                f.d = ch(0) : f2.d = ch(1)
                If wr = 15 Then
                    f.n = GetCoprime(1, CInt(f.d - 1), CInt(f.d)) + f.d * rand(1, 4, "")
                    f2.n = GetCoprime(1, CInt(f2.d - 1), CInt(f2.d)) + f2.d * rand(1, 4, "")
                    If CInt(GD1("50-50")) = 1 Then Swap(f, f2)
                    f3 = f + f2
                    q(qq, n1) = f.ToString(True) & Plus & f2.ToString(True)
                    an(qq, n1) = XFraction.AddWorking(f, f2)
                Else
                    f.n = GetCoprime(1, CInt(f.d - 1), CInt(f.d)) + f.d * rand(1, 4, "")
                    f2.n = GetCoprime(1, CInt(f2.d - 1), CInt(f2.d)) + f2.d * rand(1, 4, "")
                    If f2.n * f.d > f.n * f2.d Then Swap(f, f2)
                    f3 = f - f2
                    q(qq, n1) = f.ToString(True) & Minus & f2.ToString(True)
                    an(qq, n1) = XFraction.SubtractWorking(f, f2)
                End If
            End If

            If wr = 21 Or wr = 22 Then
                ' f3 is set here and again inside each branch; the branch value is the one the
                ' show-that step uses.
                f = GDfraction("coprime10") : f2 = GDfraction("coprime10") : f3 = f * f2
                If wr = 21 Then 'Multiplication +ve
                    f3 = f * f2
                    q(qq, n1) = f.ToString & " <#times> " & f2.ToString
                    an(qq, n1) = XFraction.MultiplyWorking(f, f2)
                Else
                    ' After the swap the first fraction is never larger than the second, so the
                    ' smaller fraction is divided by the larger.
                    If f2.n * f.d < f.n * f2.d Then Swap(f, f2)
                    f3 = f / f2
                    q(qq, n1) = f.ToString & Divide & f2.ToString
                    an(qq, n1) = XFraction.DivideWorking(f, f2)
                End If

            End If

            If wr.Between(23, 26) Then
                f = GDfraction("coprime2-10") : f2 = GDfraction("coprime2-10")
                ' Variants 25 and 26 apply Flip to both fractions; 23 and 24 apply it to just one,
                ' chosen by Flip0101.
                If wr >= 25 Then
                    f = f.Flip : f2 = f2.Flip
                Else
                    If Flip0101() Then f = f.Flip Else f2 = f2.Flip
                End If
                f3 = f * f2

                If wr = 23 Or wr = 25 Then 'Multiplication coprime mixed
                    f3 = f * f2
                    q(qq, n1) = f.ToString(True) & " <#times> " & f2.ToString(True)
                    an(qq, n1) = XFraction.MultiplyWorking(f, f2)
                Else
                    f3 = f / f2
                    q(qq, n1) = f.ToString(True) & Divide & f2.ToString(True)
                    an(qq, n1) = XFraction.DivideWorking(f, f2)
                End If
            End If

            ' f3 holds the result from whichever branch ran, so the statement shows the question
            ' equal to that result in mixed form.
            If ZZ Then ' Work backwards
                q(qq, n1) = "Show that " & q(qq, n1) & Eq & f3.ToString(True)
            End If

            ' The answer space is appended after the show-that rewrite so that it follows the
            ' whole statement, not the text before the equals sign.
            q(qq, n1) += AnsSpace(mpAnswerOptions.mp4lineMedium, True)
        Next n1
    End Sub

    End Module
