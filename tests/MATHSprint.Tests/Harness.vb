' The generators share module state (Dict, q, an, RandomClass), so test classes must not run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the generators as a print does: seeded, with the pools rebuilt, one question at a time.
''' </summary>
Friend Module Harness
    ''' <summary>Seeds RandomClass and rebuilds the pools; sets what text widths and numbers read.</summary>
    Sub Reset(Optional ByVal seed As Integer = 1)
        RandomClass = New Random(seed)
        resetvars()
        classpdf = New DoPDF : optFontsize = 12 : MarginLeft = 15 : MarginRight = 15
        DecimalSeparator = "." : ListSeparator = "," : optWorkingSpace = 0
    End Sub

    ''' <summary>Sets a pool to the given entries, drawn in this order on the first pass.</summary>
    Sub Pool(ByVal key As String, ParamArray entries() As String)
        Dict(key) = New Ditems With {.pointer = 0, .ubound = entries.GetUpperBound(0), .entry = entries}
    End Sub

    ''' <summary>Generates question 1 of the given topic code with the given number of parts.</summary>
    Sub Gen(ByVal code As String, Optional ByVal parts As Integer = 1)
        qgen(code, 1, parts)
    End Sub

    ''' <summary>
    ''' Generates each topic code from seeds 1 to seeds with the given number of parts, and fails
    ''' naming every code that throws or leaves a part without a question or an answer.
    ''' </summary>
    Sub AssertEveryPartFilled(ByVal codes As IEnumerable(Of String), ByVal parts As Integer, Optional ByVal seeds As Integer = 1)
        Dim failed As New List(Of String)
        For Each code In codes
            For seed = 1 To seeds
                Try
                    Reset(seed)
                    Gen(code, parts)
                    For p = 1 To parts
                        If q(1, p) = "" Or an(1, p) = "" Then failed.Add(code & " seed " & seed & " part " & p & " empty") : Exit For
                    Next
                Catch ex As Exception
                    failed.Add(code & " seed " & seed & ": " & ex.Message)
                End Try
            Next
        Next
        Assert.True(failed.Count = 0, String.Join(vbLf, failed))
    End Sub

    ''' <summary>
    ''' Starts a timer that answers the modal windows as they open: into one with a text box it types
    ''' the key and clicks OK, into a file dialog it types the key as the file name and clicks Open,
    ''' and any other it closes. Each window's title is added to shown.
    ''' </summary>
    Function Answering(ByVal key As String, ByVal shown As List(Of String)) As Windows.Forms.Timer
        Answering = New Windows.Forms.Timer With {.Interval = 200}
        AddHandler Answering.Tick, Sub()
                                       Dim w = Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form).FirstOrDefault(Function(m) m.Modal)
                                       If w Is Nothing Then Exit Sub
                                       shown.Add(w.Text)
                                       Dim box = AllControls(w).OfType(Of Windows.Forms.TextBox).FirstOrDefault
                                       Dim open = AllControls(w).OfType(Of Windows.Forms.Button).FirstOrDefault(Function(b) b.Text = "Open")
                                       If open IsNot Nothing Then AllControls(w).OfType(Of Windows.Forms.ComboBox).First(Function(c) c.GetType Is GetType(Windows.Forms.ComboBox) And c.DropDownStyle = Windows.Forms.ComboBoxStyle.DropDown).Text = key : open.PerformClick() : Exit Sub
                                       If box Is Nothing Then w.Close() : Exit Sub
                                       box.Text = key
                                       AllControls(w).OfType(Of Windows.Forms.Button).First(Function(b) b.Text = "OK").PerformClick()
                                   End Sub
        Answering.Start()
    End Function

    Function AllControls(ByVal c As Windows.Forms.Control) As IEnumerable(Of Windows.Forms.Control)
        Return c.Controls.Cast(Of Windows.Forms.Control).SelectMany(Function(k) {k}.Concat(AllControls(k)))
    End Function
End Module
