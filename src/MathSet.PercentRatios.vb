' Builds randomised worksheet questions on percentages, fractions, decimals and ratios. Each
' public routine loops qseq from 1 to qsect and calls GetQ(qseq) first; the value of wr then
' chooses which variant is generated. Each variant writes a heading into q(qq, 0), the question
' into q(qq, qseq) and the expected answer into an(qq, qseq), then appends answer space through
' AnsSpace. Numbers come from named pools through GD1, GD and GD2, so each question is built from
' values whose answer stays exact.
Partial Module MathSet

#Region "routines - fpdconvert, percnt, ratios"


#Region " fpd - conversion - 1.1 - 1.3 - 1.4 "
    Public Sub fpdconvert()
        Dim f, pdf As Decimal
        Dim z3 As Integer
        Dim tempa() As String
        Dim fr1 As New fraction
        Dim pa, pb, pc As Integer
        Dim pas, pbs, pcs As String
        Dim ps As String = ""
        For qseq = 1 To qsect
            GetQ(qseq)
            'Decimal to percentage
            If wr.Between(1, 10) Then
                q(qq, 0) = "Convert:"
                'Decimals to 2dp
                If wr.Between(1, 2) Then
                    z3 = rand(1, 5, "") 'ran1-5
                    If z3 = 1 Then f = GD1("ran1-9") * 10 Else f = GD1("2digit")
                End If
                'Decimals to 3dp
                If wr.Between(3, 4) Then
                    z3 = GD1("ran1-4")
                    If z3 = 1 Then f = GD1("ran1-9")
                    If z3 = 2 Then f = GD1("2digit") * 0.1
                    If z3 = 3 Then f = GD1("ran1-9") * 0.1
                    If z3 = 4 Then f = GD1("2digit") * 0.01
                End If
                ' Dividing by 100 gives the decimal form, e.g. f = 4.5 gives pdf = 0.045.
                pdf = f / 100
                ' Odd wr asks for percent to decimal and even wr asks for decimal to percent, so
                ' one f and pdf pair serves both directions.
                If wr Mod 2 = 1 Then q(qq, qseq) = f & "% to a decimal" : an(qq, qseq) = pdf Else q(qq, qseq) = pdf & " to a percentage" : an(qq, qseq) = f & "%"
                q(qq, qseq) = q(qq, qseq) & AnsSpace(mpAnswerOptions.mpMediumAnswer, False)
            End If
            'percent to fraction
            If wr.Between(11, 20) Then
                q(qq, 0) = "Convert:"
                ' The pool entry is split into numerator, denominator and percentage text by
                ' position 0, 1 and 2.
                If wr.Between(11, 12) Then tempa = GD("fractpercent") : fr1.numer = tempa(0) : fr1.denom = tempa(1) : ps = tempa(2)
                ' The percentage is placed over 100 and passed through FractCancel, e.g. 35
                ' becomes 35/100 before cancelling.
                If wr.Between(13, 14) Then ps = GD1("fractpercent2") : fr1.numer = ps : fr1.denom = 100 : fr1 = FractCancel(fr1)
                If wr.Between(15, 16) Then tempa = GD("fractpercent3") : fr1.numer = tempa(0) : fr1.denom = tempa(1) : ps = tempa(2)
                If wr Mod 2 = 1 Then q(qq, qseq) = ps & "% to a simplified fraction" : an(qq, qseq) = FractDisplayMS(fr1) Else q(qq, qseq) = FractDisplayMS(fr1) & " to a percentage" : an(qq, qseq) = ps & "%"
                q(qq, qseq) = q(qq, qseq) & AnsSpace(mpAnswerOptions.mpMediumAnswer, False)
            End If
            'increasing order of size
            If wr.Between(21, 30) Then
                q(qq, 0) = "Arrange in increasing order:"
                If wr = 21 Then
                    tempa = GD("fractpercent") : fr1.numer = tempa(0) : fr1.denom = tempa(1) : pa = CDec(tempa(2))
                    pb = GD1("fractpercent2") : pc = GD1("fractpercent2")
                    ' The three values are shown in three forms (fraction, percent and decimal),
                    ' e.g. pc = 35 is shown as 0.35.
                    pas = FractDisplayMS(fr1) : pbs = pb & "%" : pcs = pc * 0.01
                    q(qq, qseq) = pas & ", " & pbs & ", " & pcs
                    ' These three compare-and-swaps sort the three items: the first two push the
                    ' largest into pc, and the third orders pa and pb. The display strings move
                    ' with their numbers so that the answer text matches.
                    If pa > pb Then Swap(pa, pb) : Swap(pas, pbs)
                    If pb > pc Then Swap(pb, pc) : Swap(pbs, pcs)
                    If pa > pb Then Swap(pa, pb) : Swap(pas, pbs)
                    ' The answer also lists the percentage values, so the ordering can be checked.
                    an(qq, qseq) = pas & ", " & pbs & ", " & pcs & " (" & pa & "%, " & pb & "%, " & pc & "%)"
                End If
                q(qq, qseq) = q(qq, qseq) & AnsSpace(mpAnswerOptions.mp2lineLong, False)
            End If
        Next
    End Sub
