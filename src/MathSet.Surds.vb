' Sub surds fills items 1 to qsect of row qq with generated surd exercises, writing a question
' string to q(qq, n_) and a worked answer to an(qq, n_). For each item it calls GetQ(n_), then
' picks a block by the value of wr, draws numbers through GD1, GD2, GD3, rand, RanX and the Flip
' helpers, and builds the text with root, T1, T2, FractBig and AsSurd. The blocks are independent,
' and only the one matching wr runs. For wr values that match no block, q(qq, n_) is left as it
' was apart from the AnsSpace suffix appended after every item.
Partial Module MathSet

	Sub surds()

		Dim n_, b, c, d, e, f, g, h, i, j, m As Integer, p As String
		Dim full As Boolean

		' Slot 0 of the row takes the title text, and the items use indices 1 to qsect.
		q(qq, 0) = TxSimplifySurds
		For n_ = 1 To qsect
			GetQ(n_)
			' full is reset for every item; when True, the rationalising blocks append "Eq & p",
			' the final reduced form, to the answer.
			full = False
			If wr = 1 Then
				GD2("surdsimp1", b, c)
				' d = b*b*c makes the question radicand a square times c. With b = 3 and c = 2,
				' the question uses 18 and the answer is 3 followed by root(2, 2).
				d = b * b * c

				q(qq, n_) = root(d, 2)
				an(qq, n_) = b & root(c, 2)
			End If

			If wr = 2 Then
				GD2("surdsimp2", b, c)
				d = b * b * c

				q(qq, n_) = root(d, 2)
				an(qq, n_) = b & root(c, 2)
			End If

			If wr = 3 Then
				GD2("surdsimpall", b, c)
				' d = hcf(b, c); c = d means c divides b. With b = 6 and c = 3, p is 2 root 3;
				' with b = 4 and c = 6, d = 2 and p is 2 root 6 over 3.
				d = hcf(b, c)

				If c = d Then full = True

				If d <> 1 Then full = True

				q(qq, n_) = FractBig(b, root(c, 2))
				If c <> d Then
					' b / d yields a Double in VB, so CInt turns the exact quotient back into an
					' Integer for T1.
					p = FractBig(T1(CInt(b / d), root(c, 2)), c / d)
				Else
					p = T1(CInt(b / d), root(c, 2))
				End If

				an(qq, n_) = FractBig(b, root(c, 2)) & " <#times> " & FractBig(root(c, 2), root(c, 2)) & Eq & FractBig(T1(b, root(c, 2)), T1(c, "")) & If(full = True, Eq & p, "")
			End If

			If wr = 4 Then
				GD2("surdsimp1", b, c)
				d = b * b * c

				e = RanX(1, 5, b)
				f = e * e * c

				q(qq, n_) = root(d, 2) & Plus & root(f, 2)
				' + binds tighter than &, so b + e is summed before concatenation: b = 2, e = 3, c
				' = 5 asks root 20 plus root 45 and answers 5 root 5.
				an(qq, n_) = b + e & root(c, 2)
			End If

			If wr = 5 Then
				GD2("surdsimp1", b, c)
				e = RanX(1, 5, b)
				' The swap puts the larger value in b, so b - e is not negative.
				If e > b Then
					Swap(b, e)
				End If
				d = b * b * c
				f = e * e * c

				q(qq, n_) = root(d, 2) & Minus & root(f, 2)
				an(qq, n_) = T1(b - e, root(c, 2))
			End If

			If wr = 6 Then
				' In the surdsimp3 variant, root c times root(bc) is c root b: b = 2 and c = 3
				' give root 3 times root 6, answered 3 root 2. The other branch gives b*e*c, for
				' example root 20 times root 45 = 30.
				If Flip2() Then
					GD2("surdsimp3", b, c)
					d = c
					f = b * c
					q(qq, n_) = root(d, 2) & " <#times> " & root(f, 2)
					an(qq, n_) = c & root(b, 2)
				Else
					GD2("surdsimp1", b, c)
					d = b * b * c
					e = Ran(1, 4)
					f = e * e * c
					q(qq, n_) = root(d, 2) & " <#times> " & root(f, 2)
					an(qq, n_) = b * e * c
				End If
			End If

			If wr = 7 Then
				If Flip2() Then
					GD2("surdsimp3", b, c)
					d = c
					f = b * c
					q(qq, n_) = root(f, 2) & Divide & root(d, 2)
					an(qq, n_) = root(b, 2)
				Else
					GD2("surdsimp1", b, c)
					d = b * b * c
					e = RanX(1, 5, b)
					f = e * e * c
					q(qq, n_) = root(d, 2) & Divide & root(f, 2)
					' f is reused for hcf(b, e) to reduce b/e. b = 4 and e = 6 give 2 over 3; when
					' f equals e the quotient is whole, so b = 6 and e = 3 give 2.
					f = hcf(b, e)
					an(qq, n_) = If(f <> e, FractBig(b / f, e / f), b / e)
				End If
			End If


			If wr = 11 Then
				b = GD1("ran1-6")
				c = GD1("squarefree2-10")
				' d is only a sign here: (b ± root c) squared is b² + c ± 2b root c, so b = 3, c =
				' 2, d = -1 gives 11 - 6 root 2.
				d = If(Flip0101, 1, -1)
				q(qq, n_) = "(" & b & PlusMinusSign(d) & root(c, 2) & ")<2>"
				an(qq, n_) = b * b + c & PlusMinusSign(d) & 2 * b & root(c, 2)
			End If

			If wr = 12 Then
				b = GD1("ran1-6")
				c = GD1("ran1-6")
				d = GD1("squarefree2-10")
				GD2("+-pair", e, f)
				q(qq, n_) = "(" & T1(b, "") & T2(e, root(d, 2)) & ")(" & T1(c, "") & T2(f, root(d, 2)) & ")"
				' The product (b + e root d)(c + f root d) has rational part bc + def and surd
				' part bf + ce; when the rational part is zero, p shows only the surd term.
				p = If((b * c + d * e * f) = 0, T1(b * f + c * e, root(d, 2)), T1(b * c + d * e * f, "") & T2(b * f + c * e, root(d, 2)))
				an(qq, n_) = T1(b * c, "") & T2(b * f, root(d, 2)) & T2(c * e, root(d, 2)) & T2(d * e * f, "") & "<cr> = " & p
			End If

			If wr = 13 Then
				b = GD1("ran1-6")
				c = GD1("ran1-6")
				d = GD1("squarefree2-10")

				GD2("+-pair", e, f)
				' wr 13 repeats wr 12 with e and f multiplied by rand(2, 5, "") and rand(1, 4,
				' "").
				e *= rand(2, 5, "")
				f *= rand(1, 4, "")

				q(qq, n_) = "(" & T1(b, "") & T2(e, root(d, 2)) & ")(" & T1(c, "") & T2(f, root(d, 2)) & ")"
				p = If((b * c + d * e * f) = 0, T1(b * f + c * e, root(d, 2)), T1(b * c + d * e * f, "") & T2(b * f + c * e, root(d, 2)))
				an(qq, n_) = T1(b * c, "") & T2(b * f, root(d, 2)) & T2(c * e, root(d, 2)) & T2(d * e * f, "") & "<cr> = " & p
			End If

			If wr = 14 Then
				b = GD1("ran1-6")
				c = GD1("ran1-6")
				d = GD1("squarefree2-10")
				GD2("+-pair", e, f)
				e *= rand(2, 5, "")
				f *= rand(1, 4, "")
				g = GD1("squarefree2-10")

				q(qq, n_) = "(" & T1(b, "") & T2(e, root(d, 2)) & ")(" & T1(c, "") & T2(f, root(g, 2)) & ")"
				' Since d*e*|e*f|*f*g equals (ef)² times dg, signed like ef, AsSurd receives the e
				' root d times f root g term as one signed number. This case has no final "<cr> ="
				' line.
				an(qq, n_) = T1(b * c, "") & T2(b * f, root(g, 2)) & T2(c * e, root(d, 2)) & T2(AsSurd(d * e * Math.Abs(e * f) * f * g, False), "")
			End If

			If Between(wr, 16, 17) Then
				b = GD1("ran1-6")
				c = GD1("squarefree2-10")
				d = If(Flip0101, 1, -1)

				If wr = 17 Then
					d *= rand(2, 5, "")
				End If

				' root c times (b + d root c) is b root c + dc: c = 3, b = 2, d = -1 give 2 root 3
				' - 3.
				q(qq, n_) = root(c, 2) & "(" & b & T2(d, root(c, 2)) & ")"
				an(qq, n_) = T1(b, root(c, 2)) & T2(d * c, "")
			End If

			If Between(wr, 18, 19) Then
				b = GD1("ran1-6")
				c = GD1("squarefree2-10")
				d = If(Flip0101, 1, -1)

				If wr = 19 Then
					d *= rand(2, 5, "")
				End If

				e = GD1("squarefree2-10")

				q(qq, n_) = root(c, 2) & "(" & b & T2(d, root(e, 2)) & ")"
				' d*|d|*c*e carries d²ce with the sign of d, which is the d root(ce) term of root
				' c times (b + d root e).
				an(qq, n_) = T1(b, root(c, 2)) & T2(AsSurd(d * Math.Abs(d) * c * e, False), "")
			End If

			If wr = 21 Then
				b = rand(1, 3, "")
				c = GD1("squarefree2-10")
				d = If(Flip0101, 1, -1)
				d *= rand(2, 4, "")
				e = GD1("squarefree2-10")

				q(qq, n_) = "(" & T1(b, root(c, 2)) & T2(d, root(e, 2)) & ")<2>"
				' The expanded line repeats the cross term twice, and p merges it into one term
				' with four times the value, since (2bd)² is 4b²d².
				p = T1(b * b * c + d * d * e, "") & T2(AsSurd(4 * b * b * d * Math.Abs(d) * c * e, False), "")
				an(qq, n_) = T1(b * b * c, "") & T2(AsSurd(b * b * d * Math.Abs(d) * c * e, False), "") & T2(AsSurd(b * b * d * Math.Abs(d) * c * e, False), "") & T2(d * d * e, "") & "<cr> = " & p
			End If

			If Between(wr, 31, 34) Then ' rationalise
				If Between(wr, 31, 32) Then
					GD2("surdrationalise1", b, c)
					d = 1
				Else
					GD3("surdrationalise2", b, d, c)

				End If
				If Flip0101() Then d = -d

				e = 1
				' Values above 6 are lowered by 11, so 7 to 10 become -4 to -1 and the numerator
				' can be negative.
				If wr = 32 Or wr = 34 Then e = rand(2, 10, "") : If e > 6 Then e -= 11
				q(qq, n_) = FractBig(T1(e, ""), T1(b, "") & T2(d, root(c, 2)))

				' Multiplying by the conjugate b - d root c leaves the denominator m = b² - cd².
				m = b * b - c * d * d
				' j is a factor shared by the numerator terms and m, signed like m so that m / j
				' is positive. With b = 4, d = 2, c = 3, e = 1: m = 4, j = 2, and p is (2 - root
				' 3) over 2.
				j = hcf(e * hcf(b, d), m) * Math.Sign(m)
				If Math.Abs(j) > 1 Then full = True
				p = FractBig(T1((b * e) / j, "") & T2(-d * e / j, root(c, 2)), T1(m / j, ""))
				' When m / j is ±1 the fraction bar is dropped and p is only the numerator.
				If Math.Abs(m / j) = 1 Then
					p = T1((b * e) / j, "") & T2(-d * e / j, root(c, 2))
					full = True
				End If
				If m < 0 Then full = True

				an(qq, n_) = FractBig(T1(e, ""), T1(b, "") & T2(d, root(c, 2))) & " <#times> " & FractBig(T1(b, "") & T2(-d, root(c, 2)), T1(b, "") & T2(-d, root(c, 2))) & "<cr> = " & FractBig(T1(b * e, "") & T2(-d * e, root(c, 2)), T1(b * b, "") & T2(-c * d * d, "")) & "<cr> = " & FractBig(T1(b * e, "") & T2(-d * e, root(c, 2)), T1(m, "")) & If(full = True, Eq & p, "")
			End If

			If Between(wr, 35, 36) Then
				If wr = 35 Then
					' GD2 fills c before b here, unlike the surdrationalise1 calls.
					GD2("surdrationalise3", c, b)
					d = 1
				Else
					GD3("surdrationalise4", b, d, c)
				End If
				If Flip0101() Then d = -d


				e = 1
				q(qq, n_) = FractBig(T1(e, ""), T1(1, root(b, 2)) & T2(d, root(c, 2)))

				m = (b - c * d * d)
				j = hcf(e * hcf(1, d), m) * Math.Sign(m)
				If Math.Abs(j) > 1 Then full = True
				p = FractBig(T1(e / j, root(b, 2)) & T2((-d * e) / j, root(c, 2)), T1(m / j, ""))
				If Math.Abs(m / j) = 1 Then
					p = T1(e / j, root(b, 2)) & T2((-d * e) / j, root(c, 2))
					full = True
				End If
				If m < 0 Then full = True
				an(qq, n_) = FractBig(T1(e, ""), T1(1, root(b, 2)) & T2(d, root(c, 2))) & " <#times> " & FractBig(T1(1, root(b, 2)) & T2(-d, root(c, 2)), T1(1, root(b, 2)) & T2(-d, root(c, 2))) & "<cr> = " & FractBig(T1(e, root(b, 2)) & T2((-d * e), root(c, 2)), T1(b, "") & T2(-c * d * d, "")) & "<cr> = " & FractBig(T1(e, root(b, 2)) & T2((-d * e), root(c, 2)), T1(m, "")) & If(full = True, Eq & p, "")
			End If

			If Between(wr, 41, 42) Then ' rationalise
				If wr = 41 Then
					GD2("surdrationalise1", b, c)
					d = 1
				Else
					GD3("surdrationalise2", b, d, c)

				End If
				If Flip0101() Then d = -d

				e = rand(1, 5, "")
				f = rand(1, 4, "")
				If Flip0101b() Then f = -f
				q(qq, n_) = FractBig(T1(e, "") & T2(f, root(c, 2)), T1(b, "") & T2(d, root(c, 2)))
				m = b * b - c * d * d
				' Multiplying by b - d root c gives the rational part be - dfc and the surd
				' coefficient bf - de. e = 2, f = 1, b = 3, d = 1, c = 2 give (4 + root 2) over 7.
				h = b * e - d * f * c
				i = b * f - d * e
				j = (hcf(hcf(h, i), m) * Math.Sign(m))
				If Math.Abs(j) > 1 Then full = True

				p = FractBig(T1(h / j, "") & T2(i / j, root(c, 2)), T1(m / j, ""))
				If Math.Abs(m / j) = 1 Then
					p = T1(h / j, "") & T2(i / j, root(c, 2))
					full = True
				End If
				If m < 0 Then full = True
				an(qq, n_) = FractBig(T1(e, "") & T2(f, root(c, 2)), T1(b, "") & T2(d, root(c, 2))) & " <#times> " & FractBig(T1(b, "") & T2(-d, root(c, 2)), T1(b, "") & T2(-d, root(c, 2))) & "<cr> = " & FractBig(T1(b * e, "") & T2(-d * f * c, "") & T2(b * f, root(c, 2)) & T2(-d * e, root(c, 2)), T1(b * b, "") & T2(-c * d * d, "")) & "<cr> = " & FractBig(T1(h, "") & T2(i, root(c, 2)), T1(m, "")) & If(full = True, Eq & p, "")
			End If

			If Between(wr, 43, 44) Then ' rationalise using difference of two squares
				If wr = 43 Then
					GD2("surdrationalise5", c, b)
					d = 1
				Else
					GD3("surdrationalise4", b, d, c)

				End If
				If Flip0101() Then d = -d
				q(qq, n_) = FractBig(T1(1, root(b, 2)) & T2(-d, root(c, 2)), T1(1, root(b, 2)) & T2(d, root(c, 2)))
				m = (b - c * d * d)
				h = b + d * d * c
				' MaxSquare(b*c) is used as the number taken outside root(bc): it multiplies the
				' coefficient -2d here, and b*c is divided by its square for the radicand.
				i = -2 * d * MaxSquare((b * c))
				j = (hcf(hcf(h, i), m) * Math.Sign(m))
				If Math.Abs(j) > 1 Then full = True

				p = FractBig(T1(h / j, "") & T2(i / j, root((b * c / (MaxSquare((b * c)) ^ 2)), 2)), T1(m / j, ""))
				If Math.Abs(m / j) = 1 Then
					p = T1(h / j, "") & T2(i / j, root((b * c / (MaxSquare((b * c)) ^ 2)), 2))
					full = True
				End If
				If m < 0 Then full = True
				an(qq, n_) = FractBig(T1(1, root(b, 2)) & T2(-d, root(c, 2)), T1(1, root(b, 2)) & T2(d, root(c, 2))) & " <#times> " & FractBig(T1(1, root(b, 2)) & T2(-d, root(c, 2)), T1(1, root(b, 2)) & T2(-d, root(c, 2))) & "<cr> = " & FractBig(T1(b, "") & T2(d * d * c, "") & T2(-d, root(b * c, 2)) & T2(-d, root(b * c, 2)), T1(b, "") & T2(-c * d * d, "")) & "<cr> = " & FractBig(T1(h, "") & T2(-2 * d, root(b * c, 2)), T1(m, "")) & If(full = True, Eq & p, "")

			End If

			' Every item, whatever wr is, ends with the AnsSpace suffix on its question.
			q(qq, n_) = q(qq, n_) & AnsSpace(mpAnswerOptions.mp4lineMedium, True)

		Next

	End Sub

End Module
