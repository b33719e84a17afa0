' Builds complex-number and statistics-definition exercises as marked-up question and answer
' strings, using tags such as <z>, <#plus> and <2>. Both Subs loop over parts 1 to qsect, call
' GetQ(i) first, then pick a branch on wr. Each branch writes text into q(qq, i) and an(qq, i),
' with q(qq, 0) holding the instruction line. The complex Sub derives every answer from the same
' integer parts it used to write the question, so the answer matches the question by construction.
Option Strict Off
Option Explicit On

Partial Module MathSet


    '------------------------------------------------------------------
    ' START complex
    '------------------------------------------------------------------
    Public Sub complex()
        Dim c0 As Integer
        Dim c1 As Integer, c2 As Integer, c3 As Integer, c4 As Integer
        Dim ln0 As String = "", ln1 As String, ln2 As String, ln3 As String = ""
        Dim v As Integer

        ' A single instruction line serves every part, so it is set once before the loop.
        q(qq, 0) = "Work out the following:"

        For i As Integer = 1 To qsect  '1 to question parts

            GetQ(i)

            ' The four parts are drawn only when wr.Between(01, 20) holds. Branches 21 and 22
            ' never read c1 to c4, and branches 23, 26 and 27 draw their own.
            If wr.Between(01, 20) Then
                GD2("+-quadroots1-5notR", c1, c2)
                GD2("+-quadroots1-5notR", c3, c4)
            End If

            ' ln1 and ln2 are built for every part, but only the branches that mention w or z put
            ' them into the question.
            ln1 = "<w> = " & Cplx(c1, c2, "", "")
            ln2 = "<z> = " & Cplx(c3, c4, "", "")

            If wr = 1 Then 'Re(z)
                ln0 = "If " & ln2 & ", find Re(<z>)." & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                ln3 = "Re(<z>) = " & Cplx(c3, 0, "", "")
            End If

            If wr = 2 Then 'Im(z)
                ln0 = "If " & ln2 & ", find Im(<z>)." & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                ln3 = "Im(<z>) = " & Cplx(c4, 0, "", "")
            End If

            If wr = 3 Then 'w + z
                ln0 = "If " & ln1 & " and " & ln2 & ", find <w> <#plus> <z>." & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                ln3 = "<w> <#plus> <z> = " & Cplx(c1 + c3, c2 + c4, "", "")
            End If

            If wr = 4 Then 'w - z
                ln0 = "If " & ln1 & " and " & ln2 & ", find <w> <#minus> <z>." & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                ln3 = "<w> <#minus> <z> = " & Cplx(c1 - c3, c2 - c4, "", "")
            End If

            If wr = 5 Then 'wz
                ln0 = "If " & ln1 & " and " & ln2 & ", find <w><z>." & AnsSpace(mpAnswerOptions.mp4lineMedium, True)
                ' This is the expanded (a+bi)(c+di) product. For example, w = 2+3i and z = 1-2i
                ' give 2·1-3·(-2) = 8 and 2·(-2)+3·1 = -1, so wz = 8-i.
                ln3 = "<w><z> = " & Cplx(c1 * c3 - c2 * c4, c1 * c4 + c2 * c3, "", "")
            End If

            If wr = 6 Then 'z2
                ln0 = "If " & ln2 & ", find <z><2>." & AnsSpace(mpAnswerOptions.mp4lineMedium, True)
                ln3 = "<z><2> = " & Cplx(c3 * c3 - c4 * c4, 2 * c3 * c4, "", "")
            End If

            If wr = 7 Then 'conjugate
                ln0 = "If " & ln2 & ", find <z>*." & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                ln3 = "<z>* = " & Cplx(c3, -c4, "", "")
            End If

            If wr = 8 Then 'zzbar
                ln0 = "If " & ln2 & ", find <z><z>*." & AnsSpace(mpAnswerOptions.mp4lineMedium, True)
                ln3 = "<z><z>* = " & Cplx(c3 * c3 + c4 * c4, 0, "", "")
            End If

            If wr = 9 Then 'inverse
                ln0 = "If " & ln2 & ", find " & FractBig("1", "<z>") & "." & AnsSpace(mpAnswerOptions.mp6lineMedium, True)
                ' The working multiplies by the conjugate over itself, so the denominator becomes
                ' the real number c3²+c4². For example, z = 3+4i gives (3-4i)/25.
                ln3 = FractBig("1", "<z>") & Eq & FractBig(1, Cplx(c3, c4, "", "")) & " <#times> " & FractBig(Cplx(c3, -c4, "", ""), Cplx(c3, -c4, "", "")) & Eq & FractBig(Cplx(c3, -c4, "", ""), c3 * c3 + c4 * c4)

                ' v is combined from both parts and the squared modulus. When v exceeds 1, the
                ' numerator parts and the denominator are all divided by v. If the denominator
                ' itself equals v, the fraction disappears and a plain complex number is appended.
                v = hcf(c3, c4)
                v = hcf(v, c3 * c3 + c4 * c4)
                If v > 1 Then
                    If c3 * c3 + c4 * c4 = v Then ln3 = ln3 & Eq & Cplx(c3 / v, -c4 / v, "", "") _
                    Else ln3 = ln3 & Eq & FractBig(Cplx(c3 / v, -c4 / v, "", ""), (c3 * c3 + c4 * c4) / v)
                End If

            End If

            If wr = 10 Then 'w/z
                ln0 = "If " & ln1 & " and " & ln2 & ", find " & FractBig("<w>", "<z>") & "." & AnsSpace(mpAnswerOptions.mp6lineMedium, True)
                ' The numerator w·conj(z) expands to (c1c3+c2c4) + (c2c3-c1c4)i, which is what the
                ' final fraction shows.
                ln3 = FractBig("<w>", "<z>") & Eq & FractBig(Cplx(c1, c2, "", ""), Cplx(c3, c4, "", "")) & " <#times> " & FractBig(Cplx(c3, -c4, "", ""), Cplx(c3, -c4, "", "")) & Eq _
                & FractBig(Cplx(c1 * c3 + c2 * c4, -c1 * c4 + c2 * c3, "", ""), c3 * c3 + c4 * c4)

                ' This uses the same reduction rule as the inverse case, applied to both parts of
                ' w·conj(z) and to c3²+c4².
                v = hcf(c1 * c3 + c2 * c4, -c1 * c4 + c2 * c3)
                v = hcf(v, c3 * c3 + c4 * c4)
                If v > 1 Then
                    If c3 * c3 + c4 * c4 = v Then ln3 = ln3 & Eq & Cplx((c1 * c3 + c2 * c4) / v, (-c1 * c4 + c2 * c3) / v, "", "") _
                    Else ln3 = ln3 & Eq & FractBig(Cplx((c1 * c3 + c2 * c4) / v, (-c1 * c4 + c2 * c3) / v, "", ""), (c3 * c3 + c4 * c4) / v)
                End If

            End If

            If wr = 11 Then 'modulus
                ln0 = "If " & ln2 & ", find |<z>|." & AnsSpace(mpAnswerOptions.mp4lineMedium, True)
                ' AsSurd receives the squared modulus, so a non-square sum such as 1+4 = 5 is left
                ' in surd form.
                ln3 = "|<z>| = " & AsSurd(c3 * c3 + c4 * c4, False)
            End If

            If wr = 12 Then 'argument
                ln0 = "If " & ln2 & ", find Arg(<z>)." & AnsSpace(mpAnswerOptions.mp4lineMedium, True)
                ln3 = "Arg(<z>) = " & f(atan2(c3, c4))
            End If


            'quadroots
            If wr = 21 Then 'a and real
                ' The constant is c0², so z² + c0² = 0 has the purely imaginary roots ±c0·i.
                c0 = rand(1, 10, "")
                ln0 = "Solve <z><2>" & Term(c0 * c0, "") & " = 0." & AnsSpace(mpAnswerOptions.mp4lineMedium, True)
                ln3 = "<z> = " & Cplx(0, c0, "", "") & ", <z> = " & Cplx(0, -c0, "", "")
            End If

            If wr = 22 Then 'a and surd
                ' Because c0 is taken from a squarefree list, the roots ±i√c0 are written with a
                ' surd.
                c0 = GD1("squarefree2-99")
                ln0 = "Solve <z><2>" & Term(c0, "") & " = 0." & AnsSpace(mpAnswerOptions.mp4lineMedium, True)
                ln3 = "<z> = " & Cplx(0, -1, "", AsSurd(c0, False)) & ", <z> = " & Cplx(0, 1, "", AsSurd(c0, False))
            End If

            If wr = 23 Then 'neg a and  b/ve
                GD2("pair1-5", c1, c2)
                If Flip0101b() Then c2 = -c2
                ' The right-hand side is (c1+c2i)². For example, c1 = 2 and c2 = 3 give -5+12i,
                ' whose roots are ±(2+3i). Flipping the sign of c2 changes the sign of the
                ' imaginary term.
                ln0 = "Solve <z><2> = " & Cplx(c1 * c1 - c2 * c2, 2 * c1 * c2, "", "") & "." & AnsSpace(mpAnswerOptions.mp8lineLong, True)
                ln3 = "<z> = " & Cplx(-c1, -c2, "", "") & ", <z> = " & Cplx(c1, c2, "", "")
            End If

            If wr = 26 Then 'a and - real
                GD2("pair1-5", c1, c2)
                If Flip0101b() Then c1 = -c1 '2 a real - maybe neg a
                ' These coefficients come from (z-(c1+c2i))(z-(c1-c2i)). For example, c1 = -1 and
                ' c2 = 2 give z²+2z+5 = 0 with roots -1±2i.
                ln0 = "Solve <z><2>" & Term(-2 * c1, "<z>") & Term(c1 * c1 + c2 * c2, "") & " = 0." & AnsSpace(mpAnswerOptions.mp8lineLong, True)
                ln3 = "<z> = " & Cplx(c1, -c2, "", "") & ", <z> = " & Cplx(c1, c2, "", "")
            End If

            If wr = 27 Then 'complex quadratics
                GD2("+-quadroots1-5notR", c1, c2)
                GD2("+-quadroots1-5notR", c3, c4)
                ' This expands (z-(c1+c2i))(z-(c3+c4i)). The z coefficient is minus the sum of the
                ' roots and the constant is their product, so the answer simply lists the two
                ' drawn roots.
                ln0 = "Solve <z><2>" & Term(1, "(" & Cplx(-c1 - c3, -c2 - c4, "", "") & ")<z>") & Term(1, "(" & Cplx(c1 * c3 - c2 * c4, c1 * c4 + c2 * c3, "", "") & ")") & " = 0." & AnsSpace(mpAnswerOptions.mp8lineLong, True)
                ln3 = "<z> = " & Cplx(c1, c2, "", "") & ", <z> = " & Cplx(c3, c4, "", "")
            End If

            ' If wr matches none of the branches, ln0 and ln3 still hold the previous part's text.
            q(qq, i) = ln0

            an(qq, i) = ln3

        Next i

    End Sub

    '------------------------------------------------------------------
    ' START ST_definitions
    '------------------------------------------------------------------
    Public Sub ST_definitions()
        Dim i As Integer
        Dim dum1 As String = ""
        Dim dum2 As String = ""

        For i = 1 To qsect  '1 to question parts

            GetQ(i)

            ' Each branch writes q(qq, 0) again, so the instruction line kept is the one from the
            ' last part processed.
            If wr = 1 Then 'qualitative or quantitative
                q(qq, 0) = "Decide whether the following are examples of qualitative or quantitative data:"
                GD2("QualQuant", dum1, dum2)
                q(qq, i) = dum1 & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                ' Any code other than "ql" is treated as quantitative.
                If dum2 = "ql" Then an(qq, i) = "QUALitative." _
                Else an(qq, i) = "QUANTitative."

            End If

            If wr = 2 Then 'discrete or continuous
                q(qq, 0) = "Decide whether the following are examples of discrete or continuous data:"
                GD2("DiscCont", dum1, dum2)
                q(qq, i) = dum1 & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                ' Any code other than "d" is treated as continuous.
                If dum2 = "d" Then an(qq, i) = "Discrete." _
                Else an(qq, i) = "Continuous."
            End If

            If wr = 3 Then
                q(qq, 0) = "Answer the following:"
                GD2("CensusSample", dum1, dum2)
                ' In branches 3, 4 and 6, only the answer text goes through FormatText with
                ' mpQA.A. Branches 7 and 8 also format the question with mpQA.Q.
                dum2 = FormatText(dum2, 1, mpQA.A)
                q(qq, i) = dum1 & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                an(qq, i) = dum2
            End If

            If wr = 4 Then
                q(qq, 0) = "Define the following:"
                GD2("SamplingTypes", dum1, dum2)
                dum2 = FormatText(dum2, 1, mpQA.A)
                q(qq, i) = dum1 & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                an(qq, i) = dum2
            End If

            If wr = 5 Then
                q(qq, 0) = "Name the following sampling methods:"
                GD2("SamplingTypes", dum1, dum2)
                dum2 = FormatText(dum2, 1, mpQA.A)
                ' This uses the same pair as branch 4 but reversed: the description becomes the
                ' question and the method name becomes the answer.
                q(qq, i) = dum2 & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                an(qq, i) = dum1
            End If

            If wr = 6 Then
                q(qq, 0) = "Answer the following:"
                GD2("SamplingProCon", dum1, dum2)
                dum2 = FormatText(dum2, 1, mpQA.A)
                q(qq, i) = dum1 & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                an(qq, i) = dum2
            End If

            If wr = 7 Then
                q(qq, 0) = "Answer the following:"
                GD2("CorrelTerms1", dum1, dum2)
                dum1 = FormatText(dum1, 1, mpQA.Q)
                dum2 = FormatText(dum2, 1, mpQA.A)
                q(qq, i) = dum1 & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                an(qq, i) = dum2
            End If

            If wr = 8 Then
                q(qq, 0) = "Answer the following:"
                GD2("CorrelTerms2", dum1, dum2)
                dum1 = FormatText(dum1, 1, mpQA.Q)
                dum2 = FormatText(dum2, 1, mpQA.A)
                q(qq, i) = dum1 & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                an(qq, i) = dum2
            End If

        Next i

    End Sub

End Module
