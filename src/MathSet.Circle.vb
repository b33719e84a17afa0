' Builds circle-geometry questions, one for each index from 1 to qsect, each made of a question
' sentence, a drawn figure and an answer. For each index GetQ is called first, then wr selects one
' of seven figure types (11 to 17): radius triangle, angles on one arc, centre against
' circumference, semicircle, tangent and chord, radius and tangent, and cyclic quadrilateral. A
' branch draws a unit circle into P with ModGraphics calls and takes header and trailer text from
' DoBlankGrid. It then shifts the point angles by Ran(-10, 10), so the printed numbers need not
' match the drawing, and builds Prop and Ans. Results are written to q and an at row qq.
Option Strict Off
Option Explicit On

Partial Module MathSet
	
	
    ''' <summary>
    ''' Each point on the circle is held as an angle in degrees (AO, BO, CO, [DO]); the sums and
    ''' differences of these angles give the central and inscribed angles asked about.
    ''' </summary>
    Sub circle1()
        Dim I As Integer
        Dim P As String
        Dim AO, BO, CO, [DO] As Double
        Dim Grid As ModGraphics.GridMetric
        Dim Crcl As ModGraphics.GridInfo
        Dim Prop As String
        Dim Ans As String

        ' Initialised once, before the loop, so the concatenation at the end always has defined
        ' strings for the first index.
        Prop = ""
        Ans = ""
        P = ""
        Crcl.head = ""
        Crcl.tail = ""
        For I = 1 To qsect
            ' GetQ runs before the branches because wr, which picks the figure type, is tested
            ' right after it.
            GetQ(I)
            'Grid For Questions
            Grid.boxwidth = 7
            Grid.boxheight = 7
            ' The unit circle plus a margin of 0.4 on each side leaves room for labels drawn at
            ' radius 1.1.
            Grid.xmin = -1.4
            Grid.xmax = 1.4
            Grid.ymin = -1.4
            Grid.ymax = 1.4
            If wr = 11 Then
                'aoc etc
                '================================================================

                '            |     |     |             |
                'xmin  AO   AP
                '        |     |     |O            |  xmax|
                'B    |  BP |     |     |             |
                '        |     |     |             |
                '        |     |     |             |

                P = ModGraphics.DoCircle(Grid, 0, 0, 1)

                ' A circle of radius 0.01 at the origin is small enough to mark the centre as a
                ' dot.
                P = P + ModGraphics.DoCircle(Grid, 0, 0, 0.01)
                AO = ModNumeric.Ran(0, 359)
                ' B follows A by 25 to 155 degrees, so angle AOB stays between 25 and 155 and the
                ' triangle is never flat.
                BO = AO + ModNumeric.Ran(25, 155)
                P = P + ModGraphics.CTRadius(Grid, AO) + ModGraphics.CTRadius(Grid, BO) + ModGraphics.CTChord(Grid, AO, BO)
                ' O is labelled in the direction opposite the bisector of A and B, which is
                ' outside angle AOB.
                P = P & ModGraphics.CTOrigin(Grid, (AO + BO) * 0.5 + 180, "O") & ModGraphics.CTLabel(Grid, AO, "A", 1.1) & ModGraphics.CTLabel(Grid, BO, "B", 1.1)
                ' DoBlankGrid runs after the drawing but before the angles are shifted, so the
                ' figure uses the unshifted angles.
                Crcl = ModGraphics.DoBlankGrid(Grid)
                AO = AO + ModNumeric.Ran(-10, 10)
                BO = BO + ModNumeric.Ran(-10, 10)
                If GD1("50-50b") Then
                    Prop = "If <#angle>AOB = " & (BO - AO) & "<#degree>" & ", find <#angle>" & ModNumeric.Flip("ABO", "BAO") & "."
                    ' Triangle AOB is isosceles because OA and OB are radii, so each base angle is
                    ' 90 minus half of AOB. There is no even rounding here, so AOB = 101 gives
                    ' 39.5.
                    Ans = 90 - (BO - AO) * 0.5 & Deg
                Else
                    Prop = "If <#angle>" & ModNumeric.Flip("ABO", "BAO") & Eq & (90 - (BO - AO) * 0.5) & "<#degree>, find <#angle>" & "AOB."
                    Ans = BO - AO & Deg
                End If
            End If
            If wr = 12 Then
                'Grid Circle
                '================================================================

                '            |     |     |             |
                'xmin  AO   AP  CO  CP
                '        |     |     |O            |  xmax|
                'B    |  BP |     |     |             |
                '        |     |     |  DO   |
                '        |     |     |  DP   |

                P = ModGraphics.DoCircle(Grid, 0, 0, 1)
                AO = ModNumeric.Ran(0, 359)
                BO = AO + ModNumeric.Ran(25, 155)
                CO = BO + ModNumeric.Ran(25, 90)
                ' D is placed 25 to 90 degrees before A going round, so D lies on the arc from C
                ' back to A and [DO] - CO stays positive.
                [DO] = AO + 360 - ModNumeric.Ran(25, 90)
                P = P + ModGraphics.CTChord(Grid, AO, CO) + ModGraphics.CTChord(Grid, AO, [DO]) + ModGraphics.CTChord(Grid, BO, CO) + ModGraphics.CTChord(Grid, BO, [DO])
                P = P & ModGraphics.CTLabel(Grid, AO, "A", 1.1) & ModGraphics.CTLabel(Grid, BO, "B", 1.1) & ModGraphics.CTLabel(Grid, CO, "C", 1.1) & ModGraphics.CTLabel(Grid, [DO], "D", 1.1)
                Crcl = ModGraphics.DoBlankGrid(Grid)
                ' Int(x / 2) * 2 rounds down to an even number, so the halves used below are whole
                ' degrees; for example 123 - 4 = 119 gives Int(59.5) * 2 = 118.
                AO = Int((AO + ModNumeric.Ran(-10, 10)) / 2) * 2
                BO = Int((BO + ModNumeric.Ran(-10, 10)) / 2) * 2
                CO = Int((CO + ModNumeric.Ran(-10, 10)) / 2) * 2
                [DO] = Int(([DO] + ModNumeric.Ran(-10, 10)) / 2) * 2
                If GD1("50-50b") Then
                    ' ACB and ADB both stand on arc AB, so each is half the central angle BO - AO;
                    ' with BO - AO = 100 both are 50.
                    Prop = "If <#angle>ACB = " & (BO - AO) / 2 & "<#degree>" & ", find <#angle>ADB."
                    Ans = (BO - AO) / 2 & Deg
                Else
                    ' CAD and CBD both stand on arc CD, so both equal half of [DO] - CO.
                    Prop = "If <#angle>CAD = " & ([DO] - CO) / 2 & "<#degree>" & ", find <#angle>CBD."
                    Ans = ([DO] - CO) / 2 & Deg
                End If
            End If
            If wr = 13 Then
                'Grid Circle
                '================================================================

                '            |     |     |             |
                'xmin  BO   AP
                '        |     |     |O            |  xmax|
                'AO    |  BP |     |     |    CP       |
                '        |     |     |          CO   |
                '        |     |     |             |

                P = ModGraphics.DoCircle(Grid, 0, 0, 1)
                P = P + ModGraphics.DoCircle(Grid, 0, 0, 0.01)
                AO = ModNumeric.Ran(0, 359)
                BO = AO + ModNumeric.Ran(25, 155)
                ' C is 25 to 180 degrees past B, so C lies off the arc AB.
                CO = BO + ModNumeric.Ran(25, 180)
                P = P + ModGraphics.CTRadius(Grid, AO) + ModGraphics.CTRadius(Grid, BO)
                P = P + ModGraphics.CTChord(Grid, AO, CO) + ModGraphics.CTChord(Grid, BO, CO)
                P = P & ModGraphics.CTOrigin(Grid, (AO + BO) * 0.5 + 180, "O") & ModGraphics.CTLabel(Grid, AO, "A", 1.1) & ModGraphics.CTLabel(Grid, BO, "B", 1.1) & ModGraphics.CTLabel(Grid, CO, "C", 1.1)
                Crcl = ModGraphics.DoBlankGrid(Grid)
                AO = Int((AO + ModNumeric.Ran(-10, 10)) / 2) * 2
                BO = Int((BO + ModNumeric.Ran(-10, 10)) / 2) * 2
                CO = Int((CO + ModNumeric.Ran(-10, 10)) / 2) * 2
                If GD1("50-50b") Then
                    Prop = "If <#angle>AOB = " & (BO - AO) & "<#degree>" & ", find <#angle>ACB."
                    ' The angle at the centre is twice the angle at the circumference on the same
                    ' arc, so AOB = 100 gives ACB = 50.
                    Ans = (BO - AO) * 0.5 & Deg
                Else
                    Prop = "If <#angle>ACB = " & (BO - AO) * 0.5 & "<#degree>" & ", find <#angle>AOB."
                    Ans = (BO - AO) & Deg
                End If
            End If
            If wr = 14 Then
                'Grid Circle
                '================================================================

                '            |     |     |             |
                'xmin  BO   AP
                '        |     |     |O            |  xmax|
                'AO    |  BP |     |     |             |
                '        |     |     |          CO   |
                '        |     |     |             |

                P = ModGraphics.DoCircle(Grid, 0, 0, 1)
                P = P + ModGraphics.DoCircle(Grid, 0, 0, 0.01)
                AO = ModNumeric.Ran(0, 359)
                BO = AO + ModNumeric.Ran(25, 155)
                ' C is opposite A, so AC is a diameter.
                CO = AO + 180
                P = P + ModGraphics.CTChord(Grid, AO, BO) + ModGraphics.CTChord(Grid, BO, CO) + ModGraphics.CTChord(Grid, CO, AO)
                P = P & ModGraphics.CTOrigin(Grid, (AO + BO) * 0.5 + 180, "O") & ModGraphics.CTLabel(Grid, AO, "A", 1.1) & ModGraphics.CTLabel(Grid, BO, "B", 1.1) & ModGraphics.CTLabel(Grid, CO, "C", 1.1)
                Crcl = ModGraphics.DoBlankGrid(Grid)
                AO = Int((AO + ModNumeric.Ran(-10, 10)) / 2) * 2
                BO = Int((BO + ModNumeric.Ran(-10, 10)) / 2) * 2
                ' CO is recomputed from the shifted AO instead of being shifted on its own, so AC
                ' is still a diameter in the numbers.
                CO = AO + 180
                If GD1("50-50b") Then
                    Prop = "If <#angle>ACB = " & (BO - AO) * 0.5 & "<#degree>" & ", find <#angle>CAB."
                    ' ACB is half of BO - AO, and angle ABC in the semicircle is 90, so CAB = 90 -
                    ' ACB; BO - AO = 80 gives ACB = 40 and CAB = 50.
                    Ans = 90 - (BO - AO) * 0.5 & Deg
                Else
                    ' The angle in a semicircle needs no given value.
                    Prop = "Find <#angle>ABC."
                    Ans = "90" & Deg
                End If
            End If
            If wr = 15 Then
                'Grid Circle with tangent
                '================================================================

                '            |     |     |             |
                'xmin  AO   AP CO
                '        |     |     |O            |   BO |
                'E   PE    |  BP |     |     |             |
                '        |     |     |             |
                '        |     |     |             |

                P = ModGraphics.DoCircle(Grid, 0, 0, 1)
                AO = ModNumeric.Ran(0, 359)
                ' BO is first only an offset; CO is then drawn at least 25 degrees beyond it, and
                ' only after that is BO made absolute by adding AO.
                BO = ModNumeric.Ran(25, 255)
                CO = AO + ModNumeric.Ran(Int(BO) + 25, 335)
                BO = BO + AO
                ' The tangent at A, labelled D and E, and triangle ABC set up the alternate
                ' segment theorem.
                P = P + ModGraphics.CTTangent(Grid, AO) + ModGraphics.CTChord(Grid, AO, BO) + ModGraphics.CTChord(Grid, BO, CO) + ModGraphics.CTChord(Grid, CO, AO)
                P = P & ModGraphics.CTLabel(Grid, AO, "A", 1.1) & ModGraphics.CTLabel(Grid, BO, "B", 1.1) & ModGraphics.CTLabel(Grid, CO, "C", 1.1) & ModGraphics.CTTangentLabel(Grid, AO, "D", "E")
                Crcl = ModGraphics.DoBlankGrid(Grid)
                AO = Int((AO + ModNumeric.Ran(-10, 10)) / 2) * 2
                BO = Int((BO + ModNumeric.Ran(-10, 10)) / 2) * 2
                CO = Int((CO + ModNumeric.Ran(-10, 10)) / 2) * 2
                ' The four cases ask each tangent-chord angle from its inscribed angle and the
                ' reverse, so each pair of cases has the same answer.
                Select Case CInt(GD1("ran1-4"))
                    Case 1
                        ' B is on the arc from A to C, so ABC stands on the other arc of 360 - (CO
                        ' - AO) degrees; AO = 0 and CO = 240 give ABC = 60.
                        Prop = "If <#angle>ABC = " & 180 - (CO - AO) / 2 & "<#degree>" & ", find <#angle>CAE."
                        Ans = 180 - (CO - AO) / 2 & Deg
                    Case 2
                        Prop = "If <#angle>CAE = " & 180 - (CO - AO) / 2 & "<#degree>" & ", find <#angle>ABC."
                        Ans = 180 - (CO - AO) / 2 & Deg
                    Case 3
                        ' The angle between the tangent and chord AB equals ACB, half of BO - AO;
                        ' BO - AO = 100 gives 50.
                        Prop = "If <#angle>ACB = " & (BO - AO) / 2 & "<#degree>" & ", find <#angle>BAD."
                        Ans = (BO - AO) / 2 & Deg
                    Case 4
                        Prop = "If <#angle>BAD = " & (BO - AO) / 2 & "<#degree>" & ", find <#angle>ACB."
                        Ans = (BO - AO) / 2 & Deg
                End Select
            End If
            If wr = 16 Then
                'Grid Circle with tangent
                '================================================================

                '            |     |     |             |
                'xmin     |B           |   
                '            |  |      |O            |    |
                '            | |       |     |        |  xmax|
                '            |O|       |     |       A|
                '            | |       |     |        |
                '            |  |      |     |             |
                '            |C         |     |             |

                P = ModGraphics.DoCircle(Grid, 0, 0, 1)

                P = P + ModGraphics.DoCircle(Grid, 0, 0, 0.01)
                AO = ModNumeric.Ran(0, 359)
                ' A radius and the tangent at its end point are drawn together, so the asked angle
                ' is always 90.
                P = P + ModGraphics.CTRadius(Grid, AO) + ModGraphics.CTTangent(Grid, AO)
                ' O is labelled a quarter turn from A, away from the radius OA.
                P = P & ModGraphics.CTOrigin(Grid, AO + 90, "O") & ModGraphics.CTLabel(Grid, AO, "A", 1.1) & ModGraphics.CTTangentLabel(Grid, AO, "B", "C")
                Crcl = ModGraphics.DoBlankGrid(Grid)
                Prop = "Find <#angle>" & ModNumeric.Flip("OAB.", "OAC.")
                Ans = "90" & Deg
            End If
            If wr = 17 Then
                'Grid Circle
                '================================================================

                '            |     |     |             |
                'xmin  AO   AP  CO  CP
                '        |     |     |O            |  xmax|
                'BO    |  BP |     |     |             |
                '        |     |     |  CO   |
                '        |     |     |  DP   |

                P = ModGraphics.DoCircle(Grid, 0, 0, 1)
                AO = ModNumeric.Ran(0, 359)
                BO = AO + ModNumeric.Ran(25, 155)
                CO = BO + ModNumeric.Ran(25, 90)
                ' D is 25 to 90 degrees before A going round, so A, B, C, D run in order and ABCD
                ' is a cyclic quadrilateral.
                [DO] = AO + 360 - ModNumeric.Ran(25, 90)
                P = P + ModGraphics.CTChord(Grid, AO, BO) + ModGraphics.CTChord(Grid, BO, CO) + ModGraphics.CTChord(Grid, CO, [DO]) + ModGraphics.CTChord(Grid, [DO], AO)
                P = P & ModGraphics.CTLabel(Grid, AO, "A", 1.1) & ModGraphics.CTLabel(Grid, BO, "B", 1.1) & ModGraphics.CTLabel(Grid, CO, "C", 1.1) & ModGraphics.CTLabel(Grid, [DO], "D", 1.1)
                Crcl = ModGraphics.DoBlankGrid(Grid)
                AO = Int((AO + ModNumeric.Ran(-10, 10)) / 2) * 2
                BO = Int((BO + ModNumeric.Ran(-10, 10)) / 2) * 2
                CO = Int((CO + ModNumeric.Ran(-10, 10)) / 2) * 2
                [DO] = Int(([DO] + ModNumeric.Ran(-10, 10)) / 2) * 2
                Select Case CInt(GD1("ran1-4"))
                    Case 1
                        ' ADC stands on arc ABC of CO - AO degrees, and opposite angles of a
                        ' cyclic quadrilateral add to 180; CO - AO = 160 gives ADC = 80 and ABC =
                        ' 100.
                        Prop = "If <#angle>ADC = " & (CO - AO) / 2 & "<#degree>" & ", find <#angle>ABC."
                        Ans = 180 - (CO - AO) / 2 & Deg
                    Case 2
                        ' BAD stands on arc BCD of [DO] - BO degrees, and BCD is its supplement.
                        Prop = "If <#angle>BAD = " & ([DO] - BO) / 2 & "<#degree>" & ", find <#angle>BCD."
                        Ans = 180 - ([DO] - BO) / 2 & Deg
                    Case 3
                        Prop = "If <#angle>ABC = " & 180 - (CO - AO) / 2 & "<#degree>" & ", find <#angle>ADC."
                        Ans = (CO - AO) / 2 & Deg
                    Case 4
                        Prop = "If <#angle>BCD = " & 180 - ([DO] - BO) / 2 & "<#degree>" & ", find <#angle>BAD."
                        Ans = ([DO] - BO) / 2 & Deg
                End Select
            End If
            ' The stored question is the sentence, a line break, then the grid header, drawing and
            ' trailer.
            q(qq, I) = Prop & NL & Crcl.head & P & Crcl.tail
            an(qq, I) = Ans
            ' Answer space is appended after the figure, so it follows the drawing in the stored
            ' question.
            q(qq, I) = q(qq, I) + AnsSpace(mpAnswerOptions.mp2lineMedium, True)
        Next I
    End Sub

End Module
