Option Strict Off
Option Explicit On

Partial Module MathSet
    '
    ' QUESTIONS
    '
    '
    ' ANSWERS
    '

    '---------------
    '  LONG Questions
    '---------------
    Public Sub d1simplex()
        Dim isol, ipiv, cnt, i, j, k As Integer
        Dim val As Boolean
        Dim xt, yt As Double
        Dim res As String
        Dim ans As String
        Dim qpref As String
        qpref = ""
        q(qq, 0) = "Solve using the Simplex algorithm:"
        For isol = 1 To qsect
            GetQ(isol)
            ' Only layouts 11 and 12 are built here; q and an for other sections are left
            ' unchanged by this routine.
            If wr = 11 Or wr = 12 Then
                ' Two decision variables x, y plus slacks s, t.
                If wr = 11 Then
                    no_vars = 4
                    no_constraints = 2
                    no_nonbasic = 2
                End If
                ' Three decision variables x, y, z plus slacks s, t, u.
                If wr = 12 Then
                    no_vars = 6
                    no_constraints = 3
                    no_nonbasic = 3
                End If
                FillTableau(True)
                cnt = 0
                ans = ""
                val = False
                Do
                    ' The header row sits above no_constraints + 1 rows spaced 0.7 apart. For wr =
                    ' 11, yt = 0.55 + 3 * 0.7 = 2.65 and xt = 6 columns.
                    yt = 0.55 + (no_constraints + 1) * 0.7
                    xt = no_vars + 2
                    res = "<gg:0,0," & Str(xt) & "," & Str(yt + 0.35) & ",-1>W`0.02`"
                    If wr = 11 Then
                        res &= grText(0.5, yt, "<P>") & grText(1.5, yt, "<x>") & grText(2.5, yt, "<y>") & grText(3.5, yt, "<s>") & grText(4.5, yt, "<t>") & grText(5.5, yt, "value")
                    Else
                        res &= grText(0.5, yt, "<P>") & grText(1.5, yt, "<x>") & grText(2.5, yt, "<y>") & grText(3.5, yt, "<z>") & grText(4.5, yt, "<s>") & grText(5.5, yt, "<t>") & grText(6.5, yt, "<u>") & grText(7.5, yt, "value")
                    End If
                    For i = 1 To no_constraints + 1
                        ' Column 0 is P and column no_vars + 1 is the value column.
                        For j = 0 To no_vars + 1
                            k = conv(j, i)
                            res &= grText(j + 0.5, yt - 0.7 * i, FractDisplayMS(fractio(k)))
                        Next
                    Next
                    ' Rules go under the header and above the last row, the objective row that <P>
                    ' is read from.
                    res &= grLine(0, yt - 0.35, xt, yt - 0.35, False) & grLine(0, yt - 0.35 - 0.7 * no_constraints, xt, yt - 0.35 - 0.7 * no_constraints, False)
                    ipiv = SimplexOnce()
                    ' Only the first pass is kept for the question. It is taken before the pivot
                    ' circle is added, so the sheet shows the starting tableau unmarked.
                    If cnt = 0 Then qpref = res & "<\gg>"
                    ' A zero from SimplexOnce means a pivot was made, circled on the tableau as it
                    ' stood before that step. Any other value ends the loop as optimal.
                    If ipiv = 0 Then
                        res &= grCircle(pivcol + 0.5, yt - 0.7 * pivrow, 0.4)
                    Else
                        val = True
                    End If
                    res &= "<\gg><cr>"
                    cnt = cnt + 1
                    If val Then
                        res = "Optimal solution:<cr>" & res
                        res &= "<P> = " & FractDisplayMS(fractio(conv(no_vars + 1, no_constraints + 1)))

                        ' Declared Object so each can hold the -1 start marker, 0 or the displayed
                        ' fraction text.
                        Dim jp, ix, iy, iz As Object
                        ix = -1
                        ' A variable takes a row's value only when its column holds a single 1 and
                        ' zeros elsewhere, objective row included. Any other nonzero pattern
                        ' reports it as 0. Equals compares with the -1 marker without converting the
                        ' fraction text to a number.
                        For j = 1 To no_constraints + 1
                            jp = value(1, j)
                            If jp <> 0 Then
                                If jp = 1 And Equals(ix, -1) Then
                                    ix = FractDisplayMS(fractio(conv(no_vars + 1, j)))
                                Else
                                    ix = 0
                                End If
                            End If
                        Next j

                        iy = -1
                        For j = 1 To no_constraints + 1
                            jp = value(2, j)
                            If jp <> 0 Then
                                If jp = 1 And Equals(iy, -1) Then
                                    iy = FractDisplayMS(fractio(conv(no_vars + 1, j)))
                                Else
                                    iy = 0
                                End If
                            End If
                        Next j

                        iz = -1
                        If wr = 12 Then
                            For j = 1 To no_constraints + 1
                                jp = value(3, j)
                                If jp <> 0 Then
                                    If jp = 1 And Equals(iz, -1) Then
                                        iz = FractDisplayMS(fractio(conv(no_vars + 1, j)))
                                    Else
                                        iz = 0
                                    End If
                                End If
                            Next j
                        End If

                        res &= ", <x> = " & ix & ", <y> = " & iy
                        If wr = 12 Then res &= ", <z> = " & iz
                    Else
                        res = "Iteration " & cnt & ":<cr>" & res
                    End If
                    ans &= res
                Loop While Not val
                ' The question gets the starting tableau only; the answer lists every iteration,
                ' ending with the optimal one.
                q(qq, isol) = qpref
                an(qq, isol) = ans
            End If
        Next
    End Sub

    ' SubCount is used to hold the counts for questions and answers
    Structure SubCount
        Dim Total As Integer     ' total number of question elements

        Dim QPerLine As Integer    ' total number of question elements per line
        Dim QLines As Integer      ' total number of question lines
        Dim APerLine As Integer    ' total number of answer elements per line
        Dim ALines As Integer      ' total number of answer lines

        Dim QHi As Single          ' maximum length of question string
        Dim QLo As Single          ' minimum length of question string
        Dim QWid As Single         ' width of question
        Dim QTotHeight As Single   ' total height of question

        Dim AHi As Single           ' maximum length of answer string
        Dim ALo As Single          ' minimum length of answer string
        Dim AWid As Single         ' width of answer
        Dim ATotHeight As Single   ' total height of answer

    End Structure

    '
    '  Metric is used to store the metric parameters for a given question
    '
    Structure Metric
        Dim QHi As Single          ' maximum length of question string
        Dim QLo As Single          ' minimum length of question string
        Dim QWid As Single         ' width of question
        Dim AHi As Single           ' maximum length of answer string
        Dim ALo As Single          ' minimum length of answer string
        Dim AWid As Single         ' width of answer
    End Structure

    ''' <summary>
    ''' Line options equal line count times 10 plus a length code, e.g. mp6lineLong = 63 is six
    ''' lines with code 3, as in mpLongAnswer.
    ''' </summary>
    Enum mpAnswerOptions
        mpShortAnswer = 1
        mpMediumAnswer = 2
        mpLongAnswer = 3
        mp2line = 20
        mp2lineShort = 21
        mp2lineMedium = 22
        mp2lineLong = 23
        mp2lineXLong = 24
        mp4line = 40
        mp4lineShort = 41
        mp4lineMedium = 42
        mp4lineLong = 43
        mp4lineXLong = 44
        mp6line = 60
        mp6lineShort = 61
        mp6lineMedium = 62
        mp6lineLong = 63
        mp6lineXLong = 64
        mp8line = 80
        mp8lineShort = 81
        mp8lineMedium = 82
        mp8lineLong = 83
        mp8lineXLong = 84
        mp10line = 100
        mp10lineShort = 101
        mp10lineMedium = 102
        mp10lineLong = 103
        mp10lineXLong = 104
        mp12line = 120
        mp12lineShort = 121
        mp12lineMedium = 122
        mp12lineLong = 123
        mp12lineXLong = 124
    End Enum

    Enum mpQA
        Q
        A
    End Enum

End Module
