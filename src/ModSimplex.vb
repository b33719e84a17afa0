''' <summary>
''' Runs the tableau simplex method on exact fractions held in one flat array. Each row has no_vars
''' + 2 slots: column 0, the variable columns 1 to no_vars, and the right-hand side at no_vars + 1.
''' Rows 1 to no_constraints hold the constraints, and row no_constraints + 1 holds the objective.
''' FillTableau sets up the entries first. Each later SimplexOnce call picks pivcol, then pivrow,
''' then scales the pivot row and clears the pivot column from every other row, with the module
''' fields carrying the pivot position between those steps.
''' </summary>
Module ModSimplex
    Public no_vars As Integer
    Public no_constraints As Integer
    Public no_nonbasic As Integer
    Public InVal
    Public OutCap As String
    Public fractio(200) As fraction
    Public basic(10) As Integer
    Public clsd As Boolean
    Public pivcol As Integer
    Public pivrow As Integer

    Public Const BIGNUM As Double = 10 ^ 10

    ''' <summary>
    ''' Maps column x and row y into fractio. With no_vars = 4, conv(2, 1) = 2 + 6 = 8. The largest
    ''' index, conv(no_vars + 1, no_constraints + 1), must stay within the array's upper bound of
    ''' 200.
    ''' </summary>
    Public Function conv(ByRef x As Integer, ByRef y As Integer) As Integer
        Return x + y * (no_vars + 2)
    End Function

    Public Function value(ByRef x As Integer, ByRef y As Integer) As Double
        Dim p As Integer

        p = conv(x, y)
        value = fractio(p).numer / fractio(p).denom
    End Function

    Public Sub canceldown(ByRef f As fraction)
        Dim x As Integer
        Dim negative As Boolean = False
        ' The sign is recorded before taking absolute values, so the result keeps its sign on the
        ' numerator only. For example, 6/-4 reduces to 3/2 and then becomes -3/2.
        If Math.Sign(f.numer) * Math.Sign(f.denom) < 0 Then negative = True
        f.numer = Math.Abs(f.numer)
        f.denom = Math.Abs(f.denom)
        If f.numer > 0 Then
            x = hcf(CLng(f.denom), CLng(f.numer))

            f.denom = f.denom / x
            f.numer = f.numer / x
        Else
            ' A zero numerator is normalised to 0/1.
            f.denom = 1
        End If
        If negative Then f.numer = -f.numer
    End Sub

    Public Sub FillTableau(ByRef f As Boolean)
        For y As Integer = 1 To no_constraints + 1
            fractio(conv(0, y)).numer = 0
            If y = no_constraints + 1 Then fractio(conv(0, y)).numer = 1
            fractio(conv(0, y)).denom = 1
            For x As Integer = 1 To no_nonbasic
                Dim p As Integer = conv(x, y)
                If f Then
                    ' The objective row is negated so that it starts negative, which gives
                    ' SimpFindPivotCol a column to choose.
                    fractio(p).numer = Ran(1, 10) * Ran(1, 5)
                    If y = no_constraints + 1 Then fractio(p).numer = -fractio(p).numer
                Else
                    fractio(p).numer = 0
                End If
                fractio(p).denom = 1
            Next
            For x As Integer = 1 To no_constraints
                fractio(conv(no_nonbasic + x, y)).numer = 0
                ' The slack columns form an identity, so column no_nonbasic + x is 1 only in
                ' constraint row x.
                If y = x Then fractio(conv(no_nonbasic + x, y)).numer = 1
                fractio(conv(no_nonbasic + x, y)).denom = 1
            Next
            fractio(conv(no_vars + 1, y)).numer = 0
            If f Then fractio(conv(no_vars + 1, y)).numer = Ran(1, 10) * Ran(1, 5)
            fractio(conv(no_vars + 1, y)).denom = 1
        Next
        ' This case overwrites both constraint rows even when f is false. Because y11 and y12 are
        ' zero, row 1 becomes x3 - k, y13 with right-hand side y13 * x3, and row 2 becomes k, x4 -
        ' y13 with right-hand side x4 * k. For example, x3 = 5, x4 = 3, y13 = 4 and k = 6 give -1,
        ' 4 | 20 and 6, -1 | 18.
        If no_constraints = 2 And no_nonbasic = 2 Then
            Dim x3 As Integer
            Dim x4 As Integer
            Dim y12 As Integer
            Dim y13 As Integer
            Dim y11 As Integer
            Dim k As Integer

            y11 = 0
            x3 = MathSet.GD1("ran1-9")
            x4 = MathSet.GD1("ran1-9")
            y12 = 0
            y13 = MathSet.GD1("ran1-10")

            k = Ran(CInt(max(max(x3, x4) - y13 + 1, 1)), 10)

            fractio(conv(1, 1)).numer = x3 - k
            fractio(conv(2, 1)).numer = y13 - y11
            fractio(conv(no_vars + 1, 1)).numer = -y11 * k + y13 * x3
            fractio(conv(1, 2)).numer = k - y12
            fractio(conv(2, 2)).numer = x4 - y13
            fractio(conv(no_vars + 1, 2)).numer = -y13 * y12 + x4 * k
        End If

    End Sub

    Public Sub SimpFindPivotCol()
        Dim min As Double = 0
        Dim mincol As Integer = 0
        ' Picks the most negative objective entry, and the first such column wins a tie. The
        ' result is 0 when none is negative.
        For x As Integer = 1 To no_vars
            If value(x, no_constraints + 1) < min Then
                min = value(x, no_constraints + 1)
                mincol = x
            End If
        Next
        pivcol = mincol
    End Sub

    Public Sub SimpFindPivotRow()
        Dim min As Double = BIGNUM 'should be big!!
        Dim ans As Double
        Dim minrow As Integer = -1
        For x As Integer = 1 To no_constraints
            If value(pivcol, x) > 0 Then
                ans = value(no_vars + 1, x) / value(pivcol, x)
            Else
                ans = BIGNUM
            End If

            ' A zero or negative pivot entry gets BIGNUM, which never passes the strict test, and
            ' negative ratios are skipped, so minrow stays -1 when no row limits the entering
            ' variable.
            If (ans < min) And (ans >= 0) Then
                min = ans
                minrow = x
            End If
        Next
        pivrow = minrow
    End Sub

    Public Sub SimpNormalise()
        Dim totalconv As Integer

        Dim f As fraction
        f = fractio(conv(pivcol, pivrow))


        For x As Integer = 1 To no_vars + 1
            totalconv = conv(x, pivrow)
            ' Multiplying by the pivot's inverse, b/a, turns the pivot itself into 1. Column 0 is
            ' left unchanged.
            fractio(totalconv).denom *= f.numer
            fractio(totalconv).numer *= f.denom
            canceldown(fractio(totalconv))
        Next
    End Sub

    Public Sub SimpAdjustRows()
        Dim f As fraction
        Dim te As fraction
        Dim totalnew As fraction
        Dim totalconv As Integer

        For y As Integer = 1 To no_constraints + 1
            If y <> pivrow Then
                f = fractio(conv(pivcol, y))
                For x As Integer = 1 To no_vars + 1
                    totalconv = conv(x, y)
                    ' Each other row has f times the already-normalised pivot row subtracted from
                    ' it, which makes its pivot-column entry 0. For example, 3/1 minus 2 times 1/2
                    ' gives (3*2 - 1*2)/2 = 2.
                    te.numer = fractio(conv(x, pivrow)).numer * f.numer
                    te.denom = fractio(conv(x, pivrow)).denom * f.denom
                    totalnew.numer = (fractio(totalconv).numer * te.denom) - (fractio(totalconv).denom * te.numer)
                    totalnew.denom = fractio(totalconv).denom * te.denom
                    fractio(totalconv) = totalnew
                    canceldown(fractio(totalconv))
                Next
            End If
        Next
    End Sub

    Public Function SimplexOnce() As Integer
        ' Returns 1 when no objective entry is negative, -1 when no row limits the entering
        ' column, and 0 after a pivot, so the caller repeats the call while it returns 0.
        Dim ans As Integer = 0

        SimpFindPivotCol()

        If pivcol = 0 Then
            ans = 1 'on col all >=0 so ans is found
        Else
            SimpFindPivotRow()

            If pivrow = (-1) Then
                ans = (-1)
            Else
                SimpNormalise()

                SimpAdjustRows()
            End If
        End If

        Return ans

    End Function

End Module
