' Builds a numbered question from a topic code: qgen stores the question number and part count in
' the module-level qq, qsect and NumParts, splits the code into a topic name and numeric subtopic
' codes, and then dispatches on the topic name to a generator routine. The generators write the
' question text into q(qq, part) and the answers into an(qq, part); tables, for one, relies on the
' qq and qsect set just before it is called. If part 1 is still empty after dispatch, qgen
' replaces the question with a single topic-does-not-exist part.
Partial Module MathSet

    ''' <summary>
    ''' The arguments are passed ByRef but are only read here. qq and qsect are module-level, so
    ''' they must be set before any generator runs, and the next call overwrites them.
    ''' </summary>
    Sub qgen(ByRef TopicCode As String, ByRef QuestionNumber As Integer, ByRef CountSubsections As Integer)

        qq = QuestionNumber
        qsect = CountSubsections

        NumParts(qq) = qsect

        ' TopicCode must contain a dot, because TopicSplit(1) is read next; anything after a
        ' second dot is ignored.
        TopicSplit = TopicCode.Split("."c)

        TopicName = TopicSplit(0)
        Subtopic = TopicSplit(1)

        SubtopicSplit = Subtopic.Split("/"c)
        ' UBound gives the last index, not the count: for "tables.3/7" the subtopic "3/7" splits
        ' into two pieces, so NumSubtopics is 1, SubtopicCode(0) is 3 and SubtopicCode(1) is 7.
        NumSubtopics = UBound(SubtopicSplit)

        Dim i As Integer

        For i = 0 To NumSubtopics
            ' Val reads the leading number of each piece and gives 0 for a piece with no leading
            ' digits.
            SubtopicCode(i) = Val(SubtopicSplit(i))
        Next

        ' A key need not share its routine's name: "percent" runs percnt and "transformations"
        ' runs transformations2. A name matching no case runs nothing and is caught by the check
        ' below.
        Select Case TopicName

            'GCSE TOPICS
            Case "tables"
                tables()
            Case "fourops"
                fourops()
            Case "bidmas"
                bidmas()
            Case "factors"
                factors()
            Case "cancelfractions"
                cancelfractions()
            Case "fractions"
                fractions()
            Case "decimals"
                decimals()
            Case "surds"
                surds()
            Case "numindices"
                numindices()
            Case "venn"
                venn()
            Case "sets"
                sets()
            Case "fpdconvert"
                fpdconvert()
            Case "percent"
                percnt()
            Case "ratios"
                ratios()
            Case "dpsf"
                dpsf()
            Case "bounds"
                bounds()
            Case "standardform"
                standardform()
            Case "indices1"
                indices1()
            Case "wordyalgebra"
                wordyalgebra()
            Case "collect"
                collect()
            Case "expand1"
                expand1()
            Case "expand2"
                expand2()
            Case "expand3"
                expand3()
            Case "factor2"
                factor2()
            Case "completesquare"
                completesquare()
            Case "algfractions1"
                algfractions1()
            Case "rearrange"
                rearrange()
            Case "equations1"
                equations1()
            Case "proportion"
                proportion()
            Case "simeqn"
                simeqn()
            Case "quadsolve"
                quadsolve()
            Case "inequals"
                inequals()
            Case "regions"
                regions()
            Case "sequence"
                sequence()
            Case "functions"
                functions()

            Case "coords"
                coords()
            Case "lineargraph"
                lineargraph()
            Case "circletangent"
                circletangent()

            Case "plotgraph"
                plotgraph()
            Case "sketchgraph"
                sketchgraph()
            Case "transformgraph"
                transformgraph()

            Case "angles"
                angles()
            Case "construct"
                construct()
            Case "circle1"
                circle1()
            Case "trig1"
                trig1()
            Case "trig2"
                trig2()

            Case "convert1"
                convert1()
            Case "mensur"
                mensur()
            Case "mensur3D"
                mensur3D()
            Case "vectors1"
                vectors1()

            Case "transformations"
                transformations2()
            Case "scatter"
                scatter()
            Case "piechart"
                piechart()
            Case "cumfreq"
                cumfreq()
            Case "freqdensity"
                freqdensity()
            Case "stat1"
                stat1()
            Case "prob1"
                prob1()

            'GCSE HM TOPICS
            Case "definitions"
                definitions()
            Case "polynomial1"
                polynomial1()
            Case "proof"
                proof()
            Case "binomial"
                binomial()

            Case "differ1"
                differ1()
            Case "chainrule"
                chainrule()

            Case "integrate1"
                integrate1()

            Case "logexp1"
                logexp1()
            Case "matrices"
                matrices()
            Case "complex"
                complex()

            Case "vectorA"
                vectorA()

            'ST S1 questions
            Case "ST_definitions"
                ST_definitions()
            Case "ST_binomial"
                ST_binomial()
            Case "ST_locspread"
                ST_locspread()
            Case "ST_correlation"
                ST_correlation()
            Case "ST_venn"
                ST_venn()
            Case "ST_normal"
                ST_normal()

            'ST D1 questions
            Case "d1network"
                d1network()
            Case "d1packing"
                d1packing()
            Case "d1sorting"
                d1sorting()

            Case "d1order"
                d1order()
            Case "d1LP"
                d1LP()

            Case "d1simplex"
                d1simplex()


        End Select

        ' Catches both an unknown topic and a generator that left part 1 blank. The error text
        ' goes into the question header and the first answer, and NumParts is cut back to 1 so
        ' that only that one part is counted.
        If q(qq, 1) = "" Then
            q(qq, 0) = TxTopicDoesNotExist
            an(qq, 1) = TxTopicDoesNotExist
            NumParts(qq) = 1
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Makes one multiplication fact per part, using the value of wr after GetQ(i) to choose the
    ''' range of the other factor.
    ''' </summary>
    Sub tables()
        q(qq, 0) = TxWorkOut

        Dim i, r1, r2 As Integer

        For i = 1 To qsect
            GetQ(i)
            ' In the 0 to 10 band the other factor comes from "ran1-10". r1 only decides which
            ' factor is written first, so the answer is the same either way: wr=7, r2=4 and r1=1
            ' give "4 <#times> 7" with answer 28.
            If wr.Between(0, 10) Then
                r1 = GD1("50-50")
                r2 = GD1("ran1-10")
                If r1 = 1 Then
                    q(qq, i) = r2 & " <#times> " & wr
                Else
                    q(qq, i) = wr & " <#times> " & r2
                End If
                an(qq, i) = wr * r2
            End If

            ' For 11 and 12 the other factor is drawn with "ran1-12" instead, so wr=12 and r2=11
            ' give answer 132.
            If wr.Between(11, 12) Then
                r1 = GD1("50-50")
                r2 = GD1("ran1-12")
                If r1 = 1 Then
                    q(qq, i) = r2 & " <#times> " & wr
                Else
                    q(qq, i) = wr & " <#times> " & r2
                End If
                an(qq, i) = wr * r2
            End If
            ' Sits outside both range checks, so every part gets its short-answer space after the
            ' product text.
            q(qq, i) = q(qq, i) & AnsSpace(mpAnswerOptions.mpShortAnswer, True)
        Next

    End Sub

End Module