#End Region

    '---1.9.7
    Public Sub percnt()
        Dim pa, pb As Decimal
        Dim z3 As Integer
        Dim wrt As Integer
        Dim units, apc, band, biga, bfua, bfda As String
        For qseq = 1 To qsect
            GetQ(qseq)
            ' wr from 1 to 9 is folded onto three number styles: 1, 4 and 7 use style 1, 2, 5 and
            ' 8 use style 2, and 3, 6 and 9 use style 3. From 11 upward the style is the last
            ' digit of wr.
            wrt = wr Mod 10
            If wr = 4 Or wr = 7 Then wrt = 1
            If wr = 5 Or wr = 8 Then wrt = 2
            If wr = 6 Or wr = 9 Then wrt = 3
            units = " " & GD1("units")
            If wrt = 1 Then
                pa = GD1("ran1-11") : If Flip0101() Then pa = pa * 10
                ' Results of 10 or 100 are replaced by 25, and results of 11 or 110 are replaced
                ' by 75.
                If pa = 10 Or pa = 100 Then pa = 25
                If pa = 11 Or pa = 110 Then pa = 75
                pb = GD1("ran1-9") * 10 : If Flip0101a() Then pb = pb * 10
            End If
            If wrt = 2 Then pa = GD1("2digit") : pb = GD1("2digit") : If Flip0101() Then pb = pb * 10
            If wrt = 3 Then
                pa = GD1("2digit") : If Flip0101() Then pa = pa * 0.1
                ' pb is a three-digit number scaled by a power of ten, e.g. a digit of 3, a
                ' two-digit value of 47 and a power of 2 give 347 × 10 = 3470.
                pb = (GD1("ran1-9") * 100 + GD1("2digit")) * 10 ^ (GD1("ran1-3") - 1)
            End If
            apc = pa & "%"
            'percent of amount (1,2,3)(-)(-)(-), n/a
            If Rand(1, 4, "") = 1 Then
                band = DoCurrency(pb)
                ' The part, increased and decreased amounts are worked out once and reused by the
                ' sections below. For example, pa = 15 and pb = 80 give 12, 92 and 68. Rounding to
                ' 8 places removes floating-point tails before the numbers are turned into text.
                biga = DoCurrency(Math.Round(pa * pb * 0.01, 8))
                bfua = DoCurrency(Math.Round(pb * (1 + pa * 0.01), 8))
                bfda = DoCurrency(Math.Round(pb * (1 - pa * 0.01), 8))
            Else
                band = pb & units
                biga = Math.Round(pa * pb * 0.01, 8) & units
                bfua = Math.Round(pb * (1 + pa * 0.01), 8) & units
                bfda = Math.Round(pb * (1 - pa * 0.01), 8) & units
            End If
            'percentage of amount
            If wr.Between(1, 3) Then
                q(qq, 0) = "Work out the following:"
                q(qq, qseq) = FlipStr2("Find " & apc & " of " & band & ".", "What is " & apc & " of " & band & "?")
                an(qq, qseq) = biga
            End If
            '---1.2.4
            'percentage of amount (1,2,3)
            If wr.Between(4, 6) Then
                q(qq, 0) = "Work out the following:"
                ' This uses the same numbers as wr 1 to 3, but the percentage becomes the unknown.
                q(qq, qseq) = FlipStr2("What percentage of " & band & " is " & biga & "?", "Find " & biga & " as a percentage of " & band & ".")
                an(qq, qseq) = apc
            End If
            'percentage of amount (-)(-)(-)
            If wr.Between(7, 9) Then
                q(qq, 0) = "Work out the following:"
                ' Here the whole amount becomes the unknown instead.
                q(qq, qseq) = FlipStr2(apc & " of what amount is " & biga & "?", "Find a quantity so that " & apc & " of it is " & biga & ".")
                an(qq, qseq) = band
            End If
            '---1.2.5
            If wr.Between(11, 20) Then
                q(qq, 0) = "Work out the following:"
                q(qq, qseq) = "Increase " & band & " by " & pa & "%"
                an(qq, qseq) = bfua
            End If
            'decrease Ya by p% (11,12,13)
            If wr.Between(21, 30) Then
                q(qq, 0) = "Work out the following:"
                q(qq, qseq) = "Decrease " & band & " by " & pa & "%"
                an(qq, qseq) = bfda
            End If
            '---1.2.7
            'original/new (order)
            If wr.Between(31, 40) Then
                q(qq, 0) = "Find the percentage increase or decrease in each case:"
                ' The increased amount is shown as the new value, so the answer is pa% increase.
                q(qq, qseq) = "Original value = " & band & "<cr>New value = " & bfua
                an(qq, qseq) = pa & "% increase"
            End If
            'original/new (order)
            If wr.Between(41, 50) Then
                q(qq, 0) = "Find the percentage increase or decrease in each case:"
                q(qq, qseq) = "Original value = " & band & "<cr>New value = " & bfda
                an(qq, qseq) = pa & "% decrease"
            End If
            '---1.2.6
            If wr.Between(51, 60) Then
                q(qq, 0) = "Calculate the following to the nearest " & DoCurrency(0.01) & "."
                ' Ran values up to 20 give half-percent rates from 0.5 to 10, and higher values
                ' give whole rates from 11 to 20, e.g. 7 gives 3.5% and 25 gives 15%.
                pa = Ran(1, 30) : If pa <= 20 Then pa = pa * 0.5 Else pa = pa - 10
                pb = Ran(100, 999) * 10 ^ GD1("ran1-3")
                ' z3 is the number of years, one more than the pool value.
                z3 = GD1("ran1-4") + 1
                'compound interest
                If wr = 51 Then q(qq, qseq) = FormatText(String.Format("The value after {0} years of {1} invested at {2}% p/a compound interest.", z3, DoCurrency(pb), pa), 1, mpQA.Q) : an(qq, qseq) = DoCurrency(pb * ((1 + pa * 0.01) ^ z3))
                If wr = 52 Then q(qq, qseq) = FormatText(String.Format("The interest after {0} years on {1} invested at {2}% p/a compound interest.", z3, DoCurrency(pb), pa), 1, mpQA.Q) : an(qq, qseq) = DoCurrency(pb * (((1 + pa * 0.01) ^ z3) - 1))
                'depreciation
                If wr = 53 Then q(qq, qseq) = String.Format("The value after {0} years of {1} reduced by {2}% p/a.", z3, DoCurrency(pb), pa) : an(qq, qseq) = DoCurrency(pb * ((1 - pa * 0.01) ^ z3))
                ' Depreciation uses (1 − r)^n, e.g. 1000 at 5% for 2 years leaves 902.50, so the
                ' loss is 97.50.
                If wr = 54 Then q(qq, qseq) = String.Format("The total loss after {0} years if {1} is reduced by {2}% p/a.", z3, DoCurrency(pb), pa) : an(qq, qseq) = DoCurrency(pb * (1 - ((1 - pa * 0.01) ^ z3)))
            End If
            'original/new/percent
            If wr.Between(61, 70) Then
                q(qq, 0) = "Work out the following:"
                pa = GD1("ran1-9") + (GD1("ran1-10") - 1) * 10 '--- 1-99
                pb = Ran(10, 100)
                If Flip0101() Then pb = pb * 10
                If wr = 61 Then
                    units = GD1("saleitems")
                    ' The sale price is worked out from the original, e.g. pb = 200 and pa = 30
                    ' give 140, and the answer is the original 200.
                    q(qq, qseq) = FormatText(String.Format("If {0} is reduced by {1}% in a sale to {2}, find the original price.", units, pa, DoCurrency(pb * (1 - 0.01 * pa))), 1, mpQA.Q) : an(qq, qseq) = DoCurrency(pb)
                End If
            End If
            ' Sections from 11 to 70 get six answer lines and the others get four.
            If wr.Between(11, 70) Then q(qq, qseq) = q(qq, qseq) & AnsSpace(mpAnswerOptions.mp6lineMedium, True) Else q(qq, qseq) = q(qq, qseq) & AnsSpace(mpAnswerOptions.mp4lineMedium, True)
        Next
    End Sub

    '---1.2.3 routine 3 each section
    Public Sub ratios()
        Dim pa, pb, pc, pr As Integer
        For qseq = 1 To qsect
            GetQ(qseq)
            If wr = 1 Or wr = 2 Then q(qq, 0) = "Cancel down these ratios to their simplest form:"
            If wr = 1 Then
                ' A coprime pair is the simplest form. Multiplying both terms by pc gives the
                ' question, e.g. 3:4 with pc = 5 becomes 15:20.
                GD2("coprime2-10", pa, pb) : If Flip0101() Then Swap(pa, pb)
                pc = GD1("ran1-9") + 1 : q(qq, qseq) = pa * pc & ":" & pb * pc : an(qq, qseq) = pa & ":" & pb
            End If
            If wr = 2 Then
                ' The third term pr is taken from a separate pool, and a flip can swap it with the
                ' first term.
                GD2("coprime2-10", pa, pb) : pr = GD1("ran1-10") : If Flip0101() Then Swap(pa, pr)
                pc = GD1("ran1-9") + 1 : q(qq, qseq) = pa * pc & ":" & pb * pc & ":" & pr * pc : an(qq, qseq) = pa & ":" & pb & ":" & pr
            End If
            'remainder as a ratio/part
            If wr = 11 Or wr = 12 Then q(qq, 0) = "Work out the following:"
            If wr = 11 Then
                GD2("coprime12total", pa, pb) : If Flip0101() Then Swap(pa, pb)
                ' The total is (pa + pb) × pc, so each share is a whole number, e.g. 5:7 with pc =
                ' 3 shares 36 as 15 and 21.
                pc = GD1("ran1-9") + 1 : q(qq, qseq) = "Share " & (pa + pb) * pc & " in the ratio " & pa & ":" & pb : an(qq, qseq) = pa * pc & ", " & pb * pc
            End If
            If wr = 12 Then
                ' Part of pb is split off as the third term, so the sum of the terms is unchanged.
                ' For example, 5:7 with pr = 3 becomes 5:4:3. Ran(1, pb − 1) needs pb of at least
                ' 2.
                GD2("coprime12total", pa, pb) : pr = Ran(1, pb - 1) : pb = pb - pr : If Flip0101() Then Swap(pa, pb)
                pc = GD1("ran1-9") + 1 : q(qq, qseq) = "Share " & (pa + pb + pr) * pc & " in the ratio " & pa & ":" & pb & ":" & pr : an(qq, qseq) = pa * pc & ", " & pb * pc & ", " & pr * pc
            End If
            'increase/decrease
            If wr = 21 Or wr = 22 Then q(qq, 0) = "Work out the following:"
            ' The start value is a multiple of pa, so scaling by pb/pa stays whole, e.g. 3:5 with
            ' pr = 4 turns 12 into 20.
            If wr = 21 Then GD2("coprime2-10", pa, pb) : pr = GD1("ran1-11") + 1 : q(qq, qseq) = "Increase " & pr * pa & " in the ratio " & pa & ":" & pb : an(qq, qseq) = pr * pb
            ' This mirrors the line above with the terms reversed, so pr × pb scales down to pr ×
            ' pa.
            If wr = 22 Then GD2("coprime2-10", pa, pb) : pr = GD1("ran1-11") + 1 : q(qq, qseq) = "Decrease " & pr * pb & " in the ratio " & pb & ":" & pa : an(qq, qseq) = pr * pa
            q(qq, qseq) = q(qq, qseq) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
        Next
    End Sub
#End Region

End Module
