' Builds decimal questions for question slots 1 to qsect, calling GetQ(I) first so that the shared
' wr value picks each slot's question kind. For wr 1 to 4 it fills a template with random digits,
' shows the decimals unsorted and stores them sorted as the answer. For wr 21 to 40 it shows a
' recurring decimal and stores the equivalent fraction. The heading goes to q(qq, 0), the question
' to q(qq, I) and the answer to an(qq, I).
Partial Module MathSet

    Sub decimals()
        Dim I, idx, k, df, j, lastDigit, third As Integer
        Dim tx As String
        Dim odec(5) As String
        Dim sd() As Decimal
        Dim sfrac As New XFraction(1, 1)

        For I = 1 To qsect
            tx = ""
            GetQ(I)
            If wr.Between(1, 4) Then
                k = rand(1, 9, "")
                df = rand(1, 9, "")
                ' wr 1 and 2 use five values from sortdectemplate1; wr 3 and 4 use six values from
                ' sortdectemplate2, which also takes a third digit for c.
                If wr.Between(1, 2) Then
                    ReDim sd(4)
                    ReDim odec(4)
                    For idx = 0 To 4
                        odec(idx) = CStr(GD1("sortdectemplate1"))
                        odec(idx) = odec(idx).Replace("a", CStr(k)).Replace("b", CStr(df))
                        sd(idx) = CDec(odec(idx))
                    Next
                    ' The question text is taken before sorting, so it keeps the template order.
                    tx = Join(odec, ",   ")
                    ' Sorting with sd as keys reorders the strings by numeric value rather than as
                    ' text, so "0.45" comes before "0.5".
                    Array.Sort(sd, odec)
                    tx = tx & AnsSpace(mpAnswerOptions.mp2line, True) & If(optWorkingSpace > 0, "__________, __________, __________, __________, __________", "")
                End If
                If wr.Between(3, 4) Then
                    third = rand(1, 9, "")
                    ReDim sd(5)
                    ReDim odec(5)
                    For idx = 0 To 5
                        odec(idx) = CStr(GD1("sortdectemplate2"))
                        odec(idx) = odec(idx).Replace("a", CStr(k)).Replace("b", CStr(df)).Replace("c", CStr(third))
                        sd(idx) = CDec(odec(idx))
                    Next
                    tx = Join(odec, ",   ")
                    Array.Sort(sd, odec)
                    tx = tx & AnsSpace(mpAnswerOptions.mp2line, True) & If(optWorkingSpace > 0, "_________, _________, _________, _________, _________, _________", "")
                End If
                ' Odd wr keeps the ascending sort; wr 2 and 4 reverse it, giving largest first.
                If wr = 1 Or wr = 3 Then
                    q(qq, 0) = "Sort these decimals into <bb>ascending<nn> order, starting with the <bb>smallest<nn> one:"
                Else
                    q(qq, 0) = "Sort these decimals into <bb>descending<nn> order, starting with the <bb>largest<nn> one:"
                    Array.Reverse(odec)
                End If
                q(qq, I) = tx
                an(qq, I) = Join(odec, ",   ")
            End If

            If wr >= 21 And wr <= 40 Then
                If wr = 21 Then
                    k = GD1("ran1-8")
                    sfrac = New XFraction(k, 9)
                    tx = "<dot>" & k
                End If
                If wr = 22 Then
                    k = GD1("ran1-9")
                    df = RanX(1, 9, k)
                    ' Two recurring digits over 99, e.g. k=3 and df=7 give 0.3737... = 37/99.
                    sfrac = New XFraction(k * 10 + df, 99)
                    tx = "<dot>" & k & "<dot>" & df
                End If
                If wr = 23 Then
                    k = GD1("ran1-9")
                    df = RanX(1, 9, k)
                    j = Ran(1, 9)
                    sfrac = New XFraction(k * 100 + df * 10 + j, 999)
                    tx = "<dot>" & k & df & "<dot>" & j
                End If
                If wr = 31 Then
                    k = GD1("ran1-8")
                    df = RanX(1, 9, k)
                    ' One plain digit, then a recurring one: df=2 and k=5 give 0.2555... =
                    ' (18+5)/90 = 23/90.
                    sfrac = New XFraction(9 * df + k, 90)
                    tx = df & "<dot>" & k
                End If
                If wr = 32 Then
                    k = GD1("ran1-9")
                    df = RanX(1, 9, k)
                    ' The loop repeats until j differs from df.
                    Do : j = RanX(1, 9, k) : Loop Until j <> df
                    ' df=1, k=2 and j=3 give 0.1232323... = (99+23)/990 = 122/990.
                    sfrac = New XFraction(99 * df + 10 * k + j, 990)
                    tx = df & "<dot>" & k & "<dot>" & j
                End If
                If wr = 33 Then
                    k = GD1("ran1-9")
                    df = RanX(1, 9, k)
                    Do : j = RanX(1, 9, k) : Loop Until j <> df
                    lastDigit = RanX(1, 9, df)
                    sfrac = New XFraction(999 * df + 100 * k + 10 * j + lastDigit, 9990)
                    tx = df & "<dot>" & k & j & "<dot>" & lastDigit
                End If
                q(qq, 0) = TxConvertRecurringToFraction

                q(qq, I) = "0." & tx
                ' When the fraction is not in lowest terms, the answer adds Eq and the simplified
                ' form after the unsimplified one.
                an(qq, I) = sfrac.ToString & If(sfrac.IsSimplified, "", Eq & sfrac.Simplify.ToString)
                q(qq, I) &= AnsSpace(mpAnswerOptions.mp4lineLong, True)
            End If

        Next
    End Sub


End Module
