' Builds the question and answer text for decision-maths exercises on networks, bin packing and
' the order of algorithms. Each public Sub walks the question slots 1 to qsect and calls GetQ(i),
' after which wr picks the question type. It then writes the prompt to q(qq, 0), the question body
' to q(qq, i) and the answer to an(qq, i). Network questions call SetupNetwork to fill the drawing
' strings and then SolveNetwork, whose results (MSTArcs, DijkRoute, RIPpairs,
' NearestNeighbourRoute and the others) are read straight afterwards. Each solve's results must
' therefore be used before the next solve replaces them.
Partial Module MathSet

    ''' <summary>
    ''' Network questions: the same generated drawing (PlotStr, EdgeStr) appears in both question
    ''' and answer, and the answer repeats it through FmtGrey under the highlighted solution
    ''' strings.
    ''' </summary>
    Public Sub d1network()
        '*******************************************************************************
        'Networks: Prim's, Kruskal's, Dijkstra
        '*******************************************************************************
        Dim PlotStr As String, AnsPlotStr As String, EdgeStr As String, AnsEdgeStr As String, RingNodeStr As String
        Dim ToStr As String, BText As String, DijkPlotStr As String
        Dim NetSize As Integer, i As Integer, j As Integer, res As Boolean
        Dim MinimumLength As Integer, MaximumLength As Integer
        ' Holds the route of the shortest Nearest Neighbour cycle found so far in the wr = 43
        ' search.
        Dim TotalRoute As String = ""
        '*******************************************************************************
        PlotStr = ""
        AnsPlotStr = ""
        RingNodeStr = ""
        DijkPlotStr = ""
        ToStr = ""
        BText = ""
        EdgeStr = ""
        AnsEdgeStr = ""
        '*******************************************************************************
        For i = 1 To qsect
            '*******************************************************************************
            GetQ(i)
            '*******************************************************************************
            If wr = 11 Or wr = 12 Then
                ' Types 11 and 12 build the network the same way through mpPrim, so Kruskal
                ' questions get the same kind of network as Prim questions; only the solver and
                ' the prompt differ.
                If wr = 11 Then
                    q(qq, 0) = "Find the Minimum Spanning Tree using Prim's Algorithm starting from vertex A:"
                End If
                If wr = 12 Then
                    q(qq, 0) = "Find the Minimum Spanning Tree using Kruskal's Algorithm:"
                End If
                ' The value GD1 returns for the key "ran1-4" is passed to SetupNetwork as the
                ' network size.
                NetSize = GD1("ran1-4")
                SetupNetwork(mpNetworkSolve.mpPrim, NetSize, PlotStr, EdgeStr, AnsEdgeStr)
                q(qq, i) = "<gg:0,0,17,5.3,-1>W`0.02`" & PlotStr & EdgeStr & "<\gg><cr>Arcs/Length:"
                If wr = 11 Then
                    SolveNetwork(mpNetworkSolve.mpPrim, AnsPlotStr)
                Else
                    SolveNetwork(mpNetworkSolve.mpKruskal, AnsPlotStr)
                End If
                ' MSTArcs and MSTLength are read right after SolveNetwork, so they describe the
                ' tree drawn in AnsPlotStr.
                an(qq, i) = "<gg:0,0,17,5.3,-1>W`0.02`" & FmtGrey(PlotStr) & AnsPlotStr & EdgeStr & "<\gg><cr>Arcs: " & MSTArcs & ".  Total length=" & MSTLength
            End If
            '*******************************************************************************
            If wr = 13 Then
                q(qq, 0) = "Find the Minimum Spanning Tree using Prim's Algorithm starting from vertex A:"
                NetSize = GD1("ran1-4")
                ' BText is followed directly by the closing <\gg> tag, so it carries the opening
                ' of the graphic as well as the matrix drawing.
                SetupNetwork(mpNetworkSolve.mpMatrixPrim, NetSize, PlotStr, EdgeStr, BText)
                q(qq, i) = BText & "<\gg><cr>Arcs:<cr>Total length="
                SolveNetwork(mpNetworkSolve.mpMatrixPrim, AnsPlotStr)
                an(qq, i) = BText & AnsPlotStr & "<\gg><cr>Arcs: " & MSTArcs & ".<cr>Total length=" & MSTLength
            End If
            '*******************************************************************************
            If wr = 21 Then
                q(qq, 0) = "Find the shortest route from A to the ringed vertex using Dijkstra's Algorithm:"
                NetSize = GD1("ran1-4")
                ' ToStr receives the ringed destination vertex, which is drawn in both question
                ' and answer.
                SetupNetwork(mpNetworkSolve.mpDijkstra, NetSize, PlotStr, EdgeStr, ToStr)
                q(qq, i) = "<gg:-1,0,17.5,5.3,-1>W`0.02`" & PlotStr & EdgeStr & ToStr & "<\gg><cr>Route/Length:"
                SolveNetwork(mpNetworkSolve.mpDijkstra, DijkPlotStr)
                ' The solved route's arcs (DijkArcs) and DijkPlotStr are layered over the greyed
                ' network before the edge labels, so the labels stay on top.
                an(qq, i) = "<gg:-1,0,17.5,5.3,-1>W`0.02`" & FmtGrey(PlotStr) & DijkArcs & ToStr & DijkPlotStr & EdgeStr & "<\gg><cr>Route: " & DijkRoute & ".  Length=" & DijkLength
            End If
            '*******************************************************************************
            If wr = 31 Then
                q(qq, 0) = "Pair the odd nodes so that the edges joining them have least total weight."
                NetSize = GD1("ran1-4")
                ' Types 31 and 32 share the setup, solve and question text; only the answer
                ' differs.
                SetupNetwork(mpNetworkSolve.mpRIP, NetSize, PlotStr, EdgeStr, AnsEdgeStr)
                q(qq, i) = "<gg:0,0,9,5.3,-1>W`0.02`" & PlotStr & EdgeStr & "<\gg><cr>Pairings/Best solution:" & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                SolveNetwork(mpNetworkSolve.mpRIP, AnsPlotStr)
                an(qq, i) = "<gg:0,0,9,5.3,-1>W`0.02`" & FmtGrey(PlotStr) & AnsPlotStr & EdgeStr & "<\gg><cr>Pairings: " & RIPpairs & "<cr>Least total weight=" & RIPlength
            End If
            '*******************************************************************************
            If wr = 32 Then
                q(qq, 0) = "Find the shortest route starting and finishing at A which includes every edge."
                NetSize = GD1("ran1-4")
                SetupNetwork(mpNetworkSolve.mpRIP, NetSize, PlotStr, EdgeStr, AnsEdgeStr)
                q(qq, i) = "<gg:0,0,9,5.3,-1>W`0.02`" & PlotStr & EdgeStr & "<\gg><cr>Pairings/Best solution:" & AnsSpace(mpAnswerOptions.mp6lineLong, True)
                SolveNetwork(mpNetworkSolve.mpRIP, AnsPlotStr)
                ' The route length is shown as RIPnetlength plus RIPlength and their total, for
                ' example 50 and 12 shown with 62. Because + binds tighter than &, the total is
                ' formed before it is appended.
                an(qq, i) = "<gg:0,0,9,5.3,-1>W`0.02`" & FmtGrey(PlotStr) & AnsPlotStr & EdgeStr & "<\gg><cr>Pairings: " & RIPpairs & "<cr><Ar(>Poss. route: <A\>Length: <A)><Al(>" & RIProute & " <A\>" & RIPnetlength & " + " & RIPlength & Eq & RIPlength + RIPnetlength & "<A)>"
            End If
            '*******************************************************************************
            If wr = 41 Then
                q(qq, 0) = "Find a Hamiltonian cycle using the Nearest Neighbour algorithm (start at the ringed vertex):"
                ' Hamiltonian-cycle questions draw their size from Ran(1, 2) instead of GD1, so
                ' they use a smaller choice of networks.
                NetSize = Ran(1, 2)
                SetupNetwork(mpNetworkSolve.mpNearestNeighbour, NetSize, PlotStr, EdgeStr, RingNodeStr)
                q(qq, i) = "<gg:0,0,7.5,5.3,-1>W`0.02`" & PlotStr & EdgeStr & RingNodeStr & "<\gg><cr>Cycle/Length:"
                SolveNetwork(mpNetworkSolve.mpNearestNeighbour, AnsPlotStr)
                an(qq, i) = "<gg:0,0,7.5,5.3,-1>W`0.02`" & FmtGrey(PlotStr) & AnsPlotStr & EdgeStr & RingNodeStr & "<\gg><cr>Cycle:" & NearestNeighbourRoute & ".  Length=" & NearestNeighbourLength
            End If
            '*******************************************************************************
            If wr = 42 Then
                q(qq, 0) = "Find a lower bound for the Travelling Salesperson Problem (remove the ringed vertex):"
                NetSize = Ran(1, 2)
                SetupNetwork(mpNetworkSolve.mpLowerBound, NetSize, PlotStr, EdgeStr, RingNodeStr)
                q(qq, i) = "<gg:0,0,7.5,5.3,-1>W`0.02`" & PlotStr & EdgeStr & RingNodeStr & "<\gg><cr>Lower Bound:"
                SolveNetwork(mpNetworkSolve.mpLowerBound, AnsPlotStr)
                ' The bound is shown as two parts from the solver, LowerBoundMinEdgesLength and
                ' LowerBoundMSTLength, followed by their total LowerBoundLength.
                an(qq, i) = "<gg:0,0,7.5,5.3,-1>W`0.02`" & FmtGrey(PlotStr) & AnsPlotStr & EdgeStr & RingNodeStr & "<\gg><cr>Length = " & LowerBoundMinEdgesLength & " + " & LowerBoundMSTLength & Eq & LowerBoundLength
            End If
            '*******************************************************************************
            If wr = 43 Then
                q(qq, 0) = "Find the least upper bound for the Travelling Salesperson Problem,<cr>" & _
                "using the Nearest Neighbour algorithm from each vertex in turn:"
                ' The whole question is regenerated until at least two start vertices give
                ' different cycle lengths, so the "least" upper bound is a real choice; this is
                ' why q and an are rebuilt inside the loop.
                res = False
                Do
                    NetSize = Ran(1, 2)
                    SetupNetwork(mpNetworkSolve.mpNearestNeighbour, NetSize, PlotStr, EdgeStr, RingNodeStr)
                    q(qq, i) = ""
                    ' One copy of the network per vertex, each with that vertex ringed. Line
                    ' breaks come after every second copy and after the last, so with nodecount =
                    ' 5 the breaks fall after copies 2, 4 and 5.
                    For j = 1 To nodecount
                        q(qq, i) = q(qq, i) & "<gg:0,0,8,5.3,-1>W`0.02`" & PlotStr & EdgeStr & PlotRingedNode(j) & "<\gg>"
                        If (j Mod 2 = 0 Or j = nodecount) Then
                            q(qq, i) = q(qq, i) & "<cr><cr><cr><cr>"
                        End If
                    Next
                    q(qq, i) = q(qq, i) & "Best route:<cr>Least upper bound:"
                    an(qq, i) = ""
                    'determine least upper bound: best of all the nodes as start vertex
                    For j = 1 To nodecount
                        ' Set before each solve so that the solve for copy j starts from vertex j,
                        ' which matches the ringed node drawn beside it.
                        NearestNeighbourStart = j
                        SolveNetwork(mpNetworkSolve.mpNearestNeighbour, AnsPlotStr)
                        AnsEdgeStr = "<gg:0,-0.5,8,5.8,-1>W`0.02`" & FmtGrey(PlotStr) & AnsPlotStr & EdgeStr & PlotRingedNode(j) & "T`3.75`-0.25`" & _
                                     "Cycle:" & NearestNeighbourRoute & ".  Length=" & NearestNeighbourLength & "<\gg>"
                        an(qq, i) = an(qq, i) & AnsEdgeStr
                        If (j Mod 2 = 0 Or j = nodecount) Then
                            an(qq, i) = an(qq, i) & "<cr><cr>"
                        End If
                        ' The first start vertex seeds both trackers.
                        If j = 1 Then
                            MaximumLength = NearestNeighbourLength
                            MinimumLength = NearestNeighbourLength
                            TotalRoute = NearestNeighbourRoute
                        Else
                            ' MaximumLength is only set when j = 1, so this flags any start whose
                            ' length differs from the first start's.
                            If MaximumLength <> NearestNeighbourLength Then res = True
                            ' Strict < keeps the earlier route when two starts tie on length.
                            If NearestNeighbourLength < MinimumLength Then
                                MinimumLength = NearestNeighbourLength
                                TotalRoute = NearestNeighbourRoute
                            End If
                        End If
                    Next
                    an(qq, i) = an(qq, i) & "Example route: " & TotalRoute & "<cr>" & "Least upper bound: " & MinimumLength
                Loop Until res = True
            End If
            '*******************************************************************************
            If wr = 44 Then
                ' Same regenerate-until-different loop as type 43, here over the removed vertex.
                res = False
                Do
                    q(qq, 0) = "Find the greatest lower bound for the Travelling Salesperson Problem,<cr>" & _
                    "deleting each vertex in turn:"
                    NetSize = Ran(1, 2)
                    SetupNetwork(mpNetworkSolve.mpLowerBound, NetSize, PlotStr, EdgeStr, RingNodeStr)
                    q(qq, i) = ""
                    For j = 1 To nodecount
                        q(qq, i) = q(qq, i) & "<gg:0,0,8,5.3,-1>W`0.02`" & PlotStr & EdgeStr & PlotRingedNode(j) & "<\gg>"
                        If (j Mod 2 = 0 Or j = nodecount) Then
                            q(qq, i) = q(qq, i) & "<cr><cr><cr><cr>"
                        End If
                    Next
                    q(qq, i) = q(qq, i) & "Greatest lower bound:"
                    an(qq, i) = ""
                    'determine greatest lower bound: best of all the removed vertices
                    For j = 1 To nodecount
                        ' Chooses the vertex removed for this copy before solving, matching
                        ' PlotRingedNode(j).
                        LowerBoundStart = j
                        SolveNetwork(mpNetworkSolve.mpLowerBound, AnsPlotStr)
                        AnsEdgeStr = "<gg:0,-0.5,8,5.8,-1>W`0.02`" & FmtGrey(PlotStr) & AnsPlotStr & EdgeStr & _
                                     PlotRingedNode(j) & "T`3.75`-0.25`Length = " & LowerBoundMinEdgesLength & " + " & _
                                      LowerBoundMSTLength & Eq & LowerBoundLength & "<\gg>"
                        an(qq, i) = an(qq, i) & AnsEdgeStr
                        If (j Mod 2 = 0 Or j = nodecount) Then
                            an(qq, i) = an(qq, i) & "<cr><cr>"
                        End If
                        If j = 1 Then
                            MaximumLength = LowerBoundLength
                            MinimumLength = LowerBoundLength
                        Else
                            If MaximumLength <> LowerBoundLength Then res = True
                            ' Despite its name, MinimumLength here keeps the largest bound seen;
                            ' for bounds 30, 34 and 32 it ends at 34.
                            If LowerBoundLength > MinimumLength Then MinimumLength = LowerBoundLength
                        End If
                    Next
                    an(qq, i) = an(qq, i) & "Greatest lower bound: " & MinimumLength
                Loop Until res = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Bin packing: item sizes are generated in groups that each sum exactly to the bin size, then
    ''' first fit is applied to the scrambled, sorted or generated order, depending on wr.
    ''' </summary>
    Public Sub d1packing()

        ' --Bin packing

        '*******************************************************************************
        Dim PackQs As String, i As Integer
        Dim vtotal As Integer, objects As Integer
        Dim tem1 As Integer, tem2 As Integer, j As Integer, ans As String, res As Boolean
        Dim load(10) As Integer, contents(10) As String, maxloads(100) As Integer
        '*******************************************************************************
        PackQs = ""
        '*******************************************************************************
        For i = 1 To qsect
            '*******************************************************************************
            GetQ(i)
            '*******************************************************************************
            vtotal = GD1("ran1-11") + 9
            ' objects is the number of exact-fit groups generated below.
            objects = GD1("ran1-3") + 2
            tem1 = 1
            ' tem1 always points to the next free slot of DataArray, starting at 1.
            For j = 1 To objects
                DataArray(tem1) = Ran(1, vtotal - 1)
                ' A first item above half the bin gets one partner that completes the bin (bin 12,
                ' item 8 gives 4). Otherwise two more items are drawn (item 5, then Ran(1, 6), say
                ' 3, then 4).
                If DataArray(tem1) > vtotal / 2 Then
                    DataArray(tem1 + 1) = vtotal - DataArray(tem1)
                    tem1 = tem1 + 2
                Else
                    ' The second item is at most vtotal − first − 1, so the third item is at least
                    ' 1.
                    DataArray(tem1 + 1) = Ran(1, vtotal - DataArray(tem1) - 1)
                    DataArray(tem1 + 2) = vtotal - DataArray(tem1) - DataArray(tem1 + 1)
                    tem1 = tem1 + 3
                End If
            Next
            ' Either one extra item that belongs to no full group is added at tem1, or tem1 is
            ' stepped back. In both cases tem1 ends as the item count.
            If GD1("50-50x") Then
                DataArray(tem1) = Ran(1, vtotal - 1)
            Else
                tem1 = tem1 - 1
            End If
            ' Copies slots 0 to tem1 before scrambling, keeping the generated order in which each
            ' group sits together.
            Array.Copy(DataArray, maxloads, tem1 + 1)
            ' The question lists the items in scrambled order.
            ArrayScramble(DataArray, tem1)
            ans = ""
            For j = 1 To tem1
                ans = ans & DataArray(j) & "  "
            Next
            q(qq, i) = ans & "<cr>(Bin size " & vtotal & ")"
            '*******************************************************************************
            If wr = 1 Then
                q(qq, 0) = "Use the first fit algorithm to pack these objects into bins:"
                ' First fit works on the scrambled order exactly as shown in the question.
                PackQs = ans
            End If
            '*******************************************************************************
            If wr = 3 Then
                q(qq, 0) = "Use the first fit decreasing algorithm to pack these objects into bins:"
                ' The list is re-sorted for first fit decreasing, and the answer shows this sorted
                ' order.
                ArraySort(DataArray, tem1, -1)
                PackQs = ""
                For j = 1 To tem1
                    PackQs = PackQs & DataArray(j) & "  "
                Next
            End If
            '*******************************************************************************
            If wr = 5 Then
                q(qq, 0) = "Use the full bin algorithm to pack these objects into bins:"
                PackQs = ""
                For j = 1 To tem1
                    ' Restoring the generated order makes first fit fill each group's bin exactly:
                    ' every earlier bin is then full, so each group starts a new bin.
                    DataArray(j) = maxloads(j)
                    PackQs = PackQs & DataArray(j) & "  "
                Next
            End If
            '*******************************************************************************
            Array.Clear(contents, 0, contents.Length)
            ' Bins are reset for this question; slot 0 of load and contents is not used.
            Array.Clear(load, 0, load.Length)
            ' First fit: each item goes into the lowest-numbered bin that still has room. Every
            ' item is below vtotal, so an empty bin always accepts it and the Do loop ends.
            For j = 1 To tem1
                tem2 = 1
                res = False
                Do
                    If load(tem2) + DataArray(j) <= vtotal Then
                        load(tem2) = load(tem2) + DataArray(j)
                        contents(tem2) = contents(tem2) & DataArray(j) & "  "
                        res = True
                    Else
                        tem2 = tem2 + 1
                    End If
                Loop Until res = True
            Next
            ans = PackQs & "<cr>(Bin size " & vtotal & ")"
            ' Bins with zero load are skipped, so only used bins appear in the answer.
            For j = 1 To 10
                If load(j) > 0 Then
                    ans = ans & "<cr>Bin " & j & ": " & contents(j) & " [" & load(j) & "]"
                End If
            Next j
            an(qq, i) = ans
            ' The answer space is added to the question only after the answer text is complete.
            q(qq, i) = q(qq, i) & AnsSpace(mpAnswerOptions.mp8lineMedium, True)
        Next
    End Sub

    ''' <summary>
    ''' Order-of-algorithm questions: either name the order of a generated efficiency expression, or
    ''' scale a known time to a new problem size.
    ''' </summary>
    Public Sub d1order()
        '*******************************************************************************
        Dim OrderQs As String, i As Integer, Sig As Integer, j As Integer, ex As Integer
        Dim v As System.Collections.ObjectModel.Collection(Of Object), vtotal As Integer, times As Integer, varstr As String
        Dim base As Integer, reqtime As Integer
        '*******************************************************************************
        For i = 1 To qsect
            '*******************************************************************************
            GetQ(i)
            '*******************************************************************************
            If wr = 1 Then
                '*******************************************************************************
                'Order of algorithm and algebraic equivalents
                '*******************************************************************************
                q(qq, 0) = "Find the order of each algorithm, given its efficiency:"
                ' Builds a polynomial in n from random terms; times tracks the highest power drawn
                ' so far.
                v = New System.Collections.ObjectModel.Collection(Of Object)
                varstr = "<n>"
                initpoly(v, varstr)
                vtotal = GD1("ran1-3")
                times = 0
                For j = 1 To vtotal
                    ex = GD1("ran1-20") * GD1("+-")
                    Sig = GD1("ran1-10")
                    times = max(times, Sig)
                    ' A term whose power equals the running maximum gets a positive coefficient,
                    ' so the leading term shown is positive.
                    appendpolyterm(v, If(times = Sig, Math.Abs(ex), ex), Sig)
                Next
                OrderQs = display(v)
                '*******************************************************************************
                ex = GD1("ran1-6")
                ' The polynomial order is the default answer; the later branches can replace it.
                an(qq, i) = "Order <n>" & ix(times)
                ' For ex = 1 or 2 an exponential term with base Sig + 1 is added, where Sig is the
                ' last power drawn in the loop; Flip0101 decides whether it goes after or before
                ' the polynomial.
                If ex = 1 Or ex = 2 Then
                    If Flip0101() Then OrderQs &= Plus & Sig + 1 & "<^><n><\^>" Else OrderQs = Sig + 1 & "<^><n><\^> <#plus> " & OrderQs
                    an(qq, i) = "Order " & Sig + 1 & "<^><n><\^>"
                End If
                ' For ex = 1 or 3 a factorial term is added and the answer becomes order n!. With
                ' ex = 1 this replaces the exponential answer, and ex = 4 to 6 keep the polynomial
                ' answer.
                If ex = 1 Or ex = 3 Then
                    Sig = GD1("ran1-9") + 1
                    If Flip0101() Then OrderQs &= Plus & Sig & "<n>!" Else OrderQs = Sig & "<n>! <#plus> " & OrderQs
                    an(qq, i) = "Order <n>!"
                End If
                q(qq, i) = "Time taken = " & OrderQs & AnsSpace(mpAnswerOptions.mp2lineMedium, True)
            End If
            '*******************************************************************************
            If wr = 3 Then
                q(qq, 0) = "Solve the following:"
                ' base 1 gives a polynomial-order question; any other value gives an
                ' exponential-order one.
                base = GD1("50-50b") + 1
                vtotal = GD1("ran1-5")
                reqtime = GD1("ran1-6") + 5
                If base = 1 Then
                    times = GD1("ran1-4")
                    Sig = GD1("ran1-9") + 1
                    ' Time is Sig × size^times: Sig = 3, times = 2 and size 4 give 48 seconds, and
                    ' the answer for size 10 is 300 seconds.
                    q(qq, i) = "An algorithm has order <n>" & ix(times) & " and takes " & Sig * vtotal ^ times & " seconds to solve a problem of size " & vtotal & ".<cr>"
                    q(qq, i) = q(qq, i) & "Estimate the time taken to solve a problem of size " & reqtime & "."
                    an(qq, i) = Sig * reqtime ^ times & " seconds"
                Else
                    times = GD1("ran1-7") + 1
                    Sig = GD1("ran1-9") + 1
                    ' Time is Sig × times^size: Sig = 2, base 3 and size 4 give 162 seconds, and
                    ' the answer for size 8 is 13122 seconds.
                    q(qq, i) = "An algorithm has order " & times & "<^><n><\^> and takes " & Sig * times ^ vtotal & " seconds to solve a problem of size " & vtotal & ".<cr>"
                    q(qq, i) = q(qq, i) & "Estimate the time taken to solve a problem of size " & reqtime & "."
                    an(qq, i) = Sig * times ^ reqtime & " seconds"
                End If
                q(qq, i) = q(qq, i) & AnsSpace(mpAnswerOptions.mp8lineMedium, True)
            End If
            '*******************************************************************************
        Next
    End Sub

End Module
