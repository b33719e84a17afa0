''' <summary>
''' Builds small random weighted networks and solves textbook network problems on them, returning
''' drawing strings built from the ModGraphics text and shape helpers. SetupNetwork must run first:
''' it fills the shared netMatrix, nodecount and node positions in xyPair, and for nearest neighbour
''' and lower bound it also picks the start node. SolveNetwork then reads that state and runs one of
''' several methods: Prim or Kruskal spanning trees, the matrix form of Prim, Dijkstra shortest
''' path, route inspection, nearest neighbour tours or a tour lower bound. It returns the answer
''' drawing in t and leaves text results in the module's public fields. RIPpath and RIPfindtour are
''' recursive helpers that share the incidence and Pred arrays with the route inspection branch.
''' </summary>
Module ModDiscrete


    ''' <summary>
    ''' Selects both the kind of network SetupNetwork builds and the method SolveNetwork applies;
    ''' the values run from 1 (mpPrim) to 8 (mpTSP).
    ''' </summary>
    Public Enum mpNetworkSolve
        mpPrim = 1
        mpKruskal
        mpDijkstra
        mpMatrixPrim
        mpRIP
        mpNearestNeighbour
        mpLowerBound
        mpTSP
    End Enum


    ''' <summary>
    ''' Symmetric arc weights between nodes 1 to nodecount, with -1 meaning no arc; index 0 is never
    ''' used by the solvers.
    ''' </summary>
    Public netMatrix(10, 10) As Integer
    ''' <summary>
    ''' Route inspection multigraph: the number of copies of each arc still unused, which RIPpath
    ''' raises and RIPfindtour consumes.
    ''' </summary>
    Public incidence(10, 10) As Integer
    ''' <summary>
    ''' Floyd table: Pred(i, k) is the node just before k on the current shortest path from i.
    ''' </summary>
    Public Pred(10, 10) As Integer
    Public nodecount As Integer
    ''' <summary>
    ''' Drawing position of each node, stored by PlotNode and read by every other plotting routine,
    ''' so nodes must be plotted before arcs.
    ''' </summary>
    Public xyPair(26) As ModGraphics.CoordPair
    Public DataArray(100) As Integer
    ''' <summary>
    ''' Dijkstra results: the route as node letters, the marked arcs drawing and the shortest
    ''' distance to the last node.
    ''' </summary>
    Public DijkRoute, DijkArcs As String
    Public DijkLength As Integer
    Public MSTArcs As String
    Public MSTLength As Integer
    ''' <summary>
    ''' Route inspection results: the pairing comparison markup, the closed route, the added length
    ''' and the total weight of all arcs.
    ''' </summary>
    Public RIPpairs As String, RIProute As String, RIPlength As Integer, RIPnetlength As Integer
    Public NearestNeighbourStart As Integer, NearestNeighbourLength As Integer, NearestNeighbourRoute As String
    ''' <summary>
    ''' Lower bound parts: the spanning tree without the start node, plus the two shortest arcs at
    ''' the start node, and their sum.
    ''' </summary>
    Public LowerBoundMSTLength As Integer, LowerBoundStart As Integer, LowerBoundMinEdgesLength As Integer, LowerBoundLength As Integer

    ''' <summary>
    ''' j picks one of the fixed layouts; the network's arcs are returned in s, its nodes in t and
    ''' any extra marks in v, and netMatrix and nodecount are reset for the solver.
    ''' </summary>
    Sub SetupNetwork(ByRef opt As mpNetworkSolve, ByRef j As Integer, ByRef s As String, ByRef t As String, ByRef v As String)
        Dim i, k, x, y As Integer
        Dim px, py As Double
        Dim s1, s2 As String

        s2 = ""

        'initialise
        For i = 1 To 10

            For k = 1 To 10
                ' Clearing all of rows and columns 1 to 10 first keeps arcs from a larger earlier
                ' network out of a smaller new one.
                netMatrix(i, k) = -1
            Next k

        Next i

        If opt = mpNetworkSolve.mpMatrixPrim Then
            ' Every pair of nodes gets a weight, so the matrix form always shows a complete
            ' network.
            nodecount = 4 + MathSet.GD1("ran1-3")
            For i = 1 To nodecount - 1
                For k = i + 1 To nodecount
                    y = MathSet.GD1("ran1-30")
                    netMatrix(i, k) = y
                    netMatrix(k, i) = y
                Next
            Next
            ' v receives only the weight table, drawn as a grid of 0.8 unit cells with one header
            ' row and one header column.
            v = "<gg:0,0," & Str((nodecount + 1) * 0.8) & "," & Str((nodecount + 1) * 0.8) & ",-1>W`0.02`"
            For i = 1 To nodecount
                For k = 1 To nodecount
                    If netMatrix(i, k) <> -1 Then
                        s1 = netMatrix(i, k)
                    Else
                        s1 = "<#minus>"
                    End If
                    ' Cell for column i, row k: columns run left to right and rows run downward
                    ' from the header.
                    v = v & grText(i * 0.8 + 0.4, (nodecount + 1 - k) * 0.8 - 0.4, s1)
                Next
                v = v & grText(0.4, (nodecount + 1 - i) * 0.8 - 0.4, Chr(64 + i))
                v = v & grText(i * 0.8 + 0.4, nodecount * 0.8 + 0.4, Chr(64 + i))
            Next
            ' Two rules separate the column and row headers from the weights.
            v = v & grLine(0.0, nodecount * 0.8, (nodecount + 1) * 0.8, nodecount * 0.8, False)
            v = v & grLine(0.8, 0.0, 0.8, (nodecount + 1) * 0.8, False)

        ElseIf opt = mpNetworkSolve.mpPrim Or opt = mpNetworkSolve.mpKruskal Or opt = mpNetworkSolve.mpDijkstra Then

            'define network configurations
            Select Case j
                Case 1
                    t = PlotNode(1, 1.0, 2.5) & PlotNode(2, 4.5, 4.5) & PlotNode(3, 4.5, 0.5) & PlotNode(4, 8.0, 2.5) & PlotNode(5, 11.5, 4.5) & PlotNode(6, 11.5, 0.5) & PlotNode(7, 15.0, 2.5)
                    ' Each pair of digits is one arc between the two named nodes, and a digit 0
                    ' stands for node 10.
                    s2 = "121314243425364546475767"
                    nodecount = 7
                Case 2
                    t = PlotNode(1, 1.0, 2.5) & PlotNode(2, 3.5, 4.5) & PlotNode(3, 3.5, 0.5) & PlotNode(4, 6.0, 2.5) & PlotNode(5, 8.5, 4.5) & PlotNode(6, 8.5, 0.5) & PlotNode(7, 11.0, 2.5) & PlotNode(8, 13.5, 4.5) & PlotNode(9, 13.5, 0.5) & PlotNode(10, 16.0, 2.5)
                    s2 = "12131424342536454647576758697879708090"
                    nodecount = 10
                Case 3
                    t = PlotNode(1, 1.0, 4.5) & PlotNode(2, 1.0, 2.5) & PlotNode(3, 1.0, 0.5) & PlotNode(4, 8.0, 4.5) & PlotNode(5, 8.0, 2.5) & PlotNode(6, 8.0, 0.5) & PlotNode(7, 15.0, 4.5) & PlotNode(8, 15.0, 2.5) & PlotNode(9, 15.0, 0.5)
                    s2 = "122336699887744145562558" & Flip("15", "24") & Flip("26", "35") & Flip("48", "57") & Flip("59", "68")
                    nodecount = 9
                Case 4
                    t = PlotNode(1, 1.0, 4.5) & PlotNode(2, 1.0, 2.5) & PlotNode(3, 1.0, 0.5) & PlotNode(4, 6.0, 4.5) & PlotNode(5, 6.0, 2.5) & PlotNode(6, 6.0, 0.5) & PlotNode(7, 11.0, 4.5) & PlotNode(8, 11.0, 2.5) & PlotNode(9, 11.0, 0.5) & PlotNode(10, 16.0, 2.5)
                    s2 = "122336699887744145562558708090" & Flip("15", "24") & Flip("26", "35") & Flip("48", "57") & Flip("59", "68")
                    nodecount = 10

            End Select

            If Flip0101() Then
                'delete one of the arcs
                y = Ran(1, Len(s2) / 2) * 2 - 1
                s2 = Left(s2, y - 1) & Mid(s2, y + 2)
            End If

            'Read arc definitions from s2 and convert 0s to 10s
            y = Len(s2)
            For x = 1 To y Step 2
                i = Val(Mid(s2, x, 1))
                If i = 0 Then i = 10
                k = Val(Mid(s2, x + 1, 1))
                If k = 0 Then k = 10
                ' Both directions get the same weight, so the matrix stays symmetric.
                netMatrix(i, k) = MathSet.GD1("ran1-20")
                netMatrix(k, i) = netMatrix(i, k)
            Next

            s = ""
            ' Going only over k greater than i plots each undirected arc once.
            For i = 1 To nodecount - 1
                For k = i + 1 To nodecount
                    If netMatrix(i, k) <> -1 Then
                        s = s & PlotArc(i, k, netMatrix(i, k))
                    End If
                Next k
            Next i


        ElseIf opt = mpNetworkSolve.mpRIP Then

            Select Case j
                Case 1
                    t = PlotNode(1, 0.5, 0.5) & PlotNode(2, 5.5, 0.5) & PlotNode(3, 3.0, 4.5) & PlotNode(4, 3.0, 1.9)
                    s2 = "122331142434"
                    nodecount = 4
                Case 2
                    t = PlotNode(1, 0.5, 0.5) & PlotNode(2, 8.5, 0.5) & PlotNode(3, 8.5, 4.5) & PlotNode(4, 0.5, 4.5) & PlotNode(5, 4.5, 2.5)
                    s2 = "1223344115253545"
                    nodecount = 5
                Case 3
                    t = PlotNode(1, 0.5, 0.5) & PlotNode(2, 8.5, 0.5) & PlotNode(3, 8.5, 4.5) & PlotNode(4, 0.5, 4.5) & PlotNode(5, 3.0, 2.5) & PlotNode(6, 6.0, 2.5)
                    s2 = "122334411545263656" & Flip(Flip("16", "25"), Flip("35", "46"))
                    nodecount = 6
                Case 4
                    t = PlotNode(1, 0.5, 0.5) & PlotNode(2, 8.5, 0.5) & PlotNode(3, 8.5, 4.5) & PlotNode(4, 0.5, 4.5) & PlotNode(5, 3.0, 2.5) & PlotNode(6, 6.0, 2.5)
                    s2 = "122334411545263656" & Flip("1646", "2535")
                    nodecount = 6

            End Select

            s = ""
            ' Total of every arc weight; a route inspection answer is this plus RIPlength.
            RIPnetlength = 0
            'Read arc definitions from s2 and convert 0s to 10s
            y = Len(s2)
            For x = 1 To y Step 2
                i = Val(Mid(s2, x, 1))
                If i = 0 Then i = 10
                k = Val(Mid(s2, x + 1, 1))
                If k = 0 Then k = 10
                netMatrix(i, k) = MathSet.GD1("ran1-20")
                netMatrix(k, i) = netMatrix(i, k)
                RIPnetlength = RIPnetlength + netMatrix(i, k)
                s = s & PlotArc(i, k, netMatrix(i, k))
            Next

        ElseIf opt = mpNetworkSolve.mpNearestNeighbour Or opt = mpNetworkSolve.mpLowerBound Or opt = mpNetworkSolve.mpTSP Then

            Select Case j
                Case 1
                    t = PlotNode(1, 0.5, 3) & PlotNode(2, 2, 0.5) & PlotNode(3, 5.5, 0.5) & PlotNode(4, 7, 3) & PlotNode(5, 3.75, 4.5)
                    ' Ten pairs over five nodes, so every pair is joined and any tour can close
                    ' back to its start.
                    s2 = "15544332211442255331"
                    nodecount = 5
                Case 2
                    t = PlotNode(1, 2.5, 0.5) & PlotNode(2, 4.5, 0.5) & PlotNode(3, 6.5, 3) & PlotNode(4, 5.3, 4.5) & PlotNode(5, 1.7, 4.5) & PlotNode(6, 0.5, 3)
                    ' Fifteen pairs over six nodes, again a complete network.
                    s2 = "166554433221133551244662412563"
                    nodecount = 6
            End Select

            s = ""

            'Read arc definitions from s2 and convert 0s to 10s
            y = Len(s2)
            For x = 1 To y Step 2
                i = Val(Mid(s2, x, 1))
                If i = 0 Then i = 10
                k = Val(Mid(s2, x + 1, 1))
                If k = 0 Then k = 10
                netMatrix(i, k) = MathSet.GD1("ran1-20")
                netMatrix(k, i) = netMatrix(i, k)
                s = s & PlotArc(i, k, netMatrix(i, k))
            Next

        End If

        If opt = mpNetworkSolve.mpNearestNeighbour Then
            ' The randomly chosen start is stored for SolveNetwork and ringed in v.
            NearestNeighbourStart = Ran(1, nodecount)
            v = PlotRingedNode(NearestNeighbourStart)
        End If

        If opt = mpNetworkSolve.mpLowerBound Then
            LowerBoundStart = Ran(1, nodecount)
            v = PlotRingedNode(LowerBoundStart)
        End If

        ' The last node is the Dijkstra destination; beside each node three boxes are drawn for
        ' the order of labelling, the final value and the working values.
        If opt = mpNetworkSolve.mpDijkstra Then
            'Add explanation of algorithm
            v = PlotRingedNode(nodecount)

            For i = 1 To nodecount
                px = xyPair(i).x
                py = xyPair(i).y
                ' These box positions match the grText offsets that SolveNetwork uses for d, dpred
                ' and sx.
                v = v & "Hf`-255`" & _
                grRect(px - 2.0, py, 1.6, -0.5, ModGraphics.mpRectMode.mpRectStrokeFill) & _
                grRect(px - 2.0, py, 0.8, 0.5, ModGraphics.mpRectMode.mpRectStrokeFill) & _
                grRect(px - 1.2, py, 0.8, 0.5, ModGraphics.mpRectMode.mpRectStrokeFill) & _
                "Hf`0`"
            Next

        End If

    End Sub

    ''' <summary>
    ''' Relies on the state left by SetupNetwork for the same opt; t receives the answer drawing.
    ''' </summary>
    Sub SolveNetwork(ByRef opt As mpNetworkSolve, ByRef t As String)
        Dim i, k, a, b, c, startpt, nextpt, latest, earliest, min, z As Integer
        Dim w(20, 2) As Double
        ' Working copy of the weights; -1 means not available and -2 means blocked because the
        ' column's node is already used.
        Dim u(10, 10) As Integer
        Dim d(20) As Integer, dscan(20) As Integer, dpred(20) As Integer
        Dim sx(20) As String
        Dim nodes(10) As Integer, e As Integer, f As Integer
        Dim h As Integer, x As Double, y As Double
        Dim lenAB, lenAC, lenAD, lenBC, lenBD, lenCD As Integer

        If opt = mpNetworkSolve.mpPrim Or opt = mpNetworkSolve.mpKruskal Or opt = mpNetworkSolve.mpMatrixPrim Then

            ' initialise u
            For i = 1 To 10
                For k = 1 To 10
                    u(i, k) = -1
                Next
            Next

            'Greedy algorithm
            latest = 1
            ' The tree grows from node 1 (A).
            i = 1

            Do
                For a = 1 To nodecount
                    ' Once node i is in the tree, no arc may lead into it, so its whole column is
                    ' blocked.
                    u(a, i) = -2
                Next

                For k = 1 To nodecount
                    ' Arcs leaving node i become candidates, except those into nodes already in
                    ' the tree.
                    If u(i, k) <> -2 Then u(i, k) = netMatrix(i, k)
                Next

                min = 10000
                ' The cheapest candidate over all tree rows is the next tree arc; ties keep the
                ' first found, scanning by lowest row then column.
                For a = 1 To nodecount
                    For b = 1 To nodecount
                        If u(a, b) < min And u(a, b) > -1 Then
                            min = u(a, b)
                            c = a
                            z = b
                        End If
                    Next
                Next

                w(latest, 0) = c
                w(latest, 1) = z
                w(latest, 2) = min
                latest = latest + 1
                ' Stops after nodecount - 1 arcs, which covers every node.
                i = z
            Loop Until latest = nodecount

            If opt = mpNetworkSolve.mpKruskal Then
                'Sort w according to arc weight
                For b = 1 To nodecount - 2
                    For z = 1 To nodecount - b - 1
                        If w(z, 2) > w(z + 1, 2) Then
                            MathSet.Swap(w(z, 0), w(z + 1, 0))
                            MathSet.Swap(w(z, 1), w(z + 1, 1))
                            MathSet.Swap(w(z, 2), w(z + 1, 2))
                        End If
                    Next
                Next
            End If

            If opt = mpNetworkSolve.mpKruskal Or opt = mpNetworkSolve.mpPrim Then
                t = ""
                For a = 1 To nodecount - 1
                    t = t & PlotMarkedArc(w(a, 0), w(a, 1), a)
                Next
            End If

            If opt = mpNetworkSolve.mpMatrixPrim Then
                ' Column A is chosen first without a circle; each later arc circles its entry,
                ' strikes through its row and numbers its column.
                t = PlotMatrixCircle(0, 1, 1)
                For a = 1 To nodecount - 1
                    t = t & PlotMatrixCircle(w(a, 0), w(a, 1), a + 1)
                Next
            End If

            MSTArcs = ""
            MSTLength = 0

            For a = 1 To nodecount - 1
                ' Node numbers become letters, 1 as A; the loop leaves a leading ", " that Mid
                ' then drops.
                MSTArcs = MSTArcs & ", " & Chr(64 + w(a, 0)) & Chr(64 + w(a, 1))
                MSTLength = MSTLength + w(a, 2)
            Next a

            MSTArcs = Mid(MSTArcs, 3)

        End If

        If opt = mpNetworkSolve.mpDijkstra Then

            'Dijkstra's algorithm for shortest path
            startpt = 1
            nextpt = 1

            For a = 1 To nodecount
                dscan(a) = 10000
                dpred(a) = -1
            Next
            d(startpt) = nextpt
            dpred(startpt) = 0
            Do
                For a = 1 To nodecount
                    ' Relaxes only unlabelled neighbours of the node labelled last.
                    If dpred(a) = -1 And netMatrix(startpt, a) > -1 Then
                        If netMatrix(startpt, a) + dpred(startpt) < dscan(a) Then
                            dscan(a) = netMatrix(startpt, a) + dpred(startpt)
                            ' Each improvement is appended, so sx keeps every working value in the
                            ' order found, such as ",9,7".
                            sx(a) = sx(a) & "," & dscan(a)
                        End If
                    End If
                Next
                earliest = 10000
                ' The smallest working value among unlabelled nodes is made final next.
                For a = 1 To nodecount
                    If dscan(a) < earliest And dpred(a) < 0 Then
                        earliest = dscan(a)
                        startpt = a
                    End If
                Next
                nextpt = nextpt + 1
                d(startpt) = nextpt
                dpred(startpt) = earliest
                ' Lets the user interface process events during the loop.
                Application.DoEvents()
            Loop Until nextpt = nodecount

            t = ""
            ' Writes the order, final value and working value history (its leading comma cut) into
            ' each node's boxes.
            For i = 1 To nodecount
                x = xyPair(i).x
                y = xyPair(i).y
                ' write d(i), dpred(i), sx(i)
                t = t & grText(x - 1.6, y + 0.25, d(i)) & _
                grText(x - 0.8, y + 0.25, dpred(i)) & _
                grText(x - 1.2, y - 0.4, "<^>" & Mid(sx(i), 2) & "<\^>")
            Next

            'trace network backwards to find shortest path
            DijkRoute = Chr(64 + nodecount)
            ' Walks back from the destination: an arc lies on a shortest path when the difference
            ' of the two final values equals its weight.
            startpt = nodecount
            DijkArcs = ""
            Do
                For i = 1 To nodecount
                    If i <> startpt And dpred(startpt) - dpred(i) = netMatrix(i, startpt) And netMatrix(i, startpt) > -1 Then
                        DijkArcs = DijkArcs & PlotMarkedArc(i, startpt)
                        startpt = i
                        DijkRoute = Chr(64 + startpt) & DijkRoute
                        ' Setting i past nodecount ends the For, so only one predecessor is taken
                        ' per step.
                        i = nodecount + 1
                    End If
                Next
                Application.DoEvents()
            Loop Until startpt = 1

            ' With node 1 at 0, the destination's final value is the shortest distance.
            DijkLength = dpred(nodecount)

        End If

        If opt = mpNetworkSolve.mpRIP Then

            'Find all nodes connected to odd number of arcs
            c = 0

            ' Counts arcs with a positive weight at each node; nodes of odd degree are kept in
            ' nodes.
            For i = 1 To nodecount
                k = 0
                For a = 1 To nodecount
                    If netMatrix(i, a) > 0 Then
                        k = k + 1
                    End If
                Next
                If k Mod 2 = 1 Then
                    c = c + 1
                    nodes(c) = i
                End If
            Next

            ' Floyd setup: known arcs, 0 on the diagonal, and each path starting with its own node
            ' as predecessor.
            For i = 1 To nodecount
                For k = 1 To nodecount
                    u(i, k) = netMatrix(i, k)
                    Pred(i, k) = i
                    If i = k Then u(i, k) = 0
                Next
            Next

            ' Tries each node e as an intermediate point; -1 is treated as no path yet and is
            ' replaced by any path found.
            For e = 1 To nodecount
                For i = 1 To nodecount
                    For k = 1 To nodecount
                        If u(i, e) >= 0 And u(e, k) >= 0 Then
                            If u(i, k) > u(i, e) + u(e, k) Or u(i, k) = -1 Then
                                u(i, k) = u(i, e) + u(e, k)
                                ' The new path ends with the e to k section, so k's predecessor
                                ' comes from that path.
                                Pred(i, k) = Pred(e, k)
                            End If
                        End If
                    Next
                Next
            Next

            'Three possible choices for adding pairings
            a = nodes(1)
            ' Reads exactly four odd nodes, the three ways to pair them being compared below.
            b = nodes(2)
            c = nodes(3)
            h = nodes(4)

            lenAB = u(a, b)
            lenAC = u(a, c)
            lenAD = u(a, h)
            lenBC = u(b, c)
            lenBD = u(b, h)
            lenCD = u(c, h)

            ' Chooses the cheapest pairing, ties keeping the earlier: with AB+CD = 5+7, AC+BD =
            ' 4+6 and AD+BC = 9+3, f becomes 2 and RIPlength is 10.
            RIPlength = lenAB + lenCD
            f = 1
            If lenAC + lenBD < RIPlength Then
                RIPlength = lenAC + lenBD
                f = 2
            End If
            If lenAD + lenBC < RIPlength Then
                RIPlength = lenAD + lenBC
                f = 3
            End If

            'Output comparison results to RIPpairs
            RIPpairs = ""

            ' Each pairing's total is bolded when it equals the minimum, so tied pairings are all
            ' bolded.
            RIPpairs = RIPpairs & "<Al(>" & Chr(a + 64) & Chr(b + 64) & ":<A\>" & Chr(c + 64) & Chr(h + 64) & ":<A\>Tot:<A)> <Ar(>" & lenAB & "<A\>" & lenCD & "<A\>" & IIf(lenAB + lenCD <> RIPlength, "", "<bb>") & lenAB + lenCD & "<nn><A)>     "
            RIPpairs = RIPpairs & "<Al(>" & Chr(a + 64) & Chr(c + 64) & ":<A\>" & Chr(b + 64) & Chr(h + 64) & ":<A\>Tot:<A)> <Ar(>" & lenAC & "<A\>" & lenBD & "<A\>" & IIf(lenAC + lenBD <> RIPlength, "", "<bb>") & lenAC + lenBD & "<nn><A)>     "
            RIPpairs = RIPpairs & "<Al(>" & Chr(a + 64) & Chr(h + 64) & ":<A\>" & Chr(b + 64) & Chr(c + 64) & ":<A\>Tot:<A)> <Ar(>" & lenAD & "<A\>" & lenBC & "<A\>" & IIf(lenAD + lenBC <> RIPlength, "", "<bb>") & lenAD + lenBC & "<nn><A)>     "

            'Combine adjacencies
            For i = 1 To nodecount
                ' Every existing arc starts with one copy; the diagonal holds -1, so it starts
                ' with none.
                For k = 1 To nodecount
                    If netMatrix(i, k) >= 0 Then
                        incidence(i, k) = 1
                    Else
                        incidence(i, k) = 0
                    End If
                Next
            Next
            t = ""
            ' Repeats the arcs along the shortest paths of the chosen pairing, which leaves every
            ' node with even degree.
            If f = 1 Then
                ' AB then CD
                RIPpath(a, b, t)
                RIPpath(c, h, t)
            End If

            If f = 2 Then
                ' AC then BD
                RIPpath(a, c, t)
                RIPpath(b, h, t)
            End If

            If f = 3 Then
                ' AD then BC
                RIPpath(a, h, t)
                RIPpath(b, c, t)
            End If

            'Find Tour
            RIProute = ""
            ' The closed walk over every arc copy starts and ends at the first odd node.
            RIPfindtour(a)

        End If

        If opt = mpNetworkSolve.mpNearestNeighbour Then

            t = ""
            'Nearest Neighbour
            startpt = NearestNeighbourStart

            'copy netMatrix to u
            For i = 1 To nodecount
                For k = 1 To nodecount
                    u(i, k) = netMatrix(i, k)
                Next
            Next

            ' The route starts with the chosen start node's letter; the loop adds nodecount - 1
            ' more.
            NearestNeighbourRoute = Chr(startpt + 64)
            NearestNeighbourLength = 0

            For i = 1 To nodecount - 1

                'eliminate backtracking
                For k = 1 To nodecount
                    ' Blocking the current node's column keeps later steps from returning to it.
                    u(k, startpt) = -1
                Next

                ' find shortest path from current location
                min = 10000
                ' Takes the cheapest arc to an unvisited node; ties go to the lowest node number.
                For k = 1 To nodecount
                    If u(startpt, k) < min And u(startpt, k) > -1 Then
                        min = u(startpt, k)
                        nextpt = k
                    End If
                Next

                ' use shortest path
                w(i, 0) = startpt
                w(i, 1) = nextpt
                w(i, 2) = min

                t = t & PlotMarkedArc(startpt, nextpt, i)

                'advance to next node
                startpt = nextpt

                NearestNeighbourRoute = NearestNeighbourRoute & Chr(startpt + 64)
                NearestNeighbourLength = NearestNeighbourLength + min

            Next i

            'return to starting point.
            w(nodecount, 0) = startpt
            ' After the For loop, i equals nodecount, so these entries match w(nodecount, 0).
            w(i, 1) = NearestNeighbourStart
            w(i, 2) = netMatrix(startpt, NearestNeighbourStart)

            t = t & PlotMarkedArc(startpt, NearestNeighbourStart, nodecount)

            NearestNeighbourRoute = NearestNeighbourRoute & Chr(NearestNeighbourStart + 64)
            ' The closing arc is read from netMatrix, since its column in u is blocked.
            NearestNeighbourLength = NearestNeighbourLength + w(i, 2)

        End If

        If opt = mpNetworkSolve.mpLowerBound Then

            ' initialise u
            For i = 1 To 10
                For k = 1 To 10
                    u(i, k) = -1
                Next
            Next

            'Greedy algorithm
            latest = 1
            'Exclude starting point
            i = LowerBoundStart + 1
            ' The tree is grown from the node after the start, wrapping to 1: with start 5 of 5
            ' nodes, it starts at 1.
            If i > nodecount Then i = 1

            'Delete lines touching starting point
            For k = 1 To nodecount
                ' The start node is blocked in both directions, so the tree spans only the other
                ' nodes.
                u(k, LowerBoundStart) = -2
                u(LowerBoundStart, k) = -2
            Next

            ' Same Prim steps as above, stopping after nodecount - 2 arcs because one node is left
            ' out.
            Do
                For a = 1 To nodecount
                    u(a, i) = -2
                Next

                For k = 1 To nodecount
                    If u(i, k) <> -2 Then u(i, k) = netMatrix(i, k)
                Next

                min = 10000
                For a = 1 To nodecount
                    For b = 1 To nodecount
                        If u(a, b) < min And u(a, b) > -1 Then
                            min = u(a, b)
                            c = a
                            z = b
                        End If
                    Next
                Next

                w(latest, 0) = c
                w(latest, 1) = z
                w(latest, 2) = min
                latest = latest + 1
                i = z
            Loop Until latest = nodecount - 1

            t = ""
            LowerBoundMSTLength = 0

            ' The tree arcs are marked without order numbers.
            For a = 1 To nodecount - 2
                t = t & PlotMarkedArc(w(a, 0), w(a, 1))
                LowerBoundMSTLength = LowerBoundMSTLength + w(a, 2)
            Next a

            ' find the 2 shortest arcs from the starting point
            ' shortest
            min = 10000
            b = 10000
            For a = 1 To nodecount
                ' First pass finds the shortest arc at the start node and its end node c.
                If netMatrix(LowerBoundStart, a) < min And netMatrix(LowerBoundStart, a) > -1 Then
                    min = netMatrix(LowerBoundStart, a)
                    c = a
                End If
            Next
            For a = 1 To nodecount
                ' Second pass skips node c, so two equal shortest arcs are both counted.
                If netMatrix(LowerBoundStart, a) < b And netMatrix(LowerBoundStart, a) > -1 And a <> c Then
                    b = netMatrix(LowerBoundStart, a)
                    z = a
                End If
            Next
            LowerBoundMinEdgesLength = min + b

            ' Lower bound = tree without the start node + the two shortest arcs at the start node.
            LowerBoundLength = LowerBoundMinEdgesLength + LowerBoundMSTLength

            t = t & "H`-128`" & PlotMarkedArc(LowerBoundStart, c) & PlotMarkedArc(LowerBoundStart, z) & "H`0`"

        End If

    End Sub


    ''' <summary>
    ''' Adds one extra copy of each arc along the Floyd shortest path from i to j and marks it in t.
    ''' </summary>
    Sub RIPpath(ByRef i As Integer, ByRef j As Integer, ByRef t As String)
        ' A predecessor equal to i means i and j are joined directly.
        If Pred(i, j) = 0 Or Pred(i, j) = i Or Pred(i, j) = j Then
            incidence(i, j) += 1
            incidence(j, i) += 1
            t = t & PlotMarkedArc(i, j)
        Else
            ' Otherwise the path is split at j's predecessor, and each part is expanded the same
            ' way.
            RIPpath(i, Pred(i, j), t)
            RIPpath(Pred(i, j), j, t)
        End If
    End Sub


    ''' <summary>
    ''' Walks away from u along unused arc copies, using each copy once in both directions, and adds
    ''' u to the route only after all its arcs are used.
    ''' </summary>
    Sub RIPfindtour(ByRef u As Integer)
        Dim v As Integer

        For v = 1 To nodecount
            If incidence(u, v) > 0 And u <> v Then
                incidence(u, v) = incidence(u, v) - 1
                incidence(v, u) = incidence(v, u) - 1
                RIPfindtour(v)
            End If
        Next v
        ' Prepending as the calls return builds the walk in forward order from the first node.
        RIProute = Chr(u + 64) & RIProute
    End Sub

    ''' <summary>
    ''' Draws node i as a lettered disc and stores its position for later arcs and labels.
    ''' </summary>
    Function PlotNode(ByRef i As Integer, ByRef x As Double, ByRef y As Double) As String

        PlotNode = "Hf`0`" & grDisc(x, y, 0.27) & "Hf`-255`" & grText(x, y, "<nn>" & Chr(i + 64) & "<nn>") & "Hf`0`"
        xyPair(i).x = x
        xyPair(i).y = y

    End Function

    ''' <summary>
    ''' Two rings around a node mark a start or destination.
    ''' </summary>
    Function PlotRingedNode(ByRef i As Integer) As String
        Dim x, y As Double
        x = xyPair(i).x
        y = xyPair(i).y

        PlotRingedNode = grCircle(x, y, 0.35)
        PlotRingedNode = PlotRingedNode & grCircle(x, y, 0.45)

    End Function

    ''' <summary>
    ''' Draws the arc and places its weight 0.25 to the left of the direction i to j, at the
    ''' midpoint when offset is 1: from (1, 2.5) to (4.5, 4.5) the label lands near (2.63, 3.72).
    ''' </summary>
    Function PlotArc(ByRef i As Integer, ByRef j As Integer, ByRef w As Object, Optional ByRef offset As Double = 1.0) As String
        Dim x1, y1, x2, y2, dx, dy, xc, yc As Double

        x1 = xyPair(i).x
        y1 = xyPair(i).y
        x2 = xyPair(j).x
        y2 = xyPair(j).y
        dx = (x2 - x1) * 0.5
        dy = (y2 - y1) * 0.5
        xc = x1 + dx * offset - dy / Math.Sqrt(dx * dx + dy * dy) * 0.25
        yc = y1 + dy * offset + dx / Math.Sqrt(dx * dx + dy * dy) * 0.25
        PlotArc = grLine(x1, y1, x2, y2, False) & grText(xc, yc, w)

    End Function

    Function PlotMarkedArc(ByRef i As Integer, ByRef j As Integer, Optional ByRef w As String = "") As String
        Dim x1, x2, xm, y1, y2, ym As Double

        x1 = xyPair(i).x
        y1 = xyPair(i).y
        x2 = xyPair(j).x
        y2 = xyPair(j).y
        ' The order disc sits 30% of the way from i to j; from (1, 2.5) to (8, 2.5) that is x =
        ' 3.1.
        xm = x1 + (x2 - x1) * 0.3
        ym = y1 + (y2 - y1) * 0.3
        PlotMarkedArc = "`W`0.1`" & grLine(x1, y1, x2, y2, False) & "W`0.02`"

        If w <> "" Then
            PlotMarkedArc = PlotMarkedArc & "Hf`-192`" & grDisc(xm, ym, 0.24) & "Hf`0`" & grText(xm, ym, "<bb>" & w & "<nn>") & "Hf`0`"
        End If

    End Function

    ''' <summary>
    ''' i is the matrix column of the chosen entry and j its row; i = 0 draws no circle, for the
    ''' first column chosen.
    ''' </summary>
    Function PlotMatrixCircle(ByRef i As Integer, ByRef j As Integer, ByRef n As Integer) As String
        Dim k As Integer

        PlotMatrixCircle = ""

        If i > 0 Then
            PlotMatrixCircle = grCircle(i * 0.8 + 0.4, (nodecount + 1 - j) * 0.8 - 0.4, 0.3)
        End If

        ' Strikes through every cell of row j except the circled one.
        For k = 1 To nodecount
            If k <> i Then
                PlotMatrixCircle = PlotMatrixCircle & grLine(k * 0.8, (nodecount + 1 - j) * 0.8 - 0.4, k * 0.8 + 0.8, (nodecount + 1 - j) * 0.8 - 0.4, False)
            End If
        Next

        ' Writes the step number n above column j, underlined.
        PlotMatrixCircle = PlotMatrixCircle & grText(j * 0.8 + 0.4, nodecount * 0.8 + 0.3, "<_>" & n & "<\_>")
    End Function

    ''' <summary>
    ''' Uses positions 1 to n; each one is swapped with a randomly chosen position in that range.
    ''' </summary>
    Sub ArrayScramble(ByRef arr As Object, ByRef n As Integer)
        Dim i, j As Integer

        For i = 1 To n

            j = Ran(1, n)

            MathSet.Swap(arr(i), arr(j))

        Next

    End Sub

    ''' <summary>
    ''' Bubble sort on positions 1 to n: direct = 1 sorts ascending and -1 descending, while equal
    ''' values are never swapped.
    ''' </summary>
    Sub ArraySort(ByRef arr As Object, ByRef n As Integer, ByRef direct As Integer)
        Dim i, j As Integer

        For i = 1 To n - 1
            For j = 1 To n - i
                ' The sign of direct flips the test: with direct = -1, a pair such as 3, 5 gives
                ' (3 - 5) * -1 = 2 > 0 and is swapped.
                If (arr(j) - arr(j + 1)) * direct > 0 Then ' inc
                    MathSet.Swap(arr(j), arr(j + 1))
                End If
            Next
        Next
    End Sub

End Module
