' Builds a set of transformation questions on a 10 by 10 coordinate grid, one per question slot
' from 1 to qsect. For each slot it picks one of four small base shapes, randomly mirrors or
' transposes it, then applies the rotation, translation, reflection or enlargement chosen by wr,
' computing the image pic2 from pic. The original, the image and any centre are then shifted by
' one common offset, drawn against their combined bounding box, so that they land on the grid.
' Finally it either asks the student to carry out the transformation on the drawn shape, or, for
' some wr values, shows both shapes and asks which transformation maps one onto the other, writing
' text or drawings into q and an.
Partial Module MathSet

    Sub transformations2()

        Dim pic(0, 0) As Single, i As Integer, k As Integer, D As Single, pair() As String
        Dim pic2(0, 0) As Single, mx As Integer, trans As TransMat
        Dim j As Integer, n As Integer, m As Integer, m1 As Integer, m2 As Integer, p As Integer, r As Integer
        Dim a2 As Boolean, ques As String, ques2 As String
        Dim ans As String, ans2 As String
        Dim ug As GridInfo, gm As GridMetric
        Dim BB As BoundingBox

        ques = ""
        ans = ""
        ' define gridmetric for 10x10 gridbox
        gm.xmin = -5 : gm.ymin = -5
        gm.xmax = 5 : gm.ymax = 5
        gm.xstep = 1 : gm.ystep = 1
        gm.boxwidth = 7 : gm.boxheight = 7

        q(qq, 0) = "Transform the following shapes:"
        For j = 1 To qsect
            a2 = False
            GetQ(j)
            ques2 = "" : ans2 = ""

            ug = DoGrid(gm, 1, 1)

            ' Each base shape fits inside x from 0 to 1 and y from 0 to 2, with one row per
            ' vertex, column 0 as x and column 1 as y. Case 1 relies on ReDim zeroing the array,
            ' which gives the triangle (0,0), (0,2), (1,0).
            Select Case CInt(GD1("ran1-4"))
                Case 1
                    ReDim pic(2, 1) : pic(1, 1) = 2 : pic(2, 0) = 1
                Case 2
                    pic = New Single(5, 1) {{0, 0}, {0, 2}, {1, 2}, {1, 1}, {0.1, 1}, {0.1, 0}}
                Case 3
                    pic = New Single(4, 1) {{0, 0}, {0, 2}, {1, 1}, {0.1, 1}, {0.1, 0}}
                Case 4
                    pic = New Single(5, 1) {{0, 0}, {0, 2}, {1, 2}, {1, 1.5}, {0.5, 1.5}, {0.5, 0}}
            End Select

            mx = UBound(pic)
            ' n and m hold the shape's x and y extent, and are used below as the range for picking
            ' a centre near the shape. The axis swap exchanges them.
            n = 1 : m = 2

            ' jumble stuff around
            k = GD1("ran1-8") - 1

            ' Each bit of k picks an independent move that keeps the shape in its box: bit 1
            ' mirrors x about 0.5, bit 2 mirrors y about 1, and bit 4 swaps the axes. For k = 5,
            ' the vertex (0.1, 1) becomes (0.9, 1) and then (1, 0.9), with n = 2 and m = 1.
            If (k And 1) Then
                For i = 0 To mx
                    pic(i, 0) = 1 - pic(i, 0)
                Next i
            End If
            If (k And 2) Then
                For i = 0 To mx
                    pic(i, 1) = 2 - pic(i, 1)
                Next i
            End If
            If (k And 4) Then
                n = 2 : m = 1
                For i = 0 To mx
                    D = pic(i, 0)
                    pic(i, 0) = pic(i, 1)
                    pic(i, 1) = D
                Next i
            End If

            ' These wr values show both shapes and ask for the transformation to be named. The
            ' other values show only the original and ask for the image.
            If wr = 3 Or wr = 4 Or wr = 8 Or wr = 16 Or wr = 17 Or wr = 26 Then
                a2 = True
            End If

            If wr = 1 Or wr = 3 Then
                trans = Mat180
                ques = "<cr>Rotate 180<#degree> about "
                ans = "Rotation of 180<#degree> about "
            End If
            If wr = 2 Or wr = 4 Then
                If Flip0101() Then
                    trans = Mat90
                    ques = "<cr>Rotate 90<#degree> anticlockwise about "
                    ans = "Rotation of 90<#degree> anticlockwise about "
                Else
                    trans = Mat270
                    ques = "<cr>Rotate 90<#degree> clockwise about "
                    ans = "Rotation of 90<#degree> clockwise about "
                End If
            End If

            If wr >= 1 And wr <= 4 Then
                m1 = Ran(-1, n + 1) : m2 = Ran(-1, m + 1)
                pic2 = DoTransform2(pic, trans, m1, m2)
                BB = DoBoundingBox(pic, pic2, m1, m2)
                ' The offset is bounded by the combined box so that every point stays on the grid.
                ' With BB.xl = -1 and BB.xu = 3 the bounds are 1 and 7, so a p between them lies
                ' from -4 to 2, and the box then spans at most -5 to 5.
                p = Ran(-BB.xl, 10 - BB.xu) - 5
                r = Ran(-BB.yl, 10 - BB.yu) - 5
                ' The printed centre gets the same offset as the shapes, so it agrees with the
                ' drawing.
                ques = ques + Coords2(NumericExtensions.f(m1 + p), NumericExtensions.f(m2 + r), True)
                ans = ans + Coords2(NumericExtensions.f(m1 + p), NumericExtensions.f(m2 + r), True)
                For i = 0 To mx
                    pic(i, 0) += p : pic(i, 1) += r
                    pic2(i, 0) += p : pic2(i, 1) += r
                Next i
            End If

            If wr = 6 Or wr = 8 Then
                ques = "<cr>Translate by "
                ans = "Translation of "
                pic2 = DoTransform2(pic, MatIdentity, 0, 0)
                ' Draws again until the vector is non-zero, since a zero translation would leave
                ' the image on top of the original. Each component is the pair value minus 5.
                Do
                    pair = GD("pair0-10")
                    m1 = Int(pair(0) - 5)
                    m2 = Int(pair(1) - 5)
                Loop While (Not (m1 <> 0 Or m2 <> 0))
                For i = 0 To mx
                    pic2(i, 0) += m1 : pic2(i, 1) += m2
                Next i
                ' The box is taken after the image has moved, so the shared offset keeps both the
                ' original and the translated copy inside the grid.
                BB = DoBoundingBox(pic, pic2, 0, 0)
                p = Ran(-BB.xl, 10 - BB.xu) - 5
                r = Ran(-BB.yl, 10 - BB.yu) - 5
                ques = ques + printVector2(NumericExtensions.f(m1), NumericExtensions.f(m2))
                ans = ans + printVector2(NumericExtensions.f(m1), NumericExtensions.f(m2))
                For i = 0 To mx
                    pic(i, 0) += p : pic(i, 1) += r
                    pic2(i, 0) += p : pic2(i, 1) += r
                Next i
            End If

            If wr = 11 Or wr = 16 Then
                ques = "<cr>Reflect in "
                ans = "Reflection in "
                ' The mirror lines pass through the origin, so the shape is placed on the grid
                ' first and the transform is applied afterwards with a zero offset.
                BB = DoBoundingBox(pic, pic, 0, 0)
                p = Ran(-BB.xl, 10 - BB.xu) - 5
                r = Ran(-BB.yl, 10 - BB.yu) - 5
                For i = 0 To mx
                    pic(i, 0) += p : pic(i, 1) += r
                Next i

                If Flip0101() Then
                    trans = MatRefl0
                    ques = ques + "<y> = 0"
                    ans = ans + "<y> = 0"
                Else
                    trans = MatRefl90
                    ques = ques + "<x> = 0"
                    ans = ans + "<x> = 0"
                End If
                pic2 = DoTransform2(pic, trans, 0, 0)
            End If

            If wr = 12 Or wr = 17 Then
                ques = "<cr>Reflect in "
                ans = "Reflection in "
                ' As with the axis reflections, the shape is positioned before reflecting, because
                ' y = x and y = -x are fixed lines through the origin.
                BB = DoBoundingBox(pic, pic, 0, 0)
                p = Ran(-BB.xl, 10 - BB.xu) - 5
                r = Ran(-BB.yl, 10 - BB.yu) - 5
                For i = 0 To mx
                    pic(i, 0) += p : pic(i, 1) += r
                Next i

                If Flip0101() Then
                    trans = MatRefl45
                    ques = ques + "<y> = <x>"
                    ans = ans + "<y> = <x>"
                Else
                    trans = MatRefl135
                    ques = ques + "<y> = <#minus><x>"
                    ans = ans + "<y> = <#minus><x>"
                End If
                pic2 = DoTransform2(pic, trans, 0, 0)
            End If

            If wr = 21 Or wr = 26 Then
                k = GD1("ran1-3")
                If k = 1 Then
                    trans = MatEnlarge2
                    ques = "<cr>Enlarge with scale factor 2, centre "
                    ans = "Enlargement with scale factor 2, centre "
                End If
                If k = 2 Then
                    trans = MatEnlarge3
                    ques = "<cr>Enlarge with scale factor 3, centre "
                    ans = "Enlargement with scale factor 3, centre "
                End If
                If k = 3 Then
                    trans = MatEnlarge4
                    ques = "<cr>Enlarge with scale factor 4, centre "
                    ans = "Enlargement with scale factor 4, centre "
                End If

                ' Enlargement can make the image larger than the grid, so centres are drawn again
                ' until the combined box spans under 10 units each way. This also keeps the range
                ' for p and r non-empty.
                Do
                    m1 = Ran(-1, n + 1) : m2 = Ran(-1, m + 1)
                    pic2 = DoTransform2(pic, trans, m1, m2)
                    BB = DoBoundingBox(pic, pic2, m1, m2)
                Loop Until (BB.xu - BB.xl < 10 And BB.yu - BB.yl < 10)

                p = Ran(-BB.xl, 10 - BB.xu) - 5
                r = Ran(-BB.yl, 10 - BB.yu) - 5

                ques = ques + Coords2(NumericExtensions.f(m1 + p), NumericExtensions.f(m2 + r), True)
                ans = ans + Coords2(NumericExtensions.f(m1 + p), NumericExtensions.f(m2 + r), True)
                For i = 0 To mx
                    pic(i, 0) += p : pic(i, 1) += r
                    pic2(i, 0) += p : pic2(i, 1) += r
                Next i
            End If


            ' In naming mode the heading is replaced and the answer is only the description text.
            ' For wr = 26 the enlarged image is emitted before the original, as it is for wr = 21
            ' in the other branch.
            If a2 Then
                q(qq, 0) = "What transformation moves the grey shape onto the black shape?"
                If (wr = 26) Then
                    ques2 += DoPolygon(gm, pic2, mpRectMode.mpRectFill) + grShadeGrey + DoPolygon(gm, pic, mpRectMode.mpRectFill) + grShadeBlack
                Else
                    ques2 += grShadeGrey + DoPolygon(gm, pic, mpRectMode.mpRectFill) + grShadeBlack + DoPolygon(gm, pic2, mpRectMode.mpRectFill)
                End If

                q(qq, j) = ug.head + ques2 + ug.grid + ug.tail + AnsSpace(mpAnswerOptions.mp2lineLong, True)
                an(qq, j) = ans
            Else
                ques2 += DoPolygon(gm, pic, mpRectMode.mpRectFill)
                If wr = 21 Then
                    ans2 += DoPolygon(gm, pic2, mpRectMode.mpRectFill) + grShadeGrey + DoPolygon(gm, pic, mpRectMode.mpRectFill) + grShadeBlack
                Else
                    ans2 += grShadeGrey + DoPolygon(gm, pic, mpRectMode.mpRectFill) + grShadeBlack + DoPolygon(gm, pic2, mpRectMode.mpRectFill)
                End If
                ' In perform mode the question shows the original and appends the instruction. The
                ' answer emits the grey shade token before the original and the black one before
                ' the image.
                q(qq, j) = ug.head + ques2 + ug.grid + ug.tail + ques
                an(qq, j) = ug.head + ans2 + ug.grid + ug.tail
            End If
        Next j


    End Sub
End Module
