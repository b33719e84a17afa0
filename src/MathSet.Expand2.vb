' Builds one section of bracket-expansion questions and their answers, filling row qq of the q and
' an arrays with one entry per question index. Each pass calls GetQ(i), and then the value of wr
' picks a question form. The forms fall into three bands. Forms 1–15 build a single product or
' power and expand it in place with Expand. Forms 21–27 multiply three linear factors in two steps
' with caMultPoly. Forms 28–35 use the same two-step multiplication but show a repeated factor as
' a square or cube. Every question string ends with answer space sized by its band.
Imports System.Collections.ObjectModel

Partial Module MathSet
#Region "Expand"
    'SectionQ1. Expanding Brackets  
    Public Sub expand2()                'To retrieve and share a random selection of questions for set qsect from questions master list 
        ' Only some of these locals are used by any one form; a form draws the values it needs
        ' from GD1/GD2 and leaves the rest as they are.
        Dim i, a, b, c, d, e As Integer
        Dim alph As String
        ' ai holds the working expression for forms 1–15 and the first factor for forms 21–35; aj
        ' and ak hold the other factors.
        Dim ai As New Collection(Of Object)
        Dim aj As New Collection(Of Object)
        Dim ak As New Collection(Of Object)
        ' al holds the product of the first two factors multiplied, and am holds the full product
        ' shown after the equals sign.
        Dim al As New Collection(Of Object)
        Dim am As New Collection(Of Object)
        ' Index 0 of the row holds the section instruction, so the questions themselves start at
        ' index 1.
        q(qq, 0) = TxMultiplyOutSimplify '11-12'
        For i = 1 To qsect
            GetQ(i)
            ' Forms 1–12 write their brackets in this random letter, while forms 21–35 always use
            ' "<x>".
            alph = RanLetter()
            If wr = 1 Then   'Expand the perfect square; (a<a>+b)<2>
                GD2("quadroots1-10notR", a, b)
                ai = caPrd(caL(alph, 1, 1 * a), caL(alph, 1, 1 * b), "1", "1")
            End If
            If wr = 2 Then   'Expand the perfect square; (a<a>-b)<2>
                GD2("quadroots1-10notR", a, b)
                ' Same draw as form 1 but with both constants negated, so both brackets take minus
                ' signs.
                ai = caPrd(caL(alph, 1, -a), caL(alph, 1, -b), "1", "1")
            End If
            If wr = 3 Then   'Expand the difference of two squares; (a<a>+b)(a<a>-b)
                GD2("quadroots1-10notR", a, b)
                ' Negates exactly one of the two constants, so the two brackets carry constants of
                ' opposite sign.
                If Flip0101() Then a = -a Else b = -b
                ai = caPrd(caL(alph, 1, a), caL(alph, 1, b), "1", "1")
            End If
            '.............................................
            If wr = 4 Then  'Expand (a<a>+-b)(a<a>-+b)
                ' Uses the same number with opposite signs in the two brackets; for example, 3
                ' gives constants 3 and -3.
                a = GD1("ran1-10") * GD1("+-")
                ai = caPrd(caL(alph, 1, a), caL(alph, 1, -a), "1", "1")
            End If
            If wr = 5 Then  'Square   (a<a>+-b)<2>
                b = GD1("+-ran1-10")
                ai = caPow(caL(alph, 1, b), "2")
            End If
            If wr = 11 Then   '(ab+cd)(ef+gh); coprime a,b,c
                GD2("coprime10", a, b)
                ' When a is 1, the swap always happens, which moves the 1 out of the letter
                ' coefficient of the first bracket.
                If Flip0101() Or a = 1 Then Swap(a, b) 'Swap to asoid 1 multipliers
                If Flip0101a() Then b = -b
                GD2("coprime10", c, d)
                If Flip0101() Then Swap(c, d)
                If Flip0101b() Then d = -d
                ai = caPrd(caL(alph, a, b), caL(alph, c, d), "1", "1")
            End If
            If wr = 12 Then   'Expand   a<a>2(a<a>+-b)<2>
                a = GD1("ran2-5")
                b = GD1("+-ran1-10")
                ai = caPow(caL(alph, a, b), "2")
            End If
            ' The question text is taken from ai before Expand(ai) runs, and the answer after, so
            ' this order must be kept.
            If wr.Between(1, 15) Then
                q(qq, i) = (Disp(ai))
                Expand(ai)
                an(qq, i) = Disp(ai)
            End If
            If wr = 21 Then   '(p<p>+4)(p<p>-5)
                GD2("+-pair1-10", a, b)
                ' The x multiplier is written outside the brackets in the question, while aj and
                ' ak are the bracketed factors.
                ai = caL("<x>", 1, 0)
                aj = caL("<x>", 1, a)
                ak = caL("<x>", 1, b)
            End If
            If wr = 22 Then   '(a<a>+4)(b<a>+5)
                GD2("+-pair1-10", a, b)
                ai = caL("<x>", 1, 0)
                aj = caL("<x>", 1, a)
                ak = caL("<x>", GD1("ran2-5"), b)
            End If
            If wr = 23 Then   '(x+a)(x+b)
                GD2("+-pair1-10", a, b)
                ai = caL("<x>", 1, 0)
                aj = caL("<x>", GD1("ran2-5"), a)
                ak = caL("<x>", GD1("ran2-5b"), b)
            End If
            If wr = 24 Then   '(a<a>+4)(a<a>-+5)
                GD2("+-pair1-10", a, b)
                c = GD1("+-ran1-10")
                ' From form 24 on, the first factor is a full bracket with its own constant c
                ' instead of a bare x.
                ai = caL("<x>", 1, c)
                aj = caL("<x>", 1, a)
                ak = caL("<x>", 1, b)
            End If
            If wr = 25 Then   '(a<a>+4)(b<a>+-5)
                GD2("+-pair1-10", a, b)
                c = GD1("+-ran1-10")
                ai = caL("<x>", 1, c)
                aj = caL("<x>", 1, a)
                ak = caL("<x>", GD1("ran2-5"), b)
            End If
            If wr = 26 Then   '(a<a>+4)(b<a>+-5)
                GD2("+-pair1-10", a, b)
                c = GD1("+-ran1-10")
                ai = caL("<x>", 1, c)
                aj = caL("<x>", GD1("ran2-5"), a)
                ak = caL("<x>", GD1("ran2-5b"), b)
            End If
            If wr = 27 Then   '(a<a>+4)(b<a>+-5)
                GD2("+-pair1-10", a, b)
                c = GD1("+-ran1-10")
                ai = caL("<x>", GD1("ran2-5"), c)
                aj = caL("<x>", GD1("ran2-5"), a)
                ak = caL("<x>", GD1("ran2-5"), b)
            End If
            If wr = 28 Then   '(a<a>+-b)(a<a>+-b)
                b = GD1("+-ran1-10")
                ' Both bracket factors are equal, which lets the question show them once with a
                ' square.
                ai = caL("<x>", 1, 0)
                aj = caL("<x>", 1, b)
                ak = caL("<x>", 1, b)
            End If
            If wr = 29 Then   '(ab+-c)(ab+-d)
                a = GD1("ran2-5")
                b = GD1("+-ran1-10")
                ai = caL("<x>", 1, 0)
                aj = caL("<x>", a, b)
                ak = caL("<x>", a, b)
            End If
            If wr = 30 Then   '(a<a>+4)(a<a>+5)
                GD2("+-pair1-10", a, b)
                ai = caL("<x>", 1, a)
                aj = caL("<x>", 1, a)
                ak = caL("<x>", 1, b)
            End If
            If wr = 31 Then   '(a<a>+b)(a<a>+c)
                GD2("+-pair1-10", a, c)
                b = GD1("ran2-5")
                ai = caL("<x>", 1, a)
                aj = caL("<x>", 1, a)
                ak = caL("<x>", b, c)
            End If
            If wr = 32 Then   '(a+b)(a+b)
                GD2("+-pair1-10", a, b)
                c = GD1("ran2-5")
                ai = caL("<x>", c, a)
                aj = caL("<x>", c, a)
                ak = caL("<x>", 1, b)
            End If
            If wr = 33 Then   '(a+b)(c+d)
                GD2("+-pair1-10", a, b)
                d = GD1("ran2-5")
                e = GD1("ran2-5b")
                ai = caL("<x>", d, a)
                aj = caL("<x>", d, a)
                ak = caL("<x>", e, b)
            End If
            ' All three factors are equal, so the question shows one bracket cubed.
            If wr = 34 Then   '(a<x2>+b)(a<x2>+b)(a<x2>+b)
                a = GD1("+-ran1-10")
                ai = caL("<x>", 1, a)
                aj = caL("<x>", 1, a)
                ak = caL("<x>", 1, a)
            End If
            If wr = 35 Then   '(ab+b)(ab+b)(ab+b)
                a = GD1("ran2-5")
                b = GD1("+-ran1-10")
                ai = caL("<x>", a, b)
                aj = caL("<x>", a, b)
                ak = caL("<x>", a, b)
            End If
            '....................................................................................
            If wr.Between(21, 27) Then
                If wr.Between(21, 23) Then
                    ' For forms 21–23, the two brackets are multiplied first and then the outside
                    ' x. The answer shows that middle product before the final result. For
                    ' example, brackets x+4 and x-5 give x(x²-x-20) = x³-x²-20x.
                    al = caMultPoly(aj, ak)
                    am = caMultPoly(ai, al)
                    q(qq, i) = "<x>" & "(" & display(aj) & ")" & "(" & display(ak) & ")"
                    an(qq, i) = "<x>" & "(" & display(al) & ")" & " = " & display(am)
                Else
                    ' For forms 24–27, ai and aj are multiplied first, and ak joins last. This
                    ' matches how the answer line lists al and then ak.
                    al = caMultPoly(ai, aj)
                    am = caMultPoly(ak, al)
                    q(qq, i) = "(" & display(ai) & ")" & "(" & display(aj) & ")" & "(" & display(ak) & ")"
                    an(qq, i) = "(" & display(al) & ")" & "(" & display(ak) & ")" & " = " & display(am)
                End If
            End If
            If wr.Between(28, 33) Then
                If wr.Between(28, 29) Then
                    al = caMultPoly(aj, ak)
                    am = caMultPoly(ai, al)
                    ' aj and ak are the same here, so the question shows aj squared after x.
                    q(qq, i) = "<x>" & "(" & display(aj) & ")" & "<2>"
                    an(qq, i) = "<x>" & "(" & display(al) & ")" & " = " & display(am)
                Else
                    al = caMultPoly(ai, aj)
                    am = caMultPoly(ak, al)
                    ' ai and aj are the same, so the question shows ai squared followed by ak.
                    q(qq, i) = "(" & display(ai) & ")" & "<2>" & "(" & display(ak) & ")"
                    an(qq, i) = "(" & display(al) & ")" & "(" & display(ak) & ")" & " = " & display(am)
                End If
            End If
            If wr.Between(34, 35) Then
                al = caMultPoly(ai, aj)
                am = caMultPoly(ak, al)
                ' The question shows only ai cubed, while the answer still goes through the
                ' product of two factors and then the third.
                q(qq, i) = "(" & display(ai) & ")" & "<3>" '14-03
                an(qq, i) = "(" & display(al) & ")" & "(" & display(ak) & ")" & " = " & display(am)
            End If
            If wr.Between(1, 20) Then
                ' Forms up to 20 get the shorter four-line answer space, and the multi-factor
                ' forms get eight lines.
                q(qq, i) = q(qq, i) & AnsSpace(mpAnswerOptions.mp4lineLong, True)
            Else
                q(qq, i) = q(qq, i) & AnsSpace(mpAnswerOptions.mp8lineLong, True)
            End If
        Next
    End Sub

#End Region
End Module
