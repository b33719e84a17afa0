' Builds chain-rule differentiation questions: for each slot z it calls GetQ(z), branches on the
' type code wr, and picks random coefficients. Each branch builds the function as fnout1 and its
' derivative as fnout2. The derivative's coefficient is the original coefficient times the
' exponent or inner slope den. The shared tail stores both strings in q and an for set qq.
Option Explicit On
Partial Module MathSet
   Sub chainrule()

      Dim num, den, nn, mm As Integer
      Dim cola As New System.Collections.ObjectModel.Collection(Of Object)
      Dim fnout1 As String = ""
      Dim fninb1 As String = ""
      Dim fnout2 As String = ""
      Dim fninb2 As String = ""
      q(qq, 0) = "Differentiate the following with respect to <x>:"
      For z = 1 To qsect
         GetQ(z)
         If Between(wr, 1, 2) Then

            den = CInt(GD1("ran2-10"))
            mm = NumericExtensions.Coprime(den, True)
            ' Type 1 keeps a leading coefficient of 1, while type 2 uses a signed random
            ' coefficient between 2 and 10.
            If wr = 1 Then num = 1 : GoTo a2
            num = CInt(rand(2, 10, "") * Val(GD1("+-a")))
a2:         cola = caL("<x>", CStr(den), CStr(mm))
            nn = CInt(GD1("ran1-7") + 1)
            fnout1 = LCoeff(num) & "(" & display(cola) & ")" & DoIndex(CStr(nn))
            ' The coefficient is num times nn times the inner slope den, and the index drops by
            ' one; for example num=3, den=2, nn=4 gives 24(...) to the power 3.
            fnout2 = LCoeff(num * nn * den) & "(" & display(cola) & ")" & DoIndex(CStr(nn - 1))
         End If
         If Between(wr, 6, 9) Then

            den = CInt(GD1("ran2-10"))
            mm = NumericExtensions.Coprime(den, True)
            If wr = 6 Or wr = 8 Then num = 1 : GoTo b2
            num = CInt(rand(2, 10, "") * Val(GD1("+-a")))
b2:         cola = caL("<x>", CStr(den), CStr(mm))
            nn = CInt(GD1("ran1-7"))
            If Between(wr, 6, 7) Then
               fnout1 = LCoeff(num) & "(" & display(cola) & ")" & DoIndex(CStr(-nn))
               ' For index -nn the coefficient is -nn*den*num and the index becomes -(nn+1); for
               ' example nn=2, den=3, num=1 gives -6 with index -3.
               fnout2 = LCoeff(-nn * den * num) & "(" & display(cola) & ")" & DoIndex(CStr(-(nn + 1)))
            Else
               ' Types 8 and 9 show the same result as a fraction; the rational display flag is on
               ' only while these two PolyRat values are built.
               caDisplayRational = True
               Dim y = caC("", CStr(num))
               Dim x As Object = caL("<x>", CStr(den), CStr(mm))
               Dim pr As New PolyRat(y, caPow(x, nn.ToString))
               fnout1 = pr.Disp
               y = caC("", CStr(-nn * den * num))
               x = caL("<x>", CStr(den), CStr(mm))
               pr = New PolyRat(y, caPow(x, (nn + 1).ToString))
               fnout2 = pr.Disp
               caDisplayRational = False
            End If
         End If
         If Between(wr, 21, 25) Then
            If Between(wr, 21, 22) Then
               If wr = 21 Then num = 1 : GoTo c2
               num = CInt(rand(2, 10, "") * Val(GD1("+-a")))
c2:            den = CInt(rand(1, 10, "") * Val(GD1("+-a")))
               fnout1 = LCoeff(num) & ix("e", T1(den, "<x>"))
               ' The derivative of e to the power den times x multiplies the coefficient by den.
               fnout2 = LCoeff(den * num) & ix("e", T1(den, "<x>"))
            End If
         End If
         If Between(wr, 31, 35) Then
            If Between(wr, 31, 33) Then
               num = CInt(rand(1, 10, "c") * Val(GD1("+-a")))
               den = CInt(rand(1, 10, "") * Val(GD1("+-a")))
               nn = 1
               Select Case wr
                  Case 31 : fninb1 = "sin(" : fninb2 = "cos("
                  ' Cosine differentiates to minus sine, so nn flips the sign of the derivative's
                  ' coefficient.
                  Case 32 : fninb1 = "cos(" : fninb2 = "sin(" : nn = -1
                  Case 33 : fninb1 = "tan(" : fninb2 = "sec<2>("
               End Select
               fnout1 = LCoeff(num) & fninb1 & T1(den, "<x>") & ")"
               fnout2 = LCoeff(den * num * nn) & fninb2 & T1(den, "<x>") & ")"
            End If
         End If
         q(qq, z) = "<y> = " & fnout1 : an(qq, z) = "<F(>d<y><F\>d<x><F)> = " & fnout2
         q(qq, z) += AnsSpace(mpAnswerOptions.mp4lineLong, True)
      Next
   End Sub
End Module
