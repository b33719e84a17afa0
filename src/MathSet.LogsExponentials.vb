' Generates a set of logarithm and exponential exercises, one per pass of the loop from 1 to
' qsect, writing a question string and its worked answer into q and an. After GetQ(q_), the value
' of wr picks a block: switching between power and log form, exact log values, calculator logs to
' 4 d.p., combining logs into one, expanding or compressing the log of a product and quotient of
' powers, exponential equations solved to 3 d.p., and simple log equations. The blocks build the
' question in nx and the answer in sol from random numbers. The shared loop end stores them under
' row qq, column q_, with the instruction line in column 0. The strings mark exponents with
' <^>..<\^> and a log base with <_>..<\_>.
Partial Module MathSet

    Public Sub logexp1()

        '  Questions on logs in the form log'(base)''x = ' log"(base)" ' , 2^n = 1/8 log"2"1/8 = log"n"2
        Dim q_, p_, base_, num2, num3, xneg_ As Integer
        ' expo and logVal hold the real exponent and its recomputed logarithm for the calculator
        ' questions, where a Double is needed before rounding to 4 d.p.
        Dim expo, logVal As Double
        Dim n1 As String = ""
        Dim px1 As String = ""
        Dim p1 As String = ""
        Dim nx As String = ""
        Dim sol As String = ""
        Dim baseTerm As String = ""
        ' The x, y and z arguments and coefficients are strings because the root variants replace
        ' plain integers with root and fraction markup.
        Dim xArg, yArg, zArg, xCoeff, yCoeff, zCoeff, plusConst, minusConst As String
        Dim logPrefix As String = ""
        Dim termX, termY, termZ As String

        'decide on q
        For q_ = 1 To qsect
            ' All branching below reads wr and qq only after this call.
            GetQ(q_)
            If wr.Between(1, 2) Then

                'get random numbers
                base_ = rand(2, 12, "")
                xneg_ = rand(1, 6, "") * Val(GD1("+-a"))
                ' Math.Abs keeps the power whole for a negative exponent; the largest case, 12^6 =
                ' 2985984, still fits the Integer p_.
                p_ = base_ ^ Math.Abs(xneg_)

                'modify p_ as required
                If xneg_ > 0 Then px1 = p_ Else px1 = fract(1, p_)

                'print question
                If wr = 1 Then
                    q(qq, 0) = "Rewrite each statement as a logarithm:"
                    ' Example: base 2, exponent −3 gives p_ = 8 and px1 = 1/8, so the question
                    ' reads 2^−3 = 1/8 and the answer reads log base 2 of 1/8 = −3.
                    nx = base_ & "<^>" & f(xneg_) & "<\^> = " & px1
                    sol = "log<_>" & base_ & "<\_> " & px1 & Eq & f(xneg_)
                Else
                    q(qq, 0) = "Rewrite each statement using a power:"
                    sol = base_ & "<^>" & f(xneg_) & "<\^> = " & px1
                    ' The second form swaps the roles of nx and sol, so the same numbers ask for
                    ' the power form instead.
                    nx = "log<_>" & base_ & "<\_> " & px1 & Eq & f(xneg_)
                End If
                nx &= AnsSpace(mpAnswerOptions.mp2lineMedium, True)
            End If

            '=================================================================
            'question 6 log x^n = ?
            '=================================================================

            If wr.Between(6, 10) Then
                q(qq, 0) = "Without using a calculator, find the value of:"
                If wr = 6 Then
                    GD2("logpowers", base_, xneg_)
                    ' log base b of b^n is the exponent n itself, so p1 comes straight from xneg_.
                    n1 = base_ : p_ = base_ ^ xneg_ : px1 = p_ : p1 = f(xneg_)
                End If
                If wr = 7 Then
                    '' 1/(2^n) = 1/8 log x^n = ?
                    GD2("logpowers", base_, xneg_)
                    ' For the reciprocal 1/b^n the value is −n, e.g. log base 3 of 1/9 = −2.
                    n1 = base_ : p_ = base_ ^ xneg_ : px1 = fract(1, p_) : p1 = f(-xneg_)
                End If
                If wr = 8 Then
                    base_ = rand(2, 10, "")
                    n1 = base_
                    ' Seven fixed shapes with known logs: a square or cube root gives 1/2 or 1/3,
                    ' and their reciprocals give the negatives. 1 gives 0, and base_ times its
                    ' square root gives 3/2 (b^1 · b^½), negated for the reciprocal.
                    Select Case rand(1, 7, "")
                        Case 1
                            px1 = root(base_, 2) : p1 = fract(1, 2)
                        Case 2
                            px1 = root(base_, 3) : p1 = fract(1, 3)
                        Case 3
                            px1 = fract(1, root(base_, 2)) : p1 = Neg & fract(1, 2)
                        Case 4
                            px1 = fract(1, root(base_, 3)) : p1 = Neg & fract(1, 3)
                        Case 5
                            px1 = 1 : p1 = 0
                        Case 6
                            px1 = base_ & root(base_, 2) : p1 = fract(3, 2)
                        Case 7
                            px1 = fract(1, base_ & root(base_, 2)) : p1 = Neg & fract(3, 2)
                    End Select
                End If

                'question 9 
                If wr = 9 Then
                    GD2("logpowers", base_, xneg_)
                    n1 = 1 & "/" & base_ : p_ = base_ ^ xneg_
                    ' With base 1/b the sign flips: log base 1/3 of 9 is −2 and log base 1/3 of
                    ' 1/9 is 2, which is why p_ pairs with −xneg_ here.
                    If Flip0101() Then
                        px1 = p_ : p1 = f(-xneg_)
                    Else
                        px1 = fract(1, p_) : p1 = f(xneg_)
                    End If
                End If

                'question 10 log(a^n)
                If wr = 10 Then
                    xneg_ = rand(1, 10, "")
                    ' Same shapes as wr = 8 but with the letter a, so the values are read off the
                    ' exponents; cases 3, 4, 8 and 9 use base 1/a and so reverse the sign.
                    Select Case rand(1, 9, "")
                        Case 1 : n1 = "<a>" : px1 = n1 & "<^>" & xneg_ & "<\^>" : p1 = xneg_
                        Case 2 : n1 = "<a>" : px1 = fract(1, n1 & "<^>" & xneg_ & "<\^>") : p1 = f(-xneg_)
                        Case 3 : n1 = "1/<a>" : px1 = "<a><^>" & xneg_ & "<\^>" : p1 = f(-xneg_)
                        Case 4 : n1 = "1/<a>" : px1 = fract(1, "<a><^>" & xneg_ & "<\^>") : p1 = xneg_
                        Case 5 : n1 = "<a>" : px1 = 1 : p1 = 0
                        Case 6 : n1 = "<a>" : px1 = root(n1, 2) : p1 = fract(1, 2)
                        Case 7 : n1 = "<a>" : px1 = fract(1, root(n1, 2)) : p1 = Neg & fract(1, 2)
                        Case 8 : n1 = "1/<a>" : px1 = root("<a>", 2) : p1 = Neg & fract(1, 2)
                        Case 9 : n1 = "1/<a>" : px1 = fract(1, root("<a>", 2)) : p1 = fract(1, 2)
                    End Select
                End If
                ' All five variants share this layout: the question is the log alone, and the
                ' answer appends Eq and the value held in p1.
                nx = "log<_>" & n1 & "<\_> " & px1
                sol = "log<_>" & n1 & "<\_> " & px1 & Eq & p1
                nx &= AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
            End If
            '.......................................................
            'question 16-17
            '.......................................................

            If wr.Between(16, 17) Then
                q(qq, 0) = "Use a calculator to find the value of the following correct to 4 d.p.:"
                base_ = rand(2, 12, "")
                Do
                    ' expo is a whole part from 0 to 5 plus a fraction from Ran(10, 9990) scaled
                    ' by 0.0001. p_ stores base_^expo rounded into an Integer, so logVal is
                    ' recomputed from that rounded p_. Example: base 2 and expo 3.5 give 2^3.5 ≈
                    ' 11.31, so p_ = 11 and logVal = log₂11 ≈ 3.4594.
                    expo = Ran(10, 9990) * 0.0001 + rand(0, 5, "")
                    p_ = base_ ^ expo
                    logVal = Math.Log(p_) / Math.Log(base_)
                Loop Until Math.Abs(logVal - Int(logVal + 0.000001)) > 0.000001
                nx = "log<_>" & base_ & "<\_> " & p_
                ' The answer uses the log of the rounded p_ shown in the question, so the question
                ' and answer agree.
                sol = "log<_>" & base_ & "<\_> " & p_ & Eq & DpRound(logVal, 4)
                nx &= AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
            End If

            '.......................................................
            'question 21-27
            '.......................................................

            If wr.Between(21, 30) Then
                q(qq, 0) = "Write as a single logarithm:"
                base_ = rand(2, 12, "")
                If wr = 21 Then
                    ' Product rule: log p + log q = log pq, e.g. log 3 + log 4 = log 12.
                    GD2("pair2-10", p_, num2) : nx = "log<_>" & base_ & "<\_> " & p_ & " <#plus> log<_>" & base_ & "<\_> " & num2
                    sol = nx & " = log<_>" & base_ & "<\_> " & p_ * num2
                End If
                If wr = 22 Then
                    GD3("triple100diff", p_, num2, num3) : nx = "log<_>" & base_ & "<\_> " & p_ & " <#plus> log<_>" & base_ & "<\_> " & num2 & " <#plus> log<_>" & base_ & "<\_> " & num3
                    sol = nx & " = log<_>" & base_ & "<\_> " & p_ * num2 * num3
                End If
                If wr = 23 Then
                    GD2("pair2-10", p_, num2)
                    ' Quotient rule built backwards: the first argument is p_·num2, so dividing by
                    ' num2 leaves p_, e.g. log 12 − log 4 = log 3.
                    nx = "log<_>" & base_ & "<\_> " & p_ * num2 & " <#minus> log<_>" & base_ & "<\_> " & num2 : sol = nx & " = log<_>" & base_ & "<\_> " & p_
                End If
                If wr = 24 Then
                    GD3("triple100diff", p_, num2, num3)
                    ' p_·num3 times num2, divided by num3, leaves p_·num2, which becomes the
                    ' single log in the answer.
                    nx = "log<_>" & base_ & "<\_> " & p_ * num3 & " <#plus> log<_>" & base_ & "<\_> " & num2 & " <#minus> log<_>" & base_ & "<\_> " & num3
                    sol = nx & " = log<_>" & base_ & "<\_> " & p_ * num2
                End If
                If wr = 25 Then
                    GD2("logpowers2", p_, num2)
                    ' Power rule: num2·log p = log p^num2, e.g. 2 log 3 = log 9.
                    nx = num2 & "log<_>" & base_ & "<\_> " & p_ : sol = nx & " = log<_>" & base_ & "<\_> " & p_ ^ num2
                End If
                If wr = 26 Then
                    GD3("triple100powmult", p_, num2, num3)
                    nx = num2 & "log<_>" & base_ & "<\_> " & p_ & " <#plus> log<_>" & base_ & "<\_> " & num3
                    sol = nx & " = log<_>" & base_ & "<\_> " & p_ ^ num2 * num3
                End If
                If wr = 27 Then
                    GD3("triple100powdiv", p_, num2, num3)
                    nx = num2 & "log<_>" & base_ & "<\_> " & p_ & " <#minus> log<_>" & base_ & "<\_> " & num3
                    ' Power and quotient rules together, e.g. 2 log 6 − log 4 = log 36/4 = log 9.
                    sol = nx & " = log<_>" & base_ & "<\_> " & p_ ^ num2 / num3
                End If

                nx &= AnsSpace(mpAnswerOptions.mpMediumAnswer, True)
            End If
            '.......................................................
            'question 31-50
            '.......................................................

            'want 20 parts:
            If wr.Between(31, 50) Then
                Dim qnn As Integer
                ' qnn is the variant within a group of five: wr 31 to 34 give 1 to 4, and 35 gives
                ' 0, which falls outside the Between(1, 4) test below.
                qnn = wr Mod 5
                ' qn1 picks the group: 0 for wr 31–35, 1 for 36–40, 2 for 41–45 and 3 for 46–50.
                ' It sets the base and whether the answer is a single log or an expansion.
                Dim qn1 As Integer = Int((wr - 31) / 5)

                Select Case qn1
                    ' baseTerm is set again on every pass because the root and base-10 steps below
                    ' overwrite it.
                    Case 0 : q(qq, 0) = "Write as a single logarithm:" : logPrefix = "log<_>10<\_>" : baseTerm = "10"
                    Case 1 : q(qq, 0) = "Write as a single logarithm:" : logPrefix = "log<_><a><\_>" : baseTerm = "<a>"
                    Case 2 : q(qq, 0) = "Write in terms of log<_>10<\_> <x>, log<_>10<\_> <y> and log<_>10<\_> <z>:" : logPrefix = "log<_>10<\_>" : baseTerm = "10"
                    Case 3 : q(qq, 0) = "If <p> = log<_><a><\_> <x>, <q> = log<_><a><\_> <y> and <r> = log<_><a><\_> <z>, write the following in terms of <p>, <q> and <r>:" : logPrefix = "log<_><a><\_>" : baseTerm = "<a>"
                End Select

                ' Variants 1 and 3 have no constant term (num3 = 0); variants 3 and 4 turn some
                ' exponents into square or cube roots.
                If qnn.Between(1, 4) Then

                    'get random numbers
                    If qnn = 3 Then
                        p_ = rand(1, 4, "")
                        base_ = rand(1, 4, "")
                        num2 = rand(1, 4, "")
                        num3 = 0
                    Else
                        p_ = rand(1, 5, "")
                        base_ = rand(1, 5, "")
                        num2 = rand(1, 5, "")
                        If qnn = 2 Or qnn = 4 Then num3 = rand(1, 5, "") Else num3 = 0
                    End If

                    'display question and answer
                    xArg = "<x>" : yArg = "<y>" : zArg = "<z>" : xCoeff = p_ : yCoeff = base_ : zCoeff = num2
                    ' Groups 0 to 2 write each answer term as a log of x, y or z, while group 3
                    ' replaces them with the letters p, q and r.
                    If qn1.Between(0, 2) Then termX = logPrefix & "<x>" : termY = logPrefix & "<y>" : termZ = logPrefix & "<z>" Else termX = "<p>" : termY = "<q>" : termZ = "<r>"
                    If qnn = 1 Or qnn = 3 Then plusConst = "" : minusConst = "" Else plusConst = Plus & num3 : minusConst = Minus & num3

                    ' Order matters: the checks for 1 and 3 run before the halving and the 5 to 3
                    ' step. So a 2 halved to 1, or a 5 reduced to 3, stays a plain exponent and is
                    ' not turned into a root.
                    If qnn.Between(3, 4) Then
                        'an entry of 1 becomes 1/2 and the term is shown as a square root
                        If p_ = 1 Then xCoeff = fract(1, 2) : xArg = root(xArg, 2)
                        If base_ = 1 Then yCoeff = fract(1, 2) : yArg = root(yArg, 2)
                        If num2 = 1 Then zCoeff = fract(1, 2) : zArg = root(zArg, 2)
                        ' For the constant, log_b √b = ½, and plusConst and minusConst carry that
                        ' half into the answer.
                        If num3 = 1 Then plusConst = Plus & fract(1, 2) : minusConst = Minus & fract(1, 2) : baseTerm = root(baseTerm, 2)
                        'an entry of 3 becomes 1/3 and the term is shown as a cube root, then the entry is reset to 1
                        If p_ = 3 Then xCoeff = fract(1, 3) : xArg = " " & root(xArg, 3) : p_ = 1
                        If base_ = 3 Then yCoeff = fract(1, 3) : yArg = " " & root(yArg, 3) : base_ = 1
                        If num2 = 3 Then zCoeff = fract(1, 3) : zArg = " " & root(zArg, 3) : num2 = 1
                        If num3 = 3 Then plusConst = Plus & fract(1, 3) : minusConst = Minus & fract(1, 3) : baseTerm = " " & root(baseTerm, 3) : num3 = 1

                        'change entries of 2 or 4 by dividing by 2
                        If p_ = 2 Or p_ = 4 Then p_ /= 2 : xCoeff = p_
                        If base_ = 2 Or base_ = 4 Then base_ /= 2 : yCoeff = base_
                        If num2 = 2 Or num2 = 4 Then num2 /= 2 : zCoeff = num2
                        If num3 = 2 Or num3 = 4 Then num3 /= 2 : plusConst = Plus & num3 : minusConst = Minus & num3
                        'change entries of 5 by changing to 3
                        If p_ = 5 Then p_ = 3 : xCoeff = p_
                        If base_ = 5 Then base_ = 3 : yCoeff = base_
                        If num2 = 5 Then num2 = 3 : zCoeff = num2
                        If num3 = 5 Then num3 = 3 : plusConst = Plus & num3 : minusConst = Minus & num3
                    End If

                    'for base 10, a constant term above 1 is written as a power of 10
                    If (qn1 = 0 Or qn1 = 2) And num3 > 1 Then baseTerm = 10 ^ num3 : num3 = 1

                    ' Each layout puts the constant and the three variables in the numerator or
                    ' the denominator of the argument. Numerator terms get a plus coefficient and
                    ' denominator terms a minus, which is why the constant uses plusConst in some
                    ' layouts and minusConst in others.
                    Select Case rand(1, 8, "sel")
                        ' Example for layout 2 with exponents 2, 1 and 3 and no constant: the log
                        ' of x²y over z³ expands to 2 log x + log y − 3 log z. In layout 4 the x
                        ' term and the constant sit in the denominator, hence Neg before x's
                        ' coefficient and minusConst.
                        Case 1 : nx = logPrefix & "(" & ix(baseTerm, num3) & ix(xArg, p_) & ix(yArg, base_) & ix(zArg, num2) & ")" : sol = T1(xCoeff, termX) & T2(yCoeff, termY) & T2(zCoeff, termZ) & plusConst
                        Case 2 : nx = logPrefix & MATlbr2 & FractBig(ix(baseTerm, num3) & ix(xArg, p_) & ix(yArg, base_), ix(zArg, num2)) & MATrbr2 : sol = T1(xCoeff, termX) & T2(yCoeff, termY) & Minus & T1(zCoeff, termZ) & plusConst
                        Case 3 : nx = logPrefix & MATlbr2 & FractBig(ix(baseTerm, num3) & ix(xArg, p_), ix(yArg, base_) & ix(zArg, num2)) & MATrbr2 : sol = T1(xCoeff, termX) & Minus & T1(yCoeff, termY) & Minus & T1(zCoeff, termZ) & plusConst
                        Case 4 : nx = logPrefix & MATlbr2 & FractBig(ix(yArg, base_) & ix(zArg, num2), ix(baseTerm, num3) & ix(xArg, p_)) & MATrbr2 : sol = Neg & T1(xCoeff, termX) & T2(yCoeff, termY) & T2(zCoeff, termZ) & minusConst
                        Case 5
                            ' Without a constant the numerator would hold no factor, so variants 1
                            ' and 3 put 1 there.
                            If qnn = 1 Or qnn = 3 Then nx = logPrefix & MATlbr2 & FractBig(1, (ix(xArg, p_) & ix(yArg, base_) & ix(zArg, num2))) & MATrbr2 Else nx = logPrefix & MATlbr2 & FractBig(ix(baseTerm, num3), (ix(xArg, p_) & ix(yArg, base_) & ix(zArg, num2))) & MATrbr2
                            sol = Neg & T1(xCoeff, termX) & Minus & T1(yCoeff, termY) & Minus & T1(zCoeff, termZ) & plusConst
                        Case 6 : nx = logPrefix & MATlbr2 & FractBig(ix(xArg, p_) & ix(zArg, num2), ix(baseTerm, num3) & ix(yArg, base_)) & MATrbr2 : sol = T1(xCoeff, termX) & Minus & T1(yCoeff, termY) & T2(zCoeff, termZ) & minusConst
                        Case 7 : nx = logPrefix & MATlbr2 & FractBig(ix(yArg, base_), ix(baseTerm, num3) & ix(xArg, p_) & ix(zArg, num2)) & MATrbr2 : sol = Neg & T1(xCoeff, termX) & T2(yCoeff, termY) & Minus & T1(zCoeff, termZ) & minusConst
                        Case 8 : nx = logPrefix & MATlbr2 & FractBig(ix(zArg, num2), ix(baseTerm, num3) & ix(xArg, p_) & ix(yArg, base_)) & MATrbr2 : sol = Neg & T1(xCoeff, termX) & Minus & T1(yCoeff, termY) & T2(zCoeff, termZ) & minusConst
                    End Select
                End If
                ' Groups 0 and 1 ask for a single logarithm, so the expanded sum becomes the
                ' question and the combined log the answer.
                If qn1.Between(0, 1) Then Swap(nx, sol)
                ' The answer repeats the question, then Eq, then the other form.
                sol = nx & Eq & sol
                nx &= AnsSpace(mpAnswerOptions.mp2lineLong, True)
            End If

            '.......................................................
            'question 51-52: exponential equations solved with logs
            '.......................................................

            If wr.Between(51, 55) Then
                q(qq, 0) = "Solve the following equations correct to 3 decimal places:"

                If wr = 51 Then
                    base_ = rand(2, 12, "")
                    p_ = rand(13, 99, "") ' above 12, so the root is greater than 1
                    nx = ix(base_, "<x>") & Eq & p_
                    ' Taking logs of both sides gives x = log p / log b, e.g. 2^x = 20 gives x =
                    ' log 20 / log 2 ≈ 4.322.
                    sol = "log (" & ix(base_, "<x>") & ") = <x>log " & base_ & " = log " & p_ & "<cr>so <x> = " & fract("log " & p_, "log " & base_) & Eq & DpRound(Math.Log(p_) / Math.Log(base_), 3)

                    nx &= AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                End If

                If wr = 52 Then
                    base_ = rand(2, 12, "")
                    p_ = rand(13, 99, "")
                    num2 = rand(1, 8, "")
                    num3 = randZeroless(-5, 5, "")
                    ' The exponent is num2·x + num3, with num2 from 1 to 8.
                    px1 = T1(num2, "<x>") & T2(num3, "")
                    ' The 1/num2 factor is written only when num2 is not 1.
                    If num2 > 1 Then p1 = fract(1, num2) Else p1 = ""
                    nx = ix(base_, px1) & Eq & p_
                    ' Solves num2·x + num3 = log p / log b. Example: 3^(2x − 1) = 50 gives log 50
                    ' / log 3 ≈ 3.5609; adding 1 gives 4.5609, and halving gives x ≈ 2.280.
                    sol = "log (" & ix(base_, px1) & ") = (" & px1 & ")log " & base_ & " = log " & p_ & "<cr>so <x> = " & p1 & "(" & fract("log " & p_, "log " & base_) & T2(-num3, "") & ") = " & DpRound((Math.Log(p_) / Math.Log(base_) - num3) / num2, 3)

                    nx &= AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                End If

            End If

            '.......................................................
            'question 61-65:
            '1log'base'x= y
            '2log1/'base'x= y
            '3log<x>'base' = y
            '.......................................................
            If wr.Between(61, 65) Then
                q(qq, 0) = "Solve the following equations:"
                ' The values left in base_ and xneg_ by GD2 feed all three forms, and p_ is the
                ' matching power.
                GD2("logpowers", base_, xneg_)
                p_ = base_ ^ xneg_
                If wr = 61 Then
                    If Flip0101a() Then
                        ' Example: base 2, exponent 3 gives x = 8 for log₂ x = 3, and x = 1/8 for
                        ' log₂ x = −3.
                        nx = "log<_>" & base_ & "<\_> <x> = " & xneg_ : sol = nx & "<cr><x> = " & base_ & "<^>" & xneg_ & "<\^> = " & p_
                    Else
                        nx = "log<_>" & base_ & "<\_> <x> = " & f(-xneg_) : sol = nx & "<cr><x> = " & base_ & "<^>" & f(-xneg_) & "<\^> = " & fract(1, p_)
                    End If
                End If

                If wr = 62 Then
                    ' Base 1/b reverses which of p_ and 1/p_ is the answer: (1/2)^3 = 1/8 and
                    ' (1/2)^−3 = 8.
                    If Flip0101a() Then
                        nx = "log<_>1/" & base_ & "<\_> <x> = " & xneg_
                        sol = nx & "<cr><x> = (" & fract(1, base_) & ")<^>" & xneg_ & "<\^> = " & fract(1, p_)
                    Else
                        nx = "log<_>1/" & base_ & "<\_> <x> = " & f(-xneg_)
                        sol = nx & "<cr><x> = (" & fract(1, base_) & ")<^>" & f(-xneg_) & "<\^> = " & p_
                    End If
                End If

                If wr = 63 Then
                    If Flip0101a() Then
                        ' Here the base is the unknown: log_x 8 = 3 and log_x (1/8) = −3 both give
                        ' x = 2.
                        nx = "log<_><x><\_> " & p_ & Eq & xneg_
                        sol = nx & "<cr><x><^>" & xneg_ & "<\^> = " & p_ & " so <x> = " & base_
                    Else
                        nx = "log<_><x><\_> " & fract(1, p_) & Eq & f(-xneg_)
                        sol = nx & ix("<cr><x>", -xneg_) & Eq & fract(1, p_) & " so <x> = " & base_
                    End If
                End If

                nx &= AnsSpace(mpAnswerOptions.mp2lineMedium, True)
            End If

            'set q() and ans() in database array

            q(qq, q_) = nx

            ' Column q_ of row qq gets this pass's question and answer, while column 0 holds the
            ' instruction line set in the chosen block.
            an(qq, q_) = sol
        Next


    End Sub

End Module
