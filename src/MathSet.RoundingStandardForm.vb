' Builds two sets of practice questions: one on decimal places, significant figures and rounding,
' and one on standard form. Each routine loops over the questions of a section, calls GetQ(n), and
' then branches on wr to pick a question type. The heading goes in q(qq, 0), the question text in
' q(qq, n) and the expected answer in an(qq, n). Random digits and exponents are turned into
' display strings through the ModNumeric helpers.
Option Strict Off
Option Explicit On

Partial Module MathSet

    '**** 11 number and algebra ****
    Public Sub dpsf()
        Dim dp, sn, bn, mt, n, i As Integer
        Dim sf As ModNumeric.StdForm
        Dim vstr As String
        Dim w As Double

        ' Each pass calls GetQ(n) before any branch reads wr or qq.
        For n = 1 To qsect
            Call GetQ(n)

            'decimal
            If wr = 1 Then
                q(qq, 0) = "How many decimal places?"
                dp = GD1("ran1-5")
                ' The first digit comes from 1 to 9, any middle digits from 0 to 9, and the last
                ' from 1 to 9. Neither end is zero, so when dp is 2 or more the string holds
                ' exactly dp digits that all count.
                vstr = CStr(ModNumeric.Ran(1, 9))
                If dp > 2 Then
                    For i = 1 To dp - 2
                        vstr += CStr(ModNumeric.Ran(0, 9))
                    Next i
                End If
                If dp > 1 Then vstr += CStr(ModNumeric.Ran(1, 9))
                sn = GD1("50-50")
                ' Placing the point before the digits adds mt leading zeros. For example, "374"
                ' with mt = 2 becomes "0.00374", and dp becomes 3 + 2 = 5. A single digit always
                ' takes this branch, because the other branch needs at least one digit after the
                ' point.
                If sn = 1 Or dp = 1 Then
                    mt = Ran(0, 3)
                    dp += mt
                    vstr = "0." & New String("0"c, mt) & vstr
                Else
                    ' Putting bn digits before the point leaves dp - bn decimal places. For
                    ' example, "374" with bn = 1 gives "3.74", which has 2 places.
                    bn = Ran(1, dp - 1)
                    dp -= bn
                    vstr = Left(vstr, bn) & "." & Mid(vstr, bn + 1)
                End If
                q(qq, n) = vstr & AnsSpace(mpAnswerOptions.mpShortAnswer, False)
                an(qq, n) = CStr(dp) & " decimal place" & If(dp <> 1, "s", "")
            End If

            'significant figures
            If wr = 2 Then
                q(qq, 0) = "How many significant figures?"
                dp = GD1("ran1-5")
                vstr = CStr(ModNumeric.Ran(1, 9))
                If dp > 2 Then
                    For i = 1 To dp - 2
                        vstr += CStr(ModNumeric.Ran(0, 9))
                    Next i
                End If
                If dp > 1 Then vstr += CStr(ModNumeric.Ran(1, 9))

                ' The digit string is reused as the mantissa. Because its first and last digits
                ' are non-zero, the answer is dp whatever exponent is shown.
                sf.mantissa = CDec(Val(vstr))
                sf.exponent = CInt(GD1("ran1-12") - 6)
                q(qq, n) = ModNumeric.StdFormDisplayN(sf) & AnsSpace(mpAnswerOptions.mpShortAnswer, False)
                an(qq, n) = CStr(dp) & " sig fig" & If(dp <> 1, "s", "")
            End If

            'rounding
            If wr = 11 Then
                q(qq, 0) = "Round to the required accuracy:"
                dp = GD1("ran1-5")

                ' The value is rounded to 2 to 4 more places than asked for, so the question
                ' always carries digits to remove. Math.Round uses banker's rounding here, while
                ' the answer comes from DpRound.
                w = Math.Round(RandomClass.NextDouble * (10 ^ (GD1("ran1-5") - 1)), dp + Ran(2, 4))
                q(qq, n) = w & " to " & dp & " d.p." & AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
                an(qq, n) = ModNumeric.DpRound(w, dp)
            End If
            If wr = 12 Then
                q(qq, 0) = "Round to the required accuracy:"
                dp = GD1("ran1-5")
                ' The same idea applies to significant figures. The value is first cut to more
                ' figures than the target, and the answer is produced by ModNumeric.SfRound.
                w = SfRound(RandomClass.NextDouble * (10 ^ (GD1("ran1-7") - 3)), dp + Ran(2, 4))
                q(qq, n) = w & " to " & dp & " s.f." & AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
                an(qq, n) = ModNumeric.SfRound(w, dp)
            End If

        Next n
    End Sub

    'Standard Form
    Public Sub standardform()
        Dim brack, jj, sf As ModNumeric.StdForm
        Dim n, qindex As Integer
        Dim xyz As String()
        For n = 1 To qsect
            Call GetQ(n)
            If wr = 1 Then ' "is x = y valid standard form"
                q(qq, 0) = "Is each number written in standard form? (True/False):"
                qindex = GD1("ran1-10")
                ' Only qindex above 5 builds a valid form. Values 1 to 5 each break one rule, so
                ' the share of True answers depends on the range of qindex. The ranges for 1, 3 and
                ' above 5 stop short of the next whole number, so rounding never lifts 0.96 to 1 or
                ' 9.96 to 10, nor makes a fractional exponent whole.
                If qindex = 1 Then ' 0-1e100
                    ' Each false form below keeps the otherwise valid pattern and changes only the
                    ' part named in its comment.
                    q(qq, n) = CStr(Math.Round(RandomClass.NextDouble * 0.8 + 0.1, Ran(1, 4))) & "<#times>10<" & Ran(-100, 100) & ">"
                    an(qq, n) = "False"
                End If
                If qindex = 2 Then ' 10-99e
                    q(qq, n) = CStr(Math.Round(RandomClass.NextDouble * 90 + 10, Ran(0, 4))) & "<#times>10<" & Ran(-100, 100) & ">"
                    an(qq, n) = "False"
                End If
                If qindex = 3 Then ' non-integer exponent
                    q(qq, n) = CStr(Math.Round(RandomClass.NextDouble * 9 + 1, Ran(0, 4))) & "<#times>10<" & Ran(-100, 100) + Math.Round(RandomClass.NextDouble * 0.8 + 0.1, Ran(1, 3)) & ">"
                    an(qq, n) = "False"
                End If
                If qindex = 4 Then ' with non ^ 10 exponent
                    q(qq, n) = CStr(Math.Round(RandomClass.NextDouble * 9 + 1, Ran(0, 4))) & "<#times>" & CStr(RanX(2, 20, 10)) & "<" & Ran(-100, 100) & ">"
                    an(qq, n) = "False"
                End If
                If qindex = 5 Then ' with no base10
                    q(qq, n) = CStr(Math.Round(RandomClass.NextDouble * 9 + 1, Ran(0, 4))) & "<" & Ran(-100, 100) & ">"
                    an(qq, n) = "False"
                End If
                If qindex > 5 Then
                    q(qq, n) = CStr(Math.Round(RandomClass.NextDouble * 8 + 1, Ran(0, 4))) & "<#times>10<" & Ran(-100, 100) & ">"
                    an(qq, n) = "True"
                End If
                ' The answer space is appended after the branch, so every qindex value gets the
                ' same spacing.
                q(qq, n) = q(qq, n) & AnsSpace(mpAnswerOptions.mpMediumAnswer, False)
            End If
            If wr = 2 Or wr = 4 Then ' write normal
                q(qq, 0) = "Write as a normal number:"
                ' The mantissa is an integer whose digit count depends on GD1("ran1-5"). The
                ' result is passed through StdFormStrip before the exponent is set.
                jj.mantissa = Int((RandomClass.NextDouble * 9 + 1) * 10 ^ (GD1("ran1-5") - 1))
                jj = ModNumeric.StdFormStrip(jj)
                If wr = 2 Then
                    jj.exponent = rand(0, 6, "sf1")
                Else
                    jj.exponent = 0 - rand(1, 6, "sf2")
                End If
                ' wr 2 and 4 show the standard form and expect the normal number. Types 3 and 5
                ' below swap the two display calls.
                q(qq, n) = ModNumeric.StdFormDisplayS(jj)
                an(qq, n) = ModNumeric.StdFormDisplayN(jj)
                q(qq, n) = q(qq, n) & AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
            End If
            If wr = 3 Or wr = 5 Then
                q(qq, 0) = "Write the following in standard form:"
                jj.mantissa = Int((RandomClass.NextDouble * 9 + 1) * 10 ^ (GD1("ran1-5") - 1))
                jj = ModNumeric.StdFormStrip(jj)
                If wr = 3 Then
                    jj.exponent = rand(0, 6, "sf1")
                Else
                    jj.exponent = 0 - rand(1, 6, "sf2")
                End If
                an(qq, n) = ModNumeric.StdFormDisplayS(jj)
                q(qq, n) = ModNumeric.StdFormDisplayN(jj)
                q(qq, n) = q(qq, n) & AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
            End If
            ' This heading is set for every wr of 11 or more, including values that no branch
            ' below handles.
            If wr >= 11 Then q(qq, 0) = "Calculate the following, giving your answer in standard form:"
            If wr = 11 Or wr = 12 Then
                xyz = GD("pair2-9")
                jj.mantissa = CDec(xyz(0))
                brack.mantissa = CDec(xyz(1))
                xyz = GD("+-0pair1-10")
                jj.exponent = CShort(xyz(0))
                brack.exponent = CShort(xyz(1))
                ' Division questions are built from a product. The shown dividend is sf = jj ×
                ' brack, so dividing by brack gives back jj exactly as stored.
                sf = ModNumeric.StdFormMult(jj, brack) ' in this case the answer is actually sf
                sf = ModNumeric.StdFormStrip(sf)
                If wr = 11 Then
                    q(qq, n) = ModNumeric.StdFormDisplayS(jj) & " <#times> " & ModNumeric.StdFormDisplayS(brack)
                    an(qq, n) = ModNumeric.StdFormDisplayS(sf)
                End If
                If wr = 12 Then
                    q(qq, n) = ModNumeric.StdFormDisplayS(sf) & Divide & ModNumeric.StdFormDisplayS(brack)
                    an(qq, n) = ModNumeric.StdFormDisplayS(jj)
                End If
                q(qq, n) = q(qq, n) & AnsSpace(mpAnswerOptions.mp4lineMedium, True)
            End If
            If wr = 13 Or wr = 14 Then
                jj.mantissa = CDec(GD1("mantissa2"))
                brack.mantissa = CDec(GD1("mantissa2"))
                jj.exponent = CInt(GD1("+-0ran1-10"))
                ' brack's exponent is derived from jj's, so the two terms stay within a few powers
                ' of ten of each other and the sum or difference keeps visible digits from both.
                brack.exponent = jj.exponent + GD1("ran1-5") - 3
                If wr = 13 Then ' add
                    sf = ModNumeric.StdFormAdd(jj, brack)

                    q(qq, n) = ModNumeric.StdFormDisplayS(jj) & Plus & ModNumeric.StdFormDisplayS(brack)
                    an(qq, n) = ModNumeric.StdFormDisplayS(sf)
                End If
                If wr = 14 Then 'subt
                    ' The values are compared through their normal-number strings converted to
                    ' Single. If brack is larger, the two are swapped using sf as a temporary, so
                    ' the question always subtracts the smaller from the larger. Equal values are
                    ' not swapped. sf is overwritten right after, so its use as a temporary leaves
                    ' nothing behind.
                    If CSng(ModNumeric.StdFormDisplayN(brack)) > CSng(ModNumeric.StdFormDisplayN(jj)) Then
                        sf = jj
                        jj = brack
                        brack = sf
                    End If
                    sf = ModNumeric.StdFormSub(jj, brack)
                    q(qq, n) = ModNumeric.StdFormDisplayS(jj) & Minus & ModNumeric.StdFormDisplayS(brack)
                    an(qq, n) = ModNumeric.StdFormDisplayS(sf)
                End If
                ' Types 13 and 14 share this answer space; types 11 and 12 append theirs in their
                ' own branch.
                q(qq, n) = q(qq, n) & AnsSpace(mpAnswerOptions.mp4lineMedium, True)
            End If
        Next n
    End Sub


End Module
