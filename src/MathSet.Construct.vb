' Builds each part of a ruler-and-compasses question set, drawing a question diagram `b` and an
' answer diagram `c` for each part on grids from `ModGraphics`. `GetQ(w)` is called first in each
' loop pass and `wr` is read after it: odd `wr` gives a small box with stacked text, even `wr` a
' larger box with one-line text. Variants 11–36 draw bisectors, perpendiculars and regular shapes
' in unit-square coordinates and are stored together by the 1–50 block. Variants 51–56 draw a
' scaled triangle and its solution and store their own results.
Partial Module MathSet

    Public Sub construct()
        Dim w As Integer
        Dim angA, angB, angC, sa, sb, sc, offset, offsetP, offsetQ, PIx, PIy, mult, mult2, topang, arcRadius As Double
        Dim b, c As String
        Dim gp As ModGraphics.GridInfo
        Dim gt As ModGraphics.GridMetric
        Dim gx As New ModGraphics.GridInfo
        Dim gz As ModGraphics.GridMetric
        Dim tt As ModGeometry.trig
        Dim nstr As String = "" : Dim anstr As String = ""
        ' `nstr`, `anstr`, `b` and `c` start empty and are overwritten only by the branch that
        ' matches `wr`.
        b = "" : c = "" : gp.head = "" : gp.tail = ""

        ' This header covers the whole set; variants 51–56 replace it with their own instruction.
        q(qq, 0) = "Construct with compasses and straight-edge, showing all your construction lines:"

        Dim lineBreak As String
        For w = 1 To qsect
            GetQ(w)

            ' Odd variants use a 7.5-unit box and put a line break in the wording, while even
            ' variants use a 16-unit box and a space instead.
            If wr Mod 2 = 1 Then
                gt.boxwidth = 7.5D
                gt.boxheight = 7.5D
                lineBreak = NL
            Else
                gt.boxwidth = 16
                gt.boxheight = 16
                lineBreak = " "
            End If
            ' The range −0.1 to 1.1 leaves a margin round the unit square, which holds every
            ' drawing for variants 11–36.
            With gt
                .xmin = -0.1D
                .xmax = 1.1D
                .ymin = -0.1D
                .ymax = 1.1D
            End With
            gp = DoBlankGrid(gt)


            If wr.Between(11, 14) Then
                ' `rand(0, 5, "")` steps `angC` by 30°, so a result of 1 gives 45°.
                angC = 15 + rand(0, 5, "") * 30
                ' Half a unit vector: A and B lie at (0.5, 0.5) ± (`offsetP`, `offsetQ`), making
                ' AB length 1 and centred on the square.
                offsetP = Math.Cos(angC.ToRad) * 0.5
                offsetQ = Math.Sin(angC.ToRad) * 0.5

                Select Case wr
                    Case 11, 12
                        nstr = "Perpendicular bisector of line AB." : anstr = "Perpendicular bisector:"
                        ' The two short lines are end ticks 0.2 long, in direction (−`offsetQ`,
                        ' `offsetP`), which is square to AB.
                        b = DoLineOnly(gt, 0.5 + offsetP, 0.5 + offsetQ, 0.5 - offsetP, 0.5 - offsetQ) & DoLineOnly(gt, 0.5 + offsetP - offsetQ * 0.1, 0.5 + offsetQ + offsetP * 0.1, 0.5 + offsetP + offsetQ * 0.1, 0.5 + offsetQ - offsetP * 0.1) & DoLineOnly(gt, 0.5 - offsetP - offsetQ * 0.1, 0.5 - offsetQ + offsetP * 0.1, 0.5 - offsetP + offsetQ * 0.1, 0.5 - offsetQ - offsetP * 0.1) & DoText(gt, 0.5 + offsetP * 1.1, 0.5 + offsetQ * 1.1, "A") & DoText(gt, 0.5 - offsetP * 1.1, 0.5 - offsetQ * 1.1, "B")

                    Case 13, 14
                        ' Variants 13–14 mark A and B with small axis-aligned crosses only, with
                        ' no segment drawn between them.
                        b = DoLineOnly(gt, 0.45 + offsetP, 0.5 + offsetQ, 0.55 + offsetP, 0.5 + offsetQ) & DoLineOnly(gt, 0.5 + offsetP, 0.45 + offsetQ, 0.5 + offsetP, 0.55 + offsetQ) & DoLineOnly(gt, 0.45 - offsetP, 0.5 - offsetQ, 0.55 - offsetP, 0.5 - offsetQ) & DoLineOnly(gt, 0.5 - offsetP, 0.45 - offsetQ, 0.5 - offsetP, 0.55 - offsetQ) & DoText(gt, 0.45 + offsetP, 0.55 + offsetQ, "A") & DoText(gt, 0.45 - offsetP, 0.55 - offsetQ, "B")
                        nstr = $"Locus of points equidistant{lineBreak}from A and B."
                        anstr = "Locus:"
                End Select
                ' Each arc has radius 0.55, just over half of AB, and is centred on one end,
                ' facing the other (180 + `angC` from A, `angC` from B). The arcs cross at
                ' acos(0.5/0.55) ≈ 24.6° off AB, inside their ±30° span. The black line runs
                ' through (0.5, 0.5) along (`offsetQ`, −`offsetP`).
                c = grLineGrey & b & DoArc(gt, 0.5 + offsetP, 0.5 + offsetQ, 0.55, 180 + angC - 30, 180 + angC + 30) & DoArc(gt, 0.5 - offsetP, 0.5 - offsetQ, 0.55, angC - 30, angC + 30) & grLineBlack & DoLineOnly(gt, 0.5 + offsetQ, 0.5 - offsetP, 0.5 - offsetQ, 0.5 + offsetP)
            End If

            If wr.Between(15, 18) Then
                ' Example: `rand` results 2 and 4 give 5 + 50 + 4 = 59°.
                angC = 5 + rand(1, 3, "constr") * 25 + rand(0, 10, "")
                offsetP = Math.Cos(angC.ToRad) : offsetQ = Math.Sin(angC.ToRad)

                ' Each case puts O at a different corner of the unit square. Cases 2 and 4 mirror
                ' x (x → 1 − x, angle → 180 − θ), and cases 3 and 4 mirror y (angle → −θ). Cases 3
                ' and 4 also swap the A and B labels.
                Select Case rand(1, 4, "orient")
                    Case 1
                        b = DoLineOnly(gt, 0, 0, 0.9, 0) & DoLineOnly(gt, 0, 0, offsetP, offsetQ) & DoText(gt, -0.05, 0, "O") & DoText(gt, 0.95, 0, "B") & DoText(gt, offsetP * 1.05, offsetQ * 1.05, "A")
                        ' Arcs of radius 0.5 about O mark (0.5, 0) on OB and half of OA. Arcs of
                        ' the same radius from those two marks meet at the fourth corner of a
                        ' rhombus, which lies on the bisector. The black line is a unit segment at
                        ' `angC`/2.
                        c = grLineGrey & b & DoArc(gt, 0, 0, 0.5, -5, 5) & DoArc(gt, 0, 0, 0.5, angC - 5, angC + 5) & DoArc(gt, offsetP * 0.5, offsetQ * 0.5, 0.5, -5, 5) & DoArc(gt, 0.5, 0, 0.5, angC - 5, angC + 5) & grLineBlack & DoLineOnly(gt, 0, 0, Math.Cos((angC * 0.5).ToRad), Math.Sin((angC * 0.5).ToRad))
                    Case 2
                        b = DoLineOnly(gt, 1, 0, 0.1, 0) & DoLineOnly(gt, 1, 0, 1 - offsetP, offsetQ) & DoText(gt, 1.05, 0, "O") & DoText(gt, 0.05, 0, "B") & DoText(gt, 1 - offsetP * 1.05, offsetQ * 1.05, "A")
                        c = grLineGrey & b & DoArc(gt, 1, 0, 0.5, 180 - 5, 180 + 5) & DoArc(gt, 1, 0, 0.5, 180 - angC - 5, 180 - angC + 5) & DoArc(gt, 1 - offsetP * 0.5, offsetQ * 0.5, 0.5, 180 - 5, 180 + 5) & DoArc(gt, 0.5, 0, 0.5, 180 - angC - 5, 180 - angC + 5) & grLineBlack & DoLineOnly(gt, 1, 0, 1 - Math.Cos((angC * 0.5).ToRad), Math.Sin((angC * 0.5).ToRad))
                    Case 3
                        b = DoLineOnly(gt, 0, 1, 0.9, 1) & DoLineOnly(gt, 0, 1, offsetP, 1 - offsetQ) & DoText(gt, -0.05, 1, "O") & DoText(gt, 0.95, 1, "A") & DoText(gt, offsetP * 1.05, 1 - offsetQ * 1.05, "B")
                        c = grLineGrey & b & DoArc(gt, 0, 1, 0.5, -5, 5) & DoArc(gt, 0, 1, 0.5, -angC - 5, -angC + 5) & DoArc(gt, offsetP * 0.5, 1 - offsetQ * 0.5, 0.5, -5, 5) & DoArc(gt, 0.5, 1, 0.5, -angC - 5, -angC + 5) & grLineBlack & DoLineOnly(gt, 0, 1, Math.Cos((angC * 0.5).ToRad), 1 - Math.Sin((angC * 0.5).ToRad))
                    Case 4
                        b = DoLineOnly(gt, 1, 1, 0.1, 1) & DoLineOnly(gt, 1, 1, 1 - offsetP, 1 - offsetQ) & DoText(gt, 1.05, 1, "O") & DoText(gt, 0.05, 1, "A") & DoText(gt, 1 - offsetP * 1.05, 1 - offsetQ * 1.05, "B")
                        c = grLineGrey & b & DoArc(gt, 1, 1, 0.5, 180 - 5, 180 + 5) & DoArc(gt, 1, 1, 0.5, 180 + angC - 5, 180 + angC + 5) & DoArc(gt, 1 - offsetP * 0.5, 1 - offsetQ * 0.5, 0.5, 180 - 5, 180 + 5) & DoArc(gt, 0.5, 1, 0.5, 180 + angC - 5, 180 + angC + 5) & grLineBlack & DoLineOnly(gt, 1, 1, 1 - Math.Cos((angC * 0.5).ToRad), 1 - Math.Sin((angC * 0.5).ToRad))
                End Select
                Select Case wr
                    Case 15, 16
                        nstr = "Bisect angle AOB." : anstr = "Angle bisector:"
                    Case 17, 18
                        nstr = $"Locus of points equidistant{lineBreak}from OA and OB." : anstr = "Locus:"
                End Select
            End If

            If wr.Between(21, 24) Then
                angC = 15 + rand(0, 5, "") * 30
                ' Adding 180° reverses AB, so A and B swap ends while the line stays the same.
                If Flip0101() Then angC += 180
                offsetP = Math.Cos(angC.ToRad) * 0.5
                offsetQ = Math.Sin(angC.ToRad) * 0.5
                b = DoLineOnly(gt, 0.5 + offsetP, 0.5 + offsetQ, 0.5 - offsetP, 0.5 - offsetQ) & DoText(gt, 0.5 + offsetP * 1.1, 0.5 + offsetQ * 1.1, "A") & DoText(gt, 0.5 - offsetP * 1.1, 0.5 - offsetQ * 1.1, "B")

                If wr.Between(21, 22) Then
                    ' P lies on AB, between the centre and A, at a distance of `mult`·0.5
                    ' (0.05–0.2).
                    mult = 0.1 * rand(1, 4, "pd")
                    PIx = 0.5 + offsetP * mult : PIy = 0.5 + offsetQ * mult
                    b = b & DoLineOnly(gt, PIx - offsetQ * 0.1, PIy + offsetP * 0.1, PIx + offsetQ * 0.1, PIy - offsetP * 0.1) & DoText(gt, PIx + (offsetP - offsetQ) * 0.07, PIy + (offsetQ + offsetP) * 0.07, "P")
                    ' Arcs of radius 0.25 about P mark C and D. The crossing arcs have radius 0.3
                    ' and are centred 0.55·0.5 = 0.275 from P, so they meet on the perpendicular.
                    ' The black line passes through P and spans 0.5 either side.
                    c = grLineGrey & b & DoArc(gt, PIx, PIy, 0.25, 180 + angC - 10, 180 + angC + 10) & DoArc(gt, PIx, PIy, 0.25, angC - 10, angC + 10) & DoArc(gt, PIx + offsetP * 0.55, PIy + offsetQ * 0.55, 0.3, 180 + angC - 30, 180 + angC + 30) & DoArc(gt, PIx - offsetP * 0.55, PIy - offsetQ * 0.55, 0.3, angC - 30, angC + 30) & DoText(gt, PIx + offsetP * 0.55 + 0.1 * offsetQ, PIy + offsetQ * 0.55 - 0.1 * offsetP, "C") & DoText(gt, PIx - offsetP * 0.55 + 0.1 * offsetQ, PIy - offsetQ * 0.55 - 0.1 * offsetP, "D") & grLineBlack & DoLineOnly(gt, PIx + offsetQ, PIy - offsetP, PIx - offsetQ, PIy + offsetP)
                Else
                    ' `mult2` runs from 0.4 to 1.0, setting how far P sits off AB.
                    mult = 0.1 * rand(1, 4, "pd") : mult2 = 0.2 * rand(2, 5, "pe")
                    ' arcRadius is the distance from P to the points 0.25 either side of its foot on
                    ' AB. topang is the angle that distance makes with the perpendicular. For
                    ' mult2 = 0.4: arcRadius = 0.320 and topang = 51.3°.
                    topang = Math.Atan(0.5 / mult2).ToDeg : arcRadius = Math.Sqrt(0.25 + mult2 * mult2) * 0.5
                    ' P is the foot on AB moved `mult2`·0.5 perpendicular to it. With `mult2` =
                    ' 1.0 it sits 0.5 away, which is the end of the black line drawn later through
                    ' the foot, so P always lies on that line.
                    PIx = 0.5 + offsetP * mult - offsetQ * mult2 : PIy = 0.5 + offsetQ * mult + offsetP * mult2
                    b = b & DoLineOnly(gt, PIx - 0.035, PIy - 0.035, PIx + 0.035, PIy + 0.035) & DoLineOnly(gt, PIx - 0.035, PIy + 0.035, PIx + 0.035, PIy - 0.035) & DoText(gt, PIx - 0.07, PIy, "P")

                    ' From P the direction 270 + `angC` points back to the foot on AB. Turning it
                    ' by ±`topang` aims each arc at a point 0.25 either side of the foot.
                    c = grLineGrey & b & DoArc(gt, PIx, PIy, arcRadius, topang + 270 + angC - 10, topang + 270 + angC + 10) & DoArc(gt, PIx, PIy, arcRadius, -topang + 270 + angC - 10, -topang + 270 + angC + 10)
                    ' The reference point moves back to the foot on AB, so the remaining arcs and
                    ' the perpendicular repeat the 21–22 construction through that foot.
                    PIx = 0.5 + offsetP * mult : PIy = 0.5 + offsetQ * mult
                    c = c & DoArc(gt, PIx + offsetP * 0.55, PIy + offsetQ * 0.55, 0.3, 180 + angC - 30, 180 + angC + 30) & DoArc(gt, PIx - offsetP * 0.55, PIy - offsetQ * 0.55, 0.3, angC - 30, angC + 30) & DoText(gt, PIx + offsetP * 0.55 + 0.1 * offsetQ, PIy + offsetQ * 0.55 - 0.1 * offsetP, "C") & DoText(gt, PIx - offsetP * 0.55 + 0.1 * offsetQ, PIy - offsetQ * 0.55 - 0.1 * offsetP, "D") & grLineBlack & DoLineOnly(gt, PIx + offsetQ, PIy - offsetP, PIx - offsetQ, PIy + offsetP)
                End If
                nstr = $"A line perpendicular to AB{lineBreak}passing through point P."
                anstr = $"Perpendicular through P:<cr>Draw two equal arcs from P cutting{lineBreak}line AB at C & D. Then bisect CD."
            End If

            If wr.Between(31, 36) Then
                If wr.Between(31, 32) Then
                    nstr = "An equilateral triangle with base AB."
                    anstr = $"Equilateral triangle:<cr>Set compasses to the base length{lineBreak}and intersect arcs from A & B to find C."

                    b = DoLineOnly(gt, -0.1, 0, 1.1, 0) & DoLineOnly(gt, 0, -0.05, 0, 0.05) & DoLineOnly(gt, 1, -0.05, 1, 0.05) & DoText(gt, -0.05, -0.05, "A") & DoText(gt, 1.05, -0.05, "B")
                    ' Radius-1 arcs about A near 60° and about B near 120° meet at (0.5, 0.866),
                    ' because 0.866 ≈ sin 60°.
                    c = grLineGrey & b & DoArc(gt, 0, 0, 1, 50, 70) & DoArc(gt, 1, 0, 1, 110, 130) & DoText(gt, 0.5, 0.9, "C")
                    c = c & grLineBlack & DoLineOnly(gt, 0, 0, 0.5, 0.866) & DoLineOnly(gt, 1, 0, 0.5, 0.866) & DoLineOnly(gt, 0, 0, 1, 0)
                End If

                If wr.Between(33, 34) Then
                    nstr = "A square with base AB."
                    anstr = $"Square:<cr>Construct perpendicular at A,{lineBreak}mark off base length to get D,{lineBreak}intersect arcs from B & D."
                    b = DoLineOnly(gt, -0.1, 0, 1.1, 0) & DoLineOnly(gt, 0.1, -0.05, 0.1, 0.05) & DoLineOnly(gt, 0.9, -0.05, 0.9, 0.05) & DoText(gt, 0.05, -0.05, "A") & DoText(gt, 0.95, -0.05, "B")
                    ' A is (0.1, 0) and the side is 0.8. Radius-0.2 arcs mark (−0.1, 0) and (0.3,
                    ' 0), ready for a perpendicular at A.
                    c = grLineGrey & b & DoArc(gt, 0.1, 0, 0.2, -10, 10) & DoArc(gt, 0.1, 0, 0.2, 170, 190)
                    ' Radius-0.6 arcs from those points meet at (0.1, 0.566), at 70.5° and 109.5°,
                    ' inside their spans. A radius-0.8 arc then marks D = (0.1, 0.8). Arcs from D
                    ' and B meet at C = (0.9, 0.8).
                    c = c & DoArc(gt, -0.1, 0, 0.6, 60, 80) & DoArc(gt, 0.3, 0, 0.6, 100, 120) & DoLineOnly(gt, 0.1, -0.1, 0.1, 1) & DoArc(gt, 0.1, 0, 0.8, 80, 100) & DoArc(gt, 0.1, 0.8, 0.8, -10, 10) & DoArc(gt, 0.9, 0, 0.8, 80, 100)
                    c = c & DoText(gt, 0.05, 0.85, "D") & DoText(gt, 0.95, 0.85, "C")
                    c = c & grLineBlack & DoLineOnly(gt, 0.1, 0, 0.1, 0.8) & DoLineOnly(gt, 0.9, 0, 0.9, 0.8) & DoLineOnly(gt, 0.1, 0.8, 0.9, 0.8) & DoLineOnly(gt, 0.1, 0, 0.9, 0)
                End If

                If wr.Between(35, 36) Then
                    nstr = "A regular hexagon with base AB."
                    anstr = $"Regular hexagon:<cr>Set compasses to the base length and{lineBreak}intersect arcs from A & B to find O.<cr>Draw a circle centre O, then mark{lineBreak}off base length round the circle."

                    b = DoLineOnly(gt, 0.1, 0, 0.9, 0) & DoLineOnly(gt, 0.25, -0.05, 0.25, 0.05) & DoLineOnly(gt, 0.75, -0.05, 0.75, 0.05) & DoText(gt, 0.2, -0.05, "A") & DoText(gt, 0.8, -0.05, "B")
                    ' AB runs from 0.25 to 0.75, a length of 0.5. The arcs meet at O = (0.5,
                    ' 0.433), since 0.433 ≈ 0.5·sin 60°, and the circle about O passes through A
                    ' and B.
                    c = grLineGrey & b & DoArc(gt, 0.25, 0, 0.5, 50, 70) & DoArc(gt, 0.75, 0, 0.5, 110, 130) & DoCircle(gt, 0.5, 0.433, 0.5)
                    ' Each radius-0.5 arc is centred on the previous vertex, stepping round the
                    ' circle: (0, 0.433), then (0.25, 0.866), then (0.75, 0.866), then (1, 0.433).
                    c = c & DoArc(gt, 0.25, 0, 0.5, 110, 130) & DoArc(gt, 0, 0.433, 0.5, 50, 70) & DoArc(gt, 0.25, 0.866, 0.5, -10, 10) & DoArc(gt, 0.75, 0.866, 0.5, 290, 310) & DoText(gt, 0.5, 0.48, "O")
                    c = c & grLineBlack & DoLineOnly(gt, 0.25, 0, 0.75, 0) & DoLineOnly(gt, 0.25, 0, 0, 0.433) & DoLineOnly(gt, 0.75, 0, 1, 0.433) & DoLineOnly(gt, 0, 0.433, 0.25, 0.866) & DoLineOnly(gt, 1, 0.433, 0.75, 0.866) & DoLineOnly(gt, 0.25, 0.866, 0.75, 0.866)
                End If

            End If


            ' Question and answer both use the blank grid `gp` made from `gt`, wrapped round `b`
            ' and `c` respectively.
            If wr.Between(1, 50) Then 'ANSWER
                q(qq, w) = nstr & NL & gp.head & b & gp.tail
                an(qq, w) = anstr & NL & gp.head & c & gp.tail
            End If

            '---------------------------------- CONSTRUCTION TRIGOGRAPHY ---------------------------------------


            If wr.Between(51, 56) Then
                ' `tt` supplies three sides and three angle strings, which are scaled and adjusted
                ' below.
                tt = ModGeometry.nonratgen2(5)
                If wr Mod 2 = 1 Then
                    With gt : .boxwidth = 7.5D : .boxheight = 6 : .xmin = 0D : .xmax = 7.5D : .ymin = 0 : .ymax = 6.0D
                    End With
                    ' `offset` is the scale factor applied to the sides: 4–7.5 in the small box,
                    ' 8–15 in the large box.
                    offset = rand(8, 15, "") * 0.5
                Else
                    With gt : .boxwidth = 16 : .boxheight = 12 : .xmin = 0D : .xmax = 16.0D : .ymin = 0 : .ymax = 12.0D
                    End With
                    offset = rand(8, 15, "")
                End If
                ' b is cleared so the blank grid holds no drawing left by an earlier part.
                gp = DoBlankGrid(gt) : b = ""

                sa = tt.sidea : sb = tt.sideb : sc = tt.sidec

                ' Sides are rounded to 1 decimal place, so a student can measure them in cm.
                sa = Math.Round(sa * offset, 1) : sb = Math.Round(sb * offset, 1) : sc = Math.Round(sc * offset, 1)
                tt.sidea = sa : tt.sideb = sb : tt.sidec = sc

                ' The adjustments −3, −2 and +5 sum to zero, so the angle total stays the same;
                ' for example 60, 70, 50 becomes 57, 68, 55. `angC` takes `anga` and `angA` takes
                ' `angc`, and the formulas below follow that pairing.
                angC = Val(tt.anga) - 3 : angB = Val(tt.angb) - 2 : angA = Val(tt.angc) + 5
                If wr.Between(51, 52) Then
                    q(qq, 0) = "Construct with a ruler and a protractor:<cr>Side length in cm, diagram not to scale."
                    ' Angle–side–angle: the question shows two angles and `sidec`, and blanks the
                    ' rest.
                    tt.anga = angC & Deg : tt.angb = angB & Deg : tt.angc = "" : tt.markC = ModGeometry.angtype.None : tt.sidea = ""
                    ' `gz` gets its values only from `BoundTriangle`, so it must run before
                    ' `DoBlankGrid(gz)`. The labelled triangle then goes into `nstr` on its own
                    ' grid `gx`, with `gp` left blank for the drawing.
                    tt.sideb = "" : BoundTriangle(gz, tt, 7.5, 5, False) : gx = DoBlankGrid(gz)
                    nstr = gx.head & TrigTriangle(gz, tt, False) & gx.tail

                    tt.anga = angC & Deg : tt.angb = angB & Deg : tt.angc = angA & Deg : tt.markC = ModGeometry.angtype.Arc
                    ' Sine rule. Example: `sc` = 6, `angA` = 55, `angC` = 57 gives 6/0.8192 ×
                    ' 0.8387 ≈ 6.14. Values passed through `.b` are those the answer text calls
                    ' bold.
                    tt.sidea = CStr(Math.Round(sc / Math.Sin(ToRad(angA)) * Math.Sin(ToRad(angC)), 2)).b
                    tt.sideb = CStr(Math.Round(sc / Math.Sin(ToRad(angA)) * Math.Sin(ToRad(angB)), 2)).b
                    anstr = "Check side lengths in bold (cm):<cr>(Expect crossing lines at top vertex)"
                End If

                If wr.Between(53, 54) Then
                    q(qq, 0) = "Construct with a ruler and a protractor:<cr>Side length in cm, diagram not to scale."
                    ' Side–angle–side: one angle and `sideb`, `sidec` are shown, and `sidea` is
                    ' blanked.
                    tt.anga = angC & Deg : tt.angb = "" : tt.markB = ModGeometry.angtype.None : tt.angc = "" : tt.markC = ModGeometry.angtype.None : tt.sidea = "" : BoundTriangle(gz, tt, 7.5, 5, False) : gx = DoBlankGrid(gz)
                    nstr = gx.head & TrigTriangle(gz, tt, False) & gx.tail

                    ' Cosine rule. Example: `sb` = 5, `sc` = 6, `angC` = 57 gives √(61 −
                    ' 60·0.5446) ≈ 5.32.
                    sa = Math.Round(Math.Sqrt(sb * sb + sc * sc - 2 * sb * sc * Math.Cos(ToRad(angC))), 2)
                    ' Continuing the example: asin(0.8387/5.32 × 5) ≈ 52.0°, so `angA` = 180 − 57
                    ' − 52 = 71.
                    angB = Math.Round(ModGeometry.asinDeg(Math.Sin(ToRad(angC)) / sa * sb), 1) : angA = 180 - angC - angB
                    tt.anga = angC & Deg : tt.angb = (angB & Deg).b : tt.angc = (angA & Deg).b : tt.markB = ModGeometry.angtype.Arc : tt.markC = ModGeometry.angtype.Arc : tt.sidea = CStr(sa).b
                    anstr = "Check side length in bold (cm):"
                End If

                If wr.Between(55, 56) Then
                    q(qq, 0) = "Construct with a ruler and compasses:<cr>Side length in cm, diagram not to scale."
                    ' Side–side–side: all angles are hidden and all three sides stay visible.
                    tt.anga = "" : tt.markA = ModGeometry.angtype.None : tt.angb = "" : tt.markB = ModGeometry.angtype.None : tt.angc = "" : tt.markC = ModGeometry.angtype.None
                    BoundTriangle(gz, tt, 7.5, 5, False) : gx = DoBlankGrid(gz)
                    nstr = gx.head & TrigTriangle(gz, tt, False) & gx.tail

                    ' Each angle comes from the cosine rule on the side opposite it. The third
                    ' angle is the remainder from 180 after rounding.
                    angC = Math.Round(ModGeometry.acosDeg((sb * sb + sc * sc - sa * sa) / (2 * sb * sc)), 1) : angB = Math.Round(ModGeometry.acosDeg((sa * sa + sc * sc - sb * sb) / (2 * sa * sc)), 1) : angA = 180 - angC - angB
                    tt.anga = (angC & Deg).b : tt.angb = (angB & Deg).b : tt.angc = (angA & Deg).b : tt.markA = ModGeometry.angtype.Arc : tt.markB = ModGeometry.angtype.Arc : tt.markC = ModGeometry.angtype.Arc
                    tt.sidea = CStr(sa).b : tt.sideb = CStr(sb).b : tt.sidec = CStr(sc).b
                    anstr = "Check side lengths in bold (cm):<cr>(Expect compass arcs at top vertex)"
                End If

                ' The answer triangle is drawn only after `tt` has been refilled, while `nstr`
                ' still holds the question version drawn earlier.
                c = TrigTriangle(gz, tt, False)
                ' The question pairs the labelled triangle with the blank `gp` grid (`b` is
                ' empty). The answer reuses `gx`, whose bounds came from `BoundTriangle`.
                q(qq, w) = nstr & NL & gp.head & b & gp.tail : an(qq, w) = anstr & NL & gx.head & c & gx.tail
            End If


        Next

    End Sub

End Module
