' Generates a section of matrix exercises, filling a question and its worked answer for each slot
' from 1 to qsect. The code calls GetQ(i) first and then reads wr and qq, so those values pick
' both the question type and the row of q and an that is written. Values 1 to 30 give 2×2 work on
' m1 and m2, and values 31 to 60 give 3×3 work on m3 and m4. Random entries are redrawn until the
' determinant is non-zero wherever the question needs an inverse. Each branch builds the prompt qu
' with answer space and the answer ans, and both are stored at the end of the loop.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Module MathSet
#Region "Matrices"
    Sub matrices()
        Dim i As Integer
        Dim b, c As Integer
        Dim qu, ans As String
        Dim m1, m2 As Matrix2
        Dim m3, m4 As Matrix3
        Dim h, j, k, l As Integer
        Dim scalar As String
        qu = ""
        ans = ""

        ' Index 0 of q's second dimension holds the section heading, while slots 1 to qsect hold
        ' the questions, matching the indices written at the end of the loop.
        For i = 1 To qsect
            GetQ(i)
            q(qq, 0) = "Work out the following:"

            ' The stop test Det <> 0 Or wr < 10 accepts any matrix for types below 10, but for 10
            ' and above (inverse and solving for X) it keeps redrawing until m1 is invertible;
            ' entries 2, 4, 1, 2 have determinant 0 and would be rejected there.
            If wr.Between(1, 30) Then
                Do
                    m1 = New Matrix2(rand(-6, 6, "ma"), rand(-6, 6, "mb"), rand(-6, 6, "mc"), rand(-6, 6, "md"))
                Loop Until m1.Det <> 0 Or wr < 10
            End If
            ' m2 is drawn only for the types that use a second matrix: sum, difference,
            ' combinations and product (1, 2, 4 to 6) and the two equations (21, 22).
            If wr.Between(1, 2) Or wr.Between(4, 6) Or wr.Between(21, 22) Then
                Do
                    m2 = New Matrix2(rand(-6, 6, "ma"), rand(-6, 6, "mb"), rand(-6, 6, "mc"), rand(-6, 6, "md"))
                Loop Until m2.Det <> 0 Or wr < 10
            End If
            If wr = 1 Then
                qu = m1.ToString & Plus & m2.ToString & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = m1.ToString & Plus & m2.ToString & Eq & (m1 + m2).ToString
            End If
            If wr = 2 Then
                qu = m1.ToString & Minus & m2.ToString & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = m1.ToString & Minus & m2.ToString & Eq & (m1 - m2).ToString
            End If
            If wr = 3 Then
                b = rand(-5, 4, "")
                ' Shifting draws of 1 and above up by one gives b in −5..0 or 2..5, so the
                ' multiplier is never 1; a draw of 4, for instance, becomes 5.
                If b >= 1 Then b = b + 1
                qu = Soleterm(b, "") & m1.ToString & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = Soleterm(b, "") & m1.ToString & Eq & (b * m1).ToString
            End If
            ' b and c are drawn once here for both combination types; c is always 2 to 5, so the
            ' sign between the terms comes only from Plus or Minus.
            If wr.Between(4, 5) Then
                b = rand(-5, 4, "")
                If b >= 1 Then b = b + 1
                c = rand(2, 5, "")
            End If
            If wr = 4 Then
                qu = Soleterm(b, "") & m1.ToString & Plus & Soleterm(c, "") & m2.ToString & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = Soleterm(b, "") & m1.ToString & Plus & Soleterm(c, "") & m2.ToString & Eq & (b * m1 + c * m2).ToString
            End If
            If wr = 5 Then
                qu = Soleterm(b, "") & m1.ToString & Minus & Soleterm(c, "") & m2.ToString & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = Soleterm(b, "") & m1.ToString & Minus & Soleterm(c, "") & m2.ToString & Eq & (b * m1 - c * m2).ToString
            End If
            If wr = 6 Then
                ' Products get the taller mp6lineLong answer space, and the answer shows the
                ' MultWorking expansion before the result.
                qu = m1.ToString & m2.ToString & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                ans = m1.ToString & m2.ToString & Eq & m1.MultWorking(m2) & Eq & (m1 * m2).ToString
            End If
            If wr = 7 Then
                qu = m1.ToString & MATsqr2 & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                ans = m1.ToString & MATsqr2 & Eq & m1.MultWorking(m1) & Eq & (m1 * m1).ToString
            End If
            If wr = 8 Then
                qu = "Det" & m1.ToString & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = "Det" & m1.ToString & Eq & m1.DetWorking & Eq & f(m1.Det)
            End If
            If wr = 9 Then
                ' On a true flip, m1 is replaced by a matrix built from GD4's four values for key
                ' mat2x2singular; otherwise the random m1 is kept, and it may be singular or not
                ' because type 9 accepts any determinant.
                If Flip0101a() Then
                    GD4("mat2x2singular", h, j, k, l)
                    ' If the four values are the rows in order, cases 1 and 2 swap columns or
                    ' rows, which only flips the determinant's sign, while cases 3 and 4 keep h·l
                    ' − j·k; so a zero determinant stays zero, and a draw of 5 leaves the order
                    ' unchanged.
                    Select Case rand(1, 5, "")
                        Case 1
                            Swap(h, j)
                            Swap(k, l)
                        Case 2
                            Swap(h, k)
                            Swap(j, l)
                        Case 3
                            Swap(h, l)
                        Case 4
                            Swap(j, k)
                    End Select
                    ' Negating h and l, or j and k, leaves both products h·l and j·k unchanged, so
                    ' the determinant keeps its value.
                    If Flip0101b() Then
                        h = -h
                        l = -l
                    Else
                        j = -j
                        k = -k
                    End If
                    m1 = New Matrix2(h, j, k, l)
                End If
                ' The verdict is chosen from m1.Det itself, so the answer stays right whichever
                ' path built m1.
                qu = "Is " & m1.ToString & " singular?" & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = "Det" & m1.ToString & Eq & m1.DetWorking & Eq & f(m1.Det) & " so the matrix " & If(m1.Det = 0, "<bb>is<nn>", "<bb>is NOT<nn>") & " singular."
            End If

            If wr = 10 Then
                ' The inverse is written as a signed factor 1/|Det| in front of the matrix from
                ' InverseTimesDet; Det −4, for example, passes Sign −1 to T1 and FractBig(1, 4).
                qu = m1.ToString & MATinv2 & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = m1.ToString & MATinv2 & Eq & T1(Sign(m1.Det), " " & FractBig(1, Abs(m1.Det)) & " ") & m1.InverseTimesDet.ToString
            End If

            ' Type 21 poses m1X = m2 and type 22 poses Xm1 = m2; because matrix products do not
            ' commute, the inverse goes left of m2 in the first case and right of it in the
            ' second.
            If wr.Between(21, 22) Then
                qu = "If " & If(wr = 21, m1.ToString & StringExtensions.b("X"), StringExtensions.b("X") & m1.ToString) & Eq & m2.ToString & ", find matrix <bb>X<nn>."
                ' scalar is built once so both steps of the working show the same value.
                scalar = T1(Sign(m1.Det), " " & FractBig(1, Abs(m1.Det)) & " ")
                If wr = 21 Then
                    ' The scalar is kept out of the product, so only InverseTimesDet is multiplied
                    ' by m2, and the scalar is shown in front of the result.
                    ans = StringExtensions.b("X") & Eq & m1.ToString & MATinv2 & m2.ToString & Eq & scalar & m1.InverseTimesDet.ToString & m2.ToString & Eq & scalar & (m1.InverseTimesDet * m2).ToString
                Else
                    ans = StringExtensions.b("X") & Eq & m2.ToString & m1.ToString & MATinv2 & Eq & scalar & m2.ToString & m1.InverseTimesDet.ToString & Eq & scalar & (m2 * m1.InverseTimesDet).ToString
                End If
            End If

            ' This is the same redraw rule as for 2×2 with threshold 40, using entries from −4 to
            ' 4, so types 40 and above get a non-singular m3.
            If wr.Between(31, 60) Then
                Do
                    m3 = New Matrix3(rand(-4, 4, "ma"), rand(-4, 4, "ma"), rand(-4, 4, "ma"), rand(-4, 4, "ma"), rand(-4, 4, "ma"), rand(-4, 4, "ma"), rand(-4, 4, "ma"), rand(-4, 4, "ma"), rand(-4, 4, "ma"))
                Loop Until m3.Det <> 0 Or wr < 40
            End If
            ' m4 is drawn for types 31, 32, 34 to 36, 51 and 52.
            If wr.Between(31, 32) Or wr.Between(34, 36) Or wr.Between(51, 52) Then
                Do
                    m4 = New Matrix3(rand(-4, 4, "mb"), rand(-4, 4, "mb"), rand(-4, 4, "mb"), rand(-4, 4, "mb"), rand(-4, 4, "mb"), rand(-4, 4, "mb"), rand(-4, 4, "mb"), rand(-4, 4, "mb"), rand(-4, 4, "mb"))
                Loop Until m4.Det <> 0 Or wr < 40
            End If
            If wr = 31 Then
                qu = m3.ToString & Plus & m4.ToString & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = m3.ToString & Plus & m4.ToString & Eq & (m3 + m4).ToString
            End If
            If wr = 32 Then
                qu = m3.ToString & Minus & m4.ToString & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = m3.ToString & Minus & m4.ToString & Eq & (m3 - m4).ToString
            End If
            If wr = 33 Then
                b = rand(-5, 4, "")
                If b >= 1 Then b = b + 1
                qu = Soleterm(b, "") & m3.ToString & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = Soleterm(b, "") & m3.ToString & Eq & (b * m3).ToString
            End If
            If wr.Between(34, 35) Then
                b = rand(-5, 4, "")
                If b >= 1 Then b = b + 1
                c = rand(2, 5, "")
            End If
            If wr = 34 Then
                qu = Soleterm(b, "") & m3.ToString & Plus & Soleterm(c, "") & m4.ToString & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = Soleterm(b, "") & m3.ToString & Plus & Soleterm(c, "") & m4.ToString & Eq & (b * m3 + c * m4).ToString
            End If
            If wr = 35 Then
                qu = Soleterm(b, "") & m3.ToString & Minus & Soleterm(c, "") & m4.ToString & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = Soleterm(b, "") & m3.ToString & Minus & Soleterm(c, "") & m4.ToString & Eq & (b * m3 - c * m4).ToString
            End If
            If wr = 36 Then
                qu = m3.ToString & m4.ToString & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                ans = m3.ToString & m4.ToString & Eq & m3.MultWorking(m4) & Eq & (m3 * m4).ToString
            End If
            If wr = 37 Then
                qu = m3.ToString & MATsqr3 & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                ' The 3×3 working joins its steps with the literal "<cr> = " instead of Eq.
                ans = m3.ToString & MATsqr3 & "<cr> = " & m3.MultWorking(m3) & Eq & (m3 * m3).ToString
            End If
            If wr = 38 Then
                qu = "Det" & m3.ToString & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ' The answer gives the long expansion, then the short one, then the value
                ' formatted by f.
                ans = "Det" & m3.ToString & "<cr> = " & m3.DetWorkingLong & "<cr> = " & m3.DetWorkingShort & Eq & f(m3.Det)
            End If
            If wr = 39 Then
                ' Type 39 is below 40, so m3 may already be singular; on a true flip
                ' MakeSingular's result replaces it, and the verdict reads m3.Det either way.
                If Flip0101a() Then m3 = m3.MakeSingular()
                qu = "Is " & m3.ToString & " singular?" & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ans = "Det" & m3.ToString & "<cr> = " & m3.DetWorkingLong & "<cr> = " & m3.DetWorkingShort & Eq & f(m3.Det) & " so the matrix " & If(m3.Det = 0, "<bb>is<nn>", "<bb>is NOT<nn>") & " singular."
            End If

            If wr = 40 Then
                qu = "Matrix of cofactors of " & m3.ToString & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                ans = "Matrix of cofactors of " & m3.ToString & " is " & m3.Cofactor.ToString
            End If
            If wr = 41 Then
                ' The transpose of the cofactor matrix is the adjugate, which divided by the
                ' determinant gives the inverse asked for in type 42.
                qu = "Transpose of cofactors of " & m3.ToString & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                ans = "Transpose of cofactors of " & m3.ToString & " is " & m3.Cofactor.Transpose.ToString
            End If

            If wr = 42 Then
                qu = m3.ToString & MATinv3 & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                ' As with 2×2, Det is non-zero here because wr is at least 40.
                ans = m3.ToString & MATinv3 & Eq & T1(Sign(m3.Det), " " & FractBig(1, Abs(m3.Det)) & " ") & m3.InverseTimesDet.ToString
            End If

            ' Each slot's question and answer go into row qq at index i, alongside the heading
            ' stored at index 0.
            q(qq, i) = qu
            an(qq, i) = ans
        Next
    End Sub
#End Region


End Module
