
Partial Module MathSet

#Region "algebra"

    Public Sub wordyalgebra()
        '-------------------------------------------[algebra]-----------------------------------------
        'question writer for algebraic ideas stated in words
        'first order equations

        Dim i, kind, num1, num2 As Integer
        Dim s1, s2, hidden As String
        hidden = "<" & GD1("tx") & ">"
        'algebra
        For i = 1 To qsect
            ' wr and qq are read only after this call on each pass, so it must come first.
            GetQ(i)
            ' Reset on every pass so a wr value with no branch below stores empty text instead of
            ' the previous question.
            s1 = ""
            s2 = ""
            If wr.Between(11, 15) Then q(qq, 0) = "If a number is represented by " & hidden & ", represent the following:"

            If wr = 11 Then 'number to symbol simple linear expression
                kind = rand(1, 4)
                num1 = rand(1, 9)
                Select Case kind
                    Case 1
                        s1 = num1.ToCardinal(True) & " more than the number"
                        s2 = hidden & Plus & num1
                    Case 2
                        s1 = num1.ToCardinal(True) & " less than the number"
                        s2 = hidden & Minus & num1
                    Case 3
                        ' Adding 1 makes the multiplier 2 to 10, so "once the number" never
                        ' appears; num1 = 3 gives "4" followed by the hidden symbol.
                        s1 = (num1 + 1).ToMultiple(True) & " the number"
                        s2 = num1 + 1 & hidden
                    Case 4
                        s1 = (num1 + 1).ToFractional(True) & " of the number"
                        ' Both accepted forms are given: the unit fraction times the number, or
                        ' the number over the denominator.
                        s2 = FractBig(1, num1 + 1) & hidden & "  or  " & FractBig(hidden, num1 + 1)
                End Select
            End If

            If wr = 12 Then 'number to symbol
                kind = rand(1, 4, "w2")
                Select Case kind
                    Case 1
                        s1 = "The number added to itself"
                        s2 = String.Format("{0} + {0} = 2{0}", hidden)
                    Case 2
                        s1 = "The number subtracted from itself"
                        s2 = String.Format("{0} <#minus> {0} = 0", hidden)
                    Case 3
                        s1 = "The number multiplied by itself"
                        s2 = String.Format("{0} <#times> {0} = {0}<2>", hidden)
                    Case 4
                        s1 = "The number divided by itself"
                        s2 = String.Format("{0} <#divide> {0} = 1", hidden)
                End Select
            End If

            If wr = 13 Then 'number to symbol specific fractions

                kind = rand(1, 6)
                Select Case kind
                    Case 1
                        s1 = "The square root of the number"
                        s2 = String.Format("<root>{0}<\root>", hidden)
                    Case 2
                        s1 = "The cube root of the number"
                        s2 = String.Format("<3><root>{0}<\root>", hidden)
                    Case 3
                        s1 = "The reciprocal of the number"
                        s2 = FractBig(1, hidden)
                    Case 4
                        s1 = "The square of the number"
                        s2 = String.Format("{0}<2>", hidden)
                    Case 5
                        s1 = "The cube of the number"
                        s2 = String.Format("{0}<3>", hidden)
                    Case 6
                        s1 = "The negative of the number"
                        s2 = String.Format("<#minus>{0}", hidden)
                End Select

            End If

            If wr = 14 Then 'number to symbol compound relations (linear)
                'One of the factors of this should always be a simple polynomial
                'of degree 1.   These words can be added, subtracted but do not
                'divide.  This means that the coefficients generated can be
                'random numbers.
                'The increase and decrease in fractional form is more 
                'intuitive (1/3 more than) then the preceding
                'quantity multiplied by this fraction.  the ONLY way to be found
                'is to increase the number in the ratio 1/2 : 3/2 obviously then
                'the multiplicative increase is fine given that the fractions that
                'are considered are apropriate.  This may well not be straight forward
                'though.  possibly better confined to the main fractional section
                'and exclude it here ...

                kind = rand(1, 8)
                ' Starting at 2 keeps multiples and denominators above 1.
                num1 = rand(2, 9)
                num2 = rand(1, 9)
                Select Case kind
                    Case 1
                        s1 = num2.ToCardinal(True) & " more than " & num1.ToMultiple(False) & " the number"
                        s2 = num1 & hidden & Plus & num2
                    Case 2
                        s1 = num2.ToCardinal(True) & " less than " & num1.ToMultiple(False) & " the number"
                        s2 = num1 & hidden & Minus & num2
                    Case 3
                        s1 = num1.ToMultiple(True) & " as much as " & num2.ToCardinal(False) & " more than the number"

                        ' The brackets make the multiplier cover the whole sum. With num1 = 3 and
                        ' num2 = 4 this gives 3(x + 4), where case 1 gives 3x + 4.
                        s2 = num1 & "(" & hidden & Plus & num2 & ")"
                    Case 4
                        s1 = num1.ToMultiple(True) & " as much as " & num2.ToCardinal(False) & " less than the number"
                        s2 = num1 & "(" & hidden & Minus & num2 & ")"
                    Case 5
                        s1 = num2.ToCardinal(True) & " more than " & num1.ToFractional(False) & " of the number"
                        s2 = FractBig(1, num1) & hidden & Plus & num2 & "  or  " & FractBig(hidden, num1) & Plus & num2
                    Case 6
                        s1 = num2.ToCardinal(True) & " less than " & num1.ToFractional(False) & " of the number"
                        s2 = FractBig(1, num1) & hidden & Minus & num2 & "  or  " & FractBig(hidden, num1) & Minus & num2
                    Case 7
                        s1 = num1.ToFractional(True) & " of " & num2.ToCardinal(False) & " more than the number"
                        ' The denominator applies to the whole bracketed sum, not just the number.
                        s2 = FractBig(1, num1) & "(" & hidden & Plus & num2 & ")  or  " & FractBig(hidden & Plus & num2, num1)
                    Case 8
                        s1 = num1.ToFractional(True) & " of " & num2.ToCardinal(False) & " less than the number"
                        s2 = FractBig(1, num1) & "(" & hidden & Minus & num2 & ")  or  " & FractBig(hidden & Minus & num2, num1)
                End Select

            End If

            ' Question and answer share the index (qq, i) so they stay paired.
            q(qq, i) = s1 & AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
            an(qq, i) = s2
        Next i

    End Sub

#End Region


End Module
