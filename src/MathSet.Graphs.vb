Option Strict Off
Option Explicit On

Partial Module MathSet

    ''' <summary>
    ''' Coordinates. wr 1 read three points off a grid, 2 plot them, 11 midpoint, 12 distance
    ''' (surd form), 13 gradient between two points, 21 missing vertex of a parallelogram or square.
    ''' </summary>
    Sub coords()

        Dim iPart, k, dx, dy, vx, vy As Integer
        Dim x(2), y(2) As Integer
        Dim gm As GridMetric, ug As GridInfo
        Dim pts, list, shape As String
        Dim lab() As String = {"A", "B", "C"}

        gm.xmin = -5 : gm.xmax = 5 : gm.ymin = -5 : gm.ymax = 5
        gm.xstep = 1 : gm.ystep = 1
        gm.boxwidth = 6 : gm.boxheight = 6
        ug = DoGrid(gm, 1, 1)

        For iPart = 1 To qsect
            GetQ(iPart)
            ' A, B and C take their coordinates from -5 to 5. Draws within one pass of the pool are
            ' all different, so the points are distinct unless the pass runs out.
            For k = 0 To 2
                x(k) = rand(-5, 5)
                y(k) = rand(-5, 5)
            Next
            pts = ""
            list = ""
            For k = 0 To 2
                pts &= DoCross(gm, x(k), y(k), 0.15) & DoText(gm, x(k) + 0.4, y(k) + 0.4, lab(k))
                list &= If(k > 0, ", ", "") & lab(k) & XYc(x(k), y(k))
            Next

            If wr = 1 Then
                q(qq, 0) = "Write down the coordinates of the points A, B and C:"
                q(qq, iPart) = ug.head & ug.grid & pts & ug.tail & AnsSpace(mpAnswerOptions.mp2lineLong, False)
                an(qq, iPart) = list
            End If

            If wr = 2 Then
                q(qq, 0) = "Plot and label these points on the grid:"
                q(qq, iPart) = list & "<cr>" & ug.head & ug.grid & ug.tail
                an(qq, iPart) = ug.head & ug.grid & pts & ug.tail
            End If

            If wr >= 11 And wr <= 13 Then
                ' The same point twice, or a vertical AB for the gradient, has no answer.
                Do While (x(1) = x(0) And (y(1) = y(0) Or wr = 13))
                    x(1) = rand(-5, 5)
                Loop
                dx = x(1) - x(0)
                dy = y(1) - y(0)
                list = "A" & XYc(x(0), y(0)) & " and B" & XYc(x(1), y(1))
            End If

            If wr = 11 Then
                q(qq, 0) = "Find the midpoint of AB:"
                q(qq, iPart) = list & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                an(qq, iPart) = coord(FractBig(f(x(0)) & Plus & negbra(x(1)), 2), FractBig(f(y(0)) & Plus & negbra(y(1)), 2)) & " = " & coord((x(0) + x(1)) / 2, (y(0) + y(1)) / 2, 1)
            End If

            If wr = 12 Then
                q(qq, 0) = "Find the length of AB, as a surd where it is not whole:"
                q(qq, iPart) = list & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                ' Pythagoras on the differences, e.g. A(1, 2) and B(4, 6) give 9 + 16 = 25.
                an(qq, iPart) = "AB<2> = " & negbra(dx) & "<2> + " & negbra(dy) & "<2> = " & (dx * dx + dy * dy) & "<cr>AB = " & AsSurdAndSimplify(dx * dx + dy * dy)
            End If

            If wr = 13 Then
                q(qq, 0) = "Find the gradient of the line AB:"
                q(qq, iPart) = list & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                an(qq, iPart) = "Gradient = " & FractBig(f(y(1)) & Minus & negbra(y(0)), f(x(1)) & Minus & negbra(x(0))) & " = " & New XFraction(dy, dx).ToString(False)
            End If

            If wr = 21 Then
                q(qq, 0) = "Find the coordinates of the missing vertex:"
                ' B = A + u, C = B + v and D = A + v, so D = A + C - B. A square turns u through 90
                ' degrees to get v; a parallelogram draws v, again until u and v are not parallel.
                Do
                    dx = rand(-5, 5)
                    dy = rand(-5, 5)
                    If Flip0101() Then
                        shape = "square"
                        vx = -dy
                        vy = dx
                    Else
                        shape = "parallelogram"
                        vx = rand(-5, 5)
                        vy = rand(-5, 5)
                    End If
                Loop While dx * vy - dy * vx = 0
                q(qq, iPart) = "ABCD is a " & shape & " with A" & XYc(x(0), y(0)) & ", B" & XYc(x(0) + dx, y(0) + dy) & " and C" & XYc(x(0) + dx + vx, y(0) + dy + vy) & ". Find D." & AnsSpace(mpAnswerOptions.mp2lineMedium, False)
                an(qq, iPart) = "D = A + C <#minus> B = " & XYc(x(0) + vx, y(0) + vy)
            End If
        Next iPart

    End Sub

    ''' <summary>
    ''' Straight-line graphs. wr 1 gradient and intercept of y = mx + c, 2 of ax + by + c = 0, 3 draw
    ''' a line, 11 equation of a drawn line, 12 through two points, 13 from a point and a gradient,
    ''' 21 parallel and 22 perpendicular through a point, 31 intersection of two lines by drawing.
    ''' </summary>
    Sub lineargraph()

        Dim iPart, a, b, c, x1, y1, x2, y2, m1, m2 As Integer
        Dim xx, yy As Double
        Dim m, cc As XFraction
        Dim gm As GridMetric, ug As GridInfo
        Dim eqn, lines As String

        gm.xmin = -5 : gm.xmax = 5 : gm.ymin = -5 : gm.ymax = 5
        gm.xstep = 1 : gm.ystep = 1
        gm.boxwidth = 6 : gm.boxheight = 6
        ug = DoGrid(gm, 1, 1)

        For iPart = 1 To qsect
            GetQ(iPart)

            If wr = 1 Then
                q(qq, 0) = "Write down the gradient and the <y>-intercept of each line:"
                ' A denominator of 2 or 3 gives a fractional gradient, which ToCoeff simplifies.
                m = New XFraction(GD1("+-ran1-5"), rand(1, 3))
                c = GD1("+-0ran1-10")
                q(qq, iPart) = EqnLinmc(m, New XFraction(c, 1)) & AnsSpace(mpAnswerOptions.mp2lineMedium, False)
                an(qq, iPart) = "Gradient = " & m.ToString(False) & ", <y>-intercept = " & f(c)
            End If

            If wr = 2 Then
                q(qq, 0) = "Find the gradient and the <y>-intercept of each line:"
                GD2("+-pair1-10", a, b)
                c = GD1("+-0ran1-10")
                ' The x term is written positive.
                If a < 0 Then a = -a : b = -b : c = -c
                m = New XFraction(-a, b)
                cc = New XFraction(-c, b)
                q(qq, iPart) = EqnLinabc(a, b, c) & AnsSpace(mpAnswerOptions.mp4lineMedium, False)
                an(qq, iPart) = T1(b, "<y>") & " = " & T1(-a, "<x>") & T2(-c) & "<cr>" & EqnLinmc(m, cc) & "<cr>Gradient = " & m.ToString(False) & ", <y>-intercept = " & cc.ToString(False)
            End If

            If wr = 3 Then
                q(qq, 0) = "Draw these lines on the grid:"
                ' DoLine takes ax + by + c = 0: y = mx + c is m, -1, c; y = k is 0, -1, k; x = k is
                ' 1, 0, -k.
                c = rand(-3, 3)
                Select Case rand(1, 4, "lineplot")
                    Case 1, 2
                        m1 = randZeroless(-2, 2)
                        eqn = EqnLinmc(m1, c)
                        lines = DoLine(gm, m1, -1, c)
                    Case 3
                        eqn = EqnLinmc(0, c)
                        lines = DoLine(gm, 0, -1, c)
                    Case Else
                        eqn = EqnLinmcYX(0, c)
                        lines = DoLine(gm, 1, 0, -c)
                End Select
                q(qq, iPart) = eqn & "<cr>" & ug.head & ug.grid & ug.tail
                an(qq, iPart) = eqn & "<cr>" & ug.head & ug.grid & lines & ug.tail
            End If

            If wr = 11 Then
                q(qq, 0) = "Find the equation of each line drawn:"
                ' Gradient a/b with b 1 or 2 and intercept c, so the line passes through (0, c)
                ' and (b, c + a). b(y - c) = ax gives ax - by + bc = 0 for DoLine.
                a = GD1("+-ran1-5")
                b = rand(1, 2)
                c = rand(-3, 3)
                m = New XFraction(a, b)
                q(qq, iPart) = ug.head & ug.grid & DoLine(gm, a, -b, b * c) & ug.tail & AnsSpace(mpAnswerOptions.mp2lineMedium, False)
                an(qq, iPart) = "Gradient = " & m.ToString(False) & ", <y>-intercept = " & f(c) & "<cr>" & EqnLinmc(m, New XFraction(c, 1))
            End If

            If wr = 12 Then
                q(qq, 0) = "Find the equation of the line through the two points:"
                ' A vertical or horizontal line has no point-gradient form, so those are redrawn.
                Do
                    GD2("+-0pair1-10", x1, y1)
                    GD2("+-0pair1-10", x2, y2)
                Loop While x1 = x2 Or y1 = y2
                m = New XFraction(y2 - y1, x2 - x1)
                cc = New XFraction(y1, 1) - m * x1
                q(qq, iPart) = XYc(x1, y1) & " and " & XYc(x2, y2) & AnsSpace(mpAnswerOptions.mp4lineMedium, False)
                an(qq, iPart) = "Gradient = " & FractBig(f(y2) & Minus & negbra(y1), f(x2) & Minus & negbra(x1)) & " = " & m.ToString(False) & "<cr>" & EqnLiny1x1(y1, m, x1) & "<cr>" & EqnLinmc(m, cc)
            End If

            If wr >= 13 And wr <= 22 Then
                m1 = GD1("+-ran1-5")
                c = GD1("+-0ran1-10")
                GD2("+-0pair1-10", x1, y1)
                eqn = XYc(x1, y1)
                ' The perpendicular gradient is -1/m; the others keep m.
                If wr = 22 Then m = New XFraction(-1, m1) Else m = New XFraction(m1, 1)
                cc = New XFraction(y1, 1) - m * x1
            End If

            If wr = 13 Then
                q(qq, 0) = "Find the equation of the line with the given gradient through the given point:"
                q(qq, iPart) = "Gradient " & f(m1) & ", through " & eqn & AnsSpace(mpAnswerOptions.mp4lineMedium, False)
                an(qq, iPart) = EqnLiny1x1(y1, m1, x1) & "<cr>" & EqnLinmc(m1, y1 - m1 * x1)
            End If

            If wr = 21 Or wr = 22 Then
                q(qq, 0) = "Find the equation of the line through the point " & If(wr = 21, "parallel", "perpendicular") & " to the line given:"
                q(qq, iPart) = EqnLinmc(m1, c) & ", through " & eqn & AnsSpace(mpAnswerOptions.mp4lineMedium, False)
                an(qq, iPart) = "Gradient = " & m.ToString(False) & "<cr>" & EqnLiny1x1(y1, m, x1) & "<cr>" & EqnLinmc(m, cc)
            End If

            If wr = 31 Then
                q(qq, 0) = "Draw both lines on the grid and use them to solve the simultaneous equations:"
                ' Both lines pass through (xx, yy), drawn inside the grid, with different
                ' gradients; intersect then finds the point from mx - y + c = 0 for each.
                xx = rand(-4, 4)
                yy = rand(-4, 4)
                Do
                    m1 = randZeroless(-3, 3)
                    m2 = randZeroless(-3, 3)
                Loop While m1 = m2
                a = yy - m1 * xx
                b = yy - m2 * xx
                intersect(xx, yy, m1, -1, a, m2, -1, b)
                eqn = EqnLinmc(m1, a) & "<cr>" & EqnLinmc(m2, b)
                q(qq, iPart) = eqn & "<cr>" & ug.head & ug.grid & ug.tail
                an(qq, iPart) = "<x> = " & f(xx) & ", <y> = " & f(yy) & "<cr>" & ug.head & ug.grid & DoLine(gm, m1, -1, a) & DoLine(gm, m2, -1, b) & ug.tail
            End If
        Next iPart

    End Sub

    ''' <summary>
    ''' Equation of a circle. wr 1 equation from centre and radius, 2 centre and radius from the
    ''' equation, 3 from the expanded equation, 11 point on, inside or outside, 21 tangent at a point.
    ''' The centre is the origin or a point drawn from the pool, as Flip0101 decides.
    ''' </summary>
    Sub circletangent()

        Dim iPart, a, b, r, r2, dx, dy, d2, h As Integer
        Dim mt As XFraction
        Dim pt As String

        For iPart = 1 To qsect
            GetQ(iPart)
            If Flip0101() Then
                a = 0 : b = 0
            Else
                GD2("+-0pair1-10", a, b)
            End If
            r = GD1("ran1-10")
            r2 = r * r

            If wr = 1 Then
                q(qq, 0) = "Write down the equation of each circle:"
                q(qq, iPart) = "Centre " & XYc(a, b) & ", radius " & r & AnsSpace(mpAnswerOptions.mp2lineLong, False)
                an(qq, iPart) = EqnCircle(a, b, r2)
            End If

            If wr = 2 Or wr = 3 Then
                q(qq, 0) = "Find the centre and the radius of each circle:"
                ' Half the radii carry a square-free factor, so the radius is a surd.
                If Flip0101a() Then r2 *= GD1("squarefree2-10")
                If wr = 2 Then
                    q(qq, iPart) = EqnCircle(a, b, r2) & AnsSpace(mpAnswerOptions.mp2lineLong, False)
                    an(qq, iPart) = ""
                Else
                    ' The expanded form needs a centre off the origin.
                    GD2("+-pair1-10", a, b)
                    q(qq, iPart) = EqnCircleExp(a, b, r2) & AnsSpace(mpAnswerOptions.mp4lineLong, False)
                    an(qq, iPart) = EqnCircle(a, b, r2) & "<cr>"
                End If
                an(qq, iPart) &= "Centre " & XYc(a, b) & ", radius " & AsSurdAndSimplify(r2)
            End If

            If wr = 11 Or wr = 21 Then
                ' P = centre + (dx, dy), with both parts non-zero so the tangent is neither
                ' vertical nor horizontal.
                dx = randZeroless(-5, 5)
                dy = randZeroless(-5, 5)
                d2 = dx * dx + dy * dy
                pt = XYc(a + dx, b + dy)
            End If

            If wr = 11 Then
                q(qq, 0) = "Does the point lie on, inside or outside the circle?"
                ' r2 is d2, larger or smaller, but the answer comes from comparing the two.
                Select Case rand(1, 3, "circlept")
                    Case 1
                        r2 = d2
                    Case 2
                        r2 = d2 + GD1("ran1-10")
                    Case 3
                        r2 = Math.Max(1, d2 - CInt(GD1("ran1-10")))
                End Select
                q(qq, iPart) = pt & ", " & EqnCircle(a, b, r2) & AnsSpace(mpAnswerOptions.mp4lineLong, False)
                an(qq, iPart) = "(" & f(a + dx) & T2(-a) & ")<2> + (" & f(b + dy) & T2(-b) & ")<2> = " & (dx * dx) & " + " & (dy * dy) & " = " & d2 & "<cr>"
                If d2 < r2 Then an(qq, iPart) &= d2 & Less & r2 & ", so inside"
                If d2 = r2 Then an(qq, iPart) &= d2 & Eq & r2 & ", so on the circle"
                If d2 > r2 Then an(qq, iPart) &= d2 & Greater & r2 & ", so outside"
            End If

            If wr = 21 Then
                q(qq, 0) = "Find the equation of the tangent to the circle at the point given:"
                ' The tangent is perpendicular to the radius, so dx(x - px) + dy(y - py) = 0,
                ' cancelled by the common factor h, which also makes the x term positive.
                mt = New XFraction(-dx, dy)
                h = CInt(hcf(hcf(dx, dy), dx * (a + dx) + dy * (b + dy))) * Math.Sign(dx)
                q(qq, iPart) = EqnCircle(a, b, d2) & ", " & pt & AnsSpace(mpAnswerOptions.mp6lineLong, False)
                an(qq, iPart) = "Gradient of radius = " & FractBig(f(dy), f(dx)) & " = " & New XFraction(dy, dx).ToString(False) & "<cr>Gradient of tangent = " & mt.ToString(False) & "<cr>" & EqnLiny1x1(b + dy, mt, a + dx) & "<cr>" & EqnLinabc(dx \ h, dy \ h, -(dx * (a + dx) + dy * (b + dy)) \ h)
            End If
        Next iPart

    End Sub

    ''' <summary>
    ''' Tables of values and graphs on graph paper. wr 1 linear, 2 quadratic, 3 cubic, 4 reciprocal:
    ''' complete the table and draw; 11 solve a quadratic equation from its drawn graph.
    ''' </summary>
    Sub plotgraph()

        Dim iPart, i, n, x0, x1, r1, r2, xk, k As Integer
        Dim ylo, yhi, ystep As Double
        Dim p As System.Collections.ObjectModel.Collection(Of Object)
        Dim fn As System.Func(Of Double, Double)
        Dim cq(,), ca(,) As String
        Dim tm, gm As GridMetric
        Dim tg, bg, ax As GridInfo
        Dim curve, blank, eqn As String

        For iPart = 1 To qsect
            GetQ(iPart)
            x0 = -3 : x1 = 3
            Select Case wr
                Case 1
                    p = caL("<x>", randZeroless(-3, 3), rand(-5, 5))
                Case 2
                    p = caQ("<x>", GD1("+-"), rand(-3, 3), rand(-5, 5))
                Case 3
                    p = caCubic("<x>", GD1("+-"), 0, rand(-5, 5), rand(-5, 5))
                Case 4
                    ' 6 or 12 over x, for x from -6 to 6 without 0.
                    p = caRecip("<x>", GD1("+-") * 6 * rand(1, 2))
                    x0 = -6 : x1 = 6
                Case 11
                    ' (x - r1)(x - r2) = k, where k is its value at xk, has the roots xk and
                    ' r1 + r2 - xk.
                    r1 = rand(-3, 3)
                    r2 = rand(-3, 3)
                    p = caQ("<x>", 1, -r1 - r2, r1 * r2)
                    xk = rand(-4, 4)
                    k = (xk - r1) * (xk - r2)
                    x0 = -4 : x1 = 4
                Case Else
                    Continue For
            End Select
            caDisplayReciprocals = (wr = 4)
            eqn = display(p)
            fn = Function(x As Double) CDbl(evaluate(p, x))

            ' Table: the question gives every other value of y.
            ReDim cq(x1 - x0 + 1, 1), ca(x1 - x0 + 1, 1)
            cq(0, 0) = "<x>" : cq(0, 1) = "<y>"
            ca(0, 0) = "<x>" : ca(0, 1) = "<y>"
            n = 0
            For i = x0 To x1
                If wr = 4 And i = 0 Then Continue For
                n += 1
                ca(n, 0) = f(i) : cq(n, 0) = f(i)
                ca(n, 1) = f(CDbl(evaluate(p, i)))
                cq(n, 1) = If(n Mod 2 = 1, ca(n, 1), "")
            Next
            tm.xmin = 0 : tm.xmax = n + 1 : tm.ymin = 0 : tm.ymax = 2
            tm.xstep = 1 : tm.ystep = 1
            tm.boxwidth = (n + 1) * 0.8 : tm.boxheight = 1.2
            tg = DoGraphPaper(tm)

            ' The y scale is 1, 2, 5 or 10 a square, to fit the lowest and highest points.
            ylo = 0 : yhi = 0
            For i = 0 To 80
                If wr = 4 And Math.Abs(x0 + (x1 - x0) * i / 80) < 1 Then Continue For
                ylo = Math.Min(ylo, fn(x0 + (x1 - x0) * i / 80))
                yhi = Math.Max(yhi, fn(x0 + (x1 - x0) * i / 80))
            Next
            ystep = 1
            If yhi - ylo > 12 Then ystep = 2
            If yhi - ylo > 24 Then ystep = 5
            If yhi - ylo > 60 Then ystep = 10
            gm.xmin = x0 : gm.xmax = x1 : gm.xstep = 1
            gm.ymin = Math.Floor(ylo / ystep) * ystep : gm.ymax = Math.Ceiling(yhi / ystep) * ystep : gm.ystep = ystep
            gm.boxwidth = 7 : gm.boxheight = 7
            bg = DoBoxGrid(gm)
            ax = DoAxes(gm, 1, 1)
            blank = bg.head & bg.grid & ax.grid
            If wr = 4 Then
                curve = PlotFn(gm, fn, x0, -1) & PlotFn(gm, fn, 1, x1)
            Else
                curve = PlotFn(gm, fn, x0, x1)
            End If

            If wr <= 4 Then
                q(qq, 0) = "Complete the table of values and draw the graph:"
                q(qq, iPart) = "<y> = " & eqn & "<cr>" & tg.head & tg.grid & DoTableText(tm, cq) & tg.tail & "<cr>" & blank & bg.tail
                an(qq, iPart) = "<x> = " & f(x0) & ": <y> = " & dispPolyWorking2(p, x0) & " = " & ca(1, 1) & "<cr>" & tg.head & tg.grid & DoTableText(tm, ca) & tg.tail & "<cr>" & blank & curve & bg.tail
            Else
                q(qq, 0) = "Use the graph to solve the equations:"
                q(qq, iPart) = "The graph of <y> = " & eqn & " is drawn.<cr>(a) " & eqn & " = 0    (b) " & eqn & " = " & f(k) & "<cr>" & blank & curve & bg.tail & AnsSpace(mpAnswerOptions.mp2lineLong, False)
                an(qq, iPart) = "(a) <x> = " & f(r1) & If(r1 <> r2, " or <x> = " & f(r2), "") & "    (b) <x> = " & f(xk) & If(r1 + r2 - xk <> xk, " or <x> = " & f(r1 + r2 - xk), "") & "<cr>" & blank & curve & DoLine(gm, 0, -1, k) & bg.tail
            End If
        Next iPart

    End Sub

    ''' <summary>
    ''' Sketches on plain axes. wr 1 name the type of a graph, 2 match three equations to three
    ''' sketches, 11 sketch a quadratic with its roots, intercept and turning point, 12 sketch a
    ''' cubic from its roots, 21 sketch a trigonometric or exponential graph.
    ''' </summary>
    Sub sketchgraph()

        Dim iPart, i, k, r1, r2, r3, s As Integer
        Dim ylo, yhi As Double
        Dim t(2) As Integer
        Dim gm As GridMetric
        Dim fn As System.Func(Of Double, Double)
        Dim tpx, tpy As XFraction
        Dim eqn, sk, lab As String

        ' The standard graphs with their equation, x range and y range.
        Dim nm() As String = {"linear", "quadratic", "quadratic", "cubic", "reciprocal", "exponential", "sine", "cosine"}
        Dim eqs() As String = {"<y> = 2<x> <#plus> 1", "<y> = <x><2>", "<y> = <#minus><x><2>", "<y> = <x><3>", "<y> = " & FractBig(1, "<x>"), "<y> = 2<^><x><\^>", "<y> = sin <x>", "<y> = cos <x>"}
        Dim fns() As System.Func(Of Double, Double) = {Function(x) 2 * x + 1, Function(x) x * x, Function(x) -x * x, Function(x) x * x * x,
            Function(x) 1 / x, Function(x) 2 ^ x, Function(x) Math.Sin(ToRad(x)), Function(x) Math.Cos(ToRad(x))}
        Dim xa() As Double = {-3, -3, -3, -2, -3, -3, 0, 0}
        Dim xb() As Double = {3, 3, 3, 2, 3, 3, 360, 360}
        Dim ya() As Double = {-5, -1, -9, -8, -3, -1, -1.5, -1.5}
        Dim yb() As Double = {7, 9, 1, 8, 3, 8, 1.5, 1.5}

        For iPart = 1 To qsect
            GetQ(iPart)

            If wr = 1 Then
                q(qq, 0) = "Name the type of each graph:"
                k = rand(1, 8, "sketch") - 1
                gm = SketchBox(xa(k), xb(k), ya(k), yb(k))
                q(qq, iPart) = DoSketch(gm, fns(k), "") & AnsSpace(mpAnswerOptions.mp2lineMedium, False)
                an(qq, iPart) = nm(k) & ", such as " & eqs(k)
            End If

            If wr = 2 Then
                q(qq, 0) = "Match each equation to its graph:"
                Do
                    For i = 0 To 2
                        t(i) = rand(1, 8, "sketch") - 1
                    Next
                Loop While t(0) = t(1) Or t(1) = t(2) Or t(0) = t(2)
                q(qq, iPart) = ""
                For i = 0 To 2
                    gm = SketchBox(xa(t(i)), xb(t(i)), ya(t(i)), yb(t(i)))
                    q(qq, iPart) &= DoSketch(gm, fns(t(i)), DoText(gm, CDbl(gm.xmin), CDbl(gm.ymax), "<bb>" & Chr(65 + i) & "<nn>")) & "  "
                Next
                ' The equations are listed in the order of the table, so the letters come out
                ' shuffled.
                an(qq, iPart) = ""
                For k = 0 To 7
                    For i = 0 To 2
                        If t(i) = k Then
                            q(qq, iPart) &= "<cr>" & eqs(k)
                            an(qq, iPart) &= If(an(qq, iPart) = "", "", "<cr>") & eqs(k) & ": " & Chr(65 + i)
                        End If
                    Next
                Next
            End If

            If wr = 11 Then
                q(qq, 0) = "Sketch each graph, marking the roots, the <y>-intercept and the turning point:"
                r1 = rand(-5, 5)
                r2 = rand(-5, 5)
                ' The turning point lies halfway between the roots, at -(r1 - r2)^2/4.
                tpx = New XFraction(r1 + r2, 2)
                tpy = New XFraction(-(r1 - r2) * (r1 - r2), 4)
                fn = Function(x As Double) (x - r1) * (x - r2)
                ylo = 0 : yhi = 0
                gm = SketchBox(Math.Min(Math.Min(r1, r2) - 2, -1), Math.Max(Math.Max(r1, r2) + 2, 1), tpy.ToDbl - 1, 0)
                FnRange(fn, CDbl(gm.xmin), CDbl(gm.xmax), ylo, yhi)
                gm = SketchBox(CDbl(gm.xmin), CDbl(gm.xmax), tpy.ToDbl - 1, Math.Max(yhi, 1))
                lab = coord(tpx.ToString(False), tpy.ToString(False))
                sk = DoSketch(gm, fn, "", r1, 0, f(r1), r2, 0, f(r2), 0, r1 * r2, f(r1 * r2), tpx.ToDbl, tpy.ToDbl, lab)
                q(qq, iPart) = "<y> = " & display(caQ("<x>", 1, -r1 - r2, r1 * r2)) & AnsSpace(mpAnswerOptions.mp6lineLong, False)
                an(qq, iPart) = "<y> = " & ExpQuadFact("<x>", r1, r2) & "<cr>Roots <x> = " & f(r1) & If(r1 <> r2, ", " & f(r2), "") & "; <y>-intercept " & XYc(0, r1 * r2) & "; turning point " & lab & "<cr>" & sk
            End If

            If wr = 12 Then
                q(qq, 0) = "Sketch each cubic, marking where it meets the axes:"
                Do
                    r1 = rand(-4, 4)
                    r2 = rand(-4, 4)
                    r3 = rand(-4, 4)
                Loop While r1 = r2 Or r2 = r3 Or r1 = r3
                ' ExpQuadFact writes a root of 0 as a bare x in front, so 0 is kept out of r3.
                If r3 = 0 Then Swap(r1, r3)
                s = GD1("+-")
                fn = Function(x As Double) s * (x - r1) * (x - r2) * (x - r3)
                ylo = 0 : yhi = 0
                FnRange(fn, Math.Min(Math.Min(r1, r2), Math.Min(r3, 0)) - 1, Math.Max(Math.Max(r1, r2), Math.Max(r3, 0)) + 1, ylo, yhi)
                gm = SketchBox(Math.Min(Math.Min(r1, r2), Math.Min(r3, 0)) - 1, Math.Max(Math.Max(r1, r2), Math.Max(r3, 0)) + 1, ylo - 1, yhi + 1)
                sk = DoSketch(gm, fn, "", r1, 0, f(r1), r2, 0, f(r2), r3, 0, f(r3), 0, -s * r1 * r2 * r3, f(-s * r1 * r2 * r3))
                q(qq, iPart) = "<y> = " & If(s < 0, "<#minus>", "") & ExpQuadFact("<x>", r1, r2) & "(<x>" & T2(-r3) & ")" & AnsSpace(mpAnswerOptions.mp6lineLong, False)
                an(qq, iPart) = "Roots <x> = " & f(r1) & ", " & f(r2) & ", " & f(r3) & "; <y>-intercept " & XYc(0, -s * r1 * r2 * r3) & "<cr>" & sk
            End If

            If wr = 21 Then
                q(qq, 0) = "Sketch each graph, marking the points given in the answer:"
                k = rand(1, 5, "sketchexp")
                If k <= 3 Then
                    gm = SketchBox(0, 360, If(k = 3, -4, -1.5), If(k = 3, 4, 1.5))
                    eqn = "<y> = " & Choose(k, "sin", "cos", "tan") & " <x>"
                    q(qq, iPart) = eqn & " for 0<#degree> <#lessequal> <x> <#lessequal> 360<#degree>" & AnsSpace(mpAnswerOptions.mp6lineLong, False)
                End If
                Select Case k
                    Case 1
                        an(qq, iPart) = "Meets the axes at (0, 0), (180, 0), (360, 0); maximum (90, 1), minimum (270, <#minus>1)<cr>" & DoSketch(gm, fns(6), "", 90, 1, "1", 180, 0, "180", 270, -1, "<#minus>1", 360, 0, "360")
                    Case 2
                        an(qq, iPart) = "Meets the axes at (0, 1), (90, 0), (270, 0); minimum (180, <#minus>1), maximum (360, 1)<cr>" & DoSketch(gm, fns(7), "", 0, 1, "1", 90, 0, "90", 180, -1, "<#minus>1", 270, 0, "270")
                    Case 3
                        ' The asymptotes at 90 and 270 are dotted.
                        an(qq, iPart) = "Meets the axes at (0, 0), (180, 0), (360, 0); asymptotes <x> = 90, <x> = 270<cr>" & DoSketch(gm, Function(x As Double) Math.Tan(ToRad(x)), grDotted & DoLineOnly(gm, 90, -4, 90, 4) & DoLineOnly(gm, 270, -4, 270, 4) & grSolid, 180, 0, "180", 360, 0, "360")
                    Case Else
                        ' a to the power x, or to the power -x for k = 5, meets the y-axis at 1.
                        r1 = rand(2, 5)
                        s = If(k = 4, 1, -1)
                        gm = SketchBox(-2, 2, -1, r1 * r1)
                        q(qq, iPart) = "<y> = " & r1 & "<^>" & If(k = 4, "", "<#minus>") & "<x><\^>" & AnsSpace(mpAnswerOptions.mp6lineLong, False)
                        an(qq, iPart) = "Meets the <y>-axis at (0, 1); the <x>-axis is an asymptote<cr>" & DoSketch(gm, Function(x As Double) r1 ^ (s * x), "", 0, 1, "1")
                End Select
            End If
        Next iPart

    End Sub

    ''' <summary>
    ''' Transformations of y = f(x), where f is drawn as four line segments through five grid
    ''' points. wr 1 f(x) + a, 2 f(x + a), 3 -f(x), 4 f(-x), 5 af(x), 6 f(ax): sketch the image;
    ''' 11 name the transformation drawn.
    ''' </summary>
    Sub transformgraph()

        Dim iPart, i, tt, a As Integer
        Dim py(4) As Double
        Dim xs, ys As Single
        Dim seg(3), img(3), l1, l2 As LineSegment
        Dim mat, m0 As TransformMat
        Dim sc As XFraction
        Dim gm As GridMetric, ug As GridInfo
        Dim eqn, desc, g0, g1, gq As String

        gm.xmin = -10 : gm.xmax = 10 : gm.ymin = -10 : gm.ymax = 10
        gm.xstep = 1 : gm.ystep = 1
        gm.boxwidth = 7 : gm.boxheight = 7
        ug = DoGrid(gm, 2, 2)

        For iPart = 1 To qsect
            GetQ(iPart)
            If wr = 11 Then tt = rand(1, 6, "tgname") Else tt = wr
            If tt < 1 Or tt > 6 Then Continue For

            ' f joins (-4, .), (-2, .), (0, .), (2, .) and (4, .), with heights from -3 to 3.
            For i = 0 To 4
                py(i) = rand(-3, 3, "tgraph")
            Next
            For i = 0 To 3
                seg(i).xA = 2 * i - 4 : seg(i).yA = py(i)
                seg(i).xB = 2 * i - 2 : seg(i).yB = py(i + 1)
            Next
            mat = m0
            mat.m1 = 1 : mat.m4 = 1
            xs = 0 : ys = 0

            Select Case tt
                Case 1, 2
                    ' SetShift reads only the B ends, so l1 and l2 carry the lowest and the highest
                    ' corner of f; the shift it draws keeps the whole image inside -9..9.
                    l1.xB = -4 : l1.yB = py.Min()
                    l2.xB = 4 : l2.yB = py.Max()
                    Do
                        SetShift(l1, l2, mat)
                    Loop While (tt = 1 And mat.y0 = 0) Or (tt = 2 And mat.x0 = 0)
                    If tt = 1 Then
                        ys = mat.y0 : a = ys
                        eqn = "<y> = f(<x>)" & T2(a)
                        desc = "Translation by " & printVector2(0, f(a))
                    Else
                        xs = mat.x0 : a = -xs
                        eqn = "<y> = f(<x>" & T2(a) & ")"
                        desc = "Translation by " & printVector2(f(-a), 0)
                    End If
                Case 3
                    mat.m4 = -1
                    eqn = "<y> = <#minus>f(<x>)"
                    desc = "Reflection in the <x>-axis"
                Case 4
                    mat.m1 = -1
                    eqn = "<y> = f(<#minus><x>)"
                    desc = "Reflection in the <y>-axis"
                Case 5
                    a = rand(2, 3, "tgstretch")
                    mat.m4 = a
                    eqn = "<y> = " & a & "f(<x>)"
                    desc = "Stretch parallel to the <y>-axis, scale factor " & a
                Case 6
                    ' f(2x) halves every x and f(x/2) doubles it, so the scale factor is 1/a.
                    If rand(1, 2, "tgstretch2") = 1 Then sc = New XFraction(2, 1) Else sc = New XFraction(1, 2)
                    mat.m1 = 1 / sc.ToDbl
                    eqn = "<y> = f(" & sc.ToCoeff & "<x>)"
                    desc = "Stretch parallel to the <x>-axis, scale factor " & (1 / sc).ToString(False)
            End Select

            g0 = ""
            g1 = ""
            gq = ""
            For i = 0 To 3
                img(i) = DoTransform(seg(i), mat, xs, ys)
                gq &= DoDraw(gm, seg(i), m0)
                g0 &= DoDraw(gm, seg(i), m0, True)
                g1 &= DoDraw(gm, img(i), m0)
            Next

            If wr = 11 Then
                q(qq, 0) = "The dotted graph is <y> = f(<x>). Write down the equation of the solid graph:"
                q(qq, iPart) = ug.head & ug.grid & g0 & g1 & ug.tail & AnsSpace(mpAnswerOptions.mp2lineLong, False)
                an(qq, iPart) = eqn & "<cr>" & desc
            Else
                q(qq, 0) = "The graph of <y> = f(<x>) is drawn. Sketch the graph given:"
                q(qq, iPart) = eqn & "<cr>" & ug.head & ug.grid & gq & ug.tail
                an(qq, iPart) = desc & "<cr>" & ug.head & ug.grid & g0 & g1 & ug.tail
            End If
        Next iPart

    End Sub

    ''' <summary>
    ''' Path of fn from xa to xb in 60 steps. Each run inside the grid box is stroked on its own, so
    ''' asymptotes and steep ends are cut at the edge.
    ''' </summary>
    Private Function PlotFn(ByRef gm As GridMetric, ByVal fn As System.Func(Of Double, Double), ByVal xa As Double, ByVal xb As Double) As String
        Dim i As Integer
        Dim x, y As Double
        Dim pen As Boolean = False
        Dim s As String = "W`0.03`"
        For i = 0 To 60
            x = xa + (xb - xa) * i / 60
            y = fn(x)
            If y >= gm.ymin And y <= gm.ymax Then
                s &= If(pen, DoLineTo(gm, x, y), DoMoveTo(gm, x, y))
                pen = True
            ElseIf pen Then
                s &= grStroke()
                pen = False
            End If
        Next
        Return s & If(pen, grStroke(), "") & "W`0.01`"
    End Function

    ''' <summary>Widens ylo..yhi (which must start set) to the values fn takes from xa to xb.</summary>
    Private Sub FnRange(ByVal fn As System.Func(Of Double, Double), ByVal xa As Double, ByVal xb As Double, ByRef ylo As Double, ByRef yhi As Double)
        Dim i As Integer
        For i = 0 To 60
            ylo = Math.Min(ylo, fn(xa + (xb - xa) * i / 60))
            yhi = Math.Max(yhi, fn(xa + (xb - xa) * i / 60))
        Next
    End Sub

    ''' <summary>A 3.5 by 3.5 sketch box over the given ranges, which must include 0.</summary>
    Private Function SketchBox(ByVal xa As Double, ByVal xb As Double, ByVal ya As Double, ByVal yb As Double) As GridMetric
        SketchBox.xmin = xa : SketchBox.xmax = xb : SketchBox.ymin = ya : SketchBox.ymax = yb
        SketchBox.xstep = xb - xa : SketchBox.ystep = yb - ya
        SketchBox.boxwidth = 3.5 : SketchBox.boxheight = 3.5
    End Function

    ''' <summary>
    ''' Sketch of fn on arrowed axes, with extra drawing, then a dot and a label for each mark given
    ''' as x, y, text.
    ''' </summary>
    Private Function DoSketch(ByRef gm As GridMetric, ByVal fn As System.Func(Of Double, Double), ByVal extra As String, ByVal ParamArray marks() As Object) As String
        Dim ug As GridInfo = DoBlankGrid(gm)
        Dim s As String
        Dim i As Integer
        s = ug.head & "W`0.02`" & DoLineArrow(gm, CDbl(gm.xmin), 0, CDbl(gm.xmax), 0, 1) & DoLineArrow(gm, 0, CDbl(gm.ymin), 0, CDbl(gm.ymax), 1)
        s &= grText(gm.xmax * ug.xscl + 0.25, 0, "<x>") & grText(0, gm.ymax * ug.yscl + 0.25, "<y>") & extra & PlotFn(gm, fn, CDbl(gm.xmin), CDbl(gm.xmax))
        For i = 0 To UBound(marks) - 2 Step 3
            s &= grDisc(marks(i) * ug.xscl, marks(i + 1) * ug.yscl, 0.05) & grText(marks(i) * ug.xscl + 0.2, marks(i + 1) * ug.yscl - 0.3, marks(i + 2))
        Next
        Return s & ug.tail
    End Function

End Module
