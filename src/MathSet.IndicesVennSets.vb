' Builds random index and set questions into the shared q and an arrays at row qq. q(qq, 0) holds
' the instruction, and q(qq, sect) and an(qq, sect) hold each part's question and answer markup
' for sect = 1 to qsect. Each routine calls GetQ and then branches on wr to pick a question type,
' drawing random values through GD, GD1, GD2, rand and Ran. numindices builds parts that evaluate
' powers and roots or simplify with the index laws. venn draws two-set Venn diagrams with shaded
' regions. sets splits a random universal set into A and B and asks for set expressions or their
' sizes.
Partial Module MathSet

    Public Sub numindices()
        Dim sect, d, n, p, ans As Integer
        Dim fr() As String
        ' GetQ runs once per part here, so each part can take its own wr and its own branch.
        For sect = 1 To qsect
            GetQ(sect)

            'evaluate by inspection - +ve/-ve indices
            If wr >= 1 And wr <= 19 Then
                q(qq, 0) = TxWorkOut

                ' n and p are drawn for every wr from 1 to 19, even in branches that redraw or
                ' ignore them; wr 1 shows n with index p and answers n^p.
                GD2("nicepowers", n, p)
                If wr = 1 Then
                    q(qq, sect) = n & ix(p) : an(qq, sect) = n ^ p
                End If

                If wr = 2 Then  ' n^0
                    n = rand(1, 10, "") : q(qq, sect) = n & ix(0) : an(qq, sect) = "1"
                End If

                If wr = 3 Then
                    GD2("nicepowersinc1", n, p)
                    q(qq, sect) = n & ix(-p)
                    ' A base of 1 gives the plain answer 1 instead of the fraction 1/1; otherwise
                    ' n = 2, p = 3 shows 2 to the −3 with answer 1/8.
                    an(qq, sect) = If(n <> 1, fract(1, n ^ p), 1)
                End If

                If wr = 4 Then
                    ' The question shows n^p with index 1/p, so the answer is the base back: n =
                    ' 2, p = 3 shows 8 to the 1/3, answer 2.
                    q(qq, sect) = n ^ p & "<^>1/" & p & "<\^>"
                    an(qq, sect) = n
                End If

                If wr = 5 Then
                    ' A negative unit-fraction index gives the reciprocal of the base: 8 to the
                    ' −1/3 answers 1/2.
                    q(qq, sect) = n ^ p & "<^><#minus>1/" & p & "<\^>"
                    an(qq, sect) = fract(1, n)
                End If

                If wr = 6 Or wr = 7 Then
                    ' The data row supplies base, index numerator, index denominator and the
                    ' evaluated answer as strings, in that order; wr 7 negates the numerator and
                    ' answers the reciprocal of ans.
                    fr = GD("nicefractpowers") : n = CShort(fr(0)) : p = CShort(fr(1)) : d = CShort(fr(2)) : ans = CShort(fr(3))
                End If

                If wr = 6 Then
                    q(qq, sect) = n & "<^>" & p & "/" & d & "<\^>"
                    an(qq, sect) = ans
                End If

                If wr = 7 Then
                    q(qq, sect) = n & "<^>" & f(-p) & "/" & d & "<\^>"
                    an(qq, sect) = fract(1, ans)
                End If

                ' (a/b)^n
                If Between(wr, 8, 11) Then
                    ' n and p come from a coprime pair, so n/p is already in lowest terms; the
                    ' coin flip lets either be the numerator, and d, the power, is the 50-50 draw
                    ' plus 2.
                    GD2("coprime2-10", n, p)
                    If CInt(GD1("50-50b")) = 1 Then
                        Swap(n, p)
                    End If
                    d = GD1("50-50") + 2
                End If

                If wr = 8 Then
                    q(qq, sect) = "(" & fract(n, p) & ")" & ix(d)
                    ' With n = 2, p = 3, d = 2, (2/3)^2 answers 4/9; wr 9 uses the negative index
                    ' and flips this to 9/4.
                    an(qq, sect) = fract(n ^ d, p ^ d)
                End If

                If wr = 9 Then
                    q(qq, sect) = "(" & fract(n, p) & ")" & ix(-d)
                    an(qq, sect) = fract(p ^ d, n ^ d)
                End If

                If wr = 10 Then
                    ' wr 10 and 11 reverse this: the fraction is raised to d first and the
                    ' question takes the d-th root, so (4/9) to the 1/2 answers 2/3 and the
                    ' negative form answers 3/2.
                    q(qq, sect) = "(" & fract(n ^ d, p ^ d) & ")<^>1/" & d & "<\^>"
                    an(qq, sect) = fract(n, p)
                End If

                If wr = 11 Then
                    q(qq, sect) = "(" & fract(n ^ d, p ^ d) & ")<^><#minus>1/" & d & "<\^>"
                    an(qq, sect) = fract(p, n)
                End If

                If wr = 19 Then
                    q(qq, sect) = root(n ^ p, p)
                    an(qq, sect) = n
                End If

            End If
            'simplify in index form
            If wr >= 21 And wr <= 29 Then
                ' The index-law parts use base d, which is one more than the ran1-9 draw, with
                ' indices n and p from the pair.
                q(qq, 0) = TxSimplifyInIndexForm

                GD2("pair1-10", n, p)
                d = GD1("ran1-9") + 1
                If wr = 21 Then
                    ' Multiplying adds indices: d = 3, n = 4, p = 2 gives 3^4 × 3^2 = 3^6.
                    q(qq, sect) = d & ix(n) & " <#times> " & d & ix(p)
                    an(qq, sect) = d & ix(n + p)
                End If

                If wr = 22 Then
                    ' The dividend is built with index n + p, so subtracting p leaves n: 3^6 ÷ 3^2
                    ' = 3^4.
                    q(qq, sect) = d & ix(n + p) & Divide & d & ix(p)
                    an(qq, sect) = d & ix(n)
                End If

                If wr = 23 Then
                    ' A power of a power multiplies the indices, so (3^4)^2 answers 3^8; this
                    ' branch writes p inside < > directly instead of through ix.
                    q(qq, sect) = "(" & d & ix(n) & ")<" & p & ">"
                    an(qq, sect) = d & ix(n * p)
                End If
            End If

            ' This runs for every part after the branch, so the answer space follows whatever
            ' question text was built.
            q(qq, sect) = q(qq, sect) & AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
        Next
    End Sub

    Public Sub venn()
        Dim sect, qset, disp As Integer
        Dim Txq, a As String
        Dim TxDisplay As String = ""
        Dim shade, TxAns As String

        ' sect is still 0 here, and GetQ runs once before the loop, so one wr applies to every
        ' part of a Venn question.
        GetQ(sect)
        If wr = 1 Or wr = 2 Then
            If wr = 1 Then
                q(qq, 0) = TxShadeVennRegions
            End If
            If wr = 2 Then
                q(qq, 0) = TxIdentifyVennRegions
            End If

            For sect = 1 To qsect

                If wr = 1 Then
                    ' Shading parts draw from all twelve expressions. Identifying parts use only
                    ' the first ten, because 11 and 12 shade the same regions as 4 and 8 and are
                    ' given instead as the alternative answers in a.
                    qset = GD1("ran1-12")
                Else
                    qset = GD1("ran1-10")
                End If
                a = ""
                ' disp is a bitmask of regions, read off this table: 1 is A only (A ∩ B′), 2 is B
                ' only, 4 is A ∩ B and 8 is outside both. A union is the sum of its regions, e.g.
                ' A′ ∪ B = 2 + 4 + 8 = 14.
                Select Case qset
                    Case 1
                        TxDisplay = "A <#intersection> B"
                        disp = 4
                    Case 2
                        TxDisplay = "A <#prime> <#intersection> B"
                        disp = 2
                    Case 3
                        TxDisplay = "A <#intersection> B <#prime>"
                        disp = 1
                    Case 4
                        TxDisplay = "A <#prime> <#intersection> B <#prime>"
                        disp = 8
                        a = " or (A <#union> B) <#prime>"
                    Case 5
                        TxDisplay = "A <#union> B"
                        disp = 7
                    Case 6
                        TxDisplay = "A <#prime> <#union> B"
                        disp = 14
                    Case 7
                        TxDisplay = "A <#union> B <#prime>"
                        disp = 13
                    Case 8
                        TxDisplay = "A <#prime> <#union> B <#prime>"
                        disp = 11
                        a = " or (A <#intersection> B) <#prime>"
                    Case 9
                        TxDisplay = "A <#prime>"
                        disp = 10
                    Case 10
                        TxDisplay = "B <#prime>"
                        disp = 9
                    Case 11
                        TxDisplay = "(A <#union> B) <#prime>"
                        disp = 8
                        a = " or A <#prime> <#intersection> B <#prime>"

                    Case 12
                        TxDisplay = "(A <#intersection> B) <#prime>"
                        disp = 11
                        a = " or A <#prime> <#union> B <#prime>"

                End Select

                ' Each set bit appends one fill fragment between the light grey and black shade
                ' markers; with disp 14, bits 2, 4 and 8 add three fragments and bit 1 adds none.
                shade = grShadeLGrey
                If (disp And 1) <> 0 Then
                    shade = shade & "`A`1.55`1`0.9`60`300`a`2.45`1`0.9`240`120`F`"
                End If

                If (disp And 2) <> 0 Then
                    shade = shade & "`A`1.55`1`0.9`-60`60`a`2.45`1`0.9`120`-120`F`"
                End If

                If (disp And 4) <> 0 Then
                    shade = shade & "`A`1.55`1`0.9`-60`60`a`2.45`1`0.9`120`240`F`"
                End If

                If (disp And 8) <> 0 Then
                    shade = shade & "`A`1.55`1`0.9`60`300`L`2`0`L`0`0`L`0`2`L`2`2`F`" & "A`2.45`1`0.9`120`-120`L`2`0`L`4`0`L`4`2`L`2`2`F`"
                End If
                shade = shade & grShadeBlack

                ' Txq and TxAns draw the same circles, labels and frame; only TxAns carries the
                ' shading, inserted after the line-width command and before the circles.
                Txq = "<gg:0,0,4,2,-1>W`0.02`C`1.55`1`0.9`S`C`2.45`1`0.9`S`T`0.5`0.4`A`T`3.5`0.4`B`M`0`0`L`4`0`L`4`2`L`0`2`L`0`0`S<\gg>"
                TxAns = "<gg:0,0,4,2,-1>W`0.02`" & shade & "`C`1.55`1`0.9`S`C`2.45`1`0.9`S`T`0.5`0.4`A`T`3.5`0.4`B`M`0`0`L`4`0`L`4`2`L`0`2`L`0`0`S<\gg>"

                If wr = 1 Then
                    ' Shading parts show the expression with a blank diagram and answer with the
                    ' shaded one.
                    q(qq, sect) = TxDisplay & NL & Txq
                    an(qq, sect) = TxDisplay & NL & TxAns
                End If

                If wr = 2 Then
                    ' Identifying parts reverse this: the shaded diagram is the question, and the
                    ' answer is the expression, plus its equivalent form when a was set.
                    q(qq, sect) = TxAns
                    an(qq, sect) = TxDisplay & a & NL & TxAns
                    q(qq, sect) = q(qq, sect) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                End If

            Next
        End If

    End Sub

    Public Sub sets()
        Dim sect, r, k, s, j, qset As Integer
        ' These counts start at zero as VB local Integers and count only the four disjoint
        ' regions; every size asked in wr 2 is a sum of them.
        Dim cntNone, cntA, cntB, cntAB As Integer
        Dim xx As String
        Dim TxU, loA, loB, neither, onlyA, onlyB, AandB, AorNotB, inA, inB, AorB, notA, notB, notAB, notAorB As String
        neither = "" ' in neither set
        onlyA = "" ' in A only
        onlyB = "" ' in B only
        AandB = "" ' a intersect b
        inA = "" ' set A
        inB = "" ' set B
        AorB = "" ' a union b
        notA = "" ' a prime
        notB = "" ' b prime
        notAB = "" ' (a intersect b) prime
        AorNotB = "" ' a union b prime
        notAorB = "" ' a prime union b
        loA = ""
        loB = ""


        ' r, four more than the ran1-8 draw, is the size of the universal set. s picks numbers
        ' when nonzero and otherwise letters from Chr(96 + j), so j = 1 gives a and j = 3 gives c.
        r = GD1("ran1-8") + 4
        s = GD1("50-50")
        For j = 1 To r
            ' Each element lands in exactly one region by k: 1 neither, 2 A only, 3 B only, 4
            ' both. The other lists are unions of these regions, so all twelve are filled in the
            ' same pass.
            k = Ran(1, 4)
            xx = If(s <> 0, j, Chr(96 + j))
            If k = 1 Then
                neither = neither & xx & ", " : cntNone = cntNone + 1
            End If
            If k = 2 Then
                onlyA = onlyA & xx & ", " : cntA = cntA + 1
            End If
            If k = 3 Then
                onlyB = onlyB & xx & ", " : cntB = cntB + 1
            End If
            If k = 4 Then
                AandB = AandB & xx & ", " : cntAB = cntAB + 1
            End If
            If k = 2 Or k = 4 Then
                inA = inA & xx & ", "
            End If
            If k = 3 Or k = 4 Then
                inB = inB & xx & ", "
            End If
            If k = 2 Or k = 3 Or k = 4 Then
                AorB = AorB & xx & ", "
            End If
            If k = 1 Or k = 3 Then
                notA = notA & xx & ", "
            End If
            If k = 1 Or k = 2 Then
                notB = notB & xx & ", "
            End If
            If k = 1 Or k = 2 Or k = 3 Then
                notAB = notAB & xx & ", "
            End If
            If k = 1 Or k = 2 Or k = 4 Then
                AorNotB = AorNotB & xx & ", "
            End If
            If k = 1 Or k = 3 Or k = 4 Then
                notAorB = notAorB & xx & ", "
            End If
        Next
        ' Every list was built with a trailing comma and space and goes through SetFormat before
        ' use; a region no element fell into is still an empty string when it is passed in.
        neither = SetFormat(neither)
        onlyA = SetFormat(onlyA)
        onlyB = SetFormat(onlyB)
        AandB = SetFormat(AandB)
        inA = SetFormat(inA)
        inB = SetFormat(inB)
        AorB = SetFormat(AorB)
        notA = SetFormat(notA)
        notB = SetFormat(notB)
        notAB = SetFormat(notAB)
        AorNotB = SetFormat(AorNotB)
        notAorB = SetFormat(notAorB)
        ' With r = 6 this reads {1, 2 ..., 6} or {a, b ..., f}.
        TxU = If(s <> 0, ("{1, 2 ..., " & r & "}"), ("{" & "a" & ", " & "b ..., " & Chr(96 + r) & "}"))


        GD2("rancapletter", loA, loB)           'random capitol letters
        ' The instruction names A and B with the random letters loA and loB and is set once,
        ' shared by every part.
        q(qq, 0) = "If " & loA & Eq & inA & ", " & loB & Eq & inB & " and <#universalset> = " & TxU & ", find:"
        For sect = 1 To qsect
            ' GetQ is called per part, so write-down and counting parts can mix within one
            ' question.
            GetQ(sect)
            If wr = 1 Then             'write down
                qset = GD1("ran1-12")

                Select Case qset
                    Case 1
                        q(qq, sect) = (loA & " <#prime>")
                        an(qq, sect) = notA
                    Case 2
                        q(qq, sect) = ("" & loB & " <#prime>")
                        an(qq, sect) = notB
                    Case 3
                        q(qq, sect) = "(" & loA & " <#intersection> " & loB & ") <#prime>"
                        an(qq, sect) = notAB
                    Case 4
                        q(qq, sect) = "(" & loA & " <#union> " & loB & ") <#prime>"
                        ' Cases 4 and 11 share the answer neither, and cases 3 and 12 share notAB,
                        ' as De Morgan pairs.
                        an(qq, sect) = neither
                    Case 5
                        q(qq, sect) = loA & " <#intersection> " & loB
                        an(qq, sect) = AandB
                    Case 6
                        q(qq, sect) = loA & " <#union> " & loB
                        an(qq, sect) = AorB
                    Case 7
                        q(qq, sect) = loA & " <#intersection> " & loB & " <#prime>"
                        an(qq, sect) = onlyA
                    Case 8
                        q(qq, sect) = loA & " <#prime> <#intersection> " & loB
                        an(qq, sect) = onlyB
                    Case 9
                        q(qq, sect) = loA & " <#union> " & loB & " <#prime>"
                        an(qq, sect) = AorNotB
                    Case 10
                        q(qq, sect) = loA & " <#prime> <#union> " & loB
                        an(qq, sect) = notAorB
                    Case 11
                        q(qq, sect) = loA & " <#prime> <#intersection> " & loB & " <#prime>"
                        an(qq, sect) = neither
                    Case 12
                        q(qq, sect) = loA & " <#prime> <#union> " & loB & " <#prime>"
                        an(qq, sect) = notAB
                End Select
            End If

            If wr = 2 Then             'number
                qset = GD1("ran1-12")

                Select Case qset
                    Case 1
                        q(qq, sect) = (loA & " <#prime>")
                        ' Sizes are sums of disjoint regions, e.g. loA′ is neither plus B only, so
                        ' 2 in neither and 3 in B only answers 5.
                        an(qq, sect) = cntNone + cntB
                    Case 2
                        q(qq, sect) = ("" & loB & " <#prime>")
                        an(qq, sect) = cntNone + cntA
                    Case 3
                        q(qq, sect) = "(" & loA & " <#intersection> " & loB & ") <#prime>"
                        an(qq, sect) = (cntNone + cntA + cntB)
                    Case 4
                        q(qq, sect) = "(" & loA & " <#union> " & loB & ") <#prime>"
                        an(qq, sect) = cntNone
                    Case 5
                        q(qq, sect) = loA & " <#intersection> " & loB
                        an(qq, sect) = cntAB
                    Case 6
                        q(qq, sect) = loA & " <#union> " & loB
                        an(qq, sect) = (cntA + cntB + cntAB)
                    Case 7
                        q(qq, sect) = loA & " <#intersection> " & loB & " <#prime>"
                        an(qq, sect) = (cntA)
                    Case 8
                        q(qq, sect) = loA & " <#prime> <#intersection> " & loB
                        an(qq, sect) = cntB
                    Case 9
                        q(qq, sect) = loA & " <#union> " & loB & " <#prime>"
                        an(qq, sect) = (cntNone + cntA + cntAB)
                    Case 10
                        q(qq, sect) = loA & " <#prime> <#union> " & loB
                        an(qq, sect) = cntNone + cntB + cntAB
                    Case 11
                        q(qq, sect) = loA & " <#prime> <#intersection> " & loB & " <#prime>"
                        an(qq, sect) = cntNone
                    Case 12
                        q(qq, sect) = loA & " <#prime> <#union> " & loB & " <#prime>"
                        an(qq, sect) = (cntNone + cntA + cntB)
                End Select
                ' The expression is wrapped in <n>( ) only after its answer has been chosen.
                q(qq, sect) = "<n>(" & q(qq, sect) & ")"
            End If
            q(qq, sect) = q(qq, sect) & AnsSpace(mpAnswerOptions.mp2lineLong, True)
        Next sect

    End Sub
End Module
