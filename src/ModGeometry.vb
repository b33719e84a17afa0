''' <summary>
''' Builds labelled triangle diagrams as strings and supplies the trigonometry around them. The
''' generators ratgen, nonratgen and nonratgen2 return a trig holding vertex coordinates, label
''' strings and a marker kind per vertex, and ShiftTrig, ScaleTrig and RotateTrig move those
''' coordinates in place. BoundTriangle writes padded bounds and a box size into a GridMetric, and
''' TrigTriangle reads those same fields to scale the vertices, concatenating the output of
''' grTriangle, grArc, grLine, grLineTo, grStroke and grText into one string. Because BoundTriangle
''' may transpose the trig's coordinates, its bounds only match a trig that has passed through it.
''' The remaining functions convert between sides, angles in degrees and the function codes 0 to 2.
''' </summary>
Module ModGeometry


    ''' <summary>
    ''' Vertices A, B and C as Double coordinates; anga to angc and sidea to sidec are the texts
    ''' printed at each vertex and beside each side, with sidea on BC, sideb on CA and sidec on AB,
    ''' and markA to markC pick each vertex's marker.
    ''' </summary>
    Structure trig
        Dim xA, yA, xB, yB, xC, yC As Double
        Dim anga, angb, angc, sidea, sideb, sidec As String
        Dim markA, markB, markC As angtype
    End Structure
    ''' <summary>
    ''' Marker kind TrigTriangle draws at a vertex; None draws no marker, and DoubleArc adds a
    ''' second, slightly smaller arc inside the Arc one.
    ''' </summary>
    Enum angtype
        None
        Arc
        DoubleArc
        Rightangle
        ExteriorArc
    End Enum

    ''' <summary>
    ''' Returns the outline, then for each vertex its marker and angle label, then the three side
    ''' labels. Coordinates are multiplied by grid units per box unit but not offset by xmin or
    ''' ymin. outside moves non-exterior angle labels beyond the vertex instead of into the angle.
    ''' </summary>
    Function TrigTriangle(ByRef gridmet As GridMetric, ByRef t As trig, Optional ByVal outside As Boolean = False) As String

        Dim s As String
        Dim pxwide, pxhigh As Double
        Dim xa, xb, xc, ya, yb, yc As Double
        Dim i As Integer

        Const arcsize = 0.8 ' size of rightangles
        Dim xd, yd, sidelen As Double
        Const extdist = 0.4 ' distance marker for exterior angle outside
        ' Example: boxwidth 400 over bounds -1 to 9 gives 40 per grid unit, so a vertex at x = 2.5
        ' lands at 100.
        pxwide = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        pxhigh = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        xa = t.xA * pxwide
        ya = t.yA * pxhigh
        xb = t.xB * pxwide
        yb = t.yB * pxhigh
        xc = t.xC * pxwide
        yc = t.yC * pxhigh
        Dim dx1, dx2, dy1, dy2, angs1, angc, angs2, angout1, angout2 As Double
        Dim clockwise As Boolean
        ' Cross product of AB and AC. For A(0,0), B(1,0), C(0,1) it is 1, so i = -1; i then sets
        ' the order of arc end angles and which normal points away from the triangle.
        clockwise = ((xb - xa) * (yc - ya) - (xc - xa) * (yb - ya) > 0) ' clockwise not in standard sense, positive value is in anticlockwise sense.
        If clockwise Then
            i = -1 'for external angle and angle marker
        Else
            i = 1
        End If

        s = grTriangle(xa, ya, xb, yb, xc, yc)

        ' at A
        dx1 = xb - xa
        dx2 = xc - xa
        dy1 = yb - ya
        dy2 = yc - ya
        ' atan2 here takes (x, y), so these are the directions of the rays from A to B and from A
        ' to C, in radians.
        angs1 = atan2(dx1, dy1)
        angs2 = atan2(dx2, dy2)
        ' Lifts the smaller direction by 2π when the two are more than π apart, so the pair spans
        ' the interior angle. Example: 3 and -3 become 3 and about 3.28, an angle of 0.28 rad
        ' rather than 6.
        If angs1 - angs2 > Math.PI Then angs2 = angs2 + 2 * Math.PI
        If angs2 - angs1 > Math.PI Then angs1 = angs1 + 2 * Math.PI
        ' The exterior angle lies between the second ray and the first ray reversed, normalised
        ' the same way.
        angout1 = angs2
        angout2 = angs1 + Math.PI
        If angout1 - angout2 > Math.PI Then angout2 = angout2 + 2 * Math.PI
        If angout2 - angout1 > Math.PI Then angout1 = angout1 + 2 * Math.PI
        ' Orders each pair by winding: for i = 1 the first angle is the larger, for i = -1 the
        ' smaller, so grArc gets start and end consistently around the triangle.
        If (angs1 - angs2) * i < 0 Then Swap(angs1, angs2)
        If (angout1 - angout2) * i < 0 Then Swap(angout1, angout2)
        If t.markA = angtype.Arc Or t.markA = angtype.DoubleArc Then s = s & grArc(xa, ya, arcsize * 0.6, ToDeg(angs1), ToDeg(angs2)) : 'Markers within triangle
        If t.markA = angtype.DoubleArc Then s = s & grArc(xa, ya, arcsize * 0.55, ToDeg(angs1), ToDeg(angs2)) : 'only for arc not rightangle or exterior angle

        ' Square corner: points 0.44 along each ray joined through the point at the sum of the two
        ' unit vectors, which is the far corner of a square when the rays are perpendicular.
        If t.markA = angtype.Rightangle Then _
            s = s & grLine(xa + (Math.Cos(angs1)) * arcsize * 0.55, ya + (Math.Sin(angs1)) * arcsize * 0.55, xa + (Math.Cos(angs1) + Math.Cos(angs2)) * arcsize * 0.55, ya + (Math.Sin(angs1) + Math.Sin(angs2)) * arcsize * 0.55, True) & _
                grLineTo(xa + (Math.Cos(angs2)) * arcsize * 0.55, ya + (Math.Sin(angs2)) * arcsize * 0.55) & grStroke

        ' Exterior arc plus a short stub from the vertex out along the reverse of the first ray as
        ' ordered above.
        If t.markA = angtype.ExteriorArc Then s = s & grArc(xa, ya, arcsize * 0.6, ToDeg(angout1), ToDeg(angout2)) & _
            grLine(xa - (Math.Cos(angs1)) * arcsize * 0.7, ya - (Math.Sin(angs1)) * arcsize * 0.7, xa, ya, False) & grStroke

        ' Mean of the normalised directions, i.e. the interior bisector.
        angc = 0.5 * (angs1 + angs2) : xd = Math.Cos(angc) : yd = Math.Sin(angc) : 'unit vector
        If t.markA = angtype.ExteriorArc Then
            ' Exterior labels sit on the bisector turned by a right angle, with the side chosen by
            ' i.
            s = s & grText(xa + yd * arcsize * i, ya - xd * arcsize * i, t.anga)
        Else
            If outside Then
                s = s & grText(xa - xd * extdist, ya - yd * extdist, t.anga)
            Else 'Place label partly outside triangle when angle is narrow
                ' Angles under 0.7 rad, about 40 degrees, push the label 1.5 times further along
                ' the bisector.
                s = s & grText(xa + (xd * arcsize) * If(Math.Abs(angs2 - angs1) < 0.7, 1.5, 1), ya + (yd * arcsize) * If(Math.Abs(angs2 - angs1) < 0.7, 1.5, 1), t.anga)
            End If
        End If

        ' at B
        dx1 = xc - xb
        dx2 = xa - xb
        dy1 = yc - yb
        dy2 = ya - yb
        ' Same steps as at A, with rays from B to C and to A, so each vertex's first ray follows
        ' the cycle A, B, C.
        angs1 = atan2(dx1, dy1)
        angs2 = atan2(dx2, dy2)
        If angs1 - angs2 > Math.PI Then angs2 = angs2 + 2 * Math.PI
        If angs2 - angs1 > Math.PI Then angs1 = angs1 + 2 * Math.PI
        angout1 = angs2
        angout2 = angs1 + Math.PI
        If angout1 - angout2 > Math.PI Then angout2 = angout2 + 2 * Math.PI
        If angout2 - angout1 > Math.PI Then angout1 = angout1 + 2 * Math.PI
        If (angs1 - angs2) * i < 0 Then Swap(angs1, angs2)
        If (angout1 - angout2) * i < 0 Then Swap(angout1, angout2)
        If t.markB = angtype.Arc Or t.markB = angtype.DoubleArc Then s = s & grArc(xb, yb, arcsize * 0.6, ToDeg(angs1), ToDeg(angs2))
        If t.markB = angtype.DoubleArc Then s = s & grArc(xb, yb, arcsize * 0.55, ToDeg(angs1), ToDeg(angs2))
        If t.markB = angtype.Rightangle Then s = s & grLine(xb + (Math.Cos(angs1)) * arcsize * 0.55, yb + (Math.Sin(angs1)) * arcsize * 0.55, xb + (Math.Cos(angs1) + Math.Cos(angs2)) * arcsize * 0.55, yb + (Math.Sin(angs1) + Math.Sin(angs2)) * arcsize * 0.55, True) & grLineTo(xb + (Math.Cos(angs2)) * arcsize * 0.55, yb + (Math.Sin(angs2)) * arcsize * 0.55) & grStroke
        If t.markB = angtype.ExteriorArc Then s = s & grArc(xb, yb, arcsize * 0.6, ToDeg(angout1), ToDeg(angout2)) & _
            grLine(xb - (Math.Cos(angs1)) * arcsize * 0.7, yb - (Math.Sin(angs1)) * arcsize * 0.7, xb, yb, False) & grStroke

        angc = 0.5 * (angs1 + angs2) : xd = Math.Cos(angc) : yd = Math.Sin(angc) : 'unit vector
        If t.markB = angtype.ExteriorArc Then
            s = s & grText(xb + yd * arcsize * i, yb - xd * arcsize * i, t.angb)
        Else
            If outside Then
                s = s & grText(xb - xd * extdist, yb - yd * extdist, t.angb)
            Else 'Place label partly outside triangle when angle is narrow
                s = s & grText(xb + (xd * arcsize) * If(Math.Abs(angs2 - angs1) < 0.7, 1.5, 1), yb + (yd * arcsize) * If(Math.Abs(angs2 - angs1) < 0.7, 1.5, 1), t.angb)
            End If
        End If

        ' repeat at C
        dx1 = xa - xc
        dx2 = xb - xc
        dy1 = ya - yc
        dy2 = yb - yc
        ' Same steps again at C, first ray to A, second to B.
        angs1 = atan2(dx1, dy1)
        angs2 = atan2(dx2, dy2)
        If angs1 - angs2 > Math.PI Then angs2 = angs2 + 2 * Math.PI
        If angs2 - angs1 > Math.PI Then angs1 = angs1 + 2 * Math.PI
        angout1 = angs2
        angout2 = angs1 + Math.PI
        If angout1 - angout2 > Math.PI Then angout2 = angout2 + 2 * Math.PI
        If angout2 - angout1 > Math.PI Then angout1 = angout1 + 2 * Math.PI
        If (angs1 - angs2) * i < 0 Then Swap(angs1, angs2)
        If (angout1 - angout2) * i < 0 Then Swap(angout1, angout2)

        If t.markC = angtype.Arc Or t.markC = angtype.DoubleArc Then s = s & grArc(xc, yc, arcsize * 0.6, ToDeg(angs1), ToDeg(angs2))
        If t.markC = angtype.DoubleArc Then s = s & grArc(xc, yc, arcsize * 0.55, ToDeg(angs1), ToDeg(angs2))
        If t.markC = angtype.Rightangle Then s = s & grLine(xc + (Math.Cos(angs1)) * arcsize * 0.55, yc + (Math.Sin(angs1)) * arcsize * 0.55, xc + (Math.Cos(angs1) + Math.Cos(angs2)) * arcsize * 0.55, yc + (Math.Sin(angs1) + Math.Sin(angs2)) * arcsize * 0.55, True) & grLineTo(xc + (Math.Cos(angs2)) * arcsize * 0.55, yc + (Math.Sin(angs2)) * arcsize * 0.55) & grStroke

        If t.markC = angtype.ExteriorArc Then s = s & grArc(xc, yc, arcsize * 0.6, ToDeg(angout1), ToDeg(angout2)) & _
            grLine(xc - (Math.Cos(angs1)) * arcsize * 0.7, yc - (Math.Sin(angs1)) * arcsize * 0.7, xc, yc, False) & grStroke

        angc = 0.5 * (angs1 + angs2) : xd = Math.Cos(angc) : yd = Math.Sin(angc) : 'unit vector
        If t.markC = angtype.ExteriorArc Then
            s = s & grText(xc + yd * arcsize * i, yc - xd * arcsize * i, t.angc)
        Else
            If outside Then
                s = s & grText(xc - xd * extdist, yc - yd * extdist, t.angc)
            Else 'Place label partly outside triangle when angle is narrow
                s = s & grText(xc + (xd * arcsize) * If(Math.Abs(angs2 - angs1) < 0.7, 1.5, 1), yc + (yd * arcsize) * If(Math.Abs(angs2 - angs1) < 0.7, 1.5, 1), t.angc)
            End If
        End If

        '3 sides labels
        xd = xb - xa : yd = yb - ya
        ' Each side label sits at the midpoint moved extdist along the unit normal (-yd, xd), its
        ' sign set by i. For A(0,0), B(1,0), C(0,1), i = -1 makes sidelen -1 and puts the AB label
        ' at (0.5, -0.4), away from C.
        sidelen = Math.Sqrt(xd * xd + yd * yd) * i
        s = s & grText(0.5 * (xa + xb) - yd / sidelen * extdist, 0.5 * (ya + yb) + xd / sidelen * extdist, t.sidec) : 'AB
        xd = xc - xb : yd = yc - yb
        sidelen = Math.Sqrt(xd * xd + yd * yd) * i
        s = s & grText(0.5 * (xb + xc) - yd / sidelen * extdist, 0.5 * (yb + yc) + xd / sidelen * extdist, t.sidea) 'BC
        xd = xa - xc : yd = ya - yc
        sidelen = Math.Sqrt(xd * xd + yd * yd) * i
        s = s & grText(0.5 * (xc + xa) - yd / sidelen * extdist, 0.5 * (yc + ya) + xd / sidelen * extdist, t.sideb) 'CA
        Return s
    End Function

    ''' <summary>
    ''' Pads the extreme vertex and midpoint coordinates by one unit to get the grid bounds, then
    ''' picks the largest box of the same aspect ratio that fits inside bw by bh.
    ''' </summary>
    Sub BoundTriangle(ByRef gr As GridMetric, ByRef t As trig, ByRef bw As Double, ByRef bh As Double, Optional ByRef Flipit As Boolean = True)

        Dim xab, yab, xbc, ybc, xca, yca As Double
        xab = 0.5 * (t.xA + t.xB) : yab = 0.5 * (t.yA + t.yB)
        xbc = 0.5 * (t.xB + t.xC) : ybc = 0.5 * (t.yB + t.yC)
        xca = 0.5 * (t.xC + t.xA) : yca = 0.5 * (t.yC + t.yA)
        gr.xmin = min(min(t.xA, min(t.xB, t.xC)) - 1, min(xab - 1, min(xbc - 1, xca - 1)))
        gr.ymin = min(min(t.yA, min(t.yB, t.yC)) - 1, min(yab - 1, min(ybc - 1, yca - 1)))
        gr.xmax = max(max(t.xA, max(t.xB, t.xC)) + 1, max(xab + 1, max(xbc + 1, xca + 1)))
        gr.ymax = max(max(t.yA, max(t.yB, t.yC)) + 1, max(yab + 1, max(ybc + 1, yca + 1)))
        ' Swapping every x with its y mirrors the triangle across y = x, which also reverses its
        ' winding; the caller's trig is changed too, since it is passed by reference.
        If gr.xmax - gr.xmin < gr.ymax - gr.ymin And Flipit Then 'bounds are portrait. Rotate coordinates and grid so that it is landscape
            Swap(t.xA, t.yA) : Swap(t.xB, t.yB) : Swap(t.xC, t.yC)
            Swap(gr.xmin, gr.ymin) : Swap(gr.xmax, gr.ymax)
        End If
        ' Example: bounds 10 wide by 5 high in a 400 by 300 box give boxwidth 400 and boxheight
        ' 200, so TrigTriangle scales x and y both by 40.
        gr.boxwidth = min(bw, bh * (gr.xmax - gr.xmin) / (gr.ymax - gr.ymin))
        gr.boxheight = min(bh, bw * (gr.ymax - gr.ymin) / (gr.xmax - gr.xmin))

    End Sub

    ''' <summary>
    ''' Moves every vertex by (xx, yy) in place; labels and markers are left as they are.
    ''' </summary>
    Sub ShiftTrig(ByRef tr As trig, ByVal xx As Single, ByVal yy As Single)
        tr.xA += xx : tr.yA += yy
        tr.xB += xx : tr.yB += yy
        tr.xC += xx : tr.yC += yy
    End Sub

    Sub ScaleTrig(ByRef tr As trig, ByVal ss As Single)
        tr.xA *= ss : tr.yA *= ss
        tr.xB *= ss : tr.yB *= ss
        tr.xC *= ss : tr.yC *= ss
    End Sub

    ''' <summary>
    ''' Rotates all vertices about the origin by rr radians clockwise, so at rr = π/2 the point (1,
    ''' 0) becomes (0, -1). Values pass through Single locals and come back at single precision.
    ''' </summary>
    Sub RotateTrig(ByRef tr As trig, ByVal rr As Single)
        Dim pr, sr As Single
        pr = Math.Sin(rr) : sr = Math.Cos(rr)
        Dim x0, y0 As Single
        x0 = tr.xA : y0 = tr.yA
        tr.xA = sr * x0 + pr * y0
        tr.yA = -pr * x0 + sr * y0
        x0 = tr.xB : y0 = tr.yB
        tr.xB = sr * x0 + pr * y0
        tr.yB = -pr * x0 + sr * y0
        x0 = tr.xC : y0 = tr.yC
        tr.xC = sr * x0 + pr * y0
        tr.yC = -pr * x0 + sr * y0
    End Sub

    ''' <summary>
    ''' Right triangle on a circle of radius scale: A and B are opposite ends of a diameter, so the
    ''' angle at C is 90 degrees. C sits 2·angb further round than B, making the inscribed angle at
    ''' A equal to angb. Sides are relative to hypotenuse AB = 1; for angb = 30, A's label starts
    ''' with 30, B's with 60, and sidea is 0.5.
    ''' </summary>
    Function ratgen(Optional ByVal scale As Single = 5) As trig
        Dim anga, angb, angc As Double
        Dim tr As trig
        ' angc here is the direction of B from the centre, not the angle at C.
        angc = ToRad(ModNumeric.Ran(0, 360))
        angb = ModNumeric.Ran(20, 70)
        anga = angc + 2 * ToRad(angb)
        tr.xB = scale * Math.Cos(angc) : tr.yB = scale * Math.Sin(angc)
        tr.xC = scale * Math.Cos(anga) : tr.yC = scale * Math.Sin(anga)
        tr.xA = -tr.xB : tr.yA = -tr.yB
        tr.angc = "90<#degree>" : tr.anga = angb & "<#degree>" : tr.angb = CStr(90 - angb) & "<#degree>"
        tr.sidea = CStr(Math.Sin(ToRad(angb))) : tr.sideb = CStr(Math.Cos(ToRad(angb))) : tr.sidec = "1"
        tr.markA = angtype.Arc : tr.markB = angtype.Arc : tr.markC = angtype.Rightangle
        Return tr
    End Function

    ''' <summary>
    ''' Random triangle with every angle at least 20 degrees, sorted so A is smallest and C largest,
    ''' sides from the sine rule with AB = 1, placed with C at the origin and CB pointing in the
    ''' random direction angd.
    ''' </summary>
    Function nonratgen(Optional ByVal scale As Single = 5) As trig
        Dim anga, angb, angc, angd As Double
        Dim tr As trig
        angb = ModNumeric.Ran(20, 140)
        angc = ModNumeric.Ran(20, 140)
        angd = ModNumeric.Ran(0, 360)
        ' When the two sum past 160, replacing each by 160 minus itself keeps both in 20 to 140
        ' and brings the sum under 160, so anga is at least 20. Example: 100 and 90 become 60 and
        ' 70, leaving anga = 50.
        If angb + angc > 160 Then angb = 160 - angb : angc = 160 - angc
        anga = 180 - angb - angc

        ' Three compare-and-swaps sort the locals so angb <= angc <= anga; these become the labels
        ' of A, B and C in that order.
        If angc < angb Then Swap(angb, angc)
        If anga < angc Then Swap(angc, anga)
        If angc < angb Then Swap(angb, angc)
        tr.anga = angb & "<#degree>" : tr.angb = angc & "<#degree>" : tr.angc = anga & "<#degree>"
        ' Sine rule with c = 1: each side is the sine of its opposite angle over the sine of C's
        ' angle.
        tr.sidec = "1" : tr.sideb = CStr(1 / Math.Sin(ToRad(anga)) * Math.Sin(ToRad(angc)))
        tr.sidea = CStr(1 / Math.Sin(ToRad(anga)) * Math.Sin(ToRad(angb)))
        ' Coordinates convert the sidea and sideb strings back to numbers; A is CB turned by C's
        ' angle, so the drawn angle at C matches its label.
        tr.xC = 0 : tr.yC = 0 : tr.xB = scale * tr.sidea * Math.Cos(ToRad(angd)) : tr.yB = scale * tr.sidea * Math.Sin(ToRad(angd))
        tr.xA = scale * tr.sideb * Math.Cos(ToRad(anga + angd)) : tr.yA = scale * tr.sideb * Math.Sin(ToRad(anga + angd))
        tr.markA = angtype.Arc : tr.markB = angtype.Arc : tr.markC = angtype.Arc
        Return tr
    End Function

    ''' <summary>
    ''' Same angles and sides as nonratgen, except that when Flip0101 returns True the angles of A
    ''' and B swap; this one puts A at the origin and B on the positive x axis.
    ''' </summary>
    Function nonratgen2(Optional ByVal scale As Single = 5) As trig
        Dim anga, angb, angc As Double
        Dim tr As trig
        angb = ModNumeric.Ran(20, 140)
        angc = ModNumeric.Ran(20, 140)
        If angb + angc > 160 Then angb = 160 - angb : angc = 160 - angc
        anga = 180 - angb - angc

        If angc < angb Then Swap(angb, angc)
        If anga < angc Then Swap(angc, anga)
        If angc < angb Then Swap(angb, angc)
        If Flip0101() Then Swap(angb, angc)
        tr.anga = angb & "<#degree>" : tr.angb = angc & "<#degree>" : tr.angc = anga & "<#degree>"
        tr.sidec = "1" : tr.sideb = CStr(1 / Math.Sin(ToRad(anga)) * Math.Sin(ToRad(angc)))
        tr.sidea = CStr(1 / Math.Sin(ToRad(anga)) * Math.Sin(ToRad(angb)))
        tr.xA = 0 : tr.yA = 0 : tr.xB = scale * tr.sidec : tr.yB = 0
        ' C lies at distance sideb from A, at A's angle above AB, which gives the labelled angles.
        tr.xC = scale * tr.sideb * Math.Cos(ToRad(angb)) : tr.yC = scale * tr.sideb * Math.Sin(ToRad(angb))
        tr.markA = angtype.Arc : tr.markB = angtype.Arc : tr.markC = angtype.Arc
        Return tr
    End Function

    ''' <summary>
    ''' Direction of vector (x, y) in radians; note the argument order. Results fall in -π to π,
    ''' e.g. atan2(-1, 1) = 3π/4 and atan2(-1, -1) = -3π/4, and the zero vector gives -π/2.
    ''' </summary>
    Function atan2(ByRef x As Double, ByRef y As Double) As Single
        If x = 0 Then
            If y > 0 Then atan2 = Math.PI / 2 Else atan2 = -Math.PI / 2
        Else
            atan2 = Math.Atan(y / x)
            If x < 0 Then
                If y < 0 Then atan2 = atan2 - Math.PI Else atan2 = atan2 + Math.PI
            End If
        End If
    End Function

    ''' <summary>
    ''' Names the function codes shared with trigit and invtrigit; any other code gives an empty
    ''' string.
    ''' </summary>
    Function trigname(ByRef trigfunc As Integer) As String
        trigname = ""
        Select Case trigfunc
            Case 0
                trigname = "sin"
            Case 1
                trigname = "cos"
            Case 2
                trigname = "tan"
        End Select
    End Function

    ''' <summary>
    ''' Side times sin, cos or tan of ang in degrees, e.g. ang 30, side 10, code 0 gives 5; other
    ''' codes return 0.
    ''' </summary>
    Function trigit(ByRef ang As Double, ByRef side As Double, ByRef trigfunc As Integer) As Double
        Select Case trigfunc
            Case 0
                trigit = side * Math.Sin(ToRad(ang))
            Case 1
                trigit = side * Math.Cos(ToRad(ang))
            Case 2
                trigit = side * Math.Tan(ToRad(ang))
        End Select
    End Function

    ''' <summary>
    ''' Inverse of trigit: recovers the angle in degrees from side and result, so invtrigit(10, 5,
    ''' 0) gives about 30; other codes return 0.
    ''' </summary>
    Function invtrigit(ByRef side As Double, ByRef ans As Double, ByRef trigfunc As Integer) As Double
        Dim ratio As Double
        ratio = ans / side
        Select Case trigfunc
            Case 0
                invtrigit = asinDeg(ratio)
            Case 1
                invtrigit = acosDeg(ratio)
            Case 2
                invtrigit = atanDeg(ratio)
        End Select

    End Function

    ''' <summary>
    ''' x = 1 returns exactly 90 without going through ToDeg; Math.Asin gives NaN outside -1 to 1.
    ''' </summary>
    Function asinDeg(ByRef x As Double) As Double
        If x = 1 Then
            Return 90
        Else
            Return ToDeg(Math.Asin(x))
        End If
    End Function

    ''' <summary>
    ''' x = 1 returns exactly 0 without going through ToDeg.
    ''' </summary>
    Function acosDeg(ByRef x As Double) As Double
        If x = 1 Then
            Return 0
        Else
            Return ToDeg(Math.Acos(x))
        End If
    End Function

    Function atanDeg(ByRef x As Double) As Double
        Return ToDeg(Math.Atan(x))
    End Function


End Module
