''' <summary>
''' The print: the sheet is generated again from its seed and laid out on A4 pages, within the
''' margins, into a PDF in the user's folder, with questions and answers as optShowQuestions and
''' optShowAnswers say.
''' </summary>
Partial Friend Class FrontEnd

    Dim PrintY As Single ' top of the free space on the page, in cm

    ''' <summary>Prints the sheet and opens the PDF in the system's viewer, or says where it is.</summary>
    Public Sub mnuPrint_Click()
        Dim file As String = PrintPDF()
        Try
            Process.Start(file)
        Catch
            MsgBox("The worksheet has been printed to " & file, MsgBoxStyle.Information, AppName)
        End Try
    End Sub

    ''' <summary>Generates every question and writes the PDF; returns its file name.</summary>
    Friend Function PrintPDF() As String
        Dim i, j As Integer
        Dim parts As New List(Of String)
        ' Some generators measure text through classpdf, so it is made before them.
        classpdf = New DoPDF
        PrintWidth = 21 - (MarginLeft + MarginRight) * 0.1
        PrintHeight = 29.7 - (MarginTop + MarginBottom) * 0.1
        ' The same seed gives the same numbers in a questions print and an answers print.
        optSeed = Int(Val(nudSeed.Value))
        RandomClass = New Random(optSeed)
        resetvars()
        For i = 1 To lvwSheet.Items.Count
            qgen(CStr(lvwSheet.Items(i - 1).Tag), i, CInt(lvwSheet.Items(i - 1).SubItems(1).Text))
        Next

        PrintPage()
        If optShowQuestions And optExamStyle Then
            PrintY += 5
            For Each s As String In {"<bb>" & ExamSchoolName, "<bb>" & ExamTitle, txtTitle.Text, ExamGroup, ExamDate, ExamTime}
                PrintCentred(s, optFontsize * 1.5)
            Next
            PrintY += 2
            PrintCentred(FormatText(ExamRubric.Replace(vbCrLf, NL), 1, mpQA.Q), optFontsize)
            PrintPage()
        End If
        PrintCentred("<bb>" & txtTitle.Text, optFontsize * 1.5)
        If optShowQuestions Then
            If txtBlurb.Text <> "" Then PrintBlock("", FormatText(txtBlurb.Text.Replace(vbCrLf, NL), 1, mpQA.Q), parts, False)
            If optFormulae Then
                Dim items() As ToolStripMenuItem = {mnuPythagoras, mnuSOHCAHTOA, mnuCircleAreaCircumference, mnuPrismVolume, mnuSphereVolumeArea, mnuConeVolumeArea, mnuCylinderVolumeArea, mnuSineCosineRule, mnuQuadraticFormula, mnuTrapeziumArea}
                Dim texts() As String = {FormulaPythag, FormulaSOHCAHTOA, FormulaCircle, FormulaPrism, FormulaSphere, FormulaCone, FormulaCylinder, FormulaTriangleABC, FormulaQuadratic, FormulaTrapezium}
                For j = 0 To 9
                    If items(j).Checked And texts(j) <> "" Then parts.Add(texts(j))
                Next
                If parts.Count > 0 Then PrintBlock("", "<bb>Formulae", parts, False)
            End If
            For i = 1 To lvwSheet.Items.Count
                parts.Clear()
                For j = 1 To NumParts(i)
                    parts.Add(q(i, j))
                Next
                PrintBlock(i & ":", q(i, 0), parts, True)
            Next
        End If
        If optShowAnswers Then
            If optShowQuestions Then PrintPage()
            PrintCentred("<bb>Answers", optFontsize * 1.2)
            For i = 1 To lvwSheet.Items.Count
                parts.Clear()
                For j = 1 To NumParts(i)
                    parts.Add(an(i, j))
                Next
                PrintBlock(i & ":", "", parts, True)
            Next
        End If

        ' The title may be the sheet's file path; its last part names the PDF.
        Dim name As String = txtTitle.Text.Substring(txtTitle.Text.LastIndexOfAny("\/".ToCharArray) + 1)
        For Each c As Char In IO.Path.GetInvalidFileNameChars
            name = name.Replace(c, "_")
        Next
        If name = "" Then name = AppName
        If optShowAnswers Then name &= If(optShowQuestions, " with answers", " answers")
        ' The user's folder UserPath\UserName, joined so that other programs can open the file too.
        Dim folder As String = IO.Path.Combine(MathSet.UserPath, MathSet.UserName)
        IO.Directory.CreateDirectory(folder)
        PrintPDF = IO.Path.Combine(folder, name & ".pdf")
        classpdf.Save(PrintPDF)
    End Function

    Private Sub PrintPage()
        classpdf.NewPage()
        PrintY = MarginTop * 0.1
    End Sub

    ''' <summary>Prints a markup line centred between the margins.</summary>
    Private Sub PrintCentred(ByVal text As String, ByVal size As Single)
        Dim b = ModPrint.Layout(text, size)
        If PrintY + b.A + b.D > 29.7 - MarginBottom * 0.1 Then PrintPage()
        PrintBox(b, MarginLeft * 0.1 + (PrintWidth - b.W) / 2, PrintY + b.A)
        PrintY += b.A + b.D + 0.3
    End Sub

    ''' <summary>
    ''' Prints a question or answer: its label in the margin and its heading, then the parts, lettered
    ''' when there are several, in as many columns as the widest allows. A row that does not fit
    ''' goes onto a new page, and the heading stays with the first row. The margin holds the sheet's
    ''' widest question number, and at least two digits.
    ''' </summary>
    Private Sub PrintBlock(ByVal label As String, ByVal heading As String, ByVal parts As List(Of String), ByVal letters As Boolean)
        Dim nw As Single = TextLength(Math.Max(55, lvwSheet.Items.Count) & ": "), x0 As Single = MarginLeft * 0.1 + nw, bottom As Single = 29.7 - MarginBottom * 0.1
        Dim lw As Single = If(letters And parts.Count > 1, TextLength("m) "), 0), gap As Single = optFontsize * 0.01, r, k As Integer
        Dim head = ModPrint.Layout(heading, optFontsize), boxes = parts.Select(Function(s) ModPrint.Layout(s, optFontsize)).ToList
        ' A part wider than the page is set smaller to fit.
        For k = 0 To boxes.Count - 1
            If boxes(k).W + lw > PrintWidth - nw Then boxes(k) = ModPrint.Layout(parts(k), optFontsize * (PrintWidth - nw - lw) / boxes(k).W)
        Next
        Dim cols = Math.Max(1, Math.Min(6, boxes.Count))
        Do While cols > 1 AndAlso boxes.Max(Function(o) o.W) + lw + nw / 2 > (PrintWidth - nw) / cols
            cols -= 1
        Loop
        PrintY += SpcBeforeMain
        If heading <> "" Then
            If PrintY + head.A + head.D + If(boxes.Count > 0, SpcBeforeSub + boxes.Take(cols).Max(Function(o) o.A + o.D), 0) > bottom Then PrintPage()
            PrintBox(ModPrint.Layout("<bb>" & label, optFontsize), x0 - nw, PrintY + head.A)
            PrintBox(head, x0, PrintY + head.A)
            PrintY += head.A + head.D + gap
            label = ""
        End If
        For r = 0 To (boxes.Count - 1) \ cols
            Dim row = boxes.Skip(r * cols).Take(cols).ToList, a = row.Max(Function(o) o.A), d = row.Max(Function(o) o.D)
            If PrintY + SpcBeforeSub + a + d > bottom Then PrintPage()
            PrintY += SpcBeforeSub
            If label <> "" Then PrintBox(ModPrint.Layout("<bb>" & label, optFontsize), x0 - nw, PrintY + a)
            label = ""
            For k = 0 To row.Count - 1
                Dim x As Single = x0 + k * (PrintWidth - nw) / cols
                If lw > 0 Then PrintBox(ModPrint.Layout(Chr(97 + r * cols + k) & ")", optFontsize), x, PrintY + a)
                PrintBox(row(k), x + lw, PrintY + a)
            Next
            PrintY += a + d + gap
        Next
    End Sub

    ''' <summary>Draws a laid-out markup box at its baseline, and its answer spaces through DoBox.</summary>
    Private Sub PrintBox(ByVal b As ModPrint.Box, ByVal x As Single, ByVal y As Single)
        ModPrint.AnswerBoxes.Clear()
        ModPrint.Draw(classpdf, b, x, y)
        For Each rc As RectangleF In ModPrint.AnswerBoxes
            ' DoBox reaches 0.2 beyond the space on each side; an underline goes at its foot.
            Dim bx As Single = rc.X + 0.2, by As Single = If(optStyle = 1, rc.Bottom, rc.Y), bw As Single = rc.Width - 0.4, bh As Single = rc.Height
            DoBox(classpdf, bx, by, bw, bh)
        Next
    End Sub

End Class
