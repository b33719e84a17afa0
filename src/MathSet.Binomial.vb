' Builds Pascal's triangle, factorial, combination and binomial-expansion exercises, one for each
' index k from 1 to qsect. For each k, GetQ(k) is called first, and the value of wr then picks
' which block runs. Each block writes the instruction into q(qq, 0), the question into q(qq, k)
' and the answer into an(qq, k). Binomial coefficients are built throughout by the running product
' j = j·(a−i+1)/i, which stays whole at every step because each product of i consecutive integers
' is a multiple of i!. Question and answer strings carry markup tags such as <n>, <#minus> and
' <#times>.
Partial Module MathSet

	Public Sub binomial()

		Dim i%, j%, CL%, k%, a%, c%, d%, e%, S$
		Dim SH As String, SX As String
		SH = "" : SX = "" : S = ""

		For k = 1 To qsect
			GetQ(k)

			' The answer lists the whole row: for a = 4 the loop gives j = 4, 6, 4, 1, so the
			' answer is "1, 4, 6, 4, 1".
			If wr = 1 Then 'initial terms in row of Pascal's triangle
				q(qq, 0) = "Continue the row of Pascal's triangle that begins with:"
				a = rand(2, 6, "")

				j = 1
				q(qq, k) = "1, " & a & AnsSpace(mpAnswerOptions.mp2lineLong, True)
				SH = "1"
				For i = 1 To a
					' The "/" gives a Double, which is rounded back to Integer on assignment; the
					' result is exact because j·(a−i+1) is a multiple of i here.
					j = j * (a - i + 1) / i
					SH += ", " & j
				Next
				an(qq, k) = SH
			End If

			If wr = 2 Then 'initial terms in row of Pascal's triangle
				q(qq, 0) = "Give the next two values in the row of Pascal's triangle that begins with:"
				a = rand(7, 16, "")

				j = 1
				' The third shown term a(a−1)/2 is aC2, so the shown row stops just before the two
				' values asked for.
				q(qq, k) = "1, " & a & ", " & (a * (a - 1)) / 2 & AnsSpace(mpAnswerOptions.mp2lineLong, True)
				SH = "1"
				For i = 1 To 4
					j = j * (a - i + 1) / i
					SH += ", "
					' <bb> and <nn> bracket the asked-for terms aC3 and aC4; for a = 7 the answer
					' is "1, 7, 21, <bb>35, 35<nn>".
					If i = 3 Then SH += "<bb>"
					SH &= j
					If i = 4 Then SH += "<nn>"
				Next
				an(qq, k) = SH
			End If

			If wr = 3 Then 'factorial
				q(qq, 0) = "Calculate the following:"
				a = rand(0, 10, "")

				q(qq, k) = a & "!" & AnsSpace(mpAnswerOptions.mp2lineLong, True)
				an(qq, k) = Factorial(a)
			End If

			If wr = 4 Then 'calculate
				q(qq, 0) = "Calculate the following:"
				a = rand(6, 20, "")

				c = rand(1, 3, "")

				' a!/(a−c)! cancels down to its c largest factors.
				q(qq, k) = FractBig(a & "!", a - c & "!") & AnsSpace(mpAnswerOptions.mp2lineLong, True)
				If c = 1 Then
					an(qq, k) = a
				Else
					' For a = 8 and c = 3, the answer reads 8<#times>7<#times>6, then Eq, then
					' 336.
					SH = a
					j = a
					For i = 1 To c - 1
						SH = SH & "<#times>" & a - i
						j = j * (a - i)
					Next
					an(qq, k) = SH & Eq & j
				End If 'c
			End If

			If wr = 5 Then 'n!/(n-x)! and (n+x)!/n!, positive and negative
				q(qq, 0) = "Simplify the following:"
				c = randZeroless(-4, 4, "")

				' Each answer is the product of the factors left after cancelling: c = 3 gives
				' <n>(<n> <#minus> 1)(<n> <#minus> 2), and c = −3 gives (<n> + 3)(<n> + 2)(<n> +
				' 1).
				If c > 0 Then
					q(qq, k) = FractBig("<n>!", "(<n> <#minus> " & c & ")!") & AnsSpace(mpAnswerOptions.mp2lineLong, True)
					If c = 1 Then
						an(qq, k) = "<n>"
					Else
						SH = "<n>"
						For i = 1 To c - 1
							SH = SH & "(<n> <#minus> " & i & ")"
						Next
						an(qq, k) = SH
					End If
				Else
					q(qq, k) = FractBig("(<n> + " & -c & ")!", "<n>!") & AnsSpace(mpAnswerOptions.mp2lineLong, True)
					If c = -1 Then
						an(qq, k) = "<n> + " & -c
					Else
						SH = "(<n> + " & -c & ")"
						For i = -c - 1 To 1 Step -1
							SH = SH & "(<n> + " & i & ")"
						Next
						an(qq, k) = SH
					End If
				End If
			End If

			If wr = 6 Then 'nxCry
				q(qq, 0) = "Calculate the following:"
				a = rand(6, 10, "")
				c = randZeroless(-4, 4, "")

				' Positive c is mapped from 1..4 to 0..3, and the question asks for aC(a−c), which
				' equals aCc, so the loop runs only c steps. For example, a = 8 and c = 3 become c
				' = 2, giving 8C6 = 28.
				If c > 0 Then
					c -= 1
					q(qq, k) = ix("", a) & "C<_>" & a - c & "<\_>" & AnsSpace(mpAnswerOptions.mp2lineLong, True)
					j = 1
					For i = 1 To c
						j = j * (a - i + 1) / i
					Next
					an(qq, k) = ix("", a) & "C<_>" & a - c & "<\_> = " & j
				Else
					' Maps c = −1..−4 to 0..3, which is asked directly as aCc.
					c = -1 - c
					q(qq, k) = ix("", a) & "C<_>" & c & "<\_>" & AnsSpace(mpAnswerOptions.mp2lineLong, True)
					j = 1
					For i = 1 To c
						j = j * (a - i + 1) / i
					Next
					an(qq, k) = ix("", a) & "C<_>" & c & "<\_> = " & j
				End If
			End If

			If wr = 7 Then 'nxCry - allowing for pos y > x
				q(qq, 0) = "Calculate the following:"
				a = rand(11, 20, "")
				c = randZeroless(-5, 5, "")

				' Both branches give c in 4..8: c + 3 for 1..5 and 3 − c for −1..−5. For a = 12
				' and c = 2, c becomes 5, and j runs 12, 66, 220, 495, 792, so 12C7 = 792.
				If c > 0 Then
					c += 3
					q(qq, k) = ix("", a) & "C<_>" & a - c & "<\_>" & AnsSpace(mpAnswerOptions.mp2lineLong, True)
					j = 1
					For i = 1 To c
						j = j * (a - i + 1) / i
					Next
					an(qq, k) = ix("", a) & "C<_>" & a - c & "<\_> = " & j
				Else
					c = 3 - c
					q(qq, k) = ix("", a) & "C<_>" & c & "<\_>" & AnsSpace(mpAnswerOptions.mp2lineLong, True)
					j = 1
					For i = 1 To c
						j = j * (a - i + 1) / i
					Next
					an(qq, k) = ix("", a) & "C<_>" & c & "<\_> = " & j
				End If
			End If

			If wr = 8 Then 'nCx in terms of n: positive and negative cases
				q(qq, 0) = "Simplify the following:" : SH = "" : SX = ""
				c = randZeroless(-4, 4, "")

				' This uses the same mapping as wr 6, giving c in 0..3; because nC(n−c) = nCc,
				' both branches share the same closed forms.
				If c > 0 Then
					c -= 1
					If c = 0 Then
						SX = ix("", "<n>") & "C<_><n><\_>"
					Else
						SX = ix("", "<n>") & "C<_><n><#minus>" & c & "<\_>"
					End If
					q(qq, k) = SX & AnsSpace(mpAnswerOptions.mp2lineLong, True)
					Select Case c
						Case 0 : SH = "1"
						Case 1 : SH = "<n>"
						Case 2 : SH = FractBig("<n>(<n><#minus>1)", "2")
						Case 3 : SH = FractBig("<n>(<n><#minus>1)(<n><#minus>2)", "6")
					End Select
					an(qq, k) = SX & Eq & SH
				Else
					c = -1 - c
					SX = ix("", "<n>") & "C<_>" & c & "<\_>"
					q(qq, k) = SX & AnsSpace(mpAnswerOptions.mp2lineLong, True)
					Select Case c
						Case 0 : SH = "1"
						Case 1 : SH = "<n>"
						Case 2 : SH = FractBig("<n>(<n><#minus>1)", "2")
						Case 3 : SH = FractBig("<n>(<n><#minus>1)(<n><#minus>2)", "6")
					End Select
					an(qq, k) = SX & Eq & SH
				End If
			End If

			If Between(wr, 11, 25) Then 'binomial expansions sq, cu, pairs, multiple
				q(qq, 0) = "Expand and simplify the following:"
				' SH is the first term's letter (empty for numeric coefficients), SX is the
				' variable, d and e are the two coefficients, c is the variable's exponent and a
				' is the power.
				If Between(wr, 11, 19) Then SH = "" 'numerical coeffs
				If Between(wr, 21, 29) Then SH = RanLetter() 'algebraic coeffs
				SX = RanLetter() 'variable
				c = 1 'a mult
				If wr = 11 Or wr = 21 Then 'squares
					d = 1 : e = 1
					a = rand(3, 6, "")
				End If
				If wr = 12 Or wr = 22 Then
					d = 1 : GD2("binomcoeffs", e, a) 'squares with coeffs a and b
				End If
				If wr = 13 Or wr = 23 Then
					d = 1 : GD2("binomcoeffsneg", e, a)
				End If
				If wr = 14 Or wr = 24 Then
					GD2("binompair", d, e) 'pairs a and b
					a = rand(3, 5, "")
				End If
				If wr = 15 Or wr = 25 Then 'pairs with difference
					GD2("binompair", d, e)
					' Negating e turns the pair into a difference, so the odd-power terms come out
					' negative.
					e = -e
					a = rand(3, 5, "")
				End If
				If wr = 16 Then
					d = 1 : e = 1 : GD2("binompowers", c, a) 'pair with powers
				End If

				q(qq, k) = "(" & T1(d, SH) & T2(e, ix(SX, c)) & ix(")", a) & AnsSpace(mpAnswerOptions.mp8lineLong, True)

				' Term CL has coefficient d^(a−CL)·e^CL·aC(CL), with SH raised to a−CL and SX to
				' CL·c. SH is left off when it is empty and at CL = a, where its power is 0. For
				' example, d = e = 1, c = 1 and a = 3 give coefficients 1, 3, 3, 1.
				If SH = "" Then S = T1(d ^ a, "") Else S = T1(d ^ a, ix(SH, a))
				j = 1
				For CL = 1 To a 'loop multiply up
					j = (j * (a - CL + 1)) / CL
					If SH = "" Or CL = a Then _
						S += T2(d ^ (a - CL) * e ^ CL * j, ix(SX, (CL * c))) _
					Else _
						S += T2(d ^ (a - CL) * e ^ CL * j, ix(SH, (a - CL)) & ix(SX, (CL * c)))
				Next

				an(qq, k) = S
			End If

		Next
	End Sub



End Module
