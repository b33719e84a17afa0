''' <summary>
''' Builds drawing instructions as strings of backtick-separated tokens. The gr functions emit raw
''' tokens in box units. The Do and CT functions take a GridMetric, multiply world coordinates by
''' boxwidth/(xmax-xmin) and boxheight/(ymax-ymin), and pass the results to the gr functions. Grid
''' builders return a GridInfo whose head, grid and tail strings are concatenated around any shapes
''' drawn with the same metric, so shapes and grid share one scale and origin. CTbounds fills a
''' metric for unit-circle diagrams, DoCumFreq writes a whole cumulative-frequency graph and its
''' quartiles into a CumFreqGraph, and the transformation helpers move segments and polygons before
''' they are drawn.
''' </summary>
Module ModGraphics

    ''' <summary>
    ''' Selects the suffix that grRect and grPolygon append: 1 gives S`, 2 gives F`, 3 gives FS`.
    ''' Any other value adds no suffix, so the shape token is emitted bare.
    ''' </summary>
    Enum mpRectMode
        mpRectStroke = 1
        mpRectFill = 2
        mpRectStrokeFill = 3
    End Enum

    ''' <summary>
    ''' World range (xmin..xmax, ymin..ymax), grid steps and drawing-box size. Every scaled routine
    ''' derives xscale = boxwidth/(xmax-xmin). Where that division is done in Decimal, equal xmin
    ''' and xmax throws DivideByZeroException. col1boost is the extra width DoTable and DoTableText
    ''' give the first column.
    ''' </summary>
    Structure GridMetric
        Dim xmin, ymin, xmax, ymax, xstep, ystep, boxwidth, boxheight, col1boost As Decimal
    End Structure

    ''' <summary>
    ''' Output of the grid builders. head opens a &lt;gg:...&gt; block with the box origin and size,
    ''' grid holds the lines and labels, and tail closes the block, so shapes are placed between
    ''' grid and tail as DoCumFreq does. xscl and yscl are the world-to-box factors used to build
    ''' it.
    ''' </summary>
    Structure GridInfo
        Dim head, grid, tail As String
        Dim xscl, yscl As Double
    End Structure

    ''' <summary>
    ''' Input and output of DoCumFreq. yMax, skew and skewLR shape the curve. DoCumFreq writes
    ''' curve, blankgrid, the quartile positions LQ, Median and UQ, and their difference IQR back
    ''' into it.
    ''' </summary>
    Structure CumFreqGraph
        Dim curve, blankgrid As String
        Dim Median, LQ, UQ, IQR As Integer
        Dim skew As Double
        Dim skewLR As Boolean
        Dim yMax As Integer
    End Structure

    ''' <summary>
    ''' m1..m4 are a 2x2 matrix that DoTransform applies as x' = m1·x + m2·y, y' = m3·x + m4·y. x0
    ''' and y0 are a translation that SetShift chooses and DoDraw adds, kept separate from the
    ''' matrix.
    ''' </summary>
    Structure TransformMat
        Dim m1, m2, m3, m4, x0, y0 As Double
    End Structure

    ''' <summary>
    ''' Endpoints A and B; SetShift looks only at the B ends when choosing a shift.
    ''' </summary>
    Structure LineSegment
        Dim xA, yA, xB, yB As Double
    End Structure

    Structure CoordPair
        Dim x, y As Double
    End Structure

    ''' <summary>
    ''' Lower (xl, yl) and upper (xu, yu) corners, filled by DoBoundingBox.
    ''' </summary>
    Structure BoundingBox
        Dim xl, yl, xu, yu As Single
    End Structure

    ''' <summary>
    ''' Single-precision 2x2 matrix for DoTransform2, with the same m1..m4 layout as TransformMat
    ''' but no translation.
    ''' </summary>
    Structure TransMat
        Dim m1, m2, m3, m4 As Single
    End Structure

#Region "Basic Graphics Functions"
    ''' <summary>
    ''' Emits a move to (x0,y0) and a line to (x1,y1). With Cont True the trailing S` is left off so
    ''' more segments can join the same path before one stroke. Numbers go through String.Format, so
    ''' they follow the current culture's decimal separator.
    ''' </summary>
    Function grLine(ByRef x0 As Double, ByRef y0 As Double, ByRef x1 As Double, ByRef y1 As Double, Optional ByRef Cont As Boolean = False) As String
        Return String.Format("M`{0}`{1}`L`{2}`{3}`", x0, y0, x1, y1) & If(Cont, "", "S`")
    End Function

    ''' <summary>
    ''' Path pieces for callers that stroke later, as DoCumFreq does: one move, any number of
    ''' grLineTo tokens, then grStroke.
    ''' </summary>
    Function grMoveTo(ByRef x As Double, ByRef y As Double) As String
        Return String.Format("M`{0}`{1}`", x, y)
    End Function

    Function grLineTo(ByRef x As Double, ByRef y As Double) As String
        Return String.Format("L`{0}`{1}`", x, y)
    End Function

    Function grStroke() As String
        Return "S`"
    End Function

    ''' <summary>
    ''' Closes the outline by returning to (x0,y0) with a third L before the stroke; format indices
    ''' 0 and 1 are reused for that point.
    ''' </summary>
    Function grTriangle(ByRef x0 As Double, ByRef y0 As Double, ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double) As String
        Return String.Format("M`{0}`{1}`L`{2}`{3}`L`{4}`{5}`L`{0}`{1}`S`", x0, y0, x1, y1, x2, y2)
    End Function

    ''' <summary>
    ''' Places t, converted with CStr, at (x,y). grBoldText emits the same token with the text
    ''' wrapped in &lt;bb&gt; and &lt;nn&gt;.
    ''' </summary>
    Function grText(ByRef x As Double, ByRef y As Double, ByRef t As Object) As String
        Return String.Format("T`{0}`{1}`{2}`", x, y, CStr(t))
    End Function

    Function grBoldText(ByRef x As Double, ByRef y As Double, ByRef t As Object) As String
        Return String.Format("T`{0}`{1}`{2}`", x, y, "<bb>" & CStr(t) & "<nn>")
    End Function

    ''' <summary>
    ''' Draws the segment plus a label beside it. x and y are half the segment vector, so offset 1
    ''' puts the anchor at the midpoint and other values slide it along the line. The anchor is then
    ''' pushed a quarter unit along the unit normal (-y/r, x/r), with the x push widened by
    ''' Len(txt)/1.5 for longer labels. Example: (0,0)-(4,0) with offset 1 gives x=2, y=0, r=2 and a
    ''' label at (2, 0.25). A zero-length segment gives r=0 and NaN label coordinates.
    ''' </summary>
    Function grLineText(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef txt As String, Optional ByRef offset As Double = 1.0) As String
        Dim x, y, xm, ym, r As Double
        x = (x2 - x1) * 0.5
        y = (y2 - y1) * 0.5
        r = Math.Sqrt(x * x + y * y)
        xm = x1 + x * offset - y / r * 0.25 * (Len(txt) / 1.5)
        ym = y1 + y * offset + x / r * 0.25
        Return grLine(x1, y1, x2, y2) & grText(xm, ym, txt)
    End Function

    ''' <summary>
    ''' x and y become the unit direction scaled to 0.125. The head legs (-x+y, -y-x) and (-x-y,
    ''' -y+x) are that vector turned back by 45 degrees either way, each about 0.177 long. A
    ''' positive offset draws one head at that fraction along the line (1 = at the end). Zero or a
    ''' negative offset takes the other branch. Example: (0,0)-(1,0) with offset 1 gives legs from
    ''' (1,0) to (0.875,-0.125) and (0.875,0.125).
    ''' </summary>
    Function grLineArrow(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, Optional ByRef offset As Double = 0) As String
        Dim x, y, r, xm, ym As Double
        x = x2 - x1
        y = y2 - y1
        ' A zero-length line makes r zero, so every head coordinate comes out NaN.
        r = Math.Sqrt(x * x + y * y)
        x = x / r * 0.125
        y = y / r * 0.125
        xm = x1 + (x2 - x1) * offset
        ym = y1 + (y2 - y1) * offset
        If offset > 0 Then
            Return grLine(x1, y1, x2, y2) &
            grLine(xm, ym, xm - x + y, ym - y - x) &
            grLine(xm, ym, xm - x - y, ym - y + x)
        Else
            ' Heads at the first end use +x and heads at the second use -x, so both point outward
            ' and the arrow is double-headed.
            Return String.Concat({grLine(x1, y1, x2, y2),
                                 grLine(x1, y1, x1 + x - y, y1 + y + x),
                                 grLine(x1, y1, x1 + x + y, y1 + y - x),
                                 grLine(x2, y2, x2 - x + y, y2 - y - x),
                                 grLine(x2, y2, x2 - x - y, y2 - y + x)})
        End If
    End Function



    ''' <summary>
    ''' Emits the rectangle from corner (x,y) with width w and height h, which may be negative as
    ''' DoLine passes them. The &amp; concatenation converts numbers with the current culture. The
    ''' three If tests are exclusive, so at most one suffix is added.
    ''' </summary>
    Function grRect(ByRef x As Double, ByRef y As Double, ByRef w As Double, ByRef h As Double, ByRef fill As mpRectMode) As String
        Return "R`" & x & "`" & y & "`" & w & "`" & h & "`" & If(fill = mpRectMode.mpRectStroke, "S`", "") & If(fill = mpRectMode.mpRectFill, "F`", "") & If(fill = mpRectMode.mpRectStrokeFill, "FS`", "")
    End Function

    ''' <summary>
    ''' p is an N×2 vertex array, with x in column 0 and y in column 1. UBound(p) is the last row,
    ''' so every row becomes one x`y` pair after the P` token, followed by the same suffix rule as
    ''' grRect.
    ''' </summary>
    Function grPolygon(ByRef p As Single(,), ByRef fill As mpRectMode) As String
        Dim i As Integer
        grPolygon = "P`"
        For i = 0 To UBound(p)
            grPolygon = grPolygon & p(i, 0) & "`" & p(i, 1) & "`"
        Next
        grPolygon = grPolygon & If(fill = mpRectMode.mpRectStroke, "S`", "") & If(fill = mpRectMode.mpRectFill, "F`", "") & If(fill = mpRectMode.mpRectStrokeFill, "FS`", "")
    End Function

    ''' <summary>
    ''' Circle and disc share the C token and differ only in the S` or F` suffix; grEllipse and
    ''' grArc also end in S`.
    ''' </summary>
    Function grCircle(ByRef x As Double, ByRef y As Double, ByRef R As Double) As String
        Return String.Format("C`{0}`{1}`{2}`S`", x, y, R)
    End Function

    Function grEllipse(ByRef x As Double, ByRef y As Double, ByRef rx As Double, ByRef ry As Double) As String
        Return String.Format("E`{0}`{1}`{2}`{3}`S`", x, y, rx, ry)
    End Function

    ''' <summary>
    ''' th1 and th2 pass through unscaled, in the same units the circle-theorem routines compute
    ''' when they add 90 and 270 to their angles.
    ''' </summary>
    Function grArc(x As Double, y As Double, R As Double, th1 As Double, th2 As Double) As String
        Return String.Format("A`{0}`{1}`{2}`{3}`{4}`S`", x, y, R, th1, th2)
    End Function

    Function grDisc(ByRef x As Double, ByRef y As Double, ByRef R As Double) As String
        Return String.Format("C`{0}`{1}`{2}`F`", x, y, R)
    End Function

    ''' <summary>
    ''' Sets the Hf value; DoLine appends Hf`0` after each shaded area to set it back.
    ''' </summary>
    Function grFillCol(ByRef c As Double) As String
        Return "Hf`" & c & "`"
    End Function

    ''' <summary>
    ''' Runs t's tokens with H and Hf at -128, then sets both to 0, so anything appended afterwards
    ''' uses 0 rather than -128.
    ''' </summary>
    Function FmtGrey(ByRef t As String) As String
        Return "H`-128`Hf`-128`" & t & "H`0`Hf`0`"
    End Function

#End Region

#Region "Simple Grid drawing routines"

    ''' <summary>
    ''' Multiplies world coordinates by the scale without subtracting xmin, so points are measured
    ''' from the world origin. The grid heads place the box's lower-left at xmin*xscale, so shapes
    ''' and grids line up. Example: xmin=-5, xmax=5 and boxwidth=10 give xscale=1, so world x 3 maps
    ''' to 3.
    ''' </summary>
    Function DoLineOnly(ByRef gridmet As GridMetric,
                        ByRef x1 As Double,
                        ByRef y1 As Double,
                        ByRef x2 As Double,
                        ByRef y2 As Double) As String
        Dim x1b, y1b As Double
        Dim x2b, y2b As Double
        Dim xscale, yscale As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        x1b = x1 * xscale
        y1b = y1 * yscale
        x2b = x2 * xscale
        y2b = y2 * yscale
        Return grLine(x1b, y1b, x2b, y2b)
    End Function

    ''' <summary>
    ''' Draws an X of half-size s world units about (x,y) as two diagonals. W is set to 0.03 for the
    ''' cross and left at 0.01 afterwards. s is scaled separately in x and y, so the arms follow the
    ''' box's aspect.
    ''' </summary>
    Function DoCross(ByRef gridmet As GridMetric,
                     ByRef x As Double,
                     ByRef y As Double,
                     ByRef s As Double) As String
        Dim x1, y1, x2, y2, xscale, yscale As Double
        Dim ret As String
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        ret = "W`0.03`"
        x1 = (x - s) * xscale
        y1 = (y - s) * yscale
        x2 = (x + s) * xscale
        y2 = (y + s) * yscale
        ret = ret & grLine(x1, y1, x2, y2)
        x2 = (x + s) * xscale
        y2 = (y - s) * yscale
        x1 = (x - s) * xscale
        y1 = (y + s) * yscale
        ret = ret & grLine(x2, y2, x1, y1) & "W`0.01`"
        Return ret
    End Function

    ''' <summary>
    ''' Scales both ends and hands offset straight to grLineArrow, so the head stays 0.125 box units
    ''' whatever the world scale.
    ''' </summary>
    Function DoLineArrow(ByRef gridmet As GridMetric,
                        ByRef x1 As Double,
                        ByRef y1 As Double,
                        ByRef x2 As Double,
                        ByRef y2 As Double,
                        Optional ByRef offset As Double = 0) As String
        Dim x1b, y1b As Double
        Dim x2b, y2b As Double
        Dim xscale, yscale As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        x1b = x1 * xscale
        y1b = y1 * yscale
        x2b = x2 * xscale
        y2b = y2 * yscale
        Return grLineArrow(x1b, y1b, x2b, y2b, offset)
    End Function

    ''' <summary>
    ''' Only the anchor point is scaled; the text is passed through unchanged.
    ''' </summary>
    Function DoText(ByRef gridmet As GridMetric,
                    ByRef x1 As Double,
                    ByRef y1 As Double,
                    ByRef t As String) As String
        Dim ret As String
        Dim x1b, y1b As Double
        Dim xscale, yscale As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        x1b = x1 * xscale
        y1b = y1 * yscale
        ret = grText(x1b, y1b, t)
        Return ret
    End Function

    ''' <summary>
    ''' The radius is scaled by xscale only, so with unequal x and y scales the circle keeps its
    ''' x-axis size instead of stretching. DoEllipse scales rx and ry separately when stretching is
    ''' wanted.
    ''' </summary>
    Function DoCircle(ByRef gridmet As GridMetric,
                      ByRef x As Double,
                      ByRef y As Double,
                      ByRef R As Double) As String
        Dim xscale, yscale, xb, yb, R1 As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        xb = x * xscale
        yb = y * yscale
        R1 = R * xscale
        Return grCircle(xb, yb, R1)
    End Function

    ''' <summary>
    ''' Centre and radius are scaled as in DoCircle; the angles th1 and th2 are passed through
    ''' unscaled.
    ''' </summary>
    Function DoArc(ByRef gridmet As GridMetric,
                   ByRef x As Double,
                   ByRef y As Double,
                   ByRef R As Double,
                   ByRef th1 As Double,
                   ByRef th2 As Double) As String
        Dim xscale, yscale, R1 As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        R1 = R * xscale
        Return grArc(x * xscale, y * yscale, R1, th1, th2)
    End Function

    Function DoEllipse(ByRef gridmet As GridMetric,
                        ByRef x As Double,
                        ByRef y As Double,
                        ByRef rx As Double,
                        ByRef ry As Double) As String
        Dim xscale, yscale, xb, yb, rx1, ry1 As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        xb = x * xscale
        yb = y * yscale
        rx1 = rx * xscale
        ry1 = ry * yscale
        Return grEllipse(xb, yb, rx1, ry1)
    End Function

    ''' <summary>
    ''' rx and ry are the opposite corner in world coordinates, not a size, so the width passed on
    ''' is (rx - x)*xscale. Example: x=1, rx=3 and xscale=0.5 give a corner at 0.5 and width 1. A
    ''' far corner left of or below (x,y) gives a negative width or height.
    ''' </summary>
    Function DoRect(ByRef gridmet As GridMetric,
                    ByRef x As Double,
                    ByRef y As Double,
                    ByRef rx As Double,
                    ByRef ry As Double,
                    ByRef Fill As mpRectMode) As String
        Dim xscale, yscale, xb, yb, rx1, ry1 As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        xb = x * xscale
        yb = y * yscale
        rx1 = (rx - x) * xscale
        ry1 = (ry - y) * yscale
        Return grRect(xb, yb, rx1, ry1, Fill)
    End Function

#End Region

#Region "Circle theorems"

    ''' <summary>
    ''' The circle-theorem routines treat the circle as the unit circle centred on the world origin.
    ''' The point at angle ang, after ToRad, is (xscale·cos, yscale·sin). CTOrigin puts its label at
    ''' one tenth of that radius, near the centre, in direction ang.
    ''' </summary>
    Function CTOrigin(ByRef gridmet As GridMetric, ByRef ang As Double, ByRef t As String) As String
        Dim ret As String
        Dim xscale, yscale, x, y As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        x = xscale * 0.1 * Math.Cos(ToRad(ang))
        y = yscale * 0.1 * Math.Sin(ToRad(ang))
        ret = grText(x, y, t)
        Return ret
    End Function

    ''' <summary>
    ''' A line from the centre to the circle point at angle ang.
    ''' </summary>
    Function CTRadius(ByRef gridmet As GridMetric,
                        ByRef ang As Double) As String
        Dim xscale, yscale, xe, ye As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        xe = xscale * Math.Cos(ToRad(ang))
        ye = yscale * Math.Sin(ToRad(ang))
        Return grLine(0, 0, xe, ye)
    End Function

    ''' <summary>
    ''' innerRad is a fraction of the radius: the line runs from innerRad·r out to the circle along
    ''' ang. 0 gives a full radius and 0.9 a short tick at the rim.
    ''' </summary>
    Function CTTick(ByRef gridmet As GridMetric,
                        ByRef ang As Double,
                        ByRef innerRad As Double) As String
        Dim xscale, yscale, x, y, xe, ye As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        x = innerRad * xscale * Math.Cos(ToRad(ang))
        y = innerRad * yscale * Math.Sin(ToRad(ang))
        xe = xscale * Math.Cos(ToRad(ang))
        ye = yscale * Math.Sin(ToRad(ang))
        Return grLine(x, y, xe, ye)
    End Function

    ''' <summary>
    ''' Offset 1 makes grLineArrow draw a single head at the circle point rather than heads at both
    ''' ends.
    ''' </summary>
    Function CTRadiusArrow(ByRef gridmet As GridMetric,
                        ByRef ang As Double) As String
        Dim xscale, yscale, xe, ye As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        xe = xscale * Math.Cos(ToRad(ang))
        ye = yscale * Math.Sin(ToRad(ang))
        Return grLineArrow(0, 0, xe, ye, 1)
    End Function

    ''' <summary>
    ''' Joins the circle points at anga and angb.
    ''' </summary>
    Function CTChord(ByRef gridmet As GridMetric,
                    ByRef anga As Double,
                    ByRef angb As Double) As String
        Dim xscale, yscale, xs, ys, xe, ye As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        xs = xscale * Math.Cos(ToRad(anga))
        ys = yscale * Math.Sin(ToRad(anga))
        xe = xscale * Math.Cos(ToRad(angb))
        ye = yscale * Math.Sin(ToRad(angb))
        Return grLine(xs, ys, xe, ye)
    End Function

    ''' <summary>
    ''' Marks the angle at the centre with an arc of radius sc, a fraction of the circle's radius,
    ''' from anga to angb. The radius uses xscale only, like DoCircle.
    ''' </summary>
    Function CTOriginArc(ByRef gridmet As GridMetric,
                          anga As Double,
                          angb As Double,
                            Optional sc As Double = 0.2) As String
        Dim xscale, yscale As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        Return grArc(0, 0, sc * xscale, anga, angb)
    End Function

    ''' <summary>
    ''' Marks the angle at circle point B between its chords to A and C, with an arc centred at B of
    ''' radius 0.2. For circle points at angles p and q, the chord between them lies along 90 +
    ''' (p+q)/2, up to a half-turn, so th1 lies along line BC and th2 along line BA. The 270 in th2
    ''' gives the opposite orientation to th1's 90. Example: angb=0, angc=180 gives th1=180, the
    ''' direction from B=(1,0) to C=(-1,0).
    ''' </summary>
    Function CTCircumArc(ByRef gridmet As GridMetric,
                            anga As Double,
                            angb As Double,
                            angc As Double) As String
        Dim xscale, yscale, th1, th2 As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        th1 = 90 + 0.5 * (angb + angc)
        th2 = 270 + 0.5 * (anga + angb)
        Return grArc(xscale * Math.Cos(ToRad(angb)),
                        yscale * Math.Sin(ToRad(angb)), 0.2 * xscale, th1, th2)
    End Function

    Function CTCircumExtArc(ByRef gridmet As GridMetric,
                            anga As Double,
                            angb As Double,
                            angc As Double) As String
        Dim xscale, yscale, th1, th2, x, y, xm, ym As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        th1 = 270 + 0.5 * (angb + angc)
        th2 = 270 + 0.5 * (anga + angb)
        x = xscale * Math.Cos(ToRad(angb))
        y = yscale * Math.Sin(ToRad(angb))
        xm = x + xscale * Math.Cos(ToRad(th1)) * 0.25
        ym = y + yscale * Math.Sin(ToRad(th1)) * 0.25
        Return grArc(x, y, 0.2 * xscale, th2, th1) & grLine(x, y, xm, ym)
    End Function

    ''' <summary>
    ''' (x,y) is the circle point P, and (-y,x) is perpendicular to its radius, so the line runs
    ''' from P+(-y,x) to P-(-y,x), one radius either side of P. Example: ang=0 gives P=(xscale,0)
    ''' and a vertical line from (xscale,xscale) to (xscale,-xscale). The perpendicular is taken to
    ''' the scaled vector, so it holds in box units.
    ''' </summary>
    Function CTTangent(ByRef gridmet As GridMetric,
                     ByRef ang As Double) As String
        Dim xscale, yscale, x, y, x1, y1, x2, y2 As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        x = xscale * Math.Cos(ToRad(ang))
        y = yscale * Math.Sin(ToRad(ang))
        x1 = x - y
        y1 = y + x
        x2 = x + y
        y2 = y - x
        Return grLine(x1, y1, x2, y2)
    End Function

    ''' <summary>
    ''' Labels the two ends of the CTTangent line, pulled in to 0.9 of the radius vector so they sit
    ''' toward the centre. t1 goes on the P+(-y,x) side and t2 on the other.
    ''' </summary>
    Function CTTangentLabel(ByRef gridmet As GridMetric,
                     ByRef ang As Double,
                     ByRef t1 As String,
                     ByRef t2 As String) As String
        Dim xscale, yscale, x, y, xt1, yt1, xt2, yt2 As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        x = xscale * Math.Cos(ToRad(ang))
        y = yscale * Math.Sin(ToRad(ang))
        xt1 = x * 0.9 - y
        yt1 = y * 0.9 + x
        xt2 = x * 0.9 + y
        yt2 = y * 0.9 - x
        Return grText(xt1, yt1, t1) & grText(xt2, yt2, t2)
    End Function

    ''' <summary>
    ''' The default scale of 1.1 puts the label just outside the circle at angle ang; values below 1
    ''' put it inside.
    ''' </summary>
    Function CTLabel(ByRef gridmet As GridMetric,
                     ByRef ang As Double,
                     ByRef t As String,
                     Optional scale As Double = 1.1) As String
        Dim xscale, yscale, x, y As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        x = xscale * scale * Math.Cos(ToRad(ang))
        y = yscale * scale * Math.Sin(ToRad(ang))
        Return grText(x, y, t)
    End Function

    ''' <summary>
    ''' Sizes a metric for a diagram holding the centre and the circle points at anga and angb. The
    ''' world range is the smallest box containing both points and the square ±0.2 around the
    ''' origin. boxwidth and boxheight are then fitted into bw × bh, keeping that range's aspect
    ''' ratio. anga and angb are ByRef because the rotate option changes them.
    ''' </summary>
    Sub CTbounds(ByRef gr As GridMetric,
                  ByRef anga As Double, ByRef angb As Double,
                 bw As Double, bh As Double, Optional rotate As Boolean = False)

        gr.xmin = min(-0.2, min(Math.Cos((ToRad(anga))), Math.Cos((ToRad(angb)))))
        gr.xmax = max(0.2, max(Math.Cos((ToRad(anga))), Math.Cos((ToRad(angb)))))
        gr.ymin = min(-0.2, min(Math.Sin((ToRad(anga))), Math.Sin((ToRad(angb)))))
        gr.ymax = max(0.2, max(Math.Sin((ToRad(anga))), Math.Sin((ToRad(angb)))))
        ' When rotation is allowed and the range is taller than wide, both angles turn a
        ' quarter-turn clockwise and the ranges follow. After the three Swap calls and the
        ' negations, x holds the old y range and y holds the old x range negated and reversed.
        ' That is where a point (x,y) lands after that turn: (y,-x).
        If rotate And (gr.xmax - gr.xmin) < (gr.ymax - gr.ymin) Then
            anga -= 90
            angb -= 90
            Swap(gr.xmin, gr.ymin)
            Swap(gr.xmax, gr.ymax)
            Swap(gr.ymin, gr.ymax)
            gr.ymin = -gr.ymin
            gr.ymax = -gr.ymax
        End If
        ' Whichever side binds keeps its full size and the other shrinks to keep the ratio.
        ' Example: a range 2 wide and 1 tall in a 4 × 4 box gives boxwidth = min(4, 8) = 4 and
        ' boxheight = min(4, 2) = 2.
        gr.boxwidth = min(bw, bh * (gr.xmax - gr.xmin) / (gr.ymax - gr.ymin))
        gr.boxheight = min(bh, bw * (gr.ymax - gr.ymin) / (gr.xmax - gr.xmin))

    End Sub

#End Region

#Region "More complex graphs"
    ''' <summary>
    ''' Draws the line a·x + b·y + c = 0 clipped to the metric's range, or with shade 1 or 2 returns
    ''' only a filled region on one side of it, with no line. Integer / yields a Double here, so
    ''' a=b=0 produces infinite or NaN positions that fail every range test, giving an empty string.
    ''' </summary>
    Function DoLine(ByRef gridmet As GridMetric,
                    ByRef a As Integer,
                    ByRef b As Integer,
                    ByRef c As Integer,
               Optional ByRef dotted As Boolean = False,
               Optional ByRef shade As Integer = 0,
               Optional ByRef shadecolour As Double = -192) As String

        Dim ret, ret1 As String
        Dim x(3), y(3) As Double
        Dim xmin, ymin, xmax, ymax, boxwidth, boxheight As Double
        Dim xscale, yscale As Double
        Dim xmod, ymod, xleft, ybottom, xboxleft, yboxtop, xboxright, yboxbottom As Double
        Dim count, flags As Integer
        ret1 = ""
        xmin = gridmet.xmin
        ymin = gridmet.ymin
        xmax = gridmet.xmax
        ymax = gridmet.ymax
        boxwidth = gridmet.boxwidth
        boxheight = gridmet.boxheight
        xmod = xmax - xmin
        ymod = ymax - ymin
        xscale = boxwidth / xmod
        yscale = boxheight / ymod
        ' yboxtop holds the ymin edge and yboxbottom the ymax edge in box units; the shading paths
        ' use these names in that sense.
        xboxleft = xmin * xscale
        xboxright = xmax * xscale
        yboxtop = ymin * yscale
        yboxbottom = ymax * yscale
        ' The line is drawn with W 0.07, plus D 0.07 0.18 when dotted. Afterwards W is set to 0.02
        ' and, when dotted, D to 0 0.
        If dotted Then
            ret = "W`0.07`D`0.07`0.18`"
        Else
            ret = "W`0.07`"
        End If
        ' Horizontal line y = -c/b. Shade 1 fills from it toward ymin, since the rectangle height
        ' (ymin - ybottom) is negative, and shade 2 fills toward ymax.
        If a = 0 Then
            ybottom = (-c) / b
            If ybottom >= ymin And ybottom <= ymax Then
                count = 2
                x(1) = xmin
                y(1) = ybottom
                x(2) = xmax
                y(2) = ybottom
                If shade = 1 Then
                    ret1 = grFillCol(shadecolour) & grRect(xboxleft, ybottom * yscale, xmod * xscale, (ymin - ybottom) * yscale, mpRectMode.mpRectFill) & "Hf`0`"
                End If
                If shade = 2 Then
                    ret1 = grFillCol(shadecolour) & grRect(xboxleft, ybottom * yscale, xmod * xscale, (ymax - ybottom) * yscale, mpRectMode.mpRectFill) & "Hf`0`"
                End If
            Else
                count = 0
            End If
        End If
        ' Vertical line x = -c/a. Shade 1 fills toward xmin and shade 2 toward xmax, by the sign
        ' of the width as above.
        If b = 0 Then
            xleft = (-c) / a
            If xleft >= xmin And xleft <= xmax Then
                count = 2
                x(1) = xleft
                y(1) = ymin
                x(2) = xleft
                y(2) = ymax
                If shade = 1 Then
                    ret1 = grFillCol(shadecolour) & grRect(xleft * xscale, yboxtop, (xmin - xleft) * xscale, ymod * yscale, mpRectMode.mpRectFill) & "Hf`0`"
                End If
                If shade = 2 Then
                    ret1 = grFillCol(shadecolour) & grRect(xleft * xscale, yboxtop, (xmax - xleft) * xscale, ymod * yscale, mpRectMode.mpRectFill) & "Hf`0`"
                End If
            Else
                count = 0
            End If
        End If
        ' General case: each box edge is tested in the order left, top (ymax), right, bottom
        ' (ymin). To avoid dividing, the crossing is compared multiplied by |b| or |a|; on the
        ' left edge y·|b| = (-a·xmin - c)·Sign(b). Each edge test has one strict and one inclusive
        ' end, so each corner is claimed by exactly one edge and a line through a corner is not
        ' counted twice. flags records the edges hit as bits 1, 2, 4 and 8.
        If a <> 0 And b <> 0 Then
            count = 0
            flags = 0
            ' Example: x + y - 1 = 0 in -5..5. The left edge gives 6, above 5, so no hit. The top
            ' gives x=-4, a hit with flag 2. The right gives y=-4, a hit with flag 4. The bottom
            ' gives 6, no hit. Result: flags=6, count=2.
            ybottom = (-a * xmin - c) * Math.Sign(b)
            If ybottom > ymin * Math.Abs(b) And ybottom <= ymax * Math.Abs(b) Then
                count = count + 1
                x(count) = xmin
                y(count) = ybottom / Math.Abs(b)
                flags = flags Or 1
            End If
            xleft = (-b * ymax - c) * Math.Sign(a)
            If xleft > xmin * Math.Abs(a) And xleft <= xmax * Math.Abs(a) Then
                count = count + 1
                x(count) = xleft / Math.Abs(a)
                y(count) = ymax
                flags = flags Or 2
            End If
            ybottom = (-a * xmax - c) * Math.Sign(b)
            If ybottom >= ymin * Math.Abs(b) And ybottom < ymax * Math.Abs(b) Then
                count = count + 1
                x(count) = xmax
                y(count) = ybottom / Math.Abs(b)
                flags = flags Or 4
            End If
            xleft = (-b * ymin - c) * Math.Sign(a)
            If xleft >= xmin * Math.Abs(a) And xleft < xmax * Math.Abs(a) Then
                count = count + 1
                x(count) = xleft / Math.Abs(a)
                y(count) = ymin
                flags = flags Or 8
            End If
            ' Each flags value names the pair of edges hit: 3 left+top, 5 left+right, 9
            ' left+bottom, 12 right+bottom, 6 top+right, 10 top+bottom. It selects a polygon of
            ' box corners plus the two hits, which sit in x(1), x(2) in edge-test order. For 10,
            ' the sign of a·b shows which way the line leans and so which corners lie on the
            ' shaded side. Format indices {0}..{3} are the left edge, ymin edge, right edge and
            ' ymax edge.
            If shade = 1 Then
                If flags = 3 Then
                    ret1 = grFillCol(shadecolour) & String.Format("`M`{0}`{1}`L`{2}`{1}`L`{2}`{3}`L`{6}`{7}`L`{4}`{5}`L`{0}`{1}`F`Hf`0`", xboxleft, yboxtop, xboxright, yboxbottom, x(1) * xscale, y(1) * yscale, x(2) * xscale, y(2) * yscale)
                End If
                If flags = 5 Then
                    ret1 = grFillCol(shadecolour) & String.Format("`M`{0}`{1}`L`{2}`{1}`L`{6}`{7}`L`{4}`{5}`L`{0}`{1}`F`Hf`0`", xboxleft, yboxtop, xboxright, yboxbottom, x(1) * xscale, y(1) * yscale, x(2) * xscale, y(2) * yscale)
                End If
                If flags = 9 Then
                    ret1 = grFillCol(shadecolour) & String.Format("`M`{0}`{1}`L`{6}`{7}`L`{4}`{5}`L`{0}`{1}`F`Hf`0`", xboxleft, yboxtop, xboxright, yboxbottom, x(1) * xscale, y(1) * yscale, x(2) * xscale, y(2) * yscale)
                End If
                If flags = 12 Then
                    ret1 = grFillCol(shadecolour) & String.Format("`M`{2}`{1}`L`{6}`{7}`L`{4}`{5}`L`{2}`{1}`F`Hf`0`", xboxleft, yboxtop, xboxright, yboxbottom, x(1) * xscale, y(1) * yscale, x(2) * xscale, y(2) * yscale)
                End If
                If flags = 6 Then
                    ret1 = grFillCol(shadecolour) & String.Format("`M`{0}`{1}`L`{2}`{1}`L`{6}`{7}`L`{4}`{5}`L`{0}`{3}`L`{0}`{1}`F`Hf`0`", xboxleft, yboxtop, xboxright, yboxbottom, x(1) * xscale, y(1) * yscale, x(2) * xscale, y(2) * yscale)
                End If
                If flags = 10 And (a * b) < 0 Then
                    ret1 = grFillCol(shadecolour) & String.Format("`M`{2}`{1}`L`{2}`{3}`L`{4}`{5}`L`{6}`{7}`L`{2}`{1}`F`Hf`0`", xboxleft, yboxtop, xboxright, yboxbottom, x(1) * xscale, y(1) * yscale, x(2) * xscale, y(2) * yscale)
                End If
                If flags = 10 And (a * b) > 0 Then
                    ret1 = grFillCol(shadecolour) & String.Format("`M`{0}`{1}`L`{6}`{7}`L`{4}`{5}`L`{0}`{3}`L`{0}`{1}`F`Hf`0`", xboxleft, yboxtop, xboxright, yboxbottom, x(1) * xscale, y(1) * yscale, x(2) * xscale, y(2) * yscale)
                End If
            End If
            ' Shade 2 builds the polygon on the other side of the line for the same edge pairs.
            ' For flags 3 it is only the top-left corner triangle, where shade 1 covered the rest
            ' of the box.
            If shade = 2 Then
                If flags = 12 Then
                    ret1 = grFillCol(shadecolour) & "`M`" & xboxright & "`" & yboxbottom & "`L`" & xboxleft & "`" & yboxbottom & "`L`" & xboxleft & "`" & yboxtop & "`L`" & x(2) * xscale & "`" & y(2) * yscale & "`L`" & x(1) * xscale & "`" & y(1) * yscale & "`L`" & xboxright & "`" & yboxbottom & "`F`Hf`0`"
                End If
                If flags = 5 Then
                    ret1 = grFillCol(shadecolour) & "`M`" & xboxright & "`" & yboxbottom & "`L`" & xboxleft & "`" & yboxbottom & "`L`" & x(1) * xscale & "`" & y(1) * yscale & "`L`" & x(2) * xscale & "`" & y(2) * yscale & "`L`" & xboxright & "`" & yboxbottom & "`F`Hf`0`"
                End If
                If flags = 6 Then
                    ret1 = grFillCol(shadecolour) & "`M`" & xboxright & "`" & yboxbottom & "`L`" & x(2) * xscale & "`" & y(2) * yscale & "`L`" & x(1) * xscale & "`" & y(1) * yscale & "`L`" & xboxright & "`" & yboxbottom & "`F`Hf`0`"
                End If
                If flags = 3 Then
                    ret1 = grFillCol(shadecolour) & "`M`" & xboxleft & "`" & yboxbottom & "`L`" & x(2) * xscale & "`" & y(2) * yscale & "`L`" & x(1) * xscale & "`" & y(1) * yscale & "`L`" & xboxleft & "`" & yboxbottom & "`F`Hf`0`"
                End If
                If flags = 9 Then
                    ret1 = grFillCol(shadecolour) & "`M`" & xboxright & "`" & yboxbottom & "`L`" & xboxleft & "`" & yboxbottom & "`L`" & x(1) * xscale & "`" & y(1) * yscale & "`L`" & x(2) * xscale & "`" & y(2) * yscale & "`L`" & xboxright & "`" & yboxtop & "`L`" & xboxright & "`" & yboxbottom & "`F`Hf`0`"
                End If
                If flags = 10 And (a * b) > 0 Then
                    ret1 = grFillCol(shadecolour) & "`M`" & xboxright & "`" & yboxtop & "`L`" & xboxright & "`" & yboxbottom & "`L`" & x(1) * xscale & "`" & y(1) * yscale & "`L`" & x(2) * xscale & "`" & y(2) * yscale & "`L`" & xboxright & "`" & yboxtop & "`F`Hf`0`"
                End If
                If flags = 10 And (a * b) < 0 Then
                    ret1 = grFillCol(shadecolour) & "`M`" & xboxleft & "`" & yboxtop & "`L`" & x(2) * xscale & "`" & y(2) * yscale & "`L`" & x(1) * xscale & "`" & y(1) * yscale & "`L`" & xboxleft & "`" & yboxbottom & "`L`" & xboxleft & "`" & yboxtop & "`F`Hf`0`"
                End If
            End If
        End If
        ' now we have the number of hits and x() and y() should contain pts
        If count = 2 Then
            ' With shading, only the fill string is returned; the W prefix built above is dropped.
            If shade = 0 Then
                ret = ret & grLine(x(1) * xscale, y(1) * yscale, x(2) * xscale, y(2) * yscale)
                If dotted Then
                    ret = ret & "W`0.02`D`0`0`"
                Else
                    ret = ret & "W`0.02`"
                End If
                Return ret
            Else
                Return ret1
            End If
        Else
            ' Fewer than two hits, from no crossing or a line touching only one corner, returns an
            ' empty string even when shading was requested.
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Draws segment l1 after adding only mat's translation (x0, y0); the matrix part is applied
    ''' separately by DoTransform. There is no clipping: if either shifted end lies outside the
    ''' range, nothing is drawn and the result is empty.
    ''' </summary>
    Function DoDraw(ByRef gridmet As GridMetric, ByRef l1 As LineSegment, ByRef mat As TransformMat, Optional ByRef dotted As Boolean = False) As String

        Dim ret As String
        Dim xscale, yscale, boxwidth, boxheight As Double
        Dim xlb, xub, ylb, yub, xrange, yrange As Double
        Dim xA1, yA1, xB1, yB1 As Double
        xlb = CDbl(gridmet.xmin)
        ylb = CDbl(gridmet.ymin)
        xub = CDbl(gridmet.xmax)
        yub = CDbl(gridmet.ymax)
        boxwidth = CDbl(gridmet.boxwidth)
        boxheight = CDbl(gridmet.boxheight)
        xrange = xub - xlb
        yrange = yub - ylb
        xscale = (boxwidth) / xrange
        yscale = (boxheight) / yrange
        xA1 = l1.xA + mat.x0
        yA1 = l1.yA + mat.y0
        xB1 = l1.xB + mat.x0
        yB1 = l1.yB + mat.y0
        If xA1 < xlb Or xA1 > xub Or yA1 < ylb Or yA1 > yub _
            Or xB1 < xlb Or xB1 > xub Or yB1 < ylb Or yB1 > yub Then
            Return ""

        Else

            ' Dotted segments use W 0.05 and D 0.05 0.15. After the line, W goes to 0.02 and D to
            ' 0 0.
            If dotted Then
                ret = "W`0.05`D`0.05`0.15`"
            Else
                ret = "W`0.07`"
            End If
            ret = ret & grLine(xA1 * xscale, yA1 * yscale, xB1 * xscale, yB1 * yscale)
            If dotted Then
                ret = ret & "W`0.02`D`0`0`"
            Else
                ret = ret & "W`0.02`"
            End If

            Return ret

        End If

    End Function

    ''' <summary>
    ''' Scales each vertex into a new array of the same shape, narrowing to Single, so the caller's
    ''' array is not changed before grPolygon formats the copy.
    ''' </summary>
    Function DoPolygon(ByRef gridmet As GridMetric, ByRef p As Single(,), ByRef fill As mpRectMode) As String

        Dim i As Integer
        Dim pc(UBound(p), 1) As Single
        Dim xscale, yscale As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        For i = 0 To UBound(p)
            pc(i, 0) = CSng(xscale * p(i, 0))
            pc(i, 1) = CSng(yscale * p(i, 1))
        Next
        Return grPolygon(pc, fill)
    End Function

    ''' <summary>
    ''' Scaled counterparts of grMoveTo and grLineTo, for paths built point by point and ended with
    ''' grStroke.
    ''' </summary>
    Function DoMoveTo(ByRef gridmet As GridMetric, ByVal x As Double, ByVal y As Double) As String
        Dim xscale, yscale As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        Return grMoveTo(xscale * x, yscale * y)
    End Function

    Function DoLineTo(ByRef gridmet As GridMetric, ByVal x As Double, ByVal y As Double) As String
        Dim xscale, yscale As Double
        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)
        Return grLineTo(xscale * x, yscale * y)
    End Function

    ''' <summary>
    ''' Returns only the frame for an empty grid; grid is empty and xstep and ystep are unused. head
    ''' encodes the box's lower-left corner (xmin·xscale, ymin·yscale) less a 0.2 margin, and the
    ''' box size plus 0.3. The division here is in Double, so equal bounds give infinity rather than
    ''' an exception.
    ''' </summary>
    Function DoBlankGrid(ByRef gridmet As GridMetric) As GridInfo

        Dim ret As GridInfo
        Dim xlb, xub, ylb, yub, xrange, yrange As Double
        Dim xstep, ystep, xscale, yscale, boxwidth, boxheight As Double

        xlb = CDbl(gridmet.xmin)
        ylb = CDbl(gridmet.ymin)
        xub = CDbl(gridmet.xmax)
        yub = CDbl(gridmet.ymax)
        xstep = CDbl(gridmet.xstep)
        ystep = CDbl(gridmet.ystep)
        boxwidth = CDbl(gridmet.boxwidth)
        boxheight = CDbl(gridmet.boxheight)
        xrange = xub - xlb
        yrange = yub - ylb

        xscale = (boxwidth) / xrange
        yscale = (boxheight) / yrange

        ret.grid = ""
        ' Str writes a period as the decimal point whatever the culture, and puts a leading space
        ' before non-negative numbers. Example: xmin=ymin=0 with an 8 × 6 box gives <gg:-.2,-.2,
        ' 8.3, 6.3,-1>.
        ret.head = String.Format("<gg:{0},{1},{2},{3},-1>W`0.01`", Str(xlb * xscale - 0.2), Str(ylb * yscale - 0.2), Str(boxwidth + 0.3), Str(boxheight + 0.3))
        ret.tail = "<\gg>"
        ret.xscl = xscale
        ret.yscl = yscale

        Return ret

    End Function

    ''' <summary>
    ''' Draws a grey grid of lines every xstep and ystep, with labels along the x axis only. Decimal
    ''' is used so that repeatedly adding the step reaches 0 and xmax exactly, which the equality
    ''' test against x1start depends on.
    ''' </summary>
    Function DoBoxGrid(ByRef gridmet As GridMetric, Optional xtick As Integer = 0) As GridInfo

        Dim ret As GridInfo
        Dim xmin, ymin, xmax, ymax, xstep, ystep, boxwidth, boxheight As Decimal
        Dim ret1 As String
        Dim i, j As Decimal
        Dim x1, y1, xscale, yscale As Decimal
        Dim x1start, y1start As Decimal
        Dim k As Integer

        xmin = gridmet.xmin
        ymin = gridmet.ymin
        xmax = gridmet.xmax
        ymax = gridmet.ymax
        xstep = gridmet.xstep
        ystep = gridmet.ystep
        boxwidth = gridmet.boxwidth
        boxheight = gridmet.boxheight

        ' xmin is snapped down to a multiple of xstep, since Int rounds toward minus infinity.
        ' Example: xmin=-3, xstep=2 gives -3 Mod 2 = -1, so xmin becomes Int(-1.5)·2 = -4. Only
        ' the local copy changes, but the scale below uses the widened range. A zero step makes
        ' the Decimal Mod throw DivideByZeroException.
        If xmin Mod xstep <> 0 Then
            xmin = Int(xmin / xstep) * xstep
        End If
        If ymin Mod ystep <> 0 Then
            ymin = Int(ymin / ystep) * ystep
        End If
        ' x1start is where the x labels sit: 0 when the range includes zero (product not
        ' positive), otherwise xmin.
        If xmin * xmax > 0 Then
            x1start = xmin
        Else
            x1start = 0.0
        End If
        If ymin * ymax > 0 Then
            y1start = ymin
        Else
            y1start = 0.0
        End If

        x1 = xmax - xmin
        y1 = ymax - ymin
        xscale = boxwidth / x1
        yscale = boxheight / y1
        ret.head = String.Format("<gg:{0},{1},{2},{3},-1>W`0.01`", Str(CDbl(xmin * xscale) - 0.2), Str(CDbl(ymin * yscale) - 0.2), Str(CDbl(boxwidth) + 0.3), Str(CDbl(boxheight) + 0.3))
        ret1 = "H`-128`W`0.01`"

        'vertical lines
        i = xmin
        ' The loop also handles negative steps by counting down toward xmax. k is the line's index
        ' in steps from zero, with CInt rounding half to even. Every xtick-th line gets W 0.02 and
        ' a label, as does the line at x1start.
        While (xstep >= 0 And i <= xmax) Or (xstep < 0 And i >= xmax)
            k = CInt(i / xstep)
            If xtick > 0 AndAlso k Mod xtick = 0 Then
                ret1 = ret1 & "W`0.02`"
            End If
            ret1 = ret1 & grLine(CDbl(i * xscale), CDbl(ymin * yscale), CDbl(i * xscale), CDbl(ymax * yscale))
            If i = x1start Or (xtick > 0 AndAlso k Mod xtick = 0) Then
                ' Labels go 0.05 left of the line and 0.35 below the level y1start, wrapped in <^>
                ' and <\^>. The W`0.01` before each label returns the width after a thicker tick
                ' line.
                ret1 = ret1 & "W`0.01`" & grText(CDbl(i * xscale) - 0.05, CDbl(y1start * yscale) - 0.35, "<^>" & (CDbl(i).ToString) & "<\^>")
            End If
            i = i + xstep
        End While

        ' H -128 again before the horizontal lines, which are drawn without labels.
        ret1 = ret1 & "H`-128`W`0.01`"

        'horizontal lines
        j = ymin
        While (ystep >= 0 And j <= ymax) Or (ystep < 0 And j >= ymax)
            k = CInt(j / ystep)
            ret1 = ret1 & grLine(CDbl(xmin * xscale), CDbl(j * yscale), CDbl(xmax * xscale), CDbl(j * yscale))
            j = j + ystep
        End While

        ret.grid = ret1 & "H`0`"
        ret.tail = "<\gg>"
        ret.xscl = CDbl(xscale)
        ret.yscl = CDbl(yscale)
        Return ret

    End Function

    ''' <summary>
    ''' Uses the same snapping, scale and Decimal stepping as DoBoxGrid, but styles each line. Tick
    ''' lines get W 0.02 with H 0, others H -128, and the axis line through x1start or y1start gets
    ''' W 0.03. Both axes are labelled: x labels below the x axis and y labels 0.2 left of the y
    ''' axis.
    ''' </summary>
    Function DoGrid(ByRef gridmet As GridMetric, Optional xtick As Integer = 0, Optional ytick As Integer = 0) As GridInfo

        Dim ret As GridInfo
        Dim xmin, ymin, xmax, ymax, xstep, ystep, boxwidth, boxheight As Decimal
        Dim ret1 As String
        Dim i, j As Decimal
        Dim x1, y1, xscale, yscale As Decimal
        Dim x1start, y1start As Decimal
        Dim k As Integer

        xmin = gridmet.xmin
        ymin = gridmet.ymin
        xmax = gridmet.xmax
        ymax = gridmet.ymax
        xstep = gridmet.xstep
        ystep = gridmet.ystep
        boxwidth = gridmet.boxwidth
        boxheight = gridmet.boxheight

        If xmin Mod xstep <> 0 Then
            xmin = Int(xmin / xstep) * xstep
        End If
        If ymin Mod ystep <> 0 Then
            ymin = Int(ymin / ystep) * ystep
        End If
        If xmin * xmax > 0 Then
            x1start = xmin
        Else
            x1start = 0.0
        End If
        If ymin * ymax > 0 Then
            y1start = ymin
        Else
            y1start = 0.0
        End If

        x1 = xmax - xmin
        y1 = ymax - ymin
        xscale = boxwidth / x1
        yscale = boxheight / y1
        ret.head = String.Format("<gg:{0},{1},{2},{3},-1>W`0.01`", Str(CDbl(xmin * xscale) - 0.2), Str(CDbl(ymin * yscale) - 0.2), Str(CDbl(boxwidth) + 0.3), Str(CDbl(boxheight) + 0.3))
        ret1 = ""

        'vertical lines
        i = xmin
        While (xstep >= 0 And i <= xmax) Or (xstep < 0 And i >= xmax)
            k = CInt(i / xstep)
            If xtick > 0 AndAlso k Mod xtick = 0 Then
                ret1 = ret1 & "W`0.02`H`0`"
            Else
                ret1 = ret1 & "H`-128`"
            End If
            If i = x1start Then
                ret1 = ret1 & "W`0.03`"
            End If
            ret1 = ret1 & grLine(CDbl(i * xscale), CDbl(ymin * yscale), CDbl(i * xscale), CDbl(ymax * yscale))
            ' Each label resets W to 0.01. Every thicker line, tick or axis, is also labelled, so
            ' the next ordinary line is drawn at 0.01.
            If i = x1start Or (xtick > 0 AndAlso k Mod xtick = 0) Then
                ret1 = ret1 & "W`0.01`" & grText(CDbl(i * xscale) - 0.05, CDbl(y1start * yscale) - 0.35, "<^>" & (CDbl(i).ToString) & "<\^>")
            End If
            i = i + xstep
        End While

        'horizontal lines
        j = ymin
        While (ystep >= 0 And j <= ymax) Or (ystep < 0 And j >= ymax)
            k = CInt(j / ystep)
            If ytick > 0 AndAlso k Mod ytick = 0 Then
                ret1 = ret1 & "W`0.02`H`0`"
            Else
                ret1 = ret1 & "H`-128`"
            End If
            If j = y1start Then
                ret1 = ret1 & "W`0.03`"
            End If
            ret1 = ret1 & grLine(CDbl(xmin * xscale), CDbl(j * yscale), CDbl(xmax * xscale), CDbl(j * yscale))
            If j = y1start Or (ytick > 0 AndAlso k Mod ytick = 0) Then
                ret1 = ret1 & "W`0.01`" & grText(CDbl(x1start * xscale) - 0.2, CDbl(j * yscale) - 0.15, "<^>" & (CDbl(j).ToString) & "<\^>")
            End If
            j = j + ystep
        End While

        ret.grid = ret1 & "H`0`"
        ret.tail = "<\gg>"
        ret.xscl = CDbl(xscale)
        ret.yscl = CDbl(yscale)
        Return ret

    End Function

    ''' <summary>
    ''' Like DoGrid, but only the lines at x1start and y1start are drawn. The other steps still emit
    ''' their H setting and, on tick steps, W 0.02 plus a label. Ticks therefore appear as labels
    ''' along the axes with no grid lines.
    ''' </summary>
    Function DoAxes(ByRef gridmet As GridMetric, Optional xtick As Integer = 0, Optional ytick As Integer = 0) As GridInfo

        Dim ret As GridInfo
        Dim xmin, ymin, xmax, ymax, xstep, ystep, boxwidth, boxheight As Decimal
        Dim ret1 As String
        Dim i, j As Decimal
        Dim x1, y1, xscale, yscale As Decimal
        Dim x1start, y1start As Decimal
        Dim k As Integer

        xmin = gridmet.xmin
        ymin = gridmet.ymin
        xmax = gridmet.xmax
        ymax = gridmet.ymax
        xstep = gridmet.xstep
        ystep = gridmet.ystep
        boxwidth = gridmet.boxwidth
        boxheight = gridmet.boxheight

        If xmin Mod xstep <> 0 Then
            xmin = Int(xmin / xstep) * xstep
        End If
        If ymin Mod ystep <> 0 Then
            ymin = Int(ymin / ystep) * ystep
        End If
        If xmin * xmax > 0 Then
            x1start = xmin
        Else
            x1start = 0.0
        End If
        If ymin * ymax > 0 Then
            y1start = ymin
        Else
            y1start = 0.0
        End If

        x1 = xmax - xmin
        y1 = ymax - ymin
        xscale = boxwidth / x1
        yscale = boxheight / y1
        ret.head = String.Format("<gg:{0},{1},{2},{3},-1>W`0.01`", Str(CDbl(xmin * xscale) - 0.2), Str(CDbl(ymin * yscale) - 0.2), Str(CDbl(boxwidth) + 0.3), Str(CDbl(boxheight) + 0.3))
        ret1 = ""

        'vertical lines
        i = xmin
        While (xstep >= 0 And i <= xmax) Or (xstep < 0 And i >= xmax)
            k = CInt(i / xstep)
            If xtick > 0 AndAlso k Mod xtick = 0 Then
                ret1 = ret1 & "W`0.02`H`0`"
            Else
                ret1 = ret1 & "H`-128`"
            End If
            If i = x1start Then
                ret1 = ret1 & "W`0.03`"
            End If
            If i = x1start Then
                ret1 = ret1 & grLine(CDbl(i * xscale), CDbl(ymin * yscale), CDbl(i * xscale), CDbl(ymax * yscale))
            End If
            If i = x1start Or (xtick > 0 AndAlso k Mod xtick = 0) Then
                ret1 = ret1 & "W`0.01`" & grText(CDbl(i * xscale) - 0.05, CDbl(y1start * yscale) - 0.35, "<^>" & (CDbl(i).ToString) & "<\^>")
            End If
            i = i + xstep
        End While

        'horizontal lines
        j = ymin
        While (ystep >= 0 And j <= ymax) Or (ystep < 0 And j >= ymax)
            k = CInt(j / ystep)
            If ytick > 0 AndAlso k Mod ytick = 0 Then
                ret1 = ret1 & "W`0.02`H`0`"
            Else
                ret1 = ret1 & "H`-128`"
            End If
            If j = y1start Then
                ret1 = ret1 & "W`0.03`"
            End If
            If j = y1start Then
                ret1 = ret1 & grLine(CDbl(xmin * xscale), CDbl(j * yscale), CDbl(xmax * xscale), CDbl(j * yscale))
            End If
            If j = y1start Or (ytick > 0 AndAlso k Mod ytick = 0) Then
                ret1 = ret1 & "W`0.01`" & grText(CDbl(x1start * xscale) - 0.2, CDbl(j * yscale) - 0.15, "<^>" & (CDbl(j).ToString) & "<\^>")
            End If
            j = j + ystep
        End While

        ret.grid = ret1 & "H`0`"
        ret.tail = "<\gg>"
        ret.xscl = CDbl(xscale)
        ret.yscl = CDbl(yscale)
        Return ret

    End Function

    ''' <summary>
    ''' Unlabelled grid in Double arithmetic with no snapping: lines start exactly at xmin and ymin
    ''' and repeat every step while within range. No H or W changes are added after the head's W
    ''' 0.01.
    ''' </summary>
    Function DoGraphPaper(ByRef gridmet As GridMetric) As GridInfo

        Dim ret As GridInfo
        Dim xlb, xub, ylb, yub, xstep, ystep, xrange, yrange As Double
        Dim xscale, yscale, boxwidth, boxheight As Double
        Dim ret1 As String
        Dim i, j As Double

        xlb = CDbl(gridmet.xmin)
        ylb = CDbl(gridmet.ymin)
        xub = CDbl(gridmet.xmax)
        yub = CDbl(gridmet.ymax)
        xstep = CDbl(gridmet.xstep)
        ystep = CDbl(gridmet.ystep)
        boxwidth = CDbl(gridmet.boxwidth)
        boxheight = CDbl(gridmet.boxheight)
        xrange = xub - xlb
        yrange = yub - ylb
        xscale = boxwidth / xrange
        yscale = boxheight / yrange

        ret.head = String.Format("<gg:{0},{1},{2},{3},-1>W`0.01`", Str(xlb * xscale - 0.2), Str(ylb * yscale - 0.2), Str(boxwidth + 0.3), Str(boxheight + 0.3))
        ret1 = ""

        i = xlb
        While (xstep >= 0# And i <= xub) Or (xstep < 0# And i >= xub)
            ret1 = ret1 & grLine(i * xscale, ylb * yscale, i * xscale, yub * yscale)
            i = i + xstep
        End While

        j = ylb
        While (ystep >= 0# And j <= yub) Or (ystep < 0# And j >= yub)
            ret1 = ret1 & grLine(xlb * xscale, j * yscale, xub * xscale, j * yscale)
            j = j + ystep
        End While

        ret.grid = ret1
        ret.tail = "<\gg>"
        ret.xscl = xscale
        ret.yscl = yscale

        Return ret

    End Function

    ''' <summary>
    ''' Builds a cumulative-frequency graph: a labelled grid over the x range shifted by offset,
    ''' plus an S-shaped curve rising from 0 at offset to yMax at offset + n, where n = xmax - xmin.
    ''' gridmet is ByRef, so the shift is undone after DoGrid to leave the caller's metric as it
    ''' was. CumFreqV holds 101 entries, so n above 100 throws IndexOutOfRangeException.
    ''' </summary>
    Sub DoCumFreq(ByRef gridmet As GridMetric, ByRef CumFreq As CumFreqGraph, Optional offset As Integer = 0)

        Dim Phi, CumFreqV(100) As Double
        Dim pmax As Integer

        Dim xscale, yscale As Double
        Dim cf As String
        Dim i, n As Integer
        Dim ginfo As GridInfo

        pmax = CumFreq.yMax
        n = gridmet.xmax - gridmet.xmin

        xscale = gridmet.boxwidth / (gridmet.xmax - gridmet.xmin)
        yscale = gridmet.boxheight / (gridmet.ymax - gridmet.ymin)

        gridmet.xmax += offset
        gridmet.xmin += offset

        ' x labels fall every 5 steps when the range is over 50 wide and every 10 otherwise; y
        ' labels fall every 5 steps.
        ginfo = DoGrid(gridmet, If(gridmet.xmax - gridmet.xmin > 50, 5, 10), 5)
        gridmet.xmax -= offset
        gridmet.xmin -= offset

        cf = "W`0.03`"

        ' The curve starts at (offset, 0). xscale was taken before the shift, which does not
        ' change the range width.
        cf &= grMoveTo(offset * xscale, 0.0)
        For i = 1 To n

            ' Phi passes i/n through a power of skew. With skewLR the power applies to i/n,
            ' otherwise to 1 - i/n, which bends the curve the other way. skew 1 gives Phi = i/n
            ' either way.
            If CumFreq.skewLR Then
                Phi = (i / n) ^ CumFreq.skew
            Else
                Phi = 1 - (1 - i / n) ^ CumFreq.skew
            End If

            ' (1 - cos(π·Phi))/2 rises from 0 to 1 as Phi goes from 0 to 1, and is scaled to pmax.
            CumFreqV(i) = (1 - Math.Cos(Phi * Math.PI)) * 0.5 * pmax
            cf &= grLineTo((i + offset) * xscale, CumFreqV(i) * yscale)

            ' Each quartile is the first i whose value is strictly above its threshold while the
            ' previous value, with CumFreqV(0) = 0, is strictly below. Example with skew 1, n=40,
            ' pmax=100: 25 is passed once i/40 > 1/3, first at i=14, and 75 at i=27, so
            ' LQ=14+offset, UQ=27+offset and IQR=13. A value exactly on a threshold passes neither
            ' strict test, so that quartile keeps its earlier value.
            If CumFreqV(i) > pmax * 0.25 And CumFreqV(i - 1) < pmax * 0.25 Then
                CumFreq.LQ = i + offset
            End If

            If CumFreqV(i) > pmax * 0.5 And CumFreqV(i - 1) < pmax * 0.5 Then
                CumFreq.Median = i + offset
            End If

            If CumFreqV(i) > pmax * 0.75 And CumFreqV(i - 1) < pmax * 0.75 Then
                CumFreq.UQ = i + offset
            End If

        Next

        ' Both quartiles include offset, so it cancels in IQR.
        CumFreq.IQR = CumFreq.UQ - CumFreq.LQ

        cf &= grStroke()

        ' curve holds the grid plus the stroked curve inside the <gg> block; blankgrid holds the
        ' same grid with no curve.
        CumFreq.curve = ginfo.head & ginfo.grid & cf & ginfo.tail
        CumFreq.blankgrid = ginfo.head & ginfo.grid & ginfo.tail

    End Sub

    ''' <summary>
    ''' Draws table rules. Each vertical line is shifted right by a boost that shrinks linearly to 0
    ''' at xub, so the first column is widened by col1boost and the rest share what is left. The
    ''' line at xlb gets no boost, since boost starts at 0. Example: xlb=0, xub=5, col1boost=1 gives
    ''' lines at 0, 2, 2.75, 3.5, 4.25 and 5, so the first column is 2 wide and the others 0.75.
    ''' </summary>
    Function DoTable(ByRef gridmet As GridMetric) As GridInfo

        Dim ret As GridInfo
        Dim xlb, xub, ylb, yub, xstep, ystep, xrange, yrange As Double
        Dim xscale, yscale, boxwidth, boxheight As Double
        Dim ret1 As String
        Dim i, j, col1boost As Double

        xlb = CDbl(gridmet.xmin)
        ylb = CDbl(gridmet.ymin)
        xub = CDbl(gridmet.xmax)
        yub = CDbl(gridmet.ymax)
        xstep = CDbl(gridmet.xstep)
        ystep = CDbl(gridmet.ystep)
        boxwidth = CDbl(gridmet.boxwidth)
        boxheight = CDbl(gridmet.boxheight)
        col1boost = CDbl(gridmet.col1boost)
        xrange = xub - xlb
        yrange = yub - ylb
        xscale = boxwidth / xrange
        yscale = boxheight / yrange

        ret.head = String.Format("<gg:{0},{1},{2},{3},-1>W`0.01`", Str(xlb * xscale - 0.2), Str(ylb * yscale - 0.2), Str(boxwidth + 0.3), Str(boxheight + 0.3))
        ret1 = ""
        Dim boost As Double

        i = xlb
        While (xstep >= 0# And i <= xub) Or (xstep < 0 And i >= xub)
            If i > xlb Then
                boost = col1boost * (xub - i) / (xub - 1)
            End If
            ret1 = ret1 & grLine((i + boost) * xscale, ylb * yscale, (i + boost) * xscale, (yub) * yscale)
            i = i + xstep
        End While

        j = ylb
        While (ystep >= 0# And j <= yub) Or (ystep < 0# And j >= yub)
            ret1 = ret1 & grLine((xlb) * xscale, (j) * yscale, (xub) * xscale, j * yscale)
            j = j + ystep
        End While

        ret.grid = ret1
        ret.tail = "<\gg>"
        ret.xscl = xscale
        ret.yscl = yscale

        Return ret

    End Function

    ''' <summary>
    ''' Draws only the inner lines of a lattice, leaving a one-unit margin on every side. Verticals
    ''' run from xlb+1 to xub-1 across ylb+1..yub-1, and horizontals likewise. With diagflag each
    ''' inner cell gets a diagonal from its lower-left to its upper-right corner; those loops step
    ''' by 1 whatever xstep is.
    ''' </summary>
    Function DoLatticeMult(ByRef gridmet As GridMetric, diagflag As Boolean) As GridInfo

        Dim ret As GridInfo
        Dim xlb, xub, ylb, yub, xstep, ystep, xrange, yrange As Double
        Dim xscale, yscale, boxwidth, boxheight As Double
        Dim ret1 As String
        Dim i, j As Double

        xlb = CDbl(gridmet.xmin)
        ylb = CDbl(gridmet.ymin)
        xub = CDbl(gridmet.xmax)
        yub = CDbl(gridmet.ymax)
        xstep = CDbl(gridmet.xstep)
        ystep = CDbl(gridmet.ystep)
        boxwidth = CDbl(gridmet.boxwidth)
        boxheight = CDbl(gridmet.boxheight)
        xrange = xub - xlb
        yrange = yub - ylb
        xscale = boxwidth / xrange
        yscale = boxheight / yrange

        ret.head = String.Format("<gg:{0},{1},{2},{3},-1>W`0.01`", Str(xlb * xscale - 0.2), Str(ylb * yscale - 0.2), Str(boxwidth + 0.3), Str(boxheight + 0.3))
        ret1 = ""

        i = xlb + 1
        While (xstep >= 0# And i <= xub - 1) Or (xstep < 0# And i >= xub - 1)
            ret1 = ret1 & grLine(i * xscale, (ylb + 1) * yscale, i * xscale, (yub - 1) * yscale)
            i = i + xstep
        End While

        j = ylb + 1
        While (ystep >= 0# And j <= yub - 1) Or (ystep < 0# And j >= yub - 1)
            ret1 = ret1 & grLine((xlb + 1) * xscale, j * yscale, (xub - 1) * xscale, j * yscale)
            j = j + ystep
        End While

        If diagflag Then
            i = xlb + 1
            While i <= xub - 2
                j = ylb + 1
                While j <= yub - 2
                    ret1 = ret1 & grLine(i * xscale, j * yscale, (i + 1) * xscale, (j + 1) * yscale)
                    j = j + 1
                End While
                i = i + 1
            End While
        End If

        ret.grid = ret1
        ret.tail = "<\gg>"
        ret.xscl = xscale
        ret.yscl = yscale

        Return ret

    End Function

    ''' <summary>
    ''' Like DoLatticeMult, but the free margin is only the left column and the top row. Verticals
    ''' run from xlb+1 to xub across ylb..yub-1; horizontals run from ylb to yub-1 across
    ''' xlb+1..xub.
    ''' </summary>
    Function DoGridMult(ByRef gridmet As GridMetric) As GridInfo

        Dim ret As GridInfo
        Dim xlb, xub, ylb, yub, xstep, ystep, xrange, yrange As Double
        Dim xscale, yscale, boxwidth, boxheight As Double
        Dim ret1 As String
        Dim i, j As Double

        xlb = CDbl(gridmet.xmin)
        ylb = CDbl(gridmet.ymin)
        xub = CDbl(gridmet.xmax)
        yub = CDbl(gridmet.ymax)
        xstep = CDbl(gridmet.xstep)
        ystep = CDbl(gridmet.ystep)
        boxwidth = CDbl(gridmet.boxwidth)
        boxheight = CDbl(gridmet.boxheight)
        xrange = xub - xlb
        yrange = yub - ylb
        xscale = boxwidth / xrange
        yscale = boxheight / yrange

        ret.head = String.Format("<gg:{0},{1},{2},{3},-1>W`0.01`", Str(xlb * xscale - 0.2), Str(ylb * yscale - 0.2), Str(boxwidth + 0.3), Str(boxheight + 0.3))
        ret1 = ""

        i = xlb + 1
        While (xstep >= 0# And i <= xub) Or (xstep < 0# And i >= xub)
            ret1 = ret1 & grLine(i * xscale, ylb * yscale, i * xscale, (yub - 1) * yscale)
            i = i + xstep
        End While

        j = ylb
        While (ystep >= 0# And j <= yub - 1) Or (ystep < 0# And j >= yub - 1)
            ret1 = ret1 & grLine((xlb + 1) * xscale, j * yscale, (xub) * xscale, j * yscale)
            j = j + ystep
        End While

        ret.grid = ret1
        ret.tail = "<\gg>"
        ret.xscl = xscale
        ret.yscl = yscale

        Return ret

    End Function

    ''' <summary>
    ''' Writes t(i, j) into cells counted from 0: column i, and row j from the top, so j=0 sits at y
    ''' = yub - 0.5. The boost is DoTable's shift taken near the column centre and halved for column
    ''' 0, which puts each text near the middle of its widened cell. With col1boost=1 and xub=5,
    ''' column 0's text lands at x=1, the middle of 0..2. t needs at least xub columns and yub rows.
    ''' shr wraps each entry in &lt;shrink&gt; markers.
    ''' </summary>
    Function DoTableText(gridmet As GridMetric, ByVal t(,) As String, Optional shr As Boolean = False) As String
        Dim ret As String
        Dim xscale, yscale, xrange, yrange As Double
        Dim xlb, xub, ylb, yub As Double
        Dim boxwidth, boxheight As Double
        Dim col1boost As Double
        Dim i, j As Integer
        Dim boost As Double
        xlb = CDbl(gridmet.xmin)
        ylb = CDbl(gridmet.ymin)
        xub = CDbl(gridmet.xmax)
        yub = CDbl(gridmet.ymax)
        boxwidth = CDbl(gridmet.boxwidth)
        boxheight = CDbl(gridmet.boxheight)
        col1boost = CDbl(gridmet.col1boost)
        xrange = xub - xlb
        yrange = yub - ylb
        xscale = boxwidth / xrange
        yscale = boxheight / yrange
        ret = ""
        For i = 0 To xub - 1
            boost = col1boost * (xub - (i + 0.5)) / (xub - 0.5)
            If i = 0 Then boost = boost * 0.5
            For j = 0 To yub - 1
                ret = ret & grText((i + 0.5 + boost) * xscale, (yub - j - 0.5) * yscale, (If(shr, "<shrink>", "") & t(i, j) & If(shr, "<\shrink>", "")))
            Next
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Fills cells as DoTableText does, but with no column boost. In diagonal mode, each cell for
    ''' which Between(i, 1, xub-2) and Between(j, 1, yub-2) hold shows a two-digit value split
    ''' across its diagonal. The value gets a leading 0 and is cut to its last two characters: tens
    ''' at the upper-left quarter, units at the lower-right. Example: '7' becomes '07', so 0 goes at
    ''' i+0.25 and 7 at i+0.75.
    ''' </summary>
    Function DoMultGridText(gridmet As GridMetric, ByVal t(,) As String, Optional shr As Boolean = False, Optional diag As Boolean = False,
                           Optional dec1 As Integer = -1, Optional dec2 As Integer = -1) As String
        Dim ret As String
        Dim xscale, yscale, xrange, yrange As Double
        Dim xlb, xub, ylb, yub As Double
        Dim boxwidth, boxheight As Double
        Dim i, j As Integer
        Dim u As String
        xlb = CDbl(gridmet.xmin)
        ylb = CDbl(gridmet.ymin)
        xub = CDbl(gridmet.xmax)
        yub = CDbl(gridmet.ymax)
        boxwidth = CDbl(gridmet.boxwidth)
        boxheight = CDbl(gridmet.boxheight)
        xrange = xub - xlb
        yrange = yub - ylb
        xscale = boxwidth / xrange
        yscale = boxheight / yrange
        ret = ""
        For i = 0 To xub - 1
            For j = 0 To yub - 1
                If diag And Between(i, 1, xub - 2) And Between(j, 1, yub - 2) Then
                    u = Right("0" & t(i, j), 2)
                    ret = ret & grText((i + 0.25) * xscale, (yub - j - 0.25) * yscale, Left(u, 1))
                    ret = ret & grText((i + 0.75) * xscale, (yub - j - 0.75) * yscale, Right(u, 1))
                Else
                    ret = ret & grText((i + 0.5) * xscale, (yub - j - 0.5) * yscale, (If(shr, "<shrink>", "") & t(i, j) & If(shr, "<\shrink>", "")))
                End If
            Next
        Next
        ' dec1 and dec2 place MathSet.DecimalSeparator. dec1 counts columns left from the last
        ' inner column along the top row; dec2 counts rows up the right column. In diagonal mode
        ' their sum places a separator along the bottom row, moving up the left column once the
        ' sum exceeds the xub - 2 inner columns.
        If dec1 > 0 Then
            ret = ret & grText((xub - 1 - dec1) * xscale, (yub - 0.5 + 0.15) * yscale, MathSet.DecimalSeparator)
        End If
        If dec2 > 0 Then
            ret = ret & grText((xub - 0.5) * xscale, (dec2 + 1.15) * yscale, MathSet.DecimalSeparator)
        End If
        If diag And (dec1 + dec2) > 0 Then
            If (dec1 + dec2) <= xub - 2 Then
                ret = ret & grText((xub - 1 - (dec1 + dec2)) * xscale, (0.65) * yscale, MathSet.DecimalSeparator)
            Else
                ret = ret & grText(0.5 * xscale, (dec1 + dec2 - (xub - 2) + 1.15) * yscale, MathSet.DecimalSeparator)
            End If
        End If

        Return ret
    End Function

#End Region

#Region "Functions for transformations"

    ''' <summary>
    ''' Applies mat's 2x2 part to both endpoints and adds xshift and yshift; mat.x0 and mat.y0 are
    ''' not used here. Example: m1=0, m2=-1, m3=1, m4=0 turns (1,0) into (0,1), a quarter-turn
    ''' anticlockwise.
    ''' </summary>
    Function DoTransform(ByRef l1 As LineSegment, ByRef mat As TransformMat, Optional ByRef xshift As Single = 0.0, Optional ByRef yshift As Single = 0.0) As LineSegment
        Dim t As LineSegment
        t.xA = l1.xA * mat.m1 + l1.yA * mat.m2 + xshift
        t.yA = l1.xA * mat.m3 + l1.yA * mat.m4 + yshift
        t.xB = l1.xB * mat.m1 + l1.yB * mat.m2 + xshift
        t.yB = l1.xB * mat.m3 + l1.yB * mat.m4 + yshift
        Return t
    End Function

    ''' <summary>
    ''' Applies mat about the point (xshift, yshift) instead of the origin. Each vertex is moved so
    ''' that point sits at the origin, multiplied, then moved back. Example: the same quarter-turn
    ''' about (1,1) takes (2,1) to (1,2). No return type is declared, so the new Single(,) comes
    ''' back as Object; the input array is not changed.
    ''' </summary>
    Function DoTransform2(ByRef p As Single(,), ByRef mat As TransMat, Optional ByRef xshift As Single = 0.0, Optional ByRef yshift As Single = 0.0)
        Dim pc(UBound(p), 1) As Single
        Dim i As Integer
        For i = 0 To UBound(p)
            pc(i, 0) = (p(i, 0) - xshift) * mat.m1 _
                + (p(i, 1) - yshift) * mat.m2 + xshift
            pc(i, 1) = (p(i, 0) - xshift) * mat.m3 _
                + (p(i, 1) - yshift) * mat.m4 + yshift
        Next
        Return pc
    End Function

    ''' <summary>
    ''' Returns the smallest box holding every vertex of l1 and l2 and the point (xc, yc). That
    ''' point seeds the bounds, so it is always inside. l2 is read over l1's row range, so it needs
    ''' at least as many rows as l1.
    ''' </summary>
    Function DoBoundingBox(ByRef l1 As Single(,), ByRef l2 As Single(,), ByRef xc As Single, ByRef yc As Single) As BoundingBox
        Dim i As Integer
        Dim xlb, ylb, xub, yub As Single
        xlb = xc
        ylb = yc
        xub = xc
        yub = yc
        For i = 0 To UBound(l1)
            If l1(i, 0) < xlb Then xlb = l1(i, 0)
            If l1(i, 1) < ylb Then ylb = l1(i, 1)
            If l1(i, 0) > xub Then xub = l1(i, 0)
            If l1(i, 1) > yub Then yub = l1(i, 1)
            If l2(i, 0) < xlb Then xlb = l2(i, 0)
            If l2(i, 1) < ylb Then ylb = l2(i, 1)
            If l2(i, 0) > xub Then xub = l2(i, 0)
            If l2(i, 1) > yub Then yub = l2(i, 1)
        Next
        DoBoundingBox.xl = xlb
        DoBoundingBox.yl = ylb
        DoBoundingBox.xu = xub
        DoBoundingBox.yu = yub
    End Function

    ''' <summary>
    ''' Picks a random translation for mat that keeps the B endpoints of both segments inside -9..9.
    ''' Bounds start inverted at ±100, so the first comparisons replace them for coordinates within
    ''' that range. Ran then gets -9 minus the lowest value up to 9 minus the highest. Example: B
    ''' x-values 2 and 5 give -11..4, and any shift from that interval keeps both within -9..9. A
    ''' spread over 18 makes the lower end exceed the upper.
    ''' </summary>
    Sub SetShift(ByRef l1 As LineSegment, ByRef l2 As LineSegment, ByRef mat As TransformMat)
        Dim xupperlimit, xlowerlimit, yupperlimit, ylowerlimit As Double
        xupperlimit = -100
        xlowerlimit = 100
        yupperlimit = -100
        ylowerlimit = 100
        If l1.xB > xupperlimit Then xupperlimit = l1.xB
        If l2.xB > xupperlimit Then xupperlimit = l2.xB
        If l1.xB < xlowerlimit Then xlowerlimit = l1.xB
        If l2.xB < xlowerlimit Then xlowerlimit = l2.xB
        If l1.yB > yupperlimit Then yupperlimit = l1.yB
        If l2.yB > yupperlimit Then yupperlimit = l2.yB
        If l1.yB < ylowerlimit Then ylowerlimit = l1.yB
        If l2.yB < ylowerlimit Then ylowerlimit = l2.yB
        mat.x0 = Ran(-9 - xlowerlimit, 9 - xupperlimit)
        mat.y0 = Ran(-9 - ylowerlimit, 9 - yupperlimit)
    End Sub

#End Region

End Module
