' Generates statistics exercises and their answers, one for each e from 1 to qsect, writing
' question text into q(qq, e) and the answer into an(qq, e). After GetQ(e), the value of wr
' chooses the kind of question. Values 1 to 20 ask for an average, range or quartile of a random
' list. Values 26 and 27 ask for numbers that fit given statistics. Values 31 to 60 build a
' frequency table, grouped into classes when wr exceeds 40; head, line and tail are declared
' outside the loop, so their values carry from one e to the next, and the answers come from the
' Mean, Median, Mode, Range, LQ and UQ extension methods.
Option Strict Off
Option Explicit On

Partial Module MathSet

    Sub stat1()


        '"""Statisitics""

        Dim i As Integer
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim g As Integer
        Dim h As Integer
        Dim j As Integer
        Dim m As Integer
        Dim x As Double
        Dim y As Double

        ' coco holds the current list of numbers and is resized with ReDim in each branch that
        ' uses it.
        Dim coco(0) As Integer
        ' s is the frequency table: column 0 holds the frequency, column 1 the value or class
        ' lower bound, and column 2 the class upper bound when grouped.
        Dim s(1, 0) As Integer
        Dim grid As ModGraphics.GridInfo
        Dim info As ModGraphics.GridMetric

        ' cc holds the table cell text, with index 0 for the headings and 1 to g for the entries;
        ' it is resized to match the table.
        Dim cc(10, 1) As String

        ' Heading for the whole set; the wr 26 and 27 branches replace it.
        q(qq, 0) = "Calculate the following:"

        Dim head As String = ""
        Dim line As String = ""
        Dim tail As String = ""


        For e = 1 To qsect
            GetQ(e)
            '-------------------------------
            ' 1 - 20 Mean, Median, Mode, Range or Quartiles of 5+ numbers
            If wr.Between(1, 20) Then

                ' g is the list length, five more than the GD1 draw, and d is the upper bound for
                ' each value; c keeps the running total for the mean case.
                g = GD1("ran1-5") + 5
                d = Ran(10, 100)
                c = 0
                ReDim coco(g - 1)
                For a = 0 To g - 1
                    coco(a) = Ran(0, d)
                    c = c + coco(a)
                Next a

                ' For wr below 10 the list is sorted ascending; 11 to 20 show the values in the
                ' order drawn.
                If wr < 10 Then
                    Array.Sort(coco)
                End If

                ' Raises the last element so the total is a multiple of g and the mean is whole.
                ' For g = 6 and c = 40, c Mod 6 = 4, so 2 is added, giving 42 and a mean of 7.
                ' When c is already a multiple, a whole g is added, which keeps it one. Because
                ' the value only grows, a sorted list stays sorted.
                If wr = 1 Or wr = 11 Then
                    coco(g - 1) += g - (c Mod g)
                    c += g - (c Mod g)
                    head = "Find the mean of these numbers:<cr>"
                    tail = "Mean = " & coco.Mean()
                End If

                If wr = 2 Or wr = 12 Then
                    head = "Find the median of these numbers:<cr>"
                    tail = "Median = " & coco.Median
                End If

                If wr = 3 Or wr = 13 Then
                    head = "Find the mode of these numbers:<cr>"
                    ' After scrambling, coco(0) is copied into the next d places, with d being 1
                    ' or 2, so it appears two or three times.
                    Scramble(coco, 0)
                    d = Ran(1, 2)

                    For a = 1 To d
                        coco(a) = coco(0)
                    Next a

                    ' Adds a pair beside that run when there is room before the last element; with
                    ' d = 1 this pair ties with coco(0) at two each.
                    If d + 2 < g - 1 Then
                        coco(d + 2) = coco(d + 1)
                    End If


                    ' A comma in the Mode result is taken as more than one mode; copying coco(0)
                    ' into the last slot gives it one more occurrence.
                    If coco.Mode().Contains(",") Then
                        coco(g - 1) = coco(0)
                    End If

                    ' The list is reordered only after the tie check, so the final Mode is read on
                    ' the list as shown.
                    If wr < 10 Then
                        Array.Sort(coco)
                    Else
                        Scramble(coco, 0)
                    End If

                    tail = "Mode = " & coco.Mode()
                End If

                If wr = 4 Or wr = 14 Then
                    head = "Find the range of these numbers:<cr>"
                    tail = "Range = " & coco.Range()
                End If

                If wr = 5 Or wr = 15 Then
                    If Flip0101() Then
                        head = "Find the lower quartile of these numbers:<cr>"
                        tail = "Lower Quartile = " & coco.LQ()
                    Else
                        head = "Find the upper quartile of these numbers:<cr>"
                        tail = "Upper Quartile = " & coco.UQ()
                    End If
                End If

                ' x and y hold the quartiles so the answer can show the working as upper minus
                ' lower equals the range.
                If wr = 6 Or wr = 16 Then
                    head = "Find the interquartile range of these numbers:<cr>"
                    x = coco.UQ()
                    y = coco.LQ()
                    tail = "Interquartile Range = " & x & Minus & y & Eq & x - y
                End If

                ' The numbers are appended only after every adjustment above, so the question
                ' matches the answer.
                head &= String.Join(", ", coco)
                q(qq, e) = head & AnsSpace(mpAnswerOptions.mp4lineMedium, True)
                an(qq, e) = tail

            End If

            ' -----------------------------------------------------------------

            '21 - 30 Find numbers with a given mean, median, mode or range
            If wr.Between(21, 30) Then

                If wr = 26 Then

                    ' i shifts every constructed value up by 0 to 20 without changing the range or
                    ' the gaps between values.
                    i = rand(0, 20, "stat1")
                    q(qq, 0) = "Work out the following:"

                    h = rand(1, 4, "stat1")
                    If h.Between(1, 2) Then
                        ReDim coco(1)
                        a = Ran(1, 10)
                        ' Two numbers i and 2a + i have mean and median a + i and range 2a; with a
                        ' = 3 and i = 5 they are 5 and 11, mean 8, range 6.
                        coco(0) = 0 + i
                        coco(1) = 2 * a + i

                        If h = 1 Then head = String.Format("Find two numbers with a mean of {0} and a range of {1}.", coco.Mean(), coco.Range())
                        If h = 2 Then head = String.Format("Find two numbers with a median of {0} and a range of {1}.", coco.Median(), coco.Range())
                        tail = String.Join(", ", coco)
                    End If

                    If h.Between(3, 4) Then
                        ReDim coco(2)

                        a = Ran(1, 10)
                        ' Either the low or the high value is repeated, so the mode is i or 3a +
                        ' i. The range is 3a, and the total is 3i plus 3a or 6a, so the mean is
                        ' whole.
                        If Flip0101a() Then
                            coco(0) = 0 + i
                            coco(1) = 0 + i
                            coco(2) = 3 * a + i
                        Else
                            coco(0) = 0 + i
                            coco(1) = 3 * a + i
                            coco(2) = 3 * a + i
                        End If

                        If h = 3 Then
                            head = String.Format("Find three numbers with a mode of {0} and a range of {1}.", coco.Mode, coco.Range())
                            a = coco.Mode
                            b = coco.Range
                            ' a and b are reused for the mode and range; the answer offers the set
                            ' with the mode as the repeated low value or as the repeated high
                            ' value. For mode 5 and range 9 it reads "5, 5, 14 or -4, 5, 5".
                            tail = String.Format("{0}, {0}, {1} or {2}, {0}, {0}", a, a + b, a - b)
                        End If

                        If h = 4 Then
                            head = String.Format("Find three numbers with a mode of {0} and a mean of {1}.", coco.Mode, coco.Mean)
                            tail = String.Join(", ", coco)
                        End If

                    End If

                End If

                If wr = 27 Then

                    i = rand(0, 20, "stat1")
                    q(qq, 0) = "Work out the following:"

                    h = rand(1, 5, "stat1")

                    If h = 1 Then
                        ReDim coco(2)
                        a = Ran(1, 10)
                        coco(0) = 0 + i
                        coco(1) = a + i
                        ' The total is 3i + 2a - ((2a) Mod 3) + 3k, a multiple of 3, so the mean
                        ' is whole. The third value exceeds a + i by at least 4, which keeps a + i
                        ' the median. With a = 4, i = 0 and k = 2: 8 Mod 3 = 2, so the values are
                        ' 0, 4, 8 with mean 4.
                        coco(2) = a + 3 * Ran(2, 5) - (2 * a) Mod 3 + i

                        head = String.Format("Find three numbers with a median of {0}, a range of {1} and a mean of {2}.",
                                             coco.Median(), coco.Range(), coco.Mean)
                    End If

                    If h.Between(2, 4) Then
                        ReDim coco(3)
                        a = Ran(1, 10)
                        coco(0) = 0 + i
                        coco(1) = 0 + i
                        coco(2) = a + i
                        ' The same idea for four values: 2a - 2(a Mod 4) is a multiple of 4, so
                        ' the total is too. With a = 5, i = 0 and Ran giving 2, the set is 0, 0,
                        ' 5, 11, with total 16, mean 4, mode 0 and median 2.5.
                        coco(3) = a + 4 * Ran(2, 4) - 2 * (a Mod 4) + i

                        ' Optionally reflects the set: each value v becomes coco(3) + i - v, which
                        ' swaps the smallest and largest values. This keeps the range and a whole
                        ' mean but moves the repeated value to the top. The swaps restore
                        ' ascending order, so 0, 0, 5, 11 becomes 0, 6, 11, 11.
                        If Flip0101a() Then
                            a = coco(3) + i
                            coco(0) = a - coco(0)
                            coco(1) = a - coco(1)
                            coco(2) = a - coco(2)
                            coco(3) = a - coco(3)
                            Swap(coco(0), coco(3))
                            Swap(coco(1), coco(2))
                        End If

                        If h = 2 Then
                            head = String.Format("Find four numbers with a mode of {0}, a median of {1} and a mean of {2}.",
                                                 coco.Mode, coco.Median, coco.Mean)
                        End If

                        If h = 3 Then
                            head = String.Format("Find four numbers with a mode of {0}, a median of {1} and a range of {2}.",
                                                 coco.Mode, coco.Median, coco.Range)
                        End If

                        If h = 4 Then
                            head = String.Format("Find four numbers with a mode of {0}, a range of {1} and a mean of {2}.",
                                                 coco.Mode, coco.Range, coco.Mean)
                        End If
                    End If

                    If h = 5 Then
                        ReDim coco(4)
                        a = Ran(1, 10)
                        b = Ran(1, 10)
                        coco(0) = 0 + i
                        coco(1) = 0 + i
                        coco(2) = a + i
                        coco(3) = a + b + i
                        ' The last value subtracts (3a + 2b) Mod 5 from a + b + 5k, which makes
                        ' the total a multiple of 5 for a whole mean. The values stay ascending,
                        ' with mode i and median a + i.
                        coco(4) = a + b + 5 * Ran(2, 3) - (a * 3 + b * 2) Mod 5 + i

                        ' The same reflection as for four values; the middle value stays in place,
                        ' and two swaps restore ascending order.
                        If Flip0101a() Then
                            a = coco(4) + i
                            coco(0) = a - coco(0)
                            coco(1) = a - coco(1)
                            coco(2) = a - coco(2)
                            coco(3) = a - coco(3)
                            coco(4) = a - coco(4)
                            Swap(coco(0), coco(4))
                            Swap(coco(1), coco(3))
                        End If

                        head = String.Format("Find five numbers with a mode of {0}, a median of {1}, a range of {2} and a mean of {3}.",
                                             coco.Mode(), coco.Median(), coco.Range(), coco.Mean())

                    End If

                    tail = String.Join(", ", coco)

                End If

                q(qq, e) = head & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                an(qq, e) = tail


            End If

            ' -----------------------------------------------------------------
            '31 - 60 frequency tables: mean (2dp), median, mode, range
            If wr.Between(31, 60) Then

                ' The table has g entries, 5 to 7; f is the last column index of s and is 2 when
                ' the table is grouped into classes.
                g = rand(5, 7, "")
                If wr > 40 Then f = 2 Else f = 1
                ReDim s(g - 1, f)
                ReDim cc(g + 1, f)
                ' The grid is g + 1 cells across, for the heading and g entries, and 2 down;
                ' grouped tables get wider boxes for the longer class text.
                info.xmin = 0 : info.ymin = 0
                info.xmax = g + 1 : info.ymax = 2
                info.xstep = 1 : info.ystep = 1
                If f = 1 Then
                    info.boxwidth = (g + 1) * 1.7 : info.boxheight = 2
                Else
                    info.boxwidth = (g + 1) * 2 : info.boxheight = 2
                End If
                info.col1boost = 0.3D
                grid = DoTable(info)

                If wr <= 50 Then
                    cc(0, 0) = FlipStr2("Mark", "Score") & " <x>"
                Else
                    cc(0, 0) = FlipStr2("Length", "Mass") & " <x>"
                End If
                cc(0, 1) = "Freq <f>"

                ' i is the first value or class index, and j caps the random frequencies.
                i = rand(0, 5, "statoffset")
                j = rand(3, 9, "statmaxfreq")

                '~~~~~~~~~~~~~~~~~~~~~~~

                For a = 0 To g - 1
                    ' Values are consecutive integers from i; the cells written here are rewritten
                    ' after the spread step below.
                    s(a, 0) = Ran(1, j)
                    s(a, 1) = a + i
                    cc(a + 1, 0) = s(a, 1)
                    cc(a + 1, 1) = s(a, 0)
                Next a

                '--------------------------'
                'assign mode

                a = Ran(0, g - 1)
                ' The chosen row gets j + 1, above every other frequency (at most j), so the table
                ' has a single mode.
                s(a, 0) = j + 1

                ' Another row, drawn by RanX with a passed in, gets frequency 0.
                b = RanX(0, g - 1, a)
                s(b, 0) = 0

                'spread
                If f = 2 Then
                    ' m is the class width, and each index v becomes a class starting at v*m. For
                    ' marks (wr up to 50) a class ends at (v + 1)*m - 1, so v = 2 and m = 5 give
                    ' 10-14. For lengths and masses it ends at (v + 1)*m, giving 10 up to 15 with
                    ' shared boundaries. The upper bound is computed before column 1 is scaled,
                    ' because it uses the unscaled index.
                    m = GD1("statspread")

                    For a = 0 To g - 1
                        If wr <= 50 Then
                            s(a, 2) = (s(a, 1) + 1) * m - 1
                        Else
                            s(a, 2) = (s(a, 1) + 1) * m
                        End If
                        s(a, 1) *= m


                    Next

                End If

                '--------------------------'

                For a = 0 To g - 1
                    If f = 1 Then
                        cc(a + 1, 0) = s(a, 1)
                    Else
                        If wr <= 50 Then
                            cc(a + 1, 0) = s(a, 1) & "-" & s(a, 2)
                        Else
                            ' Continuous classes are written with the less-or-equal and less-than
                            ' markup instead of a hyphen.
                            cc(a + 1, 0) = (s(a, 1) & "<#lessequal><x><#less>" & s(a, 2)).shr
                        End If
                    End If
                    cc(a + 1, 1) = s(a, 0)
                Next a

                ' wr Mod 10 picks the question from the last digit. So 31, 41 and 51 all ask for
                ' the mean, on ungrouped, grouped-marks and grouped-continuous tables
                ' respectively.
                If wr Mod 10 = 1 Then 'Mean
                    head = DoTableText(info, cc, False)
                    line = "<cr>Find the mean of <x> (2 dp)." & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    tail = "Mean = " & s.Mean(True, 2)
                End If

                If wr Mod 10 = 2 Then 'Median
                    head = DoTableText(info, cc, False)
                    line = "<cr>Find the median of <x>." & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    tail = "Median = " & s.Median()
                End If

                If wr Mod 10 = 3 Then 'mode
                    head = DoTableText(info, cc, False)
                    line = ("<cr>Find the " & If(wr <= 40, "mode(s)", "modal class(es)") & " of <x>." & AnsSpace(mpAnswerOptions.mp2lineLong, True))
                    ' For wr 53, the hyphen in the class text from Mode is replaced with the same
                    ' inequality markup shown in the table.
                    If wr <> 53 Then
                        tail = If(wr <= 40, "Mode = ", "Modal class = ") & s.Mode()
                    Else
                        tail = "Modal class = " & s.Mode().Replace("-", "<#lessequal><x><#less>")
                    End If
                End If

                If wr Mod 10 = 4 Then 'range
                    head = DoTableText(info, cc, False)
                    line = "<cr>Find the range of <x>." & AnsSpace(mpAnswerOptions.mp2lineLong, True)
                    tail = "Range = " & s.Range()
                End If

                ' 38, 48 and 58 end in 8, so none of the digit cases above sets their text.
                If (wr = 38) Then
                    head = DoTableText(info, cc, False)
                    line = "<cr>Find the mean, median, mode and range of <x>." & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    tail = String.Format("Mean = {0}, median = {1}, mode = {2}, range = {3}.", s.Mean(True, 2), s.Median(), s.Mode(), s.Range())
                End If

                If (wr = 48 Or wr = 58) Then
                    head = DoTableText(info, cc, False)
                    line = "<cr>Find the mean and modal class of <x>." & AnsSpace(mpAnswerOptions.mp4lineLong, True)
                    If wr = 48 Then
                        tail = String.Format("Mean = {0}, modal class = {1}.", s.Mean(True, 2), s.Mode())
                    Else
                        tail = String.Format("Mean = {0}, modal class = {1}.", s.Mean(True, 2), s.Mode().Replace("-", "<#lessequal><x><#less>"))
                    End If

                End If

                ' The question is the grid frame around the table text, followed by line with the
                ' prompt and the answer space.
                q(qq, e) = grid.head & grid.grid & head & grid.tail & line
                an(qq, e) = tail


            End If

        Next e
    End Sub
End Module
