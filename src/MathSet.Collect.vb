' Builds simplification questions by collecting like terms: for each index from 1 to qsect it
' calls GetQ, then uses wr to pick a pattern of terms with random letters and GD2 coefficients.
' The uncollected expression goes into q(qq, k) and the collected answer into an(qq, k). Two
' separate SumX chains, sumTx and sumAn, build the question and answer displays.
Partial Module MathSet
    Public Sub collect()

        Dim k, j, c, d, e, f, g, h As Integer, txX, txY, txZ, ot As String
        Dim sumTx As New System.Collections.ObjectModel.Collection(Of Object)
        Dim sumAn As New System.Collections.ObjectModel.Collection(Of Object)
        ' Slot 0 gets TxSimplify before the loop, while the generated questions fill slots 1 to
        ' qsect.
        q(qq, 0) = TxSimplify
        For k = 1 To qsect
            Call GetQ(k)
            sumTx.NewSum : sumAn.NewSum
            ' Values 1 to 9 and 11 to 20 share the pattern blocks below in pairs (1 with 11, up to
            ' 7 with 17); only ot differs, "-alwayspair1-10" for 1 to 9 and "pair1-10" from 10 up.
            If wr.Between (1, 20) Then
                If wr.Between (1, 9) Then ot = "-alwayspair1-10" Else ot = "pair1-10"
                ' This case uses no GD2 coefficients; for example c = 3 with letter x gives "x + x
                ' + x", and the answer is SumX(3, x).
                If wr = 10 Then 'simplify 2x + 3x 
                    txX = ModNumeric.RanLetter
                    c = rand(2, 7, "collectx")
                    txY = txX
                    For j = 1 To c - 1
                        txY = txY & " + " & txX
                    Next
                    q(qq, k) = txY
                    an(qq, k) = sumAn.SumX(c, txX).Disp
                 End If
                ' The answer coefficient is the sum of the two GD2 values, so c = 2 and d = 5 give
                ' 7 of the letter.
                If wr = 1 Or wr = 11 Then
                    txX = ModNumeric.RanLetter
                    GD2(ot, c, d)
                    q(qq, k) = sumTx.SumX(c, txX).SumX(d, txX).Disp
                    an(qq, k) = sumAn.SumX(c + d, txX).Disp
                End If
                If wr = 2 Or wr = 12 Then
                    'simplify 2x + 3y 
                    txX = ModNumeric.RanLetter
                    txY = ModNumeric.RanLetter
                    GD2(ot, c, d)
                    GD2(ot, e, f)
                    ' The terms are interleaved as c·X, e·Y, d·X, f·Y so that like terms are not
                    ' next to each other in the question.
                    q(qq, k) = sumTx.SumX(c, txX).SumX(e, txY).SumX(d, txX).SumX(f,txY).Disp
                    an(qq, k) = sumAn.SumX(c + d, txX).SumX(e + f, txY).Disp
                End If
                If wr = 3 Or wr = 13 Then
                    txX = ModNumeric.RanLetter
                    ' A term written with "1" instead of a letter is collected the same way as the
                    ' letter terms.
                    txY = "1"
                    GD2(ot, c, d)
                    GD2(ot, e, f)
                    q(qq, k) = sumTx.SumX(c, txX).SumX(e, txY).SumX(d, txX).SumX(f,txY).Disp
                    an(qq, k) = sumAn.SumX(c + d, txX).SumX(e + f, txY).Disp
                End If
                If wr = 4 Or wr = 14 Then
                    txX = ModNumeric.RanLetter
                    txY = ModNumeric.RanLetter
                    txZ = "1"
                    GD2(ot, c, d)
                    GD2(ot, e, f)
                    GD2(ot, g, h)
                    q(qq, k) = sumTx.SumX(c, txX).SumX(e, txY).SumX(g, txZ).SumX(d, txX).SumX(f,txY).SumX(h,txZ).Disp
                    an(qq, k) = sumAn.SumX(c + d, txX).SumX(e + f, txY).SumX(g + h, txZ).Disp
                End If
                If wr = 5 Or wr = 15 Then
                    txY = ModNumeric.RanLetter
                    ' Here the first term's text comes from ix(txY, 2) instead of a second random
                    ' letter.
                    txX = ix(txY, 2)
                    GD2(ot, c, d)
                    GD2(ot, e, f)
                    q(qq, k) = sumTx.SumX(c, txX).SumX(e, txY).SumX(d, txX).SumX(f,txY).Disp
                    an(qq, k) = sumAn.SumX(c + d, txX).SumX(e + f, txY).Disp
                End If
                If wr = 6 Or wr = 16 Then
                    txY = ModNumeric.RanLetter
                    txX = ix(txY, 2)
                    txZ = "1"
                    GD2(ot, c, d)
                    GD2(ot, e, f)
                    GD2(ot, g, h)
                    q(qq, k) = sumTx.SumX(c, txX).SumX(e, txY).SumX(g, txZ).SumX(d, txX).SumX(f,txY).SumX(h,txZ).Disp
                    an(qq, k) = sumAn.SumX(c + d, txX).SumX(e + f, txY).SumX(g + h, txZ).Disp
                End If
                If wr = 7 Or wr = 17 Then
                    txX = ModNumeric.RanLetter
                    txY = ModNumeric.RanLetter
                    ' The second product term is written in a random letter order, for example
                    ' "ab" or "ba".
                    If Flip0101b() Then txZ = txX & txY Else txZ = txY & txX
                    GD2(ot, c, d)
                    GD2(ot, e, f)
                    q(qq, k) = sumTx.SumX(c, txX & txY).SumX(e, txY).SumX(d, txZ).SumX(f, txY).Disp
                    ' The answer puts the product's letters in string-comparison order, so "ab"
                    ' and "ba" add into one term with coefficient c + d.
                    If txX < txY Then txZ = txX & txY Else txZ = txY & txX
                    an(qq, k) = sumAn.SumX(c + d, txZ).SumX(e + f, txY).Disp
                End If
            End If
            ' This append runs for every k, whichever wr branch ran, or none.
            q(qq, k) = q(qq, k) & AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
        Next k
    End Sub


 
End Module
