Option Strict Off
Option Explicit On

Partial Module MathSet

    '**** geometry and measures: angles, mensur, mensur3D; 3-D vectors: vectorA ****

    ''' <summary>
    ''' Angle facts. 1 on a straight line or at a point; 2 vertically opposite; 3 parallel lines
    ''' (corresponding, alternate or co-interior); 11 in a triangle; 12 isosceles triangle, the
    ''' equal angles marked with double arcs; 13 exterior angle of a triangle; 14 in a
    ''' quadrilateral; 21 regular polygons (interior or exterior angle, angle sum, number of sides);
    ''' 31 bearings. Rays, polygons and bearings are drawn with the circle-theorem helpers on a unit
    ''' circle that is not shown.
    ''' </summary>
    Public Sub angles()
        Dim n, k, i, j, m, r As Integer
        Dim d, x, y, t, e, w As Double
        Dim u, s, P, Prop, Ans As String
        Dim gt, z As GridMetric
        Dim gi As GridInfo
        Dim tr As trig
        Dim px(3), py(3), th(3), ang(3) As Double
        q(qq, 0) = "Work out the following (the diagrams are not drawn accurately):"
        For n = 1 To qsect
            GetQ(n)
            Ans = "" : P = ""
            gt.boxwidth = 5 : gt.boxheight = 5
            gt.xmin = -1.3 : gt.xmax = 1.3 : gt.ymin = -1.3 : gt.ymax = 1.3
            gi = DoBlankGrid(gt)
            u = RanLetter()
            Prop = "Find " & u & "."

            If wr = 1 Then
                d = Ran(0, 359)
                If Flip0101() Then
                    ' A straight line through the point, split by a third ray into x and the unknown.
                    x = Ran(40, 140)
                    P = CTRadius(gt, d) & CTRadius(gt, d + 180) & CTRadius(gt, d + x)
                    P &= CTOriginArc(gt, d, d + x) & CTOriginArc(gt, d + x, d + 180, 0.25)
                    P &= CTLabel(gt, d + x / 2, x & Deg, 0.55) & CTLabel(gt, d + 90 + x / 2, u, 0.55)
                    Ans = u & Eq & "180" & Deg & Minus & x & Deg & Eq & 180 - x & Deg
                Else
                    ' Three rays from one point: x, y and the unknown make a full turn.
                    x = Ran(50, 150) : y = Ran(50, 150)
                    P = CTRadius(gt, d) & CTRadius(gt, d + x) & CTRadius(gt, d + x + y)
                    P &= CTOriginArc(gt, d, d + x) & CTOriginArc(gt, d + x, d + x + y, 0.25) & CTOriginArc(gt, d + x + y, d + 360, 0.3)
                    P &= CTLabel(gt, d + x / 2, x & Deg, 0.55) & CTLabel(gt, d + x + y / 2, y & Deg, 0.55) & CTLabel(gt, d + 180 + (x + y) / 2, u, 0.55)
                    Ans = u & Eq & "360" & Deg & Minus & x & Deg & Minus & y & Deg & Eq & 360 - x - y & Deg
                End If
                P = gi.head & P & gi.tail
            End If

            If wr = 2 Then
                d = Ran(0, 179) : x = Ran(40, 140)
                P = CTRadius(gt, d) & CTRadius(gt, d + 180) & CTRadius(gt, d + x) & CTRadius(gt, d + x + 180)
                P &= CTOriginArc(gt, d, d + x) & CTLabel(gt, d + x / 2, x & Deg, 0.55)
                ' The unknown starts at e and is y wide: opposite the given angle, or next to it on
                ' either side.
                k = rand(1, 3, "vertopp")
                Select Case k
                    Case 1 : e = d + 180 : y = x
                    Case 2 : e = d + x : y = 180 - x
                    Case 3 : e = d + 180 + x : y = 180 - x
                End Select
                P = gi.head & P & CTOriginArc(gt, e, e + y, 0.25) & CTLabel(gt, e + y / 2, u, 0.55) & gi.tail
                Ans = u & Eq & y & Deg & If(k = 1, " (vertically opposite angles are equal)", " (angles on a straight line add up to 180" & Deg & ")")
            End If

            If wr = 3 Then
                gt.boxwidth = 6 : gt.boxheight = 4
                gt.xmin = -1.5 : gt.xmax = 1.5 : gt.ymin = -1 : gt.ymax = 1
                gi = DoBlankGrid(gt)
                ' The transversal through the origin makes angle t with the parallel lines y = 0.5
                ' and y = -0.5, which carry one arrowhead each.
                t = Ran(40, 75)
                If Flip0101() Then t = 180 - t
                P = DoLineArrow(gt, -1.4, 0.5, 1.4, 0.5, 0.6) & DoLineArrow(gt, -1.4, -0.5, 1.4, -0.5, 0.6)
                P &= DoLineOnly(gt, -0.95 / Math.Tan(ToRad(t)), -0.95, 0.95 / Math.Tan(ToRad(t)), 0.95)
                ' Round each crossing, region r runs anticlockwise from st(r): 0 is above the line
                ' on the right of the transversal, then 1, 2, 3. Even regions are t and odd ones
                ' 180 - t. The upper crossing's interior regions are 2 and 3, the lower one's 0 and 1.
                Dim st() As Double = {0, t, 180, 180 + t}
                k = rand(1, 3, "parallel")
                ' i is the region at the upper crossing and j the one at the lower.
                i = If(k = 1, Ran(0, 3), Ran(2, 3))
                j = If(k = 1, i, If(k = 2, i - 2, 3 - i))
                ' The given angle (m = 0) is at the upper crossing when e is 1, the unknown (m = 1)
                ' at the other.
                e = If(Flip0101(), 1, -1)
                For m = 0 To 1
                    y = If((m = 0) = (e = 1), 0.5, -0.5) : x = y / Math.Tan(ToRad(t))
                    r = If(y > 0, i, j)
                    w = If(r Mod 2 = 0, t, 180 - t)
                    d = ToRad(st(r) + w / 2)
                    P &= DoArc(gt, x, y, 0.15, st(r), st(r) + w) & DoText(gt, x + 0.32 * Math.Cos(d), y + 0.32 * Math.Sin(d), If(m = 0, w & Deg, u))
                Next
                P = gi.head & P & gi.tail
                ' Corresponding and alternate angles are equal; co-interior angles add up to 180.
                Ans = u & Eq & w & Deg & {"", " (corresponding angles)", " (alternate angles)", " (co-interior angles add up to 180" & Deg & ")"}(k)
            End If

            If wr = 11 Or wr = 13 Then
                tr = nonratgen(5)
                tr.sidea = "" : tr.sideb = "" : tr.sidec = ""
                x = Val(tr.anga) : y = Val(tr.angb) : e = Val(tr.angc)
                If wr = 11 Then
                    Select Case rand(1, 3, "angtri")
                        Case 1
                            Ans = u & Eq & "180" & Deg & Minus & tr.angb & Minus & tr.angc & Eq & x & Deg : tr.anga = u
                        Case 2
                            Ans = u & Eq & "180" & Deg & Minus & tr.anga & Minus & tr.angc & Eq & y & Deg : tr.angb = u
                        Case 3
                            Ans = u & Eq & "180" & Deg & Minus & tr.anga & Minus & tr.angb & Eq & e & Deg : tr.angc = u
                    End Select
                Else
                    ' The exterior angle at C equals the two interior angles opposite it, A + B.
                    tr.markC = angtype.ExteriorArc
                    tr.angc = x + y & Deg
                    Select Case rand(1, 3, "angext")
                        Case 1
                            Ans = u & Eq & tr.anga & Plus & tr.angb & Eq & x + y & Deg : tr.angc = u
                        Case 2
                            Ans = u & Eq & tr.angc & Minus & tr.angb & Eq & x & Deg : tr.anga = u
                        Case 3
                            Ans = u & Eq & tr.angc & Minus & tr.anga & Eq & y & Deg : tr.angb = u
                    End Select
                End If
                BoundTriangle(z, tr, 6, 4, True)
                gi = DoBlankGrid(z)
                P = gi.head & TrigTriangle(z, tr) & gi.tail
            End If

            If wr = 12 Then
                ' Base AB, apex C above its midpoint; the equal base angles carry double arcs.
                x = Ran(25, 75)
                tr.xA = 0 : tr.yA = 0 : tr.xB = 5 : tr.yB = 0 : tr.xC = 2.5 : tr.yC = 2.5 * Math.Tan(ToRad(x))
                RotateTrig(tr, ToRad(Ran(0, 359)))
                tr.markA = angtype.DoubleArc : tr.markB = angtype.DoubleArc : tr.markC = angtype.Arc
                tr.sidea = "" : tr.sideb = "" : tr.sidec = "" : tr.angb = ""
                If Flip0101() Then
                    tr.angc = 180 - 2 * x & Deg : tr.anga = u
                    Ans = u & Eq & "(180" & Deg & Minus & tr.angc & ")" & Divide & "2" & Eq & x & Deg
                Else
                    tr.anga = x & Deg : tr.angc = u
                    Ans = u & Eq & "180" & Deg & Minus & "2" & Times & tr.anga & Eq & 180 - 2 * x & Deg
                End If
                BoundTriangle(z, tr, 6, 4, True)
                gi = DoBlankGrid(z)
                P = gi.head & TrigTriangle(z, tr) & gi.tail
                Prop = "The triangle is isosceles. Find " & u & "."
            End If

            If wr = 14 Then
                ' Corners a quarter turn apart, 0.85 to 1.2 from the centre, anticlockwise: the
                ' quadrilateral is convex.
                For k = 0 To 3
                    d = ToRad(90 * k + 45 + Ran(-15, 15)) : e = Ran(85, 120) / 100
                    px(k) = e * Math.Cos(d) : py(k) = e * Math.Sin(d)
                Next
                ' The interior angle at corner k turns anticlockwise from the side to the next corner
                ' round to the side to the one before.
                For k = 0 To 3
                    i = (k + 1) Mod 4 : j = (k + 3) Mod 4
                    th(k) = ToDeg(atan2(px(i) - px(k), py(i) - py(k)))
                    ang(k) = (ToDeg(atan2(px(j) - px(k), py(j) - py(k))) - th(k) + 720) Mod 360
                    P &= DoLineOnly(gt, px(k), py(k), px(i), py(i)) & DoArc(gt, px(k), py(k), 0.15, th(k), th(k) + ang(k))
                Next
                ' Three angles are given rounded; the unknown is what the four need to make 360.
                k = rand(0, 3, "angquad")
                e = 360 : Ans = ""
                For i = 0 To 3
                    s = u
                    If i <> k Then
                        s = Math.Round(ang(i)) & Deg
                        e -= Math.Round(ang(i)) : Ans &= Minus & s
                    End If
                    d = ToRad(th(i) + ang(i) / 2)
                    P &= DoText(gt, px(i) + 0.32 * Math.Cos(d), py(i) + 0.32 * Math.Sin(d), s)
                Next
                P = gi.head & P & gi.tail
                Ans = u & Eq & "360" & Deg & Ans & Eq & e & Deg
            End If

            If wr = 21 Then
                ' Only numbers of sides that divide 360 are used, so the exterior angle is whole.
                Do
                    k = GD1("nice2-20")
                Loop Until k > 4 And 360 Mod k = 0
                e = 360 / k
                Select Case rand(1, 4, "polygon")
                    Case 1, 2
                        ' Corner B at the bottom of the circle has its neighbours one exterior angle
                        ' either side, as CTCircumArc and CTCircumExtArc expect (a below b below c).
                        For i = 0 To k - 1
                            P &= CTChord(gt, 270 + i * e, 270 + (i + 1) * e)
                        Next
                        Prop = "The diagram shows a regular polygon with " & k & " sides. Find " & u & "."
                        If Flip0101() Then
                            P &= CTCircumArc(gt, 270 - e, 270, 270 + e) & CTLabel(gt, 270, u, 0.62)
                            Ans = u & Eq & "180" & Deg & Minus & "360" & Deg & Divide & k & Eq & 180 - e & Deg
                        Else
                            P &= CTCircumExtArc(gt, 270 - e, 270, 270 + e) & DoText(gt, -0.36, -1, u)
                            Ans = u & Eq & "360" & Deg & Divide & k & Eq & e & Deg
                        End If
                        P = gi.head & P & gi.tail
                    Case 3
                        Prop = "Find the sum of the interior angles of a polygon with " & k & " sides."
                        Ans = "(" & k & Minus & "2)" & Times & "180" & Deg & Eq & (k - 2) * 180 & Deg
                    Case 4
                        Prop = "Each exterior angle of a regular polygon is " & e & Deg & ". How many sides does it have?"
                        Ans = "360" & Deg & Divide & e & Deg & Eq & k
                End Select
            End If

            If wr = 31 Then
                t = rand(5, 355, "bearing")
                If Flip0101() Then
                    ' North is up, B lies at compass direction t from A; a bearing past 180 is marked
                    ' the short way round, anticlockwise from north.
                    P = CTRadiusArrow(gt, 90) & CTLabel(gt, 90, "N", 1.12) & CTRadius(gt, 90 - t) & CTLabel(gt, 90 - t, "B", 1.12)
                    If t <= 180 Then
                        P &= CTOriginArc(gt, 90 - t, 90, 0.3) & CTLabel(gt, 90 - t / 2, t & Deg, 0.5) & CTLabel(gt, 270 - t / 2, "A", 0.15)
                        Ans = t.ToBearing
                    Else
                        P &= CTOriginArc(gt, 90, 450 - t, 0.3) & CTLabel(gt, 270 - t / 2, 360 - t & Deg, 0.5) & CTLabel(gt, 90 - t / 2, "A", 0.15)
                        Ans = "360" & Deg & Minus & 360 - t & Deg & Eq & t.ToBearing
                    End If
                    P = gi.head & P & gi.tail
                    Prop = "Find the bearing of B from A."
                Else
                    Prop = "The bearing of B from A is " & t.ToBearing & ". Find the bearing of A from B."
                    Ans = t & Deg & If(t < 180, Plus, Minus) & "180" & Deg & Eq & ((t + 180) Mod 360).ToBearing
                End If
            End If

            If Ans <> "" Then
                q(qq, n) = Prop & If(P = "", "", NL & P) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                an(qq, n) = Ans
            End If
        Next n
    End Sub

    ''' <summary>
    ''' Perimeter and area. 1 perimeter of a rectangle or of a right-angled triangle; 2 area of a
    ''' rectangle or a triangle; 3 parallelogram; 4 trapezium; 5 L-shaped compound shape, area or
    ''' perimeter; 11 circumference and 12 area of a circle, from its radius or diameter; 13 arc
    ''' length; 14 sector area; 21 similar shapes, a missing length or an area. Lengths are whole
    ''' cm or m; answers with π are given to 1 d.p.
    ''' </summary>
    Public Sub mensur()
        Dim n As Integer
        Dim a, b, c, h, o, r, k, sc As Double
        Dim u, s, P, Prop, Ans As String
        Dim gt, z As GridMetric
        Dim gi As GridInfo
        Dim tr, tr2 As trig
        q(qq, 0) = "Work out the following (the diagrams are not drawn accurately; give answers to 1 decimal place where needed):"
        For n = 1 To qsect
            GetQ(n)
            Prop = "" : Ans = "" : P = ""
            u = Flip("cm", "m")
            ' Circles and sectors are drawn on the unit circle, as in circle1. Other shapes are
            ' drawn in their own units by ShapeBox and go round clockwise, so grLineText puts each
            ' label outside its side.
            gt.boxwidth = 4 : gt.boxheight = 4
            gt.xmin = -1.3 : gt.xmax = 1.3 : gt.ymin = -1.3 : gt.ymax = 1.3
            gi = DoBlankGrid(gt) : sc = gi.xscl

            If wr = 1 Or wr = 2 Then
                a = rand(3, 15, "mensur") : b = rand(3, 15, "mensur")
                If Flip0101() Then
                    ShapeBox(gt, a, b) : gi = DoBlankGrid(gt) : sc = gi.xscl
                    P = grLineText(0, 0, 0, b * sc, b & " " & u) & grLineText(0, b * sc, a * sc, b * sc, a & " " & u) & DoLineOnly(gt, a, b, a, 0) & DoLineOnly(gt, a, 0, 0, 0)
                    If wr = 1 Then
                        Prop = "Find the perimeter of the rectangle."
                        Ans = "2" & Times & "(" & a & Plus & b & ")" & Eq & 2 * (a + b) & " " & u
                    Else
                        Prop = "Find the area of the rectangle."
                        Ans = a & Times & b & Eq & a * b & " " & u & "<2>"
                    End If
                ElseIf wr = 1 Then
                    ' A right-angled triangle from a Pythagorean triple, all three sides given.
                    Dim tt() As String = GD("pythagtriples")
                    a = tt(0) : b = tt(1) : c = tt(2)
                    tr = ratgen(5)
                    If CSng(tr.sidea) > CSng(tr.sideb) Then Swap(a, b)
                    tr.anga = "" : tr.angb = "" : tr.angc = "" : tr.markA = angtype.None : tr.markB = angtype.None
                    tr.sidea = a & " " & u : tr.sideb = b & " " & u : tr.sidec = c & " " & u
                    BoundTriangle(z, tr, 6, 4, True)
                    gi = DoBlankGrid(z)
                    P = TrigTriangle(z, tr)
                    Prop = "Find the perimeter of the triangle."
                    Ans = a & Plus & b & Plus & c & Eq & a + b + c & " " & u
                Else
                    ' Base a and the perpendicular height b, dotted, meeting the base at o.
                    o = a * Ran(2, 8) / 10 : h = 0.06 * Math.Max(a, b)
                    ShapeBox(gt, a, b) : gi = DoBlankGrid(gt) : sc = gi.xscl
                    P = grLineText(a * sc, 0, 0, 0, a & " " & u) & DoLineOnly(gt, 0, 0, o, b) & DoLineOnly(gt, o, b, a, 0)
                    P &= grDotted & grLineText(o * sc, 0, o * sc, b * sc, b & " " & u) & grSolid & DoLineOnly(gt, o, h, o + h, h) & DoLineOnly(gt, o + h, h, o + h, 0)
                    Prop = "Find the area of the triangle."
                    Ans = fract(1, 2) & Times & a & Times & b & Eq & a * b / 2 & " " & u & "<2>"
                End If
                P = gi.head & P & gi.tail
            End If

            If wr = 3 Or wr = 4 Then
                ' Bottom side a, top side b starting o along, height h.
                a = rand(3, 15, "mensur") : h = rand(3, 12, "height")
                If wr = 3 Then
                    o = Ran(1, Math.Min(5, a - 1)) : b = a
                    ShapeBox(gt, a + o, h) : gi = DoBlankGrid(gt) : sc = gi.xscl
                    P = grLineText(0, 0, o * sc, h * sc, DpRound(Math.Sqrt(o * o + h * h), 1) & " " & u)
                    Prop = "Find the area of the parallelogram."
                    Ans = a & Times & h & Eq & a * h & " " & u & "<2>"
                Else
                    b = rand(3, 15, "mensur")
                    If b = a Then b = a + 2
                    If b > a Then Swap(a, b)
                    o = (a - b) * Ran(0, 10) / 10
                    ShapeBox(gt, a, h) : gi = DoBlankGrid(gt) : sc = gi.xscl
                    P = DoLineOnly(gt, 0, 0, o, h) & grLineText(o * sc, h * sc, (o + b) * sc, h * sc, b & " " & u)
                    Prop = "Find the area of the trapezium."
                    Ans = fract(1, 2) & Times & "(" & b & Plus & a & ")" & Times & h & Eq & (a + b) * h / 2 & " " & u & "<2>"
                End If
                P &= DoLineOnly(gt, o, h, o + b, h) & DoLineOnly(gt, o + b, h, a, 0) & grLineText(a * sc, 0, 0, 0, a & " " & u)
                ' The dotted height stands where the top and bottom sides overlap.
                c = (o + Math.Min(a, o + b)) / 2
                P = gi.head & P & grDotted & grLineText(c * sc, 0, c * sc, h * sc, h & " " & u) & grSolid & gi.tail
            End If

            If wr = 5 Then
                ' An a by h rectangle with a b by c corner cut from its top right.
                a = rand(6, 15, "lshape") : h = rand(6, 15, "lshape")
                b = Ran(2, a - 3) : c = Ran(2, h - 3)
                ShapeBox(gt, a, h) : gi = DoBlankGrid(gt) : sc = gi.xscl
                P = grLineText(0, 0, 0, h * sc, h & " " & u) & grLineText(0, h * sc, (a - b) * sc, h * sc, a - b & " " & u)
                P &= DoLineOnly(gt, a - b, h, a - b, h - c) & DoLineOnly(gt, a - b, h - c, a, h - c)
                P = gi.head & P & grLineText(a * sc, (h - c) * sc, a * sc, 0, h - c & " " & u) & grLineText(a * sc, 0, 0, 0, a & " " & u) & gi.tail
                If Flip0101() Then
                    Prop = "Find the area of the shape."
                    Ans = a & Times & h & Minus & b & Times & c & Eq & a * h - b * c & " " & u & "<2>"
                Else
                    Prop = "Find the perimeter of the shape."
                    Ans = "2" & Times & "(" & a & Plus & h & ")" & Eq & 2 * (a + h) & " " & u
                End If
            End If

            If wr.Between(11, 14) Then
                r = rand(2, 15, "radius") : o = Ran(0, 359)
                If wr < 13 Then
                    P = DoCircle(gt, 0, 0, 1) & DoCircle(gt, 0, 0, 0.01)
                    c = Math.Cos(ToRad(o)) * sc : b = Math.Sin(ToRad(o)) * sc
                    If Flip0101() Then
                        P &= grLineText(0, 0, c, b, r & " " & u)
                        s = If(wr = 11, "2π" & Times & r, "π" & Times & r & "<2>")
                    Else
                        P &= grLineText(-c, -b, c, b, 2 * r & " " & u)
                        s = If(wr = 11, "π" & Times & 2 * r, "<r> = " & 2 * r & Divide & "2 = " & r & ", π" & Times & r & "<2>")
                    End If
                    If wr = 11 Then
                        Prop = "Find the circumference of the circle."
                        Ans = s & Eq & 2 * r & "π" & Eq & (2 * Math.PI * r).ToDP(1, u)
                    Else
                        Prop = "Find the area of the circle."
                        Ans = s & Eq & r * r & "π" & Eq & (Math.PI * r * r).ToDP(1, u & "<2>")
                    End If
                Else
                    ' A sector of angle c starting at o; the given radius is labelled outside it.
                    c = 10 * rand(2, 34, "sector")
                    P = CTRadius(gt, o + c) & grLineText(Math.Cos(ToRad(o)) * sc, Math.Sin(ToRad(o)) * sc, 0, 0, r & " " & u)
                    P &= DoArc(gt, 0, 0, 1, o, o + c) & CTOriginArc(gt, o, o + c) & CTLabel(gt, o + c / 2, c & Deg, 0.42)
                    If wr = 13 Then
                        Prop = "Find the length of the arc."
                        Ans = fract(c, 360) & Times & "2π" & Times & r & Eq & (c / 360 * 2 * Math.PI * r).ToDP(1, u)
                    Else
                        Prop = "Find the area of the sector."
                        Ans = fract(c, 360) & Times & "π" & Times & r & "<2>" & Eq & (c / 360 * Math.PI * r * r).ToDP(1, u & "<2>")
                    End If
                End If
                P = gi.head & P & gi.tail
            End If

            If wr = 21 Then
                If Flip0101() Then
                    ' Two similar triangles, the second scaled by k; side a is given in both and side
                    ' b in one of them.
                    tr = nonratgen(5)
                    k = rand(3, 8, "similar") / 2 : c = Ran(6, 12)
                    a = Math.Round(CDbl(tr.sidea) * c) : b = Math.Round(CDbl(tr.sideb) * c)
                    tr.anga = "" : tr.angb = "" : tr.angc = "" : tr.sidec = ""
                    tr.markA = angtype.None : tr.markB = angtype.None : tr.markC = angtype.None
                    tr2 = tr : ScaleTrig(tr2, k)
                    s = RanLetter()
                    tr.sidea = a & " " & u : tr2.sidea = a * k & " " & u
                    Ans = "scale factor " & a * k & Divide & a & Eq & k & ", " & s & Eq
                    If Flip0101c() Then
                        tr.sideb = b & " " & u : tr2.sideb = s
                        Ans &= b & Times & k & Eq & b * k & " " & u
                    Else
                        tr.sideb = s : tr2.sideb = b * k & " " & u
                        Ans &= b * k & Divide & k & Eq & b & " " & u
                    End If
                    BoundTriangle(z, tr, 2.5, 2, False)
                    gi = DoBlankGrid(z)
                    P = gi.head & TrigTriangle(z, tr) & gi.tail & "  "
                    BoundTriangle(z, tr2, Math.Min(2.5 * k, 7.5), Math.Min(2 * k, 5), False)
                    gi = DoBlankGrid(z)
                    P &= gi.head & TrigTriangle(z, tr2) & gi.tail
                    Prop = "The two triangles are similar. Find " & s & "."
                Else
                    k = GD1("ran2-5") : a = rand(2, 20, "simarea")
                    Prop = "Two similar shapes have corresponding lengths in the ratio 1 : " & k & ". The smaller has an area of " & a & " " & u & "<2>. Find the area of the larger."
                    Ans = "area scale factor " & k & "<2>" & Eq & k * k & ", " & a & Times & k * k & Eq & a * k * k & " " & u & "<2>"
                End If
            End If

            If Ans <> "" Then
                q(qq, n) = Prop & If(P = "", "", NL & P) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                an(qq, n) = Ans
            End If
        Next n
    End Sub

    ''' <summary>
    ''' Sets gt to show a shape w wide and h high, drawn from the origin in its own units, at one
    ''' scale that fits it into 4.5 by 2.5, with 1.4 spare at each side and 0.6 above and below for
    ''' the labels.
    ''' </summary>
    Private Sub ShapeBox(ByRef gt As GridMetric, ByVal w As Double, ByVal h As Double)
        Dim s As Double = Math.Min(4.5 / w, 2.5 / h)
        gt.xmin = -1.4 / s : gt.xmax = w + 1.4 / s : gt.ymin = -0.6 / s : gt.ymax = h + 0.6 / s
        gt.boxwidth = s * w + 2.8 : gt.boxheight = s * h + 1.2
    End Sub

    ''' <summary>
    ''' Volume and surface area. Volumes: 1 cuboid; 2 triangular prism; 3 cylinder; 4 cone;
    ''' 5 sphere or hemisphere; 6 pyramid on a rectangle; 7 frustum, a cone cut halfway up. Total
    ''' surface areas: 11 cuboid or triangular prism; 12 cylinder; 13 cone; 14 sphere. 21 similar
    ''' solids: a length from two volumes, or a volume from a length ratio. Answers with π are
    ''' given in terms of π and to 3 s.f.
    ''' </summary>
    Public Sub mensur3D()
        Dim n, solid As Integer
        Dim a, b, c, h, r, k, ox, oy, ey, sc, v As Double
        Dim u, s, w, P, Prop, Ans As String
        Dim gt As GridMetric
        Dim gi As GridInfo
        Dim tt() As String
        q(qq, 0) = "Work out the following (the diagrams are not drawn accurately; give answers to 3 significant figures where needed):"
        For n = 1 To qsect
            GetQ(n)
            Prop = "" : Ans = "" : P = ""
            u = Flip("cm", "m")
            ' The solid drawn: 1 cuboid, 2 prism, 3 cylinder, 4 cone, 5 sphere, 6 pyramid, 7 frustum.
            ' The surface areas use the drawings of 1 to 5. Each is drawn in its own units by
            ' ShapeBox; edges going back are drawn at (0.4, 0.3) of their length and hidden ones
            ' dotted.
            solid = 0
            If wr.Between(1, 7) Then solid = wr
            If wr = 11 Then solid = If(Flip0101(), 1, 2)
            If wr.Between(12, 14) Then solid = wr - 9
            s = If(wr < 10, "volume", "total surface area")

            If solid = 1 Then
                a = rand(2, 12, "solid") : b = rand(2, 12, "solid") : h = rand(2, 12, "solid")
                ox = 0.4 * b : oy = 0.3 * b
                ShapeBox(gt, a + ox, h + oy) : gi = DoBlankGrid(gt) : sc = gi.xscl
                P = grLineText(a * sc, 0, 0, 0, a & " " & u) & grLineText(0, 0, 0, h * sc, h & " " & u) & grLineText((a + ox) * sc, oy * sc, a * sc, 0, b & " " & u)
                P &= DoMoveTo(gt, 0, h) & DoLineTo(gt, a, h) & DoLineTo(gt, a, 0) & DoMoveTo(gt, 0, h) & DoLineTo(gt, ox, h + oy) & DoLineTo(gt, a + ox, h + oy) & DoLineTo(gt, a + ox, oy) & DoMoveTo(gt, a, h) & DoLineTo(gt, a + ox, h + oy) & grStroke
                P &= grDotted & DoMoveTo(gt, 0, 0) & DoLineTo(gt, ox, oy) & DoLineTo(gt, a + ox, oy) & DoMoveTo(gt, ox, oy) & DoLineTo(gt, ox, h + oy) & grStroke & grSolid
                Prop = "Find the " & s & " of the cuboid."
                If wr < 10 Then
                    Ans = a & Times & b & Times & h & Eq & a * b * h & " " & u & "<3>"
                Else
                    Ans = "2" & Times & "(" & a & Times & b & Plus & a & Times & h & Plus & b & Times & h & ")" & Eq & 2 * (a * b + a * h + b * h) & " " & u & "<2>"
                End If
            End If

            If solid = 2 Then
                ' The cross-section is a right-angled triangle a up and b across, with hypotenuse c;
                ' the length h goes back.
                Do
                    tt = GD("pythagtriples")
                Loop Until CInt(tt(2)) <= 25
                a = tt(0) : b = tt(1) : c = tt(2) : h = rand(5, 20, "length")
                ox = 0.4 * h : oy = 0.3 * h
                ShapeBox(gt, b + ox, a + oy) : gi = DoBlankGrid(gt) : sc = gi.xscl
                P = grLineText(0, 0, 0, a * sc, a & " " & u) & grLineText(b * sc, 0, 0, 0, b & " " & u) & grLineText((b + ox) * sc, oy * sc, b * sc, 0, h & " " & u)
                P &= If(wr < 10, DoLineOnly(gt, 0, a, b, 0), grLineText(0, a * sc, b * sc, 0, c & " " & u))
                P &= DoMoveTo(gt, 0, a) & DoLineTo(gt, ox, a + oy) & DoLineTo(gt, b + ox, oy) & grStroke
                P &= grDotted & DoMoveTo(gt, 0, 0) & DoLineTo(gt, ox, oy) & DoLineTo(gt, b + ox, oy) & DoMoveTo(gt, ox, oy) & DoLineTo(gt, ox, a + oy) & grStroke & grSolid
                Prop = "Find the " & s & " of the triangular prism."
                If wr < 10 Then
                    Ans = fract(1, 2) & Times & a & Times & b & Times & h & Eq & a * b * h / 2 & " " & u & "<3>"
                Else
                    Ans = "2" & Times & fract(1, 2) & Times & a & Times & b & Plus & "(" & a & Plus & b & Plus & c & ")" & Times & h & Eq & a * b + (a + b + c) * h & " " & u & "<2>"
                End If
            End If

            If solid = 3 Then
                ' Radius r, height h; the circular ends are ellipses ey high.
                r = rand(2, 12, "radius") : h = rand(3, 20, "length") : ey = 0.3 * r
                ShapeBox(gt, 2 * r, h + 2 * ey) : gi = DoBlankGrid(gt) : sc = gi.xscl
                P = DoEllipse(gt, r, ey, r, ey) & DoEllipse(gt, r, h + ey, r, ey) & DoLineOnly(gt, 0, ey, 0, h + ey)
                P &= grLineText(2 * r * sc, (h + ey) * sc, 2 * r * sc, ey * sc, h & " " & u) & grLineText(r * sc, (h + ey) * sc, 2 * r * sc, (h + ey) * sc, r & " " & u)
                Prop = "Find the " & s & " of the cylinder."
                If wr < 10 Then
                    v = r * r * h
                    Ans = "π" & Times & r & "<2>" & Times & h & Eq & v & "π" & Eq & (v * Math.PI).ToSF(-3, u & "<3>")
                Else
                    v = 2 * r * r + 2 * r * h
                    Ans = "2π" & Times & r & "<2>" & Plus & "2π" & Times & r & Times & h & Eq & v & "π" & Eq & (v * Math.PI).ToSF(-3, u & "<2>")
                End If
            End If

            If solid = 4 Then
                ' Radius r, height h and slant height c from a Pythagorean triple (shorter leg first),
                ' so all are whole; one leg of a triple is a multiple of 3, so r²h/3 is whole too.
                Do
                    tt = GD("pythagtriples")
                Loop Until CInt(tt(2)) <= 25
                r = tt(0) : h = tt(1) : c = tt(2) : ey = 0.3 * r
                ShapeBox(gt, 2 * r, h + 2 * ey) : gi = DoBlankGrid(gt) : sc = gi.xscl
                P = DoEllipse(gt, r, ey, r, ey) & DoLineOnly(gt, 0, ey, r, ey + h) & grLineText(r * sc, ey * sc, 2 * r * sc, ey * sc, r & " " & u)
                Prop = "Find the " & s & " of the cone."
                If wr < 10 Then
                    P &= DoLineOnly(gt, 2 * r, ey, r, ey + h) & grDotted & grLineText(r * sc, ey * sc, r * sc, (ey + h) * sc, h & " " & u) & grSolid
                    v = r * r * h / 3
                    Ans = fract(1, 3) & Times & "π" & Times & r & "<2>" & Times & h & Eq & v & "π" & Eq & (v * Math.PI).ToSF(-3, u & "<3>")
                Else
                    P &= grLineText(r * sc, (ey + h) * sc, 2 * r * sc, ey * sc, c & " " & u)
                    v = r * c + r * r
                    Ans = "π" & Times & r & Times & c & Plus & "π" & Times & r & "<2>" & Eq & v & "π" & Eq & (v * Math.PI).ToSF(-3, u & "<2>")
                End If
            End If

            If solid = 5 Then
                r = rand(2, 12, "radius")
                If wr < 10 And Flip0101() Then
                    ' A hemisphere on its flat face.
                    ey = 0.3 * r
                    ShapeBox(gt, 2 * r, r + ey) : gi = DoBlankGrid(gt) : sc = gi.xscl
                    P = DoArc(gt, r, ey, r, 0, 180) & DoEllipse(gt, r, ey, r, ey) & grLineText(r * sc, ey * sc, 2 * r * sc, ey * sc, r & " " & u)
                    Prop = "Find the volume of the hemisphere."
                    v = 2 * r ^ 3 / 3 : w = fract(2, 3) & Times & "π" & Times & r & "<3>"
                Else
                    ShapeBox(gt, 2 * r, 2 * r) : gi = DoBlankGrid(gt) : sc = gi.xscl
                    P = DoCircle(gt, r, r, r) & grDotted & DoEllipse(gt, r, r, r, 0.3 * r) & grSolid & grLineText(r * sc, r * sc, 2 * r * sc, r * sc, r & " " & u)
                    Prop = "Find the " & s & " of the sphere."
                    If wr < 10 Then
                        v = 4 * r ^ 3 / 3 : w = fract(4, 3) & Times & "π" & Times & r & "<3>"
                    Else
                        v = 4 * r * r : w = "4π" & Times & r & "<2>"
                    End If
                End If
                ' The multiple of π is a fraction in thirds unless 3 divides it.
                Ans = w & Eq & If(v = Int(v), CStr(v), fract(CInt(3 * v), 3)) & "π" & Eq & (v * Math.PI).ToSF(-3, u & If(wr < 10, "<3>", "<2>"))
            End If

            If solid = 6 Then
                ' Base a by b seen at an angle, apex (c, k) above its centre, height h a multiple of 3.
                a = rand(2, 12, "solid") : b = rand(2, 12, "solid") : h = 3 * rand(1, 5, "pyramid")
                ox = 0.4 * b : oy = 0.3 * b : c = (a + ox) / 2 : k = oy / 2 + h
                ShapeBox(gt, a + ox, k) : gi = DoBlankGrid(gt) : sc = gi.xscl
                P = grLineText(a * sc, 0, 0, 0, a & " " & u) & grLineText((a + ox) * sc, oy * sc, a * sc, 0, b & " " & u)
                P &= DoMoveTo(gt, 0, 0) & DoLineTo(gt, c, k) & DoLineTo(gt, a, 0) & DoMoveTo(gt, c, k) & DoLineTo(gt, a + ox, oy) & grStroke
                P &= grDotted & DoMoveTo(gt, 0, 0) & DoLineTo(gt, ox, oy) & DoLineTo(gt, a + ox, oy) & DoMoveTo(gt, ox, oy) & DoLineTo(gt, c, k) & grStroke
                P &= grLineText(c * sc, oy / 2 * sc, c * sc, k * sc, h & " " & u) & grSolid
                Prop = "Find the volume of the pyramid, which has a rectangular base."
                Ans = fract(1, 3) & Times & a & Times & b & Times & h & Eq & a * b * h / 3 & " " & u & "<3>"
            End If

            If solid = 7 Then
                ' A cone of radius 2r and height 2h with the cone of radius r and height h cut off
                ' its top; what is removed is dotted.
                r = rand(2, 6, "radius") : h = rand(3, 10, "length") : ey = 0.6 * r
                ShapeBox(gt, 4 * r, 2 * h + ey) : gi = DoBlankGrid(gt) : sc = gi.xscl
                P = DoEllipse(gt, 2 * r, ey, 2 * r, ey) & DoEllipse(gt, 2 * r, ey + h, r, ey / 2)
                P &= DoLineOnly(gt, 0, ey, r, ey + h) & DoLineOnly(gt, 4 * r, ey, 3 * r, ey + h)
                P &= grLineText(2 * r * sc, ey * sc, 4 * r * sc, ey * sc, 2 * r & " " & u) & grLineText(2 * r * sc, (ey + h) * sc, 3 * r * sc, (ey + h) * sc, r & " " & u)
                P &= grDotted & DoMoveTo(gt, r, ey + h) & DoLineTo(gt, 2 * r, ey + 2 * h) & DoLineTo(gt, 3 * r, ey + h) & grStroke & grSolid
                Prop = "The frustum is what is left when a cone of radius " & r & " " & u & " and height " & h & " " & u & " is cut off the top of a cone of radius " & 2 * r & " " & u & " and height " & 2 * h & " " & u & ". Find its volume."
                v = 7 * r * r * h / 3
                Ans = fract(1, 3) & Times & "π" & Times & 2 * r & "<2>" & Times & 2 * h & Minus & fract(1, 3) & Times & "π" & Times & r & "<2>" & Times & h & Eq & (v * Math.PI).ToSF(-3, u & "<3>")
            End If

            If wr = 21 Then
                k = GD1("ran2-5") : a = rand(2, 20, "simvol") : h = rand(2, 12, "solid")
                v = a * k ^ 3
                If Flip0101() Then
                    ' The length scale factor is the cube root of the volume scale factor.
                    c = Math.Round(cbrt(v / a), 6)
                    Prop = "Two similar solids have volumes " & a & " " & u & "<3> and " & v & " " & u & "<3>. The smaller is " & h & " " & u & " tall. How tall is the larger?"
                    Ans = "length scale factor " & root(v & Divide & a, 3) & Eq & c & ", " & h & Times & c & Eq & h * c & " " & u
                Else
                    Prop = "Two similar solids are " & h & " " & u & " and " & h * k & " " & u & " tall. The smaller has a volume of " & a & " " & u & "<3>. Find the volume of the larger."
                    Ans = "volume scale factor " & k & "<3>" & Eq & k ^ 3 & ", " & a & Times & k ^ 3 & Eq & v & " " & u & "<3>"
                End If
            End If

            If Ans <> "" Then
                q(qq, n) = Prop & If(P = "", "", NL & gi.head & P & gi.tail) & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
                an(qq, n) = Ans
            End If
        Next n
    End Sub

    ''' <summary>
    ''' 3-D column vectors. 1 add or subtract multiples of two vectors; 2 magnitude; 3 unit
    ''' vector; 11 scalar product; 12 angle between two vectors; 13 are two vectors perpendicular;
    ''' 21 vector product. Components are whole numbers from −5 to 5.
    ''' </summary>
    Public Sub vectorA()
        Dim n, i, m, mb, d, p, t As Integer
        Dim a(2), b(2), c(2), x(2) As Integer
        Dim va, vb, w, Prop, Ans As String
        q(qq, 0) = "Calculate the following:"
        For n = 1 To qsect
            GetQ(n)
            Prop = "" : Ans = ""
            ' Neither vector may be zero, as 2, 3, 12 and 13 need a direction.
            Do
                For i = 0 To 2
                    a(i) = rand(-5, 5, "vecA") : b(i) = rand(-5, 5, "vecB")
                Next
            Loop While a(0) = 0 And a(1) = 0 And a(2) = 0 Or b(0) = 0 And b(1) = 0 And b(2) = 0
            ' For 13, b is half the time a × c, which is perpendicular to a (c is drawn again
            ' until a × c is not zero).
            If wr = 13 AndAlso Flip0101() Then
                Do
                    For i = 0 To 2
                        c(i) = rand(-2, 2, "vecC")
                    Next
                    b = VectorProduct(a, c)
                Loop While b(0) = 0 And b(1) = 0 And b(2) = 0
            End If
            va = printVector3(f(a(0)), f(a(1)), f(a(2))) : vb = printVector3(f(b(0)), f(b(1)), f(b(2)))
            m = a(0) * a(0) + a(1) * a(1) + a(2) * a(2) : mb = b(0) * b(0) + b(1) * b(1) + b(2) * b(2)
            d = a(0) * b(0) + a(1) * b(1) + a(2) * b(2)
            ' The scalar product written out, e.g. 2 × (−3) + 1 × 4 + 0 × 5.
            w = negbra(a(0)) & Times & negbra(b(0)) & Plus & negbra(a(1)) & Times & negbra(b(1)) & Plus & negbra(a(2)) & Times & negbra(b(2))

            If wr = 1 Then
                p = GD1("ran1-3") : t = GD1("+-") * GD1("ran1-3")
                Prop = TermElim1(p, va) & If(t < 0, Minus, Plus) & TermElim1(Math.Abs(t), vb)
                For i = 0 To 2
                    x(i) = p * a(i) + t * b(i)
                Next
                Ans = printVector3(f(x(0)), f(x(1)), f(x(2)))
            End If

            If wr = 2 Then
                Prop = MATabs3 & String.Format(MATvec3, f(a(0)), f(a(1)), f(a(2))) & MATabs3
                Ans = root(m) & Eq & SfRound(Math.Sqrt(m), 3)
            End If

            If wr = 3 Then
                Prop = "The unit vector in the direction of " & va
                i = Math.Round(Math.Sqrt(m))
                Ans = fract(1, If(i * i = m, CStr(i), root(m))) & va
            End If

            If wr = 11 Then
                Prop = va & Dot & vb
                Ans = w & Eq & d
            End If

            If wr = 12 Then
                Prop = "The angle between " & va & " and " & vb
                Ans = "cos <#theta>" & Eq & fract(f(d), root(m) & " " & root(mb)) & ", <#theta>" & Eq & DpRound(acosDeg(d / Math.Sqrt(m * mb)), 1) & Deg
            End If

            If wr = 13 Then
                Prop = "Are " & va & " and " & vb & " perpendicular?"
                Ans = If(d = 0, "Yes: ", "No: ") & w & Eq & d
            End If

            If wr = 21 Then
                Prop = va & Cross & vb
                x = VectorProduct(a, b)
                Ans = printVector3(f(x(0)), f(x(1)), f(x(2)))
            End If

            If Ans <> "" Then
                q(qq, n) = Prop & AnsSpace(If(wr = 12 Or wr = 13, mpAnswerOptions.mp2lineMedium, mpAnswerOptions.mpMediumAnswer), wr <> 13)
                an(qq, n) = Ans
            End If
        Next n
    End Sub

    ''' <summary>The vector product a × b of two 3-D vectors.</summary>
    Private Function VectorProduct(ByVal a() As Integer, ByVal b() As Integer) As Integer()
        Return {a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0)}
    End Function

End Module
