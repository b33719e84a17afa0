' Builds worksheet questions and answers for mathematical definitions and for proof, one item per
' pass over 1 to qsect. Each pass calls GetQ(i), then branches on the shared code wr to pick a
' category that GD2 fetches into a question string and an answer string. The results go into row
' qq of the q and an arrays at column i. Column 0 holds the section instruction, which each pass
' overwrites, so the last pass's instruction stands. Answer space is appended to each question
' through AnsSpace.
Option Strict Off
Option Explicit On

Module MathSet
#Region "Common Variables"
    'any variables that are used throughout the module are declared here
    Public wr, qq, qsect As Integer


    Public Sub definitions()

        'definitions
        Dim i As Integer
        Dim d, a As String
        d = "" : a = ""
        For i = 1 To qsect
            GetQ(i)
            ' Each pair of consecutive wr values, odd then even, maps to one GD2 category; the odd
            ' and even member differ only in which way round the question is asked, which is
            ' handled below.
            If wr.Between(1, 2) Then GD2("NumTheoryDefs", d, a)
            If wr.Between(3, 4) Then GD2("NumFractDefs", d, a)
            If wr.Between(5, 6) Then GD2("NumDecDefs", d, a)
            If wr.Between(9, 10) Then GD2("NumSets", d, a)
            If wr.Between(11, 12) Then GD2("AlgConstructs", d, a)
            If wr.Between(13, 14) Then GD2("AlgVerbs", d, a)
            If wr.Between(15, 16) Then GD2("AlgParts", d, a)
            If wr.Between(21, 22) Then GD2("AlgFunctions", d, a)
            If wr.Between(23, 24) Then GD2("AlgCalculus", d, a)
            If wr.Between(25, 26) Then GD2("AlgSequences", d, a)
            If wr.Between(31, 32) Then GD2("AlgGraphs", d, a)
            If wr.Between(33, 34) Then GD2("AlgLinearGraph", d, a)
            If wr.Between(35, 36) Then GD2("AlgGraphTransform", d, a)
            If wr.Between(39, 40) Then GD2("AlgTransformations", d, a)
            If wr.Between(41, 42) Then GD2("StatsMMMR", d, a)
            If wr.Between(43, 44) Then GD2("StatsCumFreq", d, a)
            If wr.Between(45, 46) Then GD2("StatsHistogram", d, a)
            If wr.Between(51, 52) Then GD2("StatsProb1", d, a)
            If wr.Between(53, 54) Then GD2("StatsProb2", d, a)
            If wr.Between(55, 56) Then GD2("StatsMutInd", d, a)
            If wr.Between(61, 62) Then GD2("SpatialAngles", d, a)
            If wr.Between(63, 64) Then GD2("SpatialApplAngles", d, a)
            If wr.Between(65, 66) Then GD2("SpatialPolygons1", d, a)
            If wr.Between(67, 68) Then GD2("SpatialPolygons2", d, a)
            If wr.Between(69, 70) Then GD2("SpatialPolyDefs", d, a)
            If wr.Between(71, 72) Then GD2("SpatialTriangles", d, a)
            If wr.Between(73, 74) Then GD2("SpatialQuads", d, a)
            If wr.Between(75, 76) Then GD2("SpatialCircles1", d, a)
            If wr.Between(77, 78) Then GD2("SpatialCircles2", d, a)
            If wr.Between(81, 82) Then GD2("SpatialVectors", d, a)
            If wr.Between(85, 86) Then GD2("SpatialUnits", d, a)
            If wr.Between(201, 202) Then GD2("Formulae", d, a)
            If wr.Between(203, 204) Then GD2("FormulaeSinCosTan", d, a)
            If wr.Between(205, 206) Then GD2("FormulaeTrig", d, a)
            If wr.Between(207, 208) Then GD2("FormulaeCircle", d, a)
            If wr.Between(209, 210) Then GD2("FormulaeTraPrism", d, a)
            If wr.Between(211, 212) Then GD2("FormulaePythagoras", d, a)
            If wr.Between(221, 222) Then GD2("FormulaeQuadratic", d, a)
            If wr.Between(223, 224) Then GD2("FormulaeCircEqn", d, a)

            ' Odd wr asks the reverse way: after the swap, the text GD2 returned in a becomes the
            ' question and d becomes the answer. The special cases come after the general line so
            ' they override it; for example, wr = 9 first gets the word-or-phrase prompt, then the
            ' symbol prompt replaces it.
            If wr Mod 2 = 1 Then
                If wr <= 200 Then q(qq, 0) = "Give the word or phrase being defined:"
                If wr > 200 Then q(qq, 0) = "Name or explain the purpose of the formula given:"
                If wr = 9 Then q(qq, 0) = "Give the symbol(s) being defined:"
                If wr = 35 Then q(qq, 0) = "Give the function that performs this transformation:"
                If wr = 39 Then q(qq, 0) = "Give the transformation that requires this information:"
                'Swap d and a
                Swap(d, a)
            Else
                ' Even wr keeps GD2's order, showing the term or formula name and expecting the
                ' definition or formula; wr = 10, 36 and 40 override the general prompt in the
                ' same way as their odd partners.
                If wr <= 200 Then q(qq, 0) = "Give a definition for each word or phrase"
                If wr > 200 Then q(qq, 0) = "Write down the formula being described:"
                If wr = 10 Then q(qq, 0) = "Give a definition for each symbol or set of symbols:"
                If wr = 36 Then q(qq, 0) = "Give the transformation performed by this function:"
                If wr = 40 Then q(qq, 0) = "Give all the information required by this transformation:"
            End If

            ' Formatting happens after the swap, so the question style goes to whichever text is
            ' now shown.
            d = FormatText(d, 2, mpQA.Q)
            a = FormatText(a, 2, mpQA.A)

            ' Odd wr leaves 2 lines of answer space; even wr leaves 6 lines for definitions (wr up
            ' to 200) or 4 lines for formulas.
            If wr Mod 2 = 1 Then
                d = d & NL & AnsSpace(mpAnswerOptions.mp2lineLong, True)
            Else
                If wr <= 200 Then
                    d = d & NL & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                Else
                    d = d & NL & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                End If
            End If
            q(qq, i) = d : an(qq, i) = a
        Next i
    End Sub

    Public Sub proof()
        'proof
        Dim i, a As Integer
        Dim d, b As String
        For i = 1 To qsect
            GetQ(i)
            ' d and b are cleared on every pass, so a wr with no matching branch leaves empty
            ' strings rather than the previous item.
            d = "" : b = ""
            If wr.Between(1, 6) Then
                ' wr is joined onto the name as text, so wr = 4 fetches ProofToolkit4.
                GD2("ProofToolkit" & wr, d, b)
                If wr = 3 Or wr = 6 Then
                    ' The same random number replaces a placeholder in both question and answer,
                    ' so the two stay consistent; $ takes a value from rand(1, 5) and £ from
                    ' rand(2, 5).
                    If d.Contains("$") = True Then a = rand(1, 5, "") : d = d.Replace("$", a) : b = b.Replace("$", a)
                    If d.Contains("£") = True Then a = rand(2, 5, "") : d = d.Replace("£", a) : b = b.Replace("£", a)
                End If
                Select Case wr
                    Case 1 : q(qq, 0) = "Give an algebraic expression for the following:"
                    Case 2 : q(qq, 0) = "Give an algebraic expression or expressions for the following, simplifying where possible:"
                    Case 3 : q(qq, 0) = "Give an algebraic expression for the following, simplifying where possible:"
                    Case 4 : q(qq, 0) = "Give an algebraic expression for the following, simplifying where possible:"
                    Case 5 : q(qq, 0) = "Give an algebraic expression for the following, simplifying where possible:"
                    Case 6 : q(qq, 0) = "How do you prove that an expression always gives:"
                End Select

                q(qq, i) = FormatText(d, 2, mpQA.Q) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                ' Unlike the other branches, this answer is stored without passing through
                ' FormatText.
                an(qq, i) = b
            End If

            If wr.Between(11, 20) Then
                ' Subtraction binds tighter than &, so wr = 13 fetches Counterexamples3.
                GD2("Counterexamples" & wr - 10, d, b)
                q(qq, 0) = "Prove that the following statements are untrue:"
                q(qq, i) = FormatText(d, 2, mpQA.Q) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                an(qq, i) = FormatText(b, 1, mpQA.A)
            End If
            If wr.Between(21, 26) Then
                ' wr = 21 to 26 fetch Proof1 to Proof6 by the same offset rule.
                GD2("Proof" & wr - 20, d, b)
                q(qq, 0) = "Prove the following statements:"
                q(qq, i) = FormatText(d, 2, mpQA.Q) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                an(qq, i) = FormatText(b, 1, mpQA.A)
            End If

            If wr = 27 Then
                ' The expression is c1x^2 + 2c1c2x + (c1c2^2 + cc), which equals c1(x + c2)^2 +
                ' cc. With c1 and cc positive the squared term is never negative, so the least
                ' value is cc. Example: c1 = 2, c2 = -3, cc = 4 gives 2x^2 - 12x + 22 = 2(x - 3)^2
                ' + 4.
                Dim c1, c2, cc As Integer
                Dim qstmp As New System.Collections.ObjectModel.Collection(Of Object)
                q(qq, 0) = "Prove the following statements:"
                c1 = If(Flip0101a(), 1, rand(2, 4, "compsq1"))
                c2 = randZeroless(-5, 5, "")
                cc = rand(1, 10, "")
                If Flip0101() Then
                    qstmp = caQ("<x>", c1, 2 * c1 * c2, (c1 * c2 * c2) + cc)
                    q(qq, i) = display(qstmp) & " is always positive." & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    ' The answer writes out the completed-square form from the same c1, c2 and cc,
                    ' so it matches the displayed expression.
                    an(qq, i) = String.Format("{0} = {1}(<x>{2})<2>{3}", display(qstmp), DoCoeff(c1, True), T2(c2, ""), T2(cc, "")) & " so the least value is " & T1(cc, "") & " <#therefore> always positive."
                Else
                    ' Negating c1 and cc flips the sign: the squared term is now never positive,
                    ' so the greatest value is cc, which is below zero. Example: c1 = -2, c2 = -3,
                    ' cc = -4 gives -2x^2 + 12x - 22 = -2(x - 3)^2 - 4.
                    c1 = 0 - c1 : cc = 0 - cc
                    qstmp = caQ("<x>", c1, 2 * c1 * c2, (c1 * c2 * c2) + cc)
                    q(qq, i) = display(qstmp) & " is always negative." & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    an(qq, i) = String.Format("{0} = {1}(<x>{2})<2>{3}", display(qstmp), DoCoeff(c1, True), T2(c2, ""), T2(cc, "")) & " so the greatest value is " & T1(cc, "") & " <#therefore> always negative."
                End If
            End If

            If wr.Between(31, 40) Then
                ' A coin flip picks either a provable statement or a false one from matching
                ' numbered sets, so the pupil must judge which it is, as the heading below asks.
                If wr = 31 Then
                    If Flip0101() Then
                        GD2("Proof3", d, b)
                    Else
                        GD2("Counterexamples1", d, b)
                    End If
                End If
                If wr = 32 Then
                    If Flip0101() Then
                        GD2("Proof4", d, b)
                    Else
                        GD2("Counterexamples2", d, b)
                    End If
                End If
                If wr = 33 Then
                    If Flip0101() Then
                        GD2("Proof5", d, b)
                    Else
                        GD2("Counterexamples3", d, b)
                    End If
                End If
                q(qq, 0) = "Decide if the following are true or false, justifying your answers:"
                q(qq, i) = FormatText(d, 2, mpQA.Q) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                an(qq, i) = FormatText(b, 1, mpQA.A)
            End If
        Next i
    End Sub

#End Region
End Module
