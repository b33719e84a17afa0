Partial Module MathSet
    ''' <summary>
    ''' Builds Venn-diagram and two-way-table probability questions for each of the qsect parts of
    ''' the current section. Each pass calls GetQ(k); then the value of wr picks one generator,
    ''' which writes the part's question into q(qq, k), its answer into an(qq, k) and the section
    ''' heading into q(qq, 0). Codes below 100 draw Venn diagrams. The block 100 higher, with the
    ''' same last two digits, asks the same kind of question on a two-way table.
    ''' </summary>
    Public Sub ST_venn()
        ' total holds the item count for the counting variants, drawn by Ran(50, 100). When 0 is
        ' passed to the fill helpers instead, the code treats the cells as probabilities summing
        ' to 1, which is why complements are written as 1 minus a region.
        Dim k, choice, total As Integer
        Dim txt As String, words As String, symbols As String, rel As String, evA As String, evB As String, verb As String, item1 As String, item2 As String, item3 As String, people As String
        Dim isIndep As Boolean

        ' Default letters. The GD2/GD3 calls overwrite them before they are printed, and the word
        ' problems replace them with item initials.
        Dim setA As String = "A"
        Dim setB As String = "B"
        Dim setC As String = "C"
        ' Cell strings fed to the diagram templates. An empty string prints an empty cell, which
        ' is how the completion questions show a blank diagram. Each name gives its region: cellA
        ' is A only, cellAB is A and B, cellOut is outside every set, cellABC is the centre, and
        ' so on.
        Dim cellA As String = ""
        Dim cellB As String = ""
        Dim cellAB As String = ""
        Dim cellOut As String = ""
        Dim cellC As String = ""
        Dim cellAC As String = ""
        Dim cellABC As String = ""
        Dim cellBC As String = ""

        evA = "" : evB = ""
        ' Region values filled by FillVenn2/FillVenn3 and their "any" forms, as the cell
        ' assignments below show. A1 is A only, B1 B only, C1 A∩B only, D1 outside. A2 is C only,
        ' B2 A∩C only, C2 B∩C only, D2 all three. They are declared outside the loop, so values
        ' set on the k = 1 pass are still there for later parts that share one diagram.
        Dim A1 As Decimal, B1 As Decimal, C1 As Decimal, D1 As Decimal
        Dim A2 As Decimal, B2 As Decimal, C2 As Decimal, D2 As Decimal
        ' Derived totals whose meaning depends on the block. In the three-set independence block,
        ' A10, B10, D10 and H10 are the four cells of A against B with C folded in. Elsewhere A10,
        ' B10 and C10 are the totals for A, B and C. D10, E10 and F10 are A∩B, A∩C and B∩C
        ' including the centre, G10 is the centre and H10 is the outside region.
        Dim A10 As Decimal, B10 As Decimal, C10 As Decimal, D10 As Decimal, E10 As Decimal, F10 As Decimal, G10 As Decimal, H10 As Decimal
        Dim prob As Decimal
        ' Numerator and denominator of the conditional-probability answers. Every case sets both
        ' fields, so nothing carries over from the previous part.
        Dim TG As fraction
        For k = 1 To qsect
            GetQ(k)
            ' Independence question on a two-set Venn diagram. The coin flip decides whether the
            ' filled diagram should be independent. The worked answer shows P(first) × P(second)
            ' followed by = or ≠ and P(both).
            If wr.Between(1, 10) Then '2 way Venn
                GD2("rancapletter", setA, setB) : isIndep = Flip0101b()
                ' rel comes from the flag, not from the numbers, so the printed relation relies on
                ' FillVenn2 filling the cells to match isIndep.
                If isIndep Then rel = Eq Else rel = " <#notequal> "
                FillVenn2(A1, B1, C1, D1, 0, isIndep)
                q(qq, 0) = "The Venn diagram shows the probability of two events occurring."
                txt = If(isIndep, "Independent since ", "Not independent since ")
                evA = setA : evB = setB
                ' The cell strings are set before the Select because the blankit3 calls receive
                ' them there, and the diagram is formatted from them afterwards.
                cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                ' The remainder picks the pair of events asked about: 1 is A with B, 2 is A′ with
                ' B, 3 is A with B′, and 4 is A′ with B′. Each case multiplies the two marginals
                ' built from the cells and compares the product with the single cell they share.
                ' For case 2, P(A′) = B1 + D1, P(B) = B1 + C1 and P(A′∩B) = B1.
                Select Case wr Mod 5
                    Case 1
                        txt += A1 + C1 & " <#times> " & B1 + C1 & rel & C1 & "."
                        ' In the upper half of the range a value is also hidden. The three cells
                        ' offered to blankit3 are exactly the ones this case's working adds up,
                        ' and blankit3's result is printed as the missing value.
                        If wr > 5 Then txt += "<cr>[Missing value = " & blankit3(cellA, cellAB, cellB, "") & "]"
                    Case 2
                        txt += B1 + D1 & " <#times> " & B1 + C1 & rel & B1 & "."
                        ' The prime is appended only to the printed event name. The cells stay as
                        ' filled, and the working above already uses the complement's regions.
                        evA += " <#prime>"
                        If wr > 5 Then txt += "<cr>[Missing value = " & blankit3(cellOut, cellAB, cellB, "") & "]"
                    Case 3
                        ' For A and B′, P(B′) is A only plus outside, A1 + D1, and the shared cell
                        ' is A only.
                        txt += A1 + C1 & " <#times> " & A1 + D1 & rel & A1 & "."
                        evB += " <#prime>"
                        If wr > 5 Then txt += "<cr>[Missing value = " & blankit3(cellA, cellAB, cellOut, "") & "]"
                    Case 4
                        ' For A′ and B′, both marginals include the outside cell D1, which is also
                        ' their intersection.
                        txt += B1 + D1 & " <#times> " & A1 + D1 & rel & D1 & "."
                        evA += " <#prime>" : evB += " <#prime>"
                        If wr > 5 Then txt += "<cr>[Missing value = " & blankit3(cellA, cellOut, cellB, "") & "]"
                End Select
                ' Formatted after the Select, so the diagram shows the cell strings as they stand
                ' once the working and any blankit3 call are done.
                q(qq, k) = String.Format(Venn2_72, setA, setB, cellA, cellAB, cellB, cellOut) & String.Format("<cr>Are events {0} and {1} independent?<cr>", evA, evB) & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                an(qq, k) = txt
            End If
            ' The same independence question laid out as a two-way table. The cases and working
            ' match the Venn block, and the hiding threshold moves to 105.
            If wr.Between(101, 110) Then '2 way table 
                GD2("rancapletter", setA, setB) : isIndep = Flip0101b()
                If isIndep Then rel = Eq Else rel = " <#notequal> "
                FillVenn2(A1, B1, C1, D1, 0, isIndep)
                q(qq, 0) = "The two-way table shows the probability of two events occurring."
                txt = If(isIndep, "Independent since ", "Not independent since ")
                evA = setA : evB = setB
                cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                Select Case wr Mod 5
                    Case 1
                        txt += A1 + C1 & " <#times> " & B1 + C1 & rel & C1 & "."
                        If wr > 105 Then txt += "<cr>[Missing value = " & blankit3(cellA, cellAB, cellB, "") & "]"
                    Case 2
                        txt += B1 + D1 & " <#times> " & B1 + C1 & rel & B1 & "."
                        evA += " <#prime>"
                        If wr > 105 Then txt += "<cr>[Missing value = " & blankit3(cellOut, cellAB, cellB, "") & "]"
                    Case 3
                        txt += A1 + C1 & " <#times> " & A1 + D1 & rel & A1 & "."
                        evB += " <#prime>"
                        If wr > 105 Then txt += "<cr>[Missing value = " & blankit3(cellA, cellAB, cellOut, "") & "]"
                    Case 4
                        txt += B1 + D1 & " <#times> " & A1 + D1 & rel & D1 & "."
                        evA += " <#prime>" : evB += " <#prime>"
                        If wr > 105 Then txt += "<cr>[Missing value = " & blankit3(cellA, cellOut, cellB, "") & "]"
                End Select
                ' TwoWay_72 takes the two letters and then nine cells. The first row is A∩B, A′∩B
                ' and its row total. The second row is A∩B′, A′∩B′ and its row total. Then come
                ' the two column totals and the grand total, as the filled answer for codes
                ' 121–130 shows. All totals are left blank here.
                q(qq, k) = String.Format(TwoWay_72, setA, setB, cellAB, cellB, "", cellA, cellOut, "", "", "", "") & String.Format("<cr>Are events {0} and {1} independent?<cr>", evA, evB) & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                an(qq, k) = txt
            End If
            ' Independence question on a three-set diagram that tests only one pair of the three
            ' events. The printed pair depends on choice below.
            If wr.Between(11, 20) Then '3 way Venn
                GD3("rancapletter3", setA, setB, setC) : isIndep = Flip0101b()
                If isIndep Then rel = Eq Else rel = " <#notequal> "
                FillVenn3(A1, B1, C1, D1, A2, B2, C2, D2, 0, isIndep)
                q(qq, 0) = "The Venn diagram shows the probability of three events occurring."
                txt = If(isIndep, "Independent since ", "Not independent since ")
                evA = setA : evB = setB
                ' Eight cells: A1, C1 and B1 are A only, A∩B only and B only. D1 is outside. B2,
                ' C2 and D2 are A∩C only, B∩C only and the centre. A2 is C only.
                cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1) : cellAC = CStr(B2) : cellBC = CStr(C2) : cellABC = CStr(D2) : cellC = CStr(A2)
                ' choice sets which pair is printed: 1 keeps A and B, 2 asks about A and C, 3
                ' about B and C. It is set before the Select so the primes added there attach to
                ' the relabelled names.
                choice = rand(1, 3, "swapvenn")
                If choice = 2 Then evB = setC
                If choice = 3 Then evA = setB : evB = setC

                ' The eight regions are collapsed to the four cells of a two-event table. A10 is A
                ' only plus A∩C only, B10 is B only plus B∩C only, D10 is A∩B with or without C,
                ' and H10 is outside plus C only. For example, A10 = 0.2, B10 = 0.3, D10 = 0.2 and
                ' H10 = 0.3 give 0.4 × 0.5 against 0.2.
                A10 = A1 + B2 : B10 = B1 + C2 : D10 = C1 + D2 : H10 = D1 + A2
                Select Case wr Mod 5
                    Case 1
                        txt += A10 + D10 & " <#times> " & B10 + D10 & rel & D10 & "."
                        ' In each case, the six cells offered to blankit6 are exactly those that
                        ' make up the totals in that case's working, including cellC and cellOut
                        ' wherever H10 is used.
                        If wr > 15 Then txt += "<cr>[Missing value = " & blankit6(cellA, cellAB, cellB, cellAC, cellABC, cellBC) & "]"
                    Case 2
                        ' A′ with B: P(A′) = B10 + H10, P(B) = B10 + D10 and their shared part is
                        ' B10.
                        txt += B10 + H10 & " <#times> " & B10 + D10 & rel & B10 & "."
                        evA += " <#prime>"
                        If wr > 15 Then txt += "<cr>[Missing value = " & blankit6(cellOut, cellAB, cellB, cellC, cellABC, cellBC) & "]"
                    Case 3
                        txt += A10 + D10 & " <#times> " & A10 + H10 & rel & A10 & "."
                        evB += " <#prime>"
                        If wr > 15 Then txt += "<cr>[Missing value = " & blankit6(cellA, cellAB, cellOut, cellAC, cellABC, cellC) & "]"
                    Case 4
                        txt += B10 + H10 & " <#times> " & A10 + H10 & rel & H10 & "."
                        evA += " <#prime>" : evB += " <#prime>"
                        If wr > 15 Then txt += "<cr>[Missing value = " & blankit6(cellA, cellOut, cellB, cellAC, cellC, cellBC) & "]"
                End Select
                ' The swaps run after the working text is complete, so the working keeps the
                ' values as computed and only where the cells are drawn changes. Choice 2
                ' exchanges A∩B with A∩C and B only with C only. Choice 3 exchanges A∩B with B∩C
                ' and A only with C only.
                Select Case choice
                    Case 2
                        Swap(cellAB, cellAC) : Swap(cellB, cellC)
                    Case 3
                        Swap(cellAB, cellBC) : Swap(cellA, cellC)
                End Select
                ' Venn3_72 takes the three letters and then eight cells in the order A only, A∩B,
                ' B only, centre, A∩C, B∩C, C only, outside.
                q(qq, k) = String.Format(Venn3_72, setA, setB, setC, cellA, cellAB, cellB, cellABC, cellAC, cellBC, cellC, cellOut) & String.Format("<cr>Are events {0} and {1} independent?<cr>", evA, evB) & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                an(qq, k) = txt
            End If
            ' Completion questions: facts about the events are printed above an empty diagram, and
            ' the answer is the filled diagram. Codes ending in 1/6, 2/7 and 3/8 give two sets,
            ' three sets in a chain, and three fully overlapping sets. The higher code of each
            ' pair prints set symbols instead of the words "and" and "or".
            If wr.Between(21, 30) Then 'Venn Linked/harder 
                q(qq, 0) = "Complete the Venn diagram using the information provided." : txt = ""
                If wr = 21 Or wr = 26 Then
                    GD2("rancapletter", setA, setB) 'get outlying events given parts to use
                    ' Passing 0 as the total fills the cells as probabilities, and the statements
                    ' take complements as 1 minus a region.
                    FillVenn2any(A1, B1, C1, D1, 0)
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                    ' Each of the six wordings gives enough to fix the four cells: two marginals,
                    ' possibly as complements, plus either the intersection or the union. For
                    ' example, A1 = 0.3, C1 = 0.2 and B1 = 0.1 in case 2 print P(A) = 0.5, P(B) =
                    ' 0.3 and P(A or B) = 0.6.
                    Select Case rand(1, 6, "venn2")
                        Case 1
                            ' QQ stands in for the joining word "and" so that the symbol
                            ' replacement below touches only the "and" inside P(...). Underscores
                            ' mark spaces that later become non-breaking.
                            txt = String.Format("For events {0} QQ {1}, P({0})_=_{2}, P({1})_=_{3} QQ P({0}_and_{1})_=_{4}", setA, setB, A1 + C1, B1 + C1, C1)
                        Case 2
                            txt = String.Format("For events {0} QQ {1}, P({0})_=_{2}, P({1})_=_{3} QQ P({0}_or_{1})_=_{4}", setA, setB, A1 + C1, B1 + C1, A1 + B1 + C1)
                        Case 3
                            txt = String.Format("For events {0} QQ {1}, P({0} <#prime>)_=_{2}, P({1})_=_{3} QQ P({0}_and_{1})_=_{4}", setA, setB, 1 - (A1 + C1), B1 + C1, C1)
                        Case 4
                            txt = String.Format("For events {0} QQ {1}, P({0})_=_{2}, P({1}_<#prime>)_=_{3} QQ P({0}_or_{1})_=_{4}", setA, setB, A1 + C1, 1 - (B1 + C1), A1 + B1 + C1)
                        Case 5
                            txt = String.Format("For events {0} QQ {1}, P({0}_<#prime>)_=_{2}, P({1}_<#prime>)_=_{3} QQ P({0}_and_{1})_=_{4}", setA, setB, 1 - (A1 + C1), 1 - (B1 + C1), C1)
                        Case 6
                            txt = String.Format("For events {0} QQ {1}, P({0}_<#prime>)_=_{2}, P({1}_<#prime>)_=_{3} QQ P({0}_or_{1})_=_{4}", setA, setB, 1 - (A1 + C1), 1 - (B1 + C1), A1 + B1 + C1)
                    End Select
                    ' The code replaces "_or" rather than "or" so that the "or" in "For" is
                    ' untouched; only the "or" inside P(...) follows an underscore. Symbols are
                    ' substituted first, and only then does QQ become "and", so the joining word
                    ' survives.
                    If wr = 26 Then txt = txt.Replace("and", "<#intersection>").Replace("_or", "_<#union>")
                    ' The two-set statements are passed to FormatText with 2 and the three-set
                    ' ones with 1. It runs after every placeholder is gone.
                    txt = txt.Replace("QQ", "and").Replace("_", "<#nbsp>") : txt = FormatText(txt, 2, mpQA.Q)
                    q(qq, k) = txt & ".<cr>" & String.Format(Venn2_72, setA, setB, "", "", "", "")
                    an(qq, k) = String.Format(Venn2_72, setA, setB, cellA, cellAB, cellB, cellOut)
                End If
                ' Chain of three sets. Adding B2 to A1 folds A∩C only into A only, and adding D2
                ' to C1 folds the centre into A∩B. After that A and C share no region, and the six
                ' remaining regions fit Euler121_72.
                If wr = 22 Or wr = 27 Then
                    GD3("rancapletter3", setA, setB, setC) 'get outlying events given parts to use
                    FillVenn3any(A1, B1, C1, D1, A2, B2, C2, D2, 0)
                    A1 += B2 : C1 += D2
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1) : cellAC = CStr(B2) : cellBC = CStr(C2) : cellABC = CStr(D2) : cellC = CStr(A2)
                    ' After the fold, P(B) = B1 + C1 + C2, P(C) = A2 + C2 and P(B or C) = C1 + B1
                    ' + C2 + A2. Every wording gives five facts covering the five regions inside
                    ' the sets.
                    Select Case rand(1, 6, "venn2")
                        Case 1
                            txt = String.Format("For events {0}, {1} QQ {2}, P({0})_=_{3}, P({1})_=_{4}, P({2})_=_{5}, P({0}_and_{1})_=_{6} QQ P({1}_and_{2})_=_{7}", setA, setB, setC, A1 + C1, B1 + C1 + C2, A2 + C2, C1, C2)
                        Case 2
                            txt = String.Format("For events {0}, {1} QQ {2}, P({0})_=_{3}, P({1})_=_{4}, P({2})_=_{5}, P({0}_and_{1})_=_{6} QQ P({1}_or_{2})_=_{7}", setA, setB, setC, A1 + C1, B1 + C1 + C2, A2 + C2, C1, C1 + B1 + C2 + A2)
                        Case 3
                            txt = String.Format("For events {0}, {1} QQ {2}, P({0})_=_{3}, P({1})_=_{4}, P({2})_=_{5}, P({0}_or_{1})_=_{6} QQ P({1}_or_{2})_=_{7}", setA, setB, setC, A1 + C1, B1 + C1 + C2, A2 + C2, A1 + C1 + B1 + C2, C1 + B1 + C2 + A2)
                        Case 4
                            txt = String.Format("For events {0}, {1} QQ {2}, P({0}_<#prime>)_=_{3}, P({1})_=_{4}, P({2})_=_{5}, P({0}_and_{1})_=_{6} QQ P({1}_and_{2})_=_{7}", setA, setB, setC, 1 - (A1 + C1), B1 + C1 + C2, A2 + C2, C1, C2)
                        Case 5
                            txt = String.Format("For events {0}, {1} QQ {2}, P({0})_=_{3}, P({1}_<#prime>)_=_{4}, P({2})_=_{5}, P({0}_and_{1})_=_{6} QQ P({1}_or_{2})_=_{7}", setA, setB, setC, A1 + C1, 1 - (B1 + C1 + C2), A2 + C2, C1, C1 + B1 + C2 + A2)
                        Case 6
                            txt = String.Format("For events {0}, {1} QQ {2}, P({0})_=_{3}, P({1})_=_{4}, P({2}_<#prime>)_=_{5}, P({0}_or_{1})_=_{6} QQ P({1}_or_{2})_=_{7}", setA, setB, setC, A1 + C1, B1 + C1 + C2, 1 - (A2 + C2), A1 + C1 + B1 + C2, C1 + B1 + C2 + A2)
                    End Select
                    If wr = 27 Then txt = txt.Replace("and", "<#intersection>").Replace("_or", "_<#union>")
                    txt = txt.Replace("QQ", "and").Replace("_", "<#nbsp>") : txt = FormatText(txt, 1, mpQA.Q)
                    q(qq, k) = txt & ".<cr>" & String.Format(Euler121_72, setA, setB, setC, "", "", "", "", "", "")
                    ' Euler121_72 takes the three letters and then six cells: A only, A∩B, B only,
                    ' B∩C, C only, outside.
                    an(qq, k) = String.Format(Euler121_72, setA, setB, setC, cellA, cellAB, cellB, cellBC, cellC, cellOut)
                End If

                ' Full three-set diagram. The seven facts are the three marginals, three pairwise
                ' facts and the triple fact, so the solver can work outward from the centre.
                If wr = 23 Or wr = 28 Then 'any 3 outlying events
                    GD3("rancapletter3", setA, setB, setC)
                    FillVenn3any(A1, B1, C1, D1, A2, B2, C2, D2, 0)
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1) : cellAC = CStr(B2) : cellBC = CStr(C2) : cellABC = CStr(D2) : cellC = CStr(A2)
                    ' A10, B10 and C10 are each a set's total, the sum of its four regions.
                    A10 = A1 + C1 + B2 + D2 : B10 = B1 + C1 + C2 + D2 : C10 = A2 + B2 + C2 + D2 'ABC
                    D10 = C1 + D2 : E10 = B2 + D2 : F10 = C2 + D2 : G10 = D2 'AB AC BC ABC
                    H10 = D1
                    Select Case rand(1, 6, "venn2")
                        Case 1
                            txt = String.Format("For events {0}, {1} QQ {2}, P({0})_=_{3}, P({1})_=_{4}, P({2})_=_{5}, P({0}_and_{1})_=_{6}, P({0}_and_{2})_=_{7}, P({1}_and_{2})_=_{8} QQ P({0}_and_{1}_and_{2})_=_{9}", setA, setB, setC, A10, B10, C10, D10, E10, F10, G10)
                        Case 2
                            ' Unions use inclusion–exclusion on the totals, P(A or B) = A10 + B10
                            ' − D10. For example, A10 = 0.5, B10 = 0.4 and D10 = 0.15 print P(A or
                            ' B) = 0.75.
                            txt = String.Format("For events {0}, {1} QQ {2}, P({0})_=_{3}, P({1})_=_{4}, P({2})_=_{5}, P({0}_or_{1})_=_{6}, P({0}_and_{2})_=_{7}, P({1}_and_{2})_=_{8} QQ P({0}_and_{1}_and_{2})_=_{9}", setA, setB, setC, A10, B10, C10, A10 + B10 - D10, E10, F10, G10)
                        Case 3
                            txt = String.Format("For events {0}, {1} QQ {2}, P({0})_=_{3}, P({1})_=_{4}, P({2})_=_{5}, P({0}_and_{1})_=_{6}, P({0}_or_{2})_=_{7}, P({1}_or_{2})_=_{8} QQ P({0}_and_{1}_and_{2})_=_{9}", setA, setB, setC, A10, B10, C10, D10, A10 + C10 - E10, B10 + C10 - F10, G10)
                        Case 4
                            txt = String.Format("For events {0}, {1} QQ {2}, P({0})_=_{3}, P({1})_=_{4}, P({2})_=_{5}, P({0}_or_{1})_=_{6}, P({0}_or_{2})_=_{7}, P({1}_or_{2})_=_{8} QQ P({0}_and_{1}_and_{2})_=_{9}", setA, setB, setC, A10, B10, C10, A10 + B10 - D10, A10 + C10 - E10, B10 + C10 - F10, G10)
                        Case 5
                            ' The triple union is 1 minus the outside region H10.
                            txt = String.Format("For events {0}, {1} QQ {2}, P({0})_=_{3}, P({1})_=_{4}, P({2})_=_{5}, P({0}_and_{1})_=_{6}, P({0}_and_{2})_=_{7}, P({1}_and_{2})_=_{8} QQ P({0}_or_{1}_or_{2})_=_{9}", setA, setB, setC, A10, B10, C10, D10, E10, F10, 1 - H10)
                        Case 6
                            txt = String.Format("For events {0}, {1} QQ {2}, P({0})_=_{3}, P({1})_=_{4}, P({2})_=_{5}, P({0}_or_{1})_=_{6}, P({0}_or_{2})_=_{7}, P({1}_or_{2})_=_{8} QQ P({0}_or_{1}_or_{2})_=_{9}", setA, setB, setC, A10, B10, C10, A10 + B10 - D10, A10 + C10 - E10, B10 + C10 - F10, 1 - H10)
                    End Select
                    If wr = 28 Then txt = txt.Replace("and", "<#intersection>").Replace("_or", "_<#union>")
                    txt = txt.Replace("QQ", "and").Replace("_", "<#nbsp>") : txt = FormatText(txt, 1, mpQA.Q)
                    ' The question shows the same template with every cell empty, and the answer
                    ' fills the eight regions.
                    q(qq, k) = txt & ".<cr>" & String.Format(Venn3_72, setA, setB, setC, "", "", "", "", "", "", "", "")
                    an(qq, k) = String.Format(Venn3_72, setA, setB, setC, cellA, cellAB, cellB, cellABC, cellAC, cellBC, cellC, cellOut)
                End If

            End If

            ' Two-way-table version of the two-set completion. The answer fills the four inner
            ' cells, both row and column totals, and a grand total of 1.
            If wr.Between(121, 130) Then '2 way table 
                q(qq, 0) = "Complete the two-way table using the information provided." : txt = ""
                If wr = 121 Or wr = 126 Then
                    GD2("rancapletter", setA, setB) 'get outlying events given parts to use
                    FillVenn2any(A1, B1, C1, D1, 0)
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                    Select Case rand(1, 6, "venn2")
                        Case 1
                            ' No underscores here: "<cr>" breaks the line and the spaces stay
                            ' ordinary.
                            txt = String.Format("For events {0} QQ {1}, P({0}) = {2},<cr>P({1}) = {3} QQ P({0} and {1}) = {4}", setA, setB, A1 + C1, B1 + C1, C1)
                        Case 2
                            txt = String.Format("For events {0} QQ {1}, P({0}) = {2},<cr>P({1}) = {3} QQ P({0} or {1}) = {4}", setA, setB, A1 + C1, B1 + C1, A1 + B1 + C1)
                        Case 3
                            txt = String.Format("For events {0} QQ {1}, P({0} <#prime>) = {2},<cr>P({1}) = {3} QQ P({0} and {1}) = {4}", setA, setB, 1 - (A1 + C1), B1 + C1, C1)
                        Case 4
                            txt = String.Format("For events {0} QQ {1}, P({0}) = {2},<cr>P({1} <#prime>) = {3} QQ P({0} or {1}) = {4}", setA, setB, A1 + C1, 1 - (B1 + C1), A1 + B1 + C1)
                        Case 5
                            txt = String.Format("For events {0} QQ {1}, P({0} <#prime>) = {2},<cr>P({1} <#prime>) = {3} QQ P({0} and {1}) = {4}", setA, setB, 1 - (A1 + C1), 1 - (B1 + C1), C1)
                        Case 6
                            txt = String.Format("For events {0} QQ {1}, P({0} <#prime>) = {2},<cr>P({1} <#prime>) = {3} QQ P({0} or {1}) = {4}", setA, setB, 1 - (A1 + C1), 1 - (B1 + C1), A1 + B1 + C1)
                    End Select
                    ' " or" with a leading space is replaced, which again leaves the "or" of "For"
                    ' alone.
                    If wr = 126 Then txt = txt.Replace("and", "<#intersection>").Replace(" or", " <#union>")
                    txt = txt.Replace("QQ", "and") : q(qq, k) = txt & ".<cr>" & String.Format(TwoWay_72, setA, setB, "", "", "", "", "", "", "", "", "")
                    ' Cell order: A∩B, B only, P(B), A only, outside, P(B′), P(A), P(A′), then the
                    ' grand total.
                    an(qq, k) = String.Format(TwoWay_72, setA, setB, C1, B1, C1 + B1, A1, D1, A1 + D1, C1 + A1, B1 + D1, 1)
                End If
            End If


            ' Counting version of codes 21–30. total is drawn from 50 to 100 and passed to the
            ' fill helper so the cells are counts. Complements become total minus a region, and
            ' the total is stated in the text.
            If wr.Between(31, 40) Then 'Venn Linked/harder - non-proportional
                q(qq, 0) = "Complete the Venn diagram; n(A) means the number of items in set A, etc." : txt = ""
                If wr = 31 Or wr = 36 Then
                    GD2("rancapletter", setA, setB) 'get outlying events given parts to use
                    total = Ran(50, 100) : FillVenn2any(A1, B1, C1, D1, total)
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                    Select Case rand(1, 6, "venn2")
                        Case 1
                            txt = String.Format("For sets {0} QQ {1}, n({0})_=_{2}, n({1})_=_{3} QQ n({0}_and_{1})_=_{4}", setA, setB, A1 + C1, B1 + C1, C1)
                        Case 2
                            txt = String.Format("For sets {0} QQ {1}, n({0})_=_{2}, n({1})_=_{3} QQ n({0}_or_{1})_=_{4}", setA, setB, A1 + C1, B1 + C1, A1 + B1 + C1)
                        Case 3
                            ' A complement count is total − (A1 + C1). For example, total 80 with
                            ' A1 + C1 = 35 prints n(A′) = 45.
                            txt = String.Format("For sets {0} QQ {1}, n({0}_<#prime>)_=_{2}, n({1})_=_{3} QQ n({0}_and_{1})_=_{4}", setA, setB, total - (A1 + C1), B1 + C1, C1)
                        Case 4
                            txt = String.Format("For sets {0} QQ {1}, n({0})_=_{2}, n({1}_<#prime>)_=_{3} QQ n({0}_or_{1})_=_{4}", setA, setB, A1 + C1, total - (B1 + C1), A1 + B1 + C1)
                        Case 5
                            txt = String.Format("For sets {0} QQ {1}, n({0}_<#prime>)_=_{2}, n({1}_<#prime>)_=_{3} QQ n({0}_and_{1})_=_{4}", setA, setB, total - (A1 + C1), total - (B1 + C1), C1)
                        Case 6
                            txt = String.Format("For sets {0} QQ {1}, n({0}_<#prime>)_=_{2}, n({1}_<#prime>)_=_{3} QQ n({0}_or_{1})_=_{4}", setA, setB, total - (A1 + C1), total - (B1 + C1), A1 + B1 + C1)
                    End Select
                    If wr = 36 Then txt = txt.Replace("and", "<#intersection>").Replace("_or", "_<#union>")
                    txt = txt.Replace("QQ", "and").Replace("_", "<#nbsp>")
                    ' The total sentence is appended after the placeholder swaps, so its words are
                    ' not altered, and FormatText runs last.
                    txt += String.Format(". There are {0} items in total.", total) : txt = FormatText(txt, 2, mpQA.Q)
                    ' Here the statement and the diagram are joined with NL, while the probability
                    ' versions use ".<cr>".
                    q(qq, k) = txt & NL & String.Format(Venn2_72, setA, setB, "", "", "", "")
                    an(qq, k) = String.Format(Venn2_72, setA, setB, cellA, cellAB, cellB, cellOut)
                End If
                ' Chain layout as in codes 22/27, with the same fold of B2 and D2 into A1 and C1.
                If wr = 32 Or wr = 37 Then 'all in
                    GD3("rancapletter3", setA, setB, setC)
                    total = Ran(50, 100)
                    FillVenn3any(A1, B1, C1, D1, A2, B2, C2, D2, total) : A1 += B2 : C1 += D2
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1) : cellAC = CStr(B2) : cellBC = CStr(C2) : cellABC = CStr(D2) : cellC = CStr(A2)
                    Select Case rand(1, 6, "venn2")
                        Case 1
                            ' Counts for B and C use the folded regions: n(B) = B1 + C1 + C2 and
                            ' n(C) = A2 + C2.
                            txt = String.Format("For sets {0}, {1} QQ {2}, n({0})_=_{3}, n({1})_=_{4}, n({2})_=_{5}, n({0}_and_{1})_=_{6} QQ n({1}_and_{2})_=_{7}", setA, setB, setC, A1 + C1, B1 + C1 + C2, A2 + C2, C1, C2)
                        Case 2
                            txt = String.Format("For sets {0}, {1} QQ {2}, n({0})_=_{3}, n({1})_=_{4}, n({2})_=_{5}, n({0}_and_{1})_=_{6} QQ n({1}_or_{2})_=_{7}", setA, setB, setC, A1 + C1, B1 + C1 + C2, A2 + C2, C1, C1 + B1 + C2 + A2)
                        Case 3
                            txt = String.Format("For sets {0}, {1} QQ {2}, n({0})_=_{3}, n({1})_=_{4}, n({2})_=_{5}, n({0}_or_{1})_=_{6} QQ n({1}_or_{2})_=_{7}", setA, setB, setC, A1 + C1, B1 + C1 + C2, A2 + C2, A1 + C1 + B1 + C2, C1 + B1 + C2 + A2)
                        Case 4
                            txt = String.Format("For sets {0}, {1} QQ {2}, n({0}_<#prime>)_=_{3}, n({1})_=_{4}, n({2})_=_{5}, n({0}_and_{1})_=_{6} QQ n({1}_and_{2})_=_{7}", setA, setB, setC, total - (A1 + C1), B1 + C1 + C2, A2 + C2, C1, C2)
                        Case 5
                            txt = String.Format("For sets {0}, {1} QQ {2}, n({0})_=_{3}, n({1}_<#prime>)_=_{4}, n({2})_=_{5}, n({0}_and_{1})_=_{6} QQ n({1}_or_{2})_=_{7}", setA, setB, setC, A1 + C1, total - (B1 + C1 + C2), A2 + C2, C1, C1 + B1 + C2 + A2)
                        Case 6
                            txt = String.Format("For sets {0}, {1} QQ {2}, n({0})_=_{3}, n({1})_=_{4}, n({2}_<#prime>)_=_{5}, n({0}_or_{1})_=_{6} QQ n({1}_or_{2})_=_{7}", setA, setB, setC, A1 + C1, B1 + C1 + C2, total - (A2 + C2), A1 + C1 + B1 + C2, C1 + B1 + C2 + A2)
                    End Select
                    If wr = 37 Then txt = txt.Replace("and", "<#intersection>").Replace("_or", "_<#union>")
                    txt = txt.Replace("QQ", "and").Replace("_", "<#nbsp>")
                    txt += String.Format(". There are {0} items in total.", total) : txt = FormatText(txt, 1, mpQA.Q)
                    q(qq, k) = txt & NL & String.Format(Euler121_72, setA, setB, setC, "", "", "", "", "", "")
                    an(qq, k) = String.Format(Euler121_72, setA, setB, setC, cellA, cellAB, cellB, cellBC, cellC, cellOut)
                End If
                ' Full three-set counts. The statements mirror codes 23/28, and total − H10 gives
                ' the triple union.
                If wr = 33 Or wr = 38 Then
                    GD3("rancapletter3", setA, setB, setC)
                    total = Ran(50, 100)
                    FillVenn3any(A1, B1, C1, D1, A2, B2, C2, D2, total)
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1) : cellAC = CStr(B2) : cellBC = CStr(C2) : cellABC = CStr(D2) : cellC = CStr(A2)
                    ' Same totals as codes 23/28, here as counts.
                    A10 = A1 + C1 + B2 + D2 : B10 = B1 + C1 + C2 + D2 : C10 = A2 + B2 + C2 + D2
                    D10 = C1 + D2 : E10 = B2 + D2 : F10 = C2 + D2 : G10 = D2
                    H10 = D1
                    Select Case rand(1, 6, "venn2")
                        Case 1
                            txt = String.Format("For sets {0}, {1} QQ {2}, n({0})_=_{3}, n({1})_=_{4}, n({2})_=_{5}, n({0}_and_{1})_=_{6}, n({0}_and_{2})_=_{7}, n({1}_and_{2})_=_{8} QQ n({0}_and_{1}_and_{2})_=_{9}", setA, setB, setC, A10, B10, C10, D10, E10, F10, G10)
                        Case 2
                            txt = String.Format("For sets {0}, {1} QQ {2}, n({0})_=_{3}, n({1})_=_{4}, n({2})_=_{5}, n({0}_or_{1})_=_{6}, n({0}_and_{2})_=_{7}, n({1}_and_{2})_=_{8} QQ n({0}_and_{1}_and_{2})_=_{9}", setA, setB, setC, A10, B10, C10, A10 + B10 - D10, E10, F10, G10)
                        Case 3
                            txt = String.Format("For sets {0}, {1} QQ {2}, n({0})_=_{3}, n({1})_=_{4}, n({2})_=_{5}, n({0}_and_{1})_=_{6}, n({0}_or_{2})_=_{7}, n({1}_or_{2})_=_{8} QQ n({0}_and_{1}_and_{2})_=_{9}", setA, setB, setC, A10, B10, C10, D10, A10 + C10 - E10, B10 + C10 - F10, G10)
                        Case 4
                            txt = String.Format("For sets {0}, {1} QQ {2}, n({0})_=_{3}, n({1})_=_{4}, n({2})_=_{5}, n({0}_or_{1})_=_{6}, n({0}_or_{2})_=_{7}, n({1}_or_{2})_=_{8} QQ n({0}_and_{1}_and_{2})_=_{9}", setA, setB, setC, A10, B10, C10, A10 + B10 - D10, A10 + C10 - E10, B10 + C10 - F10, G10)
                        Case 5
                            txt = String.Format("For sets {0}, {1} QQ {2}, n({0})_=_{3}, n({1})_=_{4}, n({2})_=_{5}, n({0}_and_{1})_=_{6}, n({0}_and_{2})_=_{7}, n({1}_and_{2})_=_{8} QQ n({0}_or_{1}_or_{2})_=_{9}", setA, setB, setC, A10, B10, C10, D10, E10, F10, total - H10)
                        Case 6
                            txt = String.Format("For sets {0}, {1} QQ {2}, n({0})_=_{3}, n({1})_=_{4}, n({2})_=_{5}, n({0}_or_{1})_=_{6}, n({0}_or_{2})_=_{7}, n({1}_or_{2})_=_{8} QQ n({0}_or_{1}_or_{2})_=_{9}", setA, setB, setC, A10, B10, C10, A10 + B10 - D10, A10 + C10 - E10, B10 + C10 - F10, total - H10)
                    End Select
                    If wr = 38 Then txt = txt.Replace("and", "<#intersection>").Replace("_or", "_<#union>")
                    txt = txt.Replace("QQ", "and").Replace("_", "<#nbsp>")
                    txt += String.Format(". There are {0} items in total.", total) : txt = FormatText(txt, 1, mpQA.Q)
                    q(qq, k) = txt & NL & String.Format(Venn3_72, setA, setB, setC, "", "", "", "", "", "", "", "")
                    an(qq, k) = String.Format(Venn3_72, setA, setB, setC, cellA, cellAB, cellB, cellABC, cellAC, cellBC, cellC, cellOut)
                End If

            End If

            ' Counting two-way table. The grand total cell in the answer is the sum of the four
            ' inner cells.
            If wr.Between(131, 140) Then '2 way table non-proportional
                q(qq, 0) = "Complete the two-way table; n(A) means the number of items in set A, etc." : txt = ""
                If wr = 131 Or wr = 136 Then
                    GD2("rancapletter", setA, setB) 'get outlying events given parts to use
                    total = Ran(50, 100) : FillVenn2any(A1, B1, C1, D1, total)
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                    Select Case rand(1, 6, "venn2")
                        Case 1
                            txt = String.Format("For sets {0} QQ {1}, n({0}) = {2},<cr>n({1}) = {3} QQ n({0} and {1}) = {4}", setA, setB, A1 + C1, B1 + C1, C1)
                        Case 2
                            txt = String.Format("For sets {0} QQ {1}, n({0}) = {2},<cr>n({1}) = {3} QQ n({0} or {1}) = {4}", setA, setB, A1 + C1, B1 + C1, A1 + B1 + C1)
                        Case 3
                            txt = String.Format("For sets {0} QQ {1}, n({0} <#prime>) = {2},<cr>n({1}) = {3} QQ n({0} and {1}) = {4}", setA, setB, total - (A1 + C1), B1 + C1, C1)
                        Case 4
                            txt = String.Format("For sets {0} QQ {1}, n({0}) = {2},<cr>n({1} <#prime>) = {3} QQ n({0} or {1}) = {4}", setA, setB, A1 + C1, total - (B1 + C1), A1 + B1 + C1)
                        Case 5
                            txt = String.Format("For sets {0} QQ {1}, n({0} <#prime>) = {2},<cr>n({1} <#prime>) = {3} QQ n({0} and {1}) = {4}", setA, setB, total - (A1 + C1), total - (B1 + C1), C1)
                        Case 6
                            txt = String.Format("For sets {0} QQ {1}, n({0} <#prime>) = {2},<cr>n({1} <#prime>) = {3} QQ n({0} or {1}) = {4}", setA, setB, total - (A1 + C1), total - (B1 + C1), A1 + B1 + C1)
                    End Select
                    If wr = 136 Then txt = txt.Replace("and", "<#intersection>").Replace(" or", " <#union>")
                    txt = txt.Replace("QQ", "and")
                    q(qq, k) = txt & String.Format(".<cr>There are {0} items in total.<cr>", total) & String.Format(TwoWay_72, setA, setB, "", "", "", "", "", "", "", "", "")
                    ' As at 224, but the last cell is the sum of all four counts instead of 1.
                    an(qq, k) = String.Format(TwoWay_72, setA, setB, C1, B1, C1 + B1, A1, D1, A1 + D1, C1 + A1, B1 + D1, A1 + C1 + B1 + D1)
                End If
            End If

            ' Word problems. A theme supplies a verb, three items from one list and a noun for the
            ' people, and each item comes from its own GD1 call.
            If wr.Between(41, 43) Then 'word problems 
                q(qq, 0) = "Complete the Venn diagram using the information provided." : txt = "" : verb = "" : item1 = "" : item2 = "" : item3 = "" : people = ""
                Select Case rand(1, 6, "vennwordy")
                    Case 1
                        verb = "play" : item1 = GD1("VennInstrument") : item2 = GD1("VennInstrument") : item3 = GD1("VennInstrument") : people = "musicians"
                    Case 2
                        verb = "speak" : item1 = GD1("VennLanguage") : item2 = GD1("VennLanguage") : item3 = GD1("VennLanguage") : people = "interpreters"
                    Case 3
                        verb = "learn" : item1 = GD1("VennSubject") : item2 = GD1("VennSubject") : item3 = GD1("VennSubject") : people = "students"
                    Case 4
                        verb = "own" : item1 = GD1("VennPet") : item2 = GD1("VennPet") : item3 = GD1("VennPet") : people = "children"
                    Case 5
                        verb = "enjoy" : item1 = GD1("VennSport") : item2 = GD1("VennSport") : item3 = GD1("VennSport") : people = "adults"
                    Case 6
                        verb = "like" : item1 = GD1("VennFruit") : item2 = GD1("VennFruit") : item3 = GD1("VennFruit") : people = "teenagers"
                End Select : setA = Left(item1, 1).ToUpper : setB = Left(item2, 1).ToUpper : setC = Left(item3, 1).ToUpper
                total = Ran(50, 100)
                ' Four openings, each ending so that the fact list can follow directly.
                Select Case rand(1, 4, "vennchoose")
                    Case 1
                        txt = String.Format("In a group of {0} {1}, ", total, people)
                    Case 2
                        txt = String.Format("A survey of {0} {1} finds that ", total, people)
                    Case 3
                        txt = String.Format("Out of {0} {1}, ", total, people)
                    Case 4
                        txt = String.Format("Among {0} {1}, ", total, people)
                End Select
                'end setup 
                If wr = 41 Then
                    ' Two-item case. The sentence follows the six patterns of the symbolic
                    ' completion, with "don't" for a complement and counts taken from total. For
                    ' example, total 80 with A1 = 20, C1 = 15 and B1 = 25 in case 3 prints 45 who
                    ' don't, 40 who do the second item, and 15 who do both.
                    FillVenn2any(A1, B1, C1, D1, total)
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                    Select Case rand(1, 6, "venn2")
                        Case 1
                            txt += String.Format("{3} {0} {1}, {4} {0} {2} and {5} {0} both {1} and {2}.", verb, item1, item2, A1 + C1, B1 + C1, C1)
                        Case 2
                            txt += String.Format("{3} {0} {1}, {4} {0} {2} and {5} {0} {1} or {2}.", verb, item1, item2, A1 + C1, B1 + C1, A1 + B1 + C1)
                        Case 3
                            txt += String.Format("{3} don't {0} {1}, {4} {0} {2} and {5} {0} both {1} and {2}.", verb, item1, item2, total - (A1 + C1), B1 + C1, C1)
                        Case 4
                            txt += String.Format("{3} {0} {1}, {4} don't {0} {2} and {5} {0} {1} or {2}.", verb, item1, item2, A1 + C1, total - (B1 + C1), A1 + B1 + C1)
                        Case 5
                            txt += String.Format("{3} don't {0} {1}, {4} don't {0} {2} and {5} {0} both {1} and {2}.", verb, item1, item2, total - (A1 + C1), total - (B1 + C1), C1)
                        Case 6
                            txt += String.Format("{3} don't {0} {1}, {4} don't {0} {2} and {5} {0} {1} or {2}.", verb, item1, item2, total - (A1 + C1), total - (B1 + C1), A1 + B1 + C1)
                    End Select
                    ' FormatText runs once on the whole question sentence.
                    txt = FormatText(txt, 1, mpQA.Q)
                    q(qq, k) = txt & NL & String.Format(Venn2_72, setA, setB, "", "", "", "")
                    an(qq, k) = String.Format(Venn2_72, setA, setB, cellA, cellAB, cellB, cellOut)
                End If
                If wr = 42 Then 'all in
                    ' Chain layout with the same fold as codes 22/27. Some counts are passed with
                    ' ToString and others as Decimals; String.Format formats either.
                    FillVenn3any(A1, B1, C1, D1, A2, B2, C2, D2, total)
                    A1 += B2 : C1 += D2
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1) : cellAC = CStr(B2) : cellBC = CStr(C2) : cellABC = CStr(D2) : cellC = CStr(A2)
                    Select Case rand(1, 6, "venn2")
                        Case 1
                            txt += String.Format("{4} {0} {1}, {5} {0} {2}, {6} {0} {3}, {7} {0} both {1} and {2} and {8} {0} both {2} and {3}.", verb, item1, item2, item3, (A1 + C1).ToString, (B1 + C1 + C2).ToString, (A2 + C2).ToString, C1.ToString, C2.ToString)
                        Case 2
                            txt += String.Format("{4} {0} {1}, {5} {0} {2}, {6} {0} {3}, {7} {0} both {1} and {2} and {8} {0} {2} or {3}.", verb, item1, item2, item3, A1 + C1, B1 + C1 + C2, A2 + C2, C1, C1 + B1 + C2 + A2)
                        Case 3
                            txt += String.Format("{4} {0} {1}, {5} {0} {2}, {6} {0} {3}, {7} {0} {1} or {2} and {8} {0} {2} or {3}.", verb, item1, item2, item3, A1 + C1, B1 + C1 + C2, A2 + C2, A1 + C1 + B1 + C2, C1 + B1 + C2 + A2)
                        Case 4
                            txt += String.Format("{4} don't {0} {1}, {5} {0} {2}, {6} {0} {3}, {7} {0} both {1} and {2} and {8} {0} both {2} and {3}.", verb, item1, item2, item3, total - (A1 + C1), B1 + C1 + C2, A2 + C2, C1, C2)
                        Case 5
                            txt += String.Format("{4} {0} {1}, {5} don't {0} {2}, {6} {0} {3}, {7} {0} both {1} and {2} and {8} {0} {2} or {3}.", verb, item1, item2, item3, A1 + C1, total - (B1 + C1 + C2), A2 + C2, C1, C1 + B1 + C2 + A2)
                        Case 6
                            txt += String.Format("{4} {0} {1}, {5} {0} {2}, {6} don't {0} {3}, {7} {0} {1} or {2} and {8} {0} {2} or {3}.", verb, item1, item2, item3, A1 + C1, B1 + C1 + C2, total - (A2 + C2), A1 + C1 + B1 + C2, C1 + B1 + C2 + A2)
                    End Select
                    txt = FormatText(txt, 1, mpQA.Q)
                    q(qq, k) = txt & NL & String.Format(Euler121_72, setA, setB, setC, "", "", "", "", "", "")
                    an(qq, k) = String.Format(Euler121_72, setA, setB, setC, cellA, cellAB, cellB, cellBC, cellC, cellOut)
                End If
                ' Full three-item case. The numbers are as in codes 23/28, and "any of the three"
                ' uses total − H10.
                If wr = 43 Then
                    FillVenn3any(A1, B1, C1, D1, A2, B2, C2, D2, total)
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1) : cellAC = CStr(B2) : cellBC = CStr(C2) : cellABC = CStr(D2) : cellC = CStr(A2)
                    A10 = A1 + C1 + B2 + D2 : B10 = B1 + C1 + C2 + D2 : C10 = A2 + B2 + C2 + D2
                    D10 = C1 + D2 : E10 = B2 + D2 : F10 = C2 + D2 : G10 = D2
                    H10 = D1
                    Select Case rand(1, 6, "venn2")
                        Case 1
                            txt += String.Format("{4} {0} {1}, {5} {0} {2}, {6} {0} {3}, {7} {0} both {1} and {2}, {8} {0} both {1} and {3}, {9} {0} both {2} and {3} and {10} {0} {1}, {2} and {3}.", verb, item1, item2, item3, A10.ToString, B10.ToString, C10.ToString, D10.ToString, E10.ToString, F10.ToString, G10.ToString)
                        Case 2
                            ' "X or Y" counts use inclusion–exclusion, A10 + B10 − D10.
                            txt += String.Format("{4} {0} {1}, {5} {0} {2}, {6} {0} {3}, {7} {0} {1} or {2}, {8} {0} both {1} and {3}, {9} {0} both {2} and {3} and {10} {0} {1}, {2} and {3}.", verb, item1, item2, item3, A10, B10, C10, A10 + B10 - D10, E10, F10, G10)
                        Case 3
                            txt += String.Format("{4} {0} {1}, {5} {0} {2}, {6} {0} {3}, {7} {0} both {1} and {2}, {8} {0} {1} or {3}, {9} {0} {2} or {3} and {10} {0} {1}, {2} and {3}.", verb, item1, item2, item3, A10, B10, C10, D10, A10 + C10 - E10, B10 + C10 - F10, G10)
                        Case 4
                            txt += String.Format("{4} {0} {1}, {5} {0} {2}, {6} {0} {3}, {7} {0} {1} or {2}, {8} {0} {1} or {3}, {9} {0} {2} or {3} and {10} {0} {1}, {2} and {3}.", verb, item1, item2, item3, A10, B10, C10, A10 + B10 - D10, A10 + C10 - E10, B10 + C10 - F10, G10)
                        Case 5
                            txt += String.Format("{4} {0} {1}, {5} {0} {2}, {6} {0} {3}, {7} {0} both {1} and {2}, {8} {0} both {1} and {3}, {9} {0} both {2} and {3} and {10} {0} {1} or {2} or {3}.", verb, item1, item2, item3, A10, B10, C10, D10, E10, F10, total - H10)
                        Case 6
                            txt += String.Format("{4} {0} {1}, {5} {0} {2}, {6} {0} {3}, {7} {0} {1} or {2}, {8} {0} {1} or {3}, {9} {0} {2} or {3} and {10} {0} {1} or {2} or {3}.", verb, item1, item2, item3, A10, B10, C10, A10 + B10 - D10, A10 + C10 - E10, B10 + C10 - F10, total - H10)
                    End Select
                    txt = FormatText(txt, 1, mpQA.Q)
                    q(qq, k) = txt & NL & String.Format(Venn3_72, setA, setB, setC, "", "", "", "", "", "", "", "")
                    an(qq, k) = String.Format(Venn3_72, setA, setB, setC, cellA, cellAB, cellB, cellABC, cellAC, cellBC, cellC, cellOut)
                End If
            End If

            ' Two-way-table word problem with the same themes but only three openings.
            If wr.Between(141, 143) Then '2 way word problems 
                q(qq, 0) = "Complete the two-way table using the information provided." : txt = "" : verb = "" : item1 = "" : item2 = "" : item3 = "" : people = ""
                Select Case rand(1, 6, "vennwordy")
                    Case 1
                        verb = "play" : item1 = GD1("VennInstrument") : item2 = GD1("VennInstrument") : item3 = GD1("VennInstrument") : people = "musicians"
                    Case 2
                        verb = "speak" : item1 = GD1("VennLanguage") : item2 = GD1("VennLanguage") : item3 = GD1("VennLanguage") : people = "interpreters"
                    Case 3
                        verb = "learn" : item1 = GD1("VennSubject") : item2 = GD1("VennSubject") : item3 = GD1("VennSubject") : people = "students"
                    Case 4
                        verb = "own" : item1 = GD1("VennPet") : item2 = GD1("VennPet") : item3 = GD1("VennPet") : people = "children"
                    Case 5
                        verb = "enjoy" : item1 = GD1("VennSport") : item2 = GD1("VennSport") : item3 = GD1("VennSport") : people = "adults"
                    Case 6
                        verb = "like" : item1 = GD1("VennFruit") : item2 = GD1("VennFruit") : item3 = GD1("VennFruit") : people = "teenagers"
                End Select : setA = Left(item1, 1).ToUpper : setB = Left(item2, 1).ToUpper : setC = Left(item3, 1).ToUpper
                total = Ran(50, 100)
                Select Case rand(1, 3, "vennchoose")
                    Case 1
                        txt = String.Format("In a group of {0} {1}, ", total, people)
                    Case 2
                        txt = String.Format("A survey of {0} {1} finds that ", total, people)
                    Case 3
                        txt = String.Format("Out of {0} {1}, ", total, people)
                End Select
                'end setup 
                If wr = 141 Then
                    FillVenn2any(A1, B1, C1, D1, total)
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                    Select Case rand(1, 6, "venn2")
                        Case 1
                            txt += String.Format("{3} {0} {1}, {4} {0} {2} and {5} {0} both {1} and {2}.", verb, item1, item2, A1 + C1, B1 + C1, C1)
                        Case 2
                            txt += String.Format("{3} {0} {1}, {4} {0} {2} and {5} {0} {1} or {2}.", verb, item1, item2, A1 + C1, B1 + C1, A1 + B1 + C1)
                        Case 3
                            txt += String.Format("{3} don't {0} {1}, {4} {0} {2} and {5} {0} both {1} and {2}.", verb, item1, item2, total - (A1 + C1), B1 + C1, C1)
                        Case 4
                            txt += String.Format("{3} {0} {1}, {4} don't {0} {2} and {5} {0} {1} or {2}.", verb, item1, item2, A1 + C1, total - (B1 + C1), A1 + B1 + C1)
                        Case 5
                            txt += String.Format("{3} don't {0} {1}, {4} don't {0} {2} and {5} {0} both {1} and {2}.", verb, item1, item2, total - (A1 + C1), total - (B1 + C1), C1)
                        Case 6
                            txt += String.Format("{3} don't {0} {1}, {4} don't {0} {2} and {5} {0} {1} or {2}.", verb, item1, item2, total - (A1 + C1), total - (B1 + C1), A1 + B1 + C1)
                    End Select
                    txt = FormatText(txt, 1, mpQA.Q)
                    q(qq, k) = txt & NL & String.Format(TwoWay_72, setA, setB, "", "", "", "", "", "", "", "", "")
                    ' Same nine-cell answer order as 334, filled with counts.
                    an(qq, k) = String.Format(TwoWay_72, setA, setB, C1, B1, C1 + B1, A1, D1, A1 + D1, C1 + A1, B1 + D1, A1 + C1 + B1 + D1)
                End If
            End If

            ' Probability reading questions. The diagram goes into the section heading on the
            ' first part only. Later parts read the region values left in the locals, so every
            ' part of the section refers to the same diagram.
            If wr.Between(51, 60) Then 'Venn Find the following probabilities
                If wr = 51 Or wr = 56 Then
                    If k = 1 Then
                        GD2("rancapletter", setA, setB) : FillVenn2any(A1, B1, C1, D1, 0)
                        cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                        q(qq, 0) = "Find the following probabilities.<cr>" + String.Format(Venn2_72, setA, setB, cellA, cellAB, cellB, cellOut)
                    End If
                    txt = "" : words = "" : symbols = ""
                    ' Ten questions on two events. Each case sets a word form, a symbol form and
                    ' the value. For example, "neither" is D1, "but not both" is A1 + B1, and "not
                    ' A" is 1 − (A1 + C1). Code 56 shows the symbol form.
                    Select Case rand(1, 10, "venn3")
                        Case 1
                            words = "P({0})" : symbols = words : prob = A1 + C1
                        Case 2
                            words = "P({1})" : symbols = words : prob = B1 + C1
                        Case 3
                            words = "P({0} and {1})" : symbols = "P({0} <#intersection> {1})" : prob = C1
                        Case 4
                            words = "P({0} or {1})" : symbols = "P({0} <#union> {1})" : prob = A1 + C1 + B1
                        Case 5
                            words = "P(not {0})" : symbols = "P({0} <#prime>)" : prob = 1 - (A1 + C1)
                        Case 6
                            words = "P(not {1})" : symbols = "P({1} <#prime>)" : prob = 1 - (B1 + C1)
                        Case 7
                            words = "P(neither {0} nor {1})" : symbols = "P(({0} <#union> {1}) <#prime>)" : prob = D1
                        Case 8
                            words = "P({0} and not {1})" : symbols = "P({0} <#intersection> {1} <#prime>)" : prob = A1
                        Case 9
                            words = "P({1} and not {0})" : symbols = "P({1} <#intersection> {0} <#prime>)" : prob = B1
                        Case 10
                            words = "P({0} or {1} but not both)" : symbols = "P(({0} <#intersection> {1} <#prime>) <#union> ({0} <#prime> <#intersection> {1}))" : prob = A1 + B1
                    End Select
                    If wr = 56 Then words = symbols
                    ' words and symbols are format strings; {0} and {1} are filled with the
                    ' letters only after the form is chosen.
                    txt = String.Format(words, setA, setB)
                    ' CStr prints the Decimal as computed. For example, 1 − 0.35 prints 0.65.
                    an(qq, k) = txt & Eq & CStr(prob)
                    q(qq, k) = txt & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                End If
                ' Chain layout after the fold, so A and C share no region.
                If wr = 52 Or wr = 57 Then 'all in
                    If k = 1 Then
                        GD3("rancapletter3", setA, setB, setC)
                        FillVenn3any(A1, B1, C1, D1, A2, B2, C2, D2, 0) : A1 += B2 : C1 += D2
                        cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1) : cellAC = CStr(B2) : cellBC = CStr(C2) : cellABC = CStr(D2) : cellC = CStr(A2)
                        q(qq, 0) = "Find the following probabilities.<cr>" + String.Format(Euler121_72, setA, setB, setC, cellA, cellAB, cellB, cellBC, cellC, cellOut)
                    End If
                    txt = "" : words = "" : symbols = ""
                    ' Twenty-four questions over three events.
                    Select Case rand(1, 24, "venn3")
                        Case 1
                            words = "P({0})" : symbols = words : prob = A1 + C1
                        Case 2
                            words = "P({1})" : symbols = words : prob = C1 + B1 + C2
                        Case 3
                            words = "P({2})" : symbols = words : prob = C2 + A2
                        Case 4
                            words = "P({0} and {1})" : symbols = "P({0} <#intersection> {1})" : prob = C1
                        Case 5
                            words = "P({1} and {2})" : symbols = "P({1} <#intersection> {2})" : prob = C2
                        Case 6
                            ' After the fold A and C do not meet, so the A∩C and triple
                            ' intersections are 0.
                            words = "P({0} and {2})" : symbols = "P({0} <#intersection> {2})" : prob = 0
                        Case 7
                            words = "P({0} and {1} and {2})" : symbols = "P({0} <#intersection> {1} <#intersection> {2})" : prob = 0
                        Case 8
                            ' With the cells summing to 1, a union is 1 minus the regions outside
                            ' it. P(A or B) leaves out only the outside and C only.
                            words = "P({0} or {1})" : symbols = "P({0} <#union> {1})" : prob = 1 - D1 - A2
                        Case 9
                            words = "P({1} or {2})" : symbols = "P({1} <#union> {2})" : prob = 1 - D1 - A1
                        Case 10
                            words = "P({0} or {2})" : symbols = "P({0} <#union> {2})" : prob = 1 - D1 - B1
                        Case 11
                            words = "P({0} or {1} or {2})" : symbols = "P({0} <#union> {1} <#union> {2})" : prob = 1 - D1
                        Case 12
                            words = "P(not {0})" : symbols = "P({0} <#prime>)" : prob = 1 - (A1 + C1)
                        Case 13
                            words = "P(not {1})" : symbols = "P({1} <#prime>)" : prob = 1 - (C1 + B1 + C2)
                        Case 14
                            words = "P(not {2})" : symbols = "P({2} <#prime>)" : prob = 1 - (C2 + A2)
                        Case 15
                            words = "P(neither {0} nor {1})" : symbols = "P(({0} <#union> {1}) <#prime>)" : prob = D1 + A2
                        Case 16
                            words = "P(neither {1} nor {2})" : symbols = "P(({1} <#union> {2}) <#prime>)" : prob = D1 + A1
                        Case 17
                            words = "P(neither {0} nor {2})" : symbols = "P(({0} <#union> {2}) <#prime>)" : prob = D1 + B1
                        Case 18
                            words = "P({0} and not {1})" : symbols = "P({0} <#intersection> {1} <#prime>)" : prob = A1
                        Case 19
                            ' B without A is B only plus B∩C, since A∩B holds every region shared
                            ' with A.
                            words = "P({1} and not {0})" : symbols = "P({1} <#intersection> {0} <#prime>)" : prob = B1 + C2
                        Case 20
                            words = "P({1} and not {2})" : symbols = "P({1} <#intersection> {2} <#prime>)" : prob = C1 + B1
                        Case 21
                            words = "P({2} and not {1})" : symbols = "P({2} <#intersection> {1} <#prime>)" : prob = A2
                        Case 22
                            ' Exactly one of A and B: A only, B only and B∩C, the last being in B
                            ' but not in A.
                            words = "P({0} or {1} but not both)" : symbols = "P(({0} <#intersection> {1} <#prime>) <#union> ({0} <#prime> <#intersection> {1}))" : prob = A1 + B1 + C2
                        Case 23
                            ' Exactly one of B and C: B only, C only and A∩B, since A∩B lies in B
                            ' and not in C in this layout.
                            words = "P({1} or {2} but not both)" : symbols = "P(({1} <#intersection> {2} <#prime>) <#union> ({1} <#prime> <#intersection> {2}))" : prob = B1 + A2 + C1
                        Case 24
                            words = "P(neither {0} nor {1} nor {2})" : symbols = "P(({0} <#union> {1} <#union> {2}) <#prime>)" : prob = D1
                    End Select
                    If wr = 57 Then words = symbols
                    txt = String.Format(words, setA, setB, setC)
                    an(qq, k) = txt & Eq & CStr(prob)
                    q(qq, k) = txt & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                End If
            End If
            ' Full three-set version. It sits after the 51–60 block closes, but its test picks
            ' only codes 53 and 58. The totals computed on the first part stay in the locals for
            ' later parts.
            If wr = 53 Or wr = 58 Then 'all out
                If k = 1 Then
                    GD3("rancapletter3", setA, setB, setC)
                    FillVenn3any(A1, B1, C1, D1, A2, B2, C2, D2, 0)
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1) : cellAC = CStr(B2) : cellBC = CStr(C2) : cellABC = CStr(D2) : cellC = CStr(A2)
                    A10 = A1 + C1 + B2 + D2 : B10 = B1 + C1 + C2 + D2 : C10 = A2 + B2 + C2 + D2
                    D10 = C1 + D2 : E10 = B2 + D2 : F10 = C2 + D2 : G10 = D2
                    H10 = D1
                    q(qq, 0) = "Find the following probabilities.<cr>" + String.Format(Venn3_72, setA, setB, setC, cellA, cellAB, cellB, cellABC, cellAC, cellBC, cellC, cellOut)
                End If
                txt = "" : words = "" : symbols = ""
                Select Case rand(1, 24, "venn3")
                    Case 1
                        words = "P({0})" : symbols = words : prob = A10
                    Case 2
                        words = "P({1})" : symbols = words : prob = B10
                    Case 3
                        words = "P({2})" : symbols = words : prob = C10
                    Case 4
                        words = "P({0} and {1})" : symbols = "P({0} <#intersection> {1})" : prob = D10
                    Case 5
                        words = "P({1} and {2})" : symbols = "P({1} <#intersection> {2})" : prob = F10
                    Case 6
                        words = "P({0} and {2})" : symbols = "P({0} <#intersection> {2})" : prob = E10
                    Case 7
                        words = "P({0} and {1} and {2})" : symbols = "P({0} <#intersection> {1} <#intersection> {2})" : prob = G10
                    Case 8
                        ' Unions use inclusion–exclusion on the totals kept from the first part.
                        words = "P({0} or {1})" : symbols = "P({0} <#union> {1})" : prob = A10 + B10 - D10
                    Case 9
                        words = "P({1} or {2})" : symbols = "P({1} <#union> {2})" : prob = B10 + C10 - F10
                    Case 10
                        words = "P({0} or {2})" : symbols = "P({0} <#union> {2})" : prob = A10 + C10 - E10
                    Case 11
                        words = "P({0} or {1} or {2})" : symbols = "P({0} <#union> {1} <#union> {2})" : prob = 1 - (H10)
                    Case 12
                        words = "P(not {0})" : symbols = "P({0} <#prime>)" : prob = 1 - (A10)
                    Case 13
                        words = "P(not {1})" : symbols = "P({1} <#prime>)" : prob = 1 - (B10)
                    Case 14
                        words = "P(not {2})" : symbols = "P({2} <#prime>)" : prob = 1 - (C10)
                    Case 15
                        ' Neither A nor B is the outside plus C only, the one C region outside
                        ' both.
                        words = "P(neither {0} nor {1})" : symbols = "P(({0} <#union> {1}) <#prime>)" : prob = D1 + A2
                    Case 16
                        words = "P(neither {1} nor {2})" : symbols = "P(({1} <#union> {2}) <#prime>)" : prob = D1 + A1
                    Case 17
                        words = "P(neither {0} nor {2})" : symbols = "P(({0} <#union> {2}) <#prime>)" : prob = D1 + B1
                    Case 18
                        ' A without B is the A total minus A∩B.
                        words = "P({0} and not {1})" : symbols = "P({0} <#intersection> {1} <#prime>)" : prob = A10 - D10
                    Case 19
                        words = "P({1} and not {0})" : symbols = "P({1} <#intersection> {0} <#prime>)" : prob = B10 - D10
                    Case 20
                        words = "P({1} and not {2})" : symbols = "P({1} <#intersection> {2} <#prime>)" : prob = B10 - F10
                    Case 21
                        words = "P({2} and not {1})" : symbols = "P({2} <#intersection> {1} <#prime>)" : prob = C10 - F10
                    Case 22
                        ' Exactly one of A and B is A10 + B10 − 2·D10. For example, 0.5 + 0.4 −
                        ' 0.3 = 0.6.
                        words = "P({0} or {1} but not both)" : symbols = "P(({0} <#intersection> {1} <#prime>) <#union> ({0} <#prime> <#intersection> {1}))" : prob = A10 + B10 - D10 - D10
                    Case 23
                        words = "P({1} or {2} but not both)" : symbols = "P(({1} <#intersection> {2} <#prime>) <#union> ({1} <#prime> <#intersection> {2}))" : prob = B10 + C10 - F10 - F10
                    Case 24
                        words = "P(neither {0} nor {1} nor {2})" : symbols = "P(({0} <#union> {1} <#union> {2}) <#prime>)" : prob = H10
                End Select
                If wr = 58 Then words = symbols
                txt = String.Format(words, setA, setB, setC)
                an(qq, k) = txt & Eq & CStr(prob)
                q(qq, k) = txt & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
            End If

            ' Two-way version of codes 51/56. The heading table shows the four inner cells with
            ' all totals blank, and the ten questions and values match the two-set Venn list.
            If wr.Between(151, 160) Then '2 way Find the following probabilities
                If wr = 151 Or wr = 156 Then
                    If k = 1 Then
                        GD2("rancapletter", setA, setB) : FillVenn2any(A1, B1, C1, D1, 0)
                        cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                        q(qq, 0) = "Find the following probabilities.<cr>" + String.Format(TwoWay_72, setA, setB, C1, B1, "", A1, D1, "", "", "", "")
                    End If
                    txt = "" : words = "" : symbols = ""
                    Select Case rand(1, 10, "venn3")
                        Case 1
                            words = "P({0})" : symbols = words : prob = A1 + C1
                        Case 2
                            words = "P({1})" : symbols = words : prob = B1 + C1
                        Case 3
                            words = "P({0} and {1})" : symbols = "P({0} <#intersection> {1})" : prob = C1
                        Case 4
                            words = "P({0} or {1})" : symbols = "P({0} <#union> {1})" : prob = A1 + C1 + B1
                        Case 5
                            words = "P(not {0})" : symbols = "P({0} <#prime>)" : prob = 1 - (A1 + C1)
                        Case 6
                            words = "P(not {1})" : symbols = "P({1} <#prime>)" : prob = 1 - (B1 + C1)
                        Case 7
                            words = "P(neither {0} nor {1})" : symbols = "P(({0} <#union> {1}) <#prime>)" : prob = D1
                        Case 8
                            words = "P({0} and not {1})" : symbols = "P({0} <#intersection> {1} <#prime>)" : prob = A1
                        Case 9
                            words = "P({1} and not {0})" : symbols = "P({1} <#intersection> {0} <#prime>)" : prob = B1
                        Case 10
                            words = "P({0} or {1} but not both)" : symbols = "P(({0} <#intersection> {1} <#prime>) <#union> ({0} <#prime> <#intersection> {1}))" : prob = A1 + B1
                    End Select
                    If wr = 156 Then words = symbols
                    txt = String.Format(words, setA, setB)
                    an(qq, k) = txt & Eq & CStr(prob)
                    q(qq, k) = txt & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                End If
            End If

            ' Conditional probabilities as fractions. The fill uses counts from a total of 50 to
            ' 100, so each answer is a region count over the count of the given event. The diagram
            ' is fixed on the first part.
            If wr.Between(61, 70) Then 'Venn 2 way Find conditional probabilities
                If wr = 61 Then
                    If k = 1 Then
                        GD2("rancapletter", setA, setB) : total = Ran(50, 100) : FillVenn2any(A1, B1, C1, D1, total)
                        cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                        q(qq, 0) = "Find the following conditional probabilities as a fraction.<cr>" + String.Format(Venn2_72, setA, setB, cellA, cellAB, cellB, cellOut)
                    End If
                    txt = "" : words = ""
                    Select Case rand(1, 16, "venn3")
                        Case 1
                            ' P(A | B) is the A∩B count over the B count. For example, C1 = 12 and
                            ' B1 = 18 give 12/30.
                            words = "P({0} | {1})" : TG.numer = C1 : TG.denom = C1 + B1
                        Case 2
                            words = "P({1} | {0})" : TG.numer = C1 : TG.denom = A1 + C1
                        Case 3
                            words = "P({0} <#intersection> {1} | {1})" : TG.numer = C1 : TG.denom = C1 + B1
                        Case 4
                            words = "P({0} <#intersection> {1} | {0})" : TG.numer = C1 : TG.denom = A1 + C1
                        Case 5
                            words = "P({0} | {0} <#union> {1})" : TG.numer = A1 + C1 : TG.denom = A1 + C1 + B1
                        Case 6
                            words = "P({1} | {0} <#union> {1})" : TG.numer = C1 + B1 : TG.denom = A1 + C1 + B1
                        Case 7
                            words = "P({0} <#intersection> {1} | {0} <#union> {1})" : TG.numer = C1 : TG.denom = A1 + C1 + B1
                        Case 8
                            words = "P({0} | {1} <#prime>)" : TG.numer = A1 : TG.denom = A1 + D1
                        Case 9
                            words = "P({1} | {0} <#prime>)" : TG.numer = B1 : TG.denom = B1 + D1
                        Case 10
                            words = "P({0} <#prime> | {1})" : TG.numer = B1 : TG.denom = C1 + B1
                        Case 11
                            words = "P({1} <#prime> | {0})" : TG.numer = A1 : TG.denom = A1 + C1
                        Case 12
                            words = "P({0} <#prime> | {1} <#prime>)" : TG.numer = D1 : TG.denom = A1 + D1
                        Case 13
                            words = "P({1} <#prime> | {0} <#prime>)" : TG.numer = D1 : TG.denom = B1 + D1
                        Case 14
                            ' A′ ∪ B′ is everything except A∩B, so the denominator is A1 + D1 +
                            ' B1.
                            words = "P({0} | {0} <#prime> <#union> {1} <#prime>)" : TG.numer = A1 : TG.denom = A1 + D1 + B1
                        Case 15
                            words = "P({1} | {0} <#prime> <#union> {1} <#prime>)" : TG.numer = B1 : TG.denom = A1 + D1 + B1
                        Case 16
                            words = "P({0} <#union> {1} | {0} <#prime> <#union> {1} <#prime>)" : TG.numer = A1 + B1 : TG.denom = A1 + D1 + B1
                    End Select
                    txt = String.Format(words, setA, setB)
                    ' The answer prints the unreduced fraction. When hcf exceeds 1 and the
                    ' numerator is neither 0 nor equal to the denominator, it adds an equals sign
                    ' and FractCancel's reduced form. So 12/30 gets "= 2/5", while 0/30 or 30/30
                    ' print alone.
                    an(qq, k) = txt & Eq & FractDisplayVIS(TG) & If(hcf(TG.numer, TG.denom) > 1 And (TG.numer - TG.denom) * TG.numer <> 0, Eq & FractDisplayVIS(FractCancel(TG)), "")
                    q(qq, k) = txt & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                End If
                If wr = 62 Then 'Euler
                    If k = 1 Then
                        GD3("rancapletter3", setA, setB, setC) : total = Ran(50, 100) : FillVenn3any(A1, B1, C1, D1, A2, B2, C2, D2, total)
                        ' Besides the fold, B2 and D2 are zeroed, so E10 and G10 become 0 and the
                        ' total formulas give the values for the disjoint layout. The A∩C and
                        ' centre strings become "0" but are not passed to Euler121_72.
                        A1 += B2 : C1 += D2 : B2 = 0 : D2 = 0
                        cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1) : cellAC = CStr(B2) : cellBC = CStr(C2) : cellABC = CStr(D2) : cellC = CStr(A2)
                        A10 = A1 + C1 + B2 + D2 : B10 = B1 + C1 + C2 + D2 : C10 = A2 + B2 + C2 + D2
                        D10 = C1 + D2 : E10 = B2 + D2 : F10 = C2 + D2 : G10 = D2
                        H10 = D1
                        q(qq, 0) = "Find the following conditional probabilities as a fraction.<cr>" + String.Format(Euler121_72, setA, setB, setC, cellA, cellAB, cellB, cellBC, cellC, cellOut)
                    End If
                    txt = "" : words = ""
                    ' Thirty-two questions, one drawn per part.
                    Select Case rand(1, 32, "venn3")
                        Case 1
                            words = "P({0} | {1})" : TG.numer = D10 : TG.denom = B10
                        Case 2
                            words = "P({1} | {0})" : TG.numer = D10 : TG.denom = A10
                        Case 3
                            words = "P({0} | {2})" : TG.numer = E10 : TG.denom = C10
                        Case 4
                            words = "P({2} | {0})" : TG.numer = E10 : TG.denom = A10
                        Case 5
                            words = "P({2} | {1})" : TG.numer = F10 : TG.denom = B10
                        Case 6
                            words = "P({1} | {2})" : TG.numer = F10 : TG.denom = C10
                        Case 7
                            ' total − H10 is the count of A ∪ B ∪ C.
                            words = "P({0} | {0} <#union> {1} <#union> {2})" : TG.numer = A10 : TG.denom = total - H10
                        Case 8
                            words = "P({1} | {0} <#union> {1} <#union> {2})" : TG.numer = B10 : TG.denom = total - H10
                        Case 9
                            words = "P({2} | {0} <#union> {1} <#union> {2})" : TG.numer = C10 : TG.denom = total - H10
                        Case 10
                            ' With A and C disjoint, the count of A ∪ C is A10 + C10 with nothing
                            ' to subtract; code 63 subtracts E10.
                            words = "P({0} | {0} <#union> {2})" : TG.numer = A10 : TG.denom = A10 + C10
                        Case 11
                            words = "P({1} | {0} <#union> {2})" : TG.numer = D10 + F10 : TG.denom = A10 + C10
                        Case 12
                            words = "P({2} | {0} <#union> {2})" : TG.numer = C10 : TG.denom = A10 + C10
                        Case 13
                            ' A∩B′ is just A only after the fold, and B′ has total − B10 items.
                            words = "P({0} | {1} <#prime>)" : TG.numer = A1 : TG.denom = total - B10
                        Case 14
                            words = "P({1} | {0} <#prime>)" : TG.numer = B1 + C2 : TG.denom = total - A10
                        Case 15
                            words = "P({0} | {2} <#prime>)" : TG.numer = A10 : TG.denom = total - C10
                        Case 16
                            words = "P({2} | {0} <#prime>)" : TG.numer = C10 : TG.denom = total - A10
                        Case 17
                            words = "P({2} | {1} <#prime>)" : TG.numer = A2 : TG.denom = total - B10
                        Case 18
                            words = "P({1} | {2} <#prime>)" : TG.numer = C1 + B1 : TG.denom = total - C10
                        Case 19
                            words = "P({0} <#prime> | {1})" : TG.numer = B1 + C2 : TG.denom = B10
                        Case 20
                            words = "P({1} <#prime> | {0})" : TG.numer = A1 : TG.denom = A10
                        Case 21
                            words = "P({0} <#prime> | {2})" : TG.numer = C10 : TG.denom = C10
                        Case 22
                            words = "P({2} <#prime> | {0})" : TG.numer = A10 : TG.denom = A10
                        Case 23
                            words = "P({2} <#prime> | {1})" : TG.numer = C1 + B1 : TG.denom = B10
                        Case 24
                            words = "P({1} <#prime> | {2})" : TG.numer = A2 : TG.denom = C10
                        Case 25
                            ' Inside the union, not A means B only plus the C regions, B1 + C10.
                            words = "P({0} <#prime> | {0} <#union> {1} <#union> {2})" : TG.numer = C10 + B1 : TG.denom = total - H10
                        Case 26
                            words = "P({1} <#prime> | {0} <#union> {1} <#union> {2})" : TG.numer = A1 + A2 : TG.denom = total - H10
                        Case 27
                            words = "P({2} <#prime> | {0} <#union> {1} <#union> {2})" : TG.numer = A10 + B1 : TG.denom = total - H10
                        Case 28
                            words = "P({0} <#prime> | {0} <#union> {2})" : TG.numer = C10 : TG.denom = A10 + C10
                        Case 29
                            words = "P({1} <#prime> | {0} <#union> {2})" : TG.numer = A1 + A2 : TG.denom = A10 + C10
                        Case 30
                            words = "P({2} <#prime> | {0} <#union> {2})" : TG.numer = A10 : TG.denom = A10 + C10
                        Case 31
                            ' B′ ∩ C′ is A only plus the outside.
                            words = "P({0} | {1} <#prime> <#intersection> {2} <#prime>)" : TG.numer = A1 : TG.denom = A1 + H10
                        Case 32
                            words = "P({1} | {0} <#prime> <#intersection> {2} <#prime>)" : TG.numer = B1 : TG.denom = B1 + H10
                    End Select
                    txt = String.Format(words, setA, setB, setC)
                    an(qq, k) = txt & Eq & FractDisplayVIS(TG) & If(hcf(TG.numer, TG.denom) > 1 And (TG.numer - TG.denom) * TG.numer <> 0, Eq & FractDisplayVIS(FractCancel(TG)), "")
                    q(qq, k) = txt & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                End If
                ' Full three-set conditionals. A ∪ C needs inclusion–exclusion, A10 + C10 − E10.
                If wr = 63 Then
                    If k = 1 Then
                        GD3("rancapletter3", setA, setB, setC)
                        total = Ran(50, 100) : FillVenn3any(A1, B1, C1, D1, A2, B2, C2, D2, total)
                        cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1) : cellAC = CStr(B2) : cellBC = CStr(C2) : cellABC = CStr(D2) : cellC = CStr(A2)
                        A10 = A1 + C1 + B2 + D2 : B10 = B1 + C1 + C2 + D2 : C10 = A2 + B2 + C2 + D2
                        D10 = C1 + D2 : E10 = B2 + D2 : F10 = C2 + D2 : G10 = D2
                        H10 = D1
                        q(qq, 0) = "Find the following conditional probabilities as a fraction.<cr>" + String.Format(Venn3_72, setA, setB, setC, cellA, cellAB, cellB, cellABC, cellAC, cellBC, cellC, cellOut)
                    End If
                    txt = "" : words = ""
                    Select Case rand(1, 32, "venn3")
                        Case 1 : words = "P({0} | {1})" : TG.numer = D10 : TG.denom = B10
                        Case 2 : words = "P({1} | {0})" : TG.numer = D10 : TG.denom = A10
                        Case 3 : words = "P({0} | {2})" : TG.numer = E10 : TG.denom = C10
                        Case 4 : words = "P({2} | {0})" : TG.numer = E10 : TG.denom = A10
                        Case 5 : words = "P({2} | {1})" : TG.numer = F10 : TG.denom = B10
                        Case 6 : words = "P({1} | {2})" : TG.numer = F10 : TG.denom = C10
                        Case 7 : words = "P({0} | {0} <#union> {1} <#union> {2})" : TG.numer = A10 : TG.denom = total - H10
                        Case 8 : words = "P({1} | {0} <#union> {1} <#union> {2})" : TG.numer = B10 : TG.denom = total - H10
                        Case 9 : words = "P({2} | {0} <#union> {1} <#union> {2})" : TG.numer = C10 : TG.denom = total - H10
                        Case 10 : words = "P({0} | {0} <#union> {2})" : TG.numer = A10 : TG.denom = A10 + C10 - E10
                        ' B within A ∪ C is A∩B only, B∩C only and the centre.
                        Case 11 : words = "P({1} | {0} <#union> {2})" : TG.numer = C1 + C2 + D2 : TG.denom = A10 + C10 - E10
                        Case 12 : words = "P({2} | {0} <#union> {2})" : TG.numer = C10 : TG.denom = A10 + C10 - E10
                        Case 13 : words = "P({0} | {1} <#prime>)" : TG.numer = A1 + B2 : TG.denom = total - B10
                        Case 14 : words = "P({1} | {0} <#prime>)" : TG.numer = B1 + C2 : TG.denom = total - A10
                        Case 15 : words = "P({0} | {2} <#prime>)" : TG.numer = A1 + C1 : TG.denom = total - C10
                        Case 16 : words = "P({2} | {0} <#prime>)" : TG.numer = A2 + C2 : TG.denom = total - A10
                        Case 17 : words = "P({2} | {1} <#prime>)" : TG.numer = A2 + B2 : TG.denom = total - B10
                        Case 18 : words = "P({1} | {2} <#prime>)" : TG.numer = B1 + C1 : TG.denom = total - C10
                        Case 19 : words = "P({0} <#prime> | {1})" : TG.numer = B1 + C2 : TG.denom = B10
                        Case 20 : words = "P({1} <#prime> | {0})" : TG.numer = A1 + B2 : TG.denom = A10
                        Case 21 : words = "P({0} <#prime> | {2})" : TG.numer = A2 + C2 : TG.denom = C10
                        Case 22 : words = "P({2} <#prime> | {0})" : TG.numer = A1 + C1 : TG.denom = A10
                        Case 23 : words = "P({2} <#prime> | {1})" : TG.numer = B1 + C1 : TG.denom = B10
                        Case 24 : words = "P({1} <#prime> | {2})" : TG.numer = A2 + B2 : TG.denom = C10
                        Case 25 : words = "P({0} <#prime> | {0} <#union> {1} <#union> {2})" : TG.numer = B1 + A2 + C2 : TG.denom = total - H10
                        Case 26 : words = "P({1} <#prime> | {0} <#union> {1} <#union> {2})" : TG.numer = A1 + A2 + B2 : TG.denom = total - H10
                        Case 27 : words = "P({2} <#prime> | {0} <#union> {1} <#union> {2})" : TG.numer = A1 + B1 + C1 : TG.denom = total - H10
                        Case 28 : words = "P({0} <#prime> | {0} <#union> {2})" : TG.numer = A2 + C2 : TG.denom = A10 + C10 - E10
                        Case 29 : words = "P({1} <#prime> | {0} <#union> {2})" : TG.numer = A1 + A2 + B2 : TG.denom = A10 + C10 - E10
                        Case 30 : words = "P({2} <#prime> | {0} <#union> {2})" : TG.numer = A1 + C1 : TG.denom = A10 + C10 - E10
                        ' B′ ∩ C′ is A only plus the outside, A1 + H10; A1 is not folded in this
                        ' layout.
                        Case 31 : words = "P({0} | {1} <#prime> <#intersection> {2} <#prime>)" : TG.numer = A1 : TG.denom = A1 + H10
                        Case 32 : words = "P({1} | {0} <#prime> <#intersection> {2} <#prime>)" : TG.numer = B1 : TG.denom = B1 + H10
                    End Select
                    txt = String.Format(words, setA, setB, setC)
                    ' Same answer rule as for codes 61 and 62: the reduced form is added only when
                    ' it differs and the fraction is not 0 or 1.
                    an(qq, k) = txt & Eq & FractDisplayVIS(TG) & If(hcf(TG.numer, TG.denom) > 1 And (TG.numer - TG.denom) * TG.numer <> 0, Eq & FractDisplayVIS(FractCancel(TG)), "")
                    q(qq, k) = txt & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                End If
            End If

            ' Two-way-table version of code 61, with the same sixteen questions. The heading table
            ' shows only the four inner counts.
            If wr.Between(161, 170) Then '2 way Find Conditional Probabilities
                If wr = 161 Then
                    If k = 1 Then
                        GD2("rancapletter", setA, setB) : total = Ran(50, 100) : FillVenn2any(A1, B1, C1, D1, total)
                        cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                        q(qq, 0) = "Find the following conditional probabilities as a fraction.<cr>" + String.Format(TwoWay_72, setA, setB, C1, B1, "", A1, D1, "", "", "", "")
                    End If
                    txt = "" : words = ""
                    Select Case rand(1, 16, "venn3")
                        Case 1
                            words = "P({0} | {1})" : TG.numer = C1 : TG.denom = C1 + B1
                        Case 2
                            words = "P({1} | {0})" : TG.numer = C1 : TG.denom = A1 + C1
                        Case 3
                            words = "P({0} <#intersection> {1} | {1})" : TG.numer = C1 : TG.denom = C1 + B1
                        Case 4
                            words = "P({0} <#intersection> {1} | {0})" : TG.numer = C1 : TG.denom = A1 + C1
                        Case 5
                            words = "P({0} | {0} <#union> {1})" : TG.numer = A1 + C1 : TG.denom = A1 + C1 + B1
                        Case 6
                            words = "P({1} | {0} <#union> {1})" : TG.numer = C1 + B1 : TG.denom = A1 + C1 + B1
                        Case 7
                            words = "P({0} <#intersection> {1} | {0} <#union> {1})" : TG.numer = C1 : TG.denom = A1 + C1 + B1
                        Case 8
                            words = "P({0} | {1} <#prime>)" : TG.numer = A1 : TG.denom = A1 + D1
                        Case 9
                            words = "P({1} | {0} <#prime>)" : TG.numer = B1 : TG.denom = B1 + D1
                        Case 10
                            words = "P({0} <#prime> | {1})" : TG.numer = B1 : TG.denom = C1 + B1
                        Case 11
                            words = "P({1} <#prime> | {0})" : TG.numer = A1 : TG.denom = A1 + C1
                        Case 12
                            words = "P({0} <#prime> | {1} <#prime>)" : TG.numer = D1 : TG.denom = A1 + D1
                        Case 13
                            words = "P({1} <#prime> | {0} <#prime>)" : TG.numer = D1 : TG.denom = B1 + D1
                        Case 14
                            words = "P({0} | {0} <#prime> <#union> {1} <#prime>)" : TG.numer = A1 : TG.denom = A1 + D1 + B1
                        Case 15
                            words = "P({1} | {0} <#prime> <#union> {1} <#prime>)" : TG.numer = B1 : TG.denom = A1 + D1 + B1
                        Case 16
                            words = "P({0} <#union> {1} | {0} <#prime> <#union> {1} <#prime>)" : TG.numer = A1 + B1 : TG.denom = A1 + D1 + B1
                    End Select
                    txt = String.Format(words, setA, setB)
                    an(qq, k) = txt & Eq & FractDisplayVIS(TG) & If(hcf(TG.numer, TG.denom) > 1 And (TG.numer - TG.denom) * TG.numer <> 0, Eq & FractDisplayVIS(FractCancel(TG)), "")
                    q(qq, k) = txt & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                End If
            End If

            ' Missing-value questions. Codes 71–74 fill an independent diagram and hide one value;
            ' codes 76–77 build mutually exclusive events.
            If wr.Between(71, 80) Then 'missing value
                If wr.Between(71, 74) Then 'Venn 2 way
                    GD2("rancapletter", setA, setB) : FillVenn2(A1, B1, C1, D1, 0, True) '! independent
                    q(qq, 0) = "Find the missing value given that the events are independent.<cr>If there are two solutions, give both." : txt = "" : evA = setA : evB = setB
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                    ' 71 to 74 leave remainders 1 to 4. Case 1 blanks the outside and makes A only
                    ' or B only the unknown. Case 2 makes the outside the unknown and also blanks
                    ' one of A only and B only.
                    Select Case wr Mod 5
                        Case 1
                            ' In this single-line If, everything from Then to Else is the true
                            ' branch, so each branch both writes the answer and hides the matching
                            ' cell. txt is empty here, so += gives the same text as =.
                            cellOut = "" : If Flip0101b() Then txt = "<x> = " & cellA : cellA = "<x>" Else txt += "<x> = " & cellB : cellB = "<x>"
                        Case 2
                            txt = "<x> = " & cellOut : cellOut = "<x>" : If Flip0101b() Then cellA = "" Else cellB = ""
                        Case 3
                            ' With A only = a, B only = b and the outside blank, independence
                            ' gives (a + x)(b + x) = x, which is x² + (a + b − 1)x + ab = 0. An
                            ' independent fill summing to 1 has A1·B1 = C1·D1 and C1 + D1 = 1 − A1
                            ' − B1, so the A∩B and outside values are the two roots. For example,
                            ' a = 0.2 and b = 0.3 give 0.2 and 0.3; equal roots print once.
                            txt = "<x> = " & cellAB & If(cellAB = cellOut, "", " or " & cellOut) : cellAB = "<x>" : cellOut = ""
                        Case 4
                            ' Case 4 hides the outside and blanks A∩B. The same quadratic holds
                            ' with the two unknowns exchanged, so the same pair of values is the
                            ' answer.
                            txt = "<x> = " & cellAB & If(cellAB = cellOut, "", " or " & cellOut) : cellOut = "<x>" : cellAB = ""
                    End Select
                    q(qq, k) = String.Format(Venn2_72, setA, setB, cellA, cellAB, cellB, cellOut) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    an(qq, k) = txt
                End If
                ' Mutually exclusive: adding C1 to D1 and then zeroing C1 keeps the sum while
                ' emptying the intersection, whose cell is printed blank.
                If wr.Between(76, 77) Then 'Venn 2 way
                    GD2("rancapletter", setA, setB) 'get outlying events given parts to use
                    FillVenn2(A1, B1, C1, D1, 0, False)
                    D1 += C1 : C1 = 0
                    q(qq, 0) = "Find the missing value given that the events are mutually exclusive." : txt = "" : evA = setA : evB = setB
                    cellA = CStr(A1) : cellAB = "" : cellB = CStr(B1) : cellOut = CStr(D1)
                    Select Case wr Mod 5
                        Case 1
                            If Flip0101b() Then txt = "<x> = " & cellA : cellA = "<x>" Else txt += "<x> = " & cellB : cellB = "<x>"
                        Case 2
                            ' Either the outside is hidden, or the intersection is the unknown
                            ' with answer 0 and the outside is blanked too.
                            If Flip0101b() Then txt = "<x> = " & cellOut : cellOut = "<x>" Else txt = "<x> = 0" : cellAB = "<x>" : cellOut = ""
                    End Select
                    q(qq, k) = String.Format(Venn2_72, setA, setB, cellA, cellAB, cellB, cellOut) & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    an(qq, k) = txt
                End If
            End If


            ' Two-way version of the missing-value questions. The letters are drawn only on the
            ' first part, so all parts share them, while each part fills a new table.
            If wr.Between(171, 180) Then '2 way
                If wr.Between(171, 174) Then
                    If k = 1 Then
                        GD2("rancapletter", setA, setB)
                    End If
                    ' FillVenn2 sits outside the k = 1 test, so each part gets fresh values while
                    ' the letters stay the same.
                    FillVenn2(A1, B1, C1, D1, 0, True) '! independent
                    ' The heading is rebuilt on every part but with the same letters, and here it
                    ' names the events.
                    q(qq, 0) = FormatText(String.Format("Find the missing value <x> given that the events {0} and {1} are independent. If there are two solutions, give both.", setA, setB), 1, mpQA.Q) : txt = ""
                    evA = setA : evB = setB
                    cellA = CStr(A1) : cellAB = CStr(C1) : cellB = CStr(B1) : cellOut = CStr(D1)
                    Select Case wr Mod 5
                        Case 1
                            cellOut = "" : If Flip0101b() Then txt = "<x> = " & cellA : cellA = "<x>" Else txt += "<x> = " & cellB : cellB = "<x>"
                        Case 2
                            txt = "<x> = " & cellOut : cellOut = "<x>" : If Flip0101b() Then cellA = "" Else cellB = ""
                        Case 3
                            txt = "<x> = " & cellAB & If(cellAB = cellOut, "", " or " & cellOut) : cellAB = "<x>" : cellOut = ""
                        Case 4
                            txt = "<x> = " & cellAB & If(cellAB = cellOut, "", " or " & cellOut) : cellOut = "<x>" : cellAB = ""
                    End Select
                    ' Only the four inner cells are passed, so every total is blank.
                    q(qq, k) = String.Format(TwoWay_72, setA, setB, cellAB, cellB, "", cellA, cellOut, "", "", "", "") & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    an(qq, k) = txt
                End If
                If wr.Between(176, 177) Then '2 way
                    If k = 1 Then
                        GD2("rancapletter", setA, setB)
                    End If
                    FillVenn2(A1, B1, C1, D1, 0, False)
                    ' Same move as for code 76: the intersection is emptied into the outside so
                    ' the sum is unchanged.
                    D1 += C1 : C1 = 0 '! mutually exclusive
                    q(qq, 0) = String.Format("Find the missing value <x> given that the events {0} and {1} are mutually exclusive.", setA, setB) : txt = ""
                    evA = setA : evB = setB
                    cellA = CStr(A1) : cellAB = "" : cellB = CStr(B1) : cellOut = CStr(D1)
                    Select Case wr Mod 5
                        Case 1
                            If Flip0101b() Then txt = "<x> = " & cellA : cellA = "<x>" Else txt += "<x> = " & cellB : cellB = "<x>"
                        Case 2
                            If Flip0101b() Then txt = "<x> = " & cellOut : cellOut = "<x>" Else txt = "<x> = 0" : cellAB = "<x>" : cellOut = ""
                    End Select
                    ' Formatted after the Select so any cell hidden or blanked there is shown as
                    ' such.
                    q(qq, k) = String.Format(TwoWay_72, setA, setB, cellAB, cellB, "", cellA, cellOut, "", "", "", "") & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    an(qq, k) = txt
                End If
            End If

        Next
    End Sub

End Module
