' Loads and saves worksheets as comma-separated text, sends the three print choices to one shared
' print routine, and handles the registration and purchase menu items. Open first reads header
' rows, each a key and a value, up to an "End" row, placing them in form-level options and menu
' check states. It then reads one row per question, finds that question in the topic tree and
' rebuilds the list view from it. DoSave writes the same keys and rows so a saved sheet reopens.
' Savefilename, SavefilenameFlag and DirtyFlag link the two: Open records the name and clears the
' dirty flag, and Save asks for a name only when none is set.
Partial Friend Class FrontEnd
    Inherits System.Windows.Forms.Form

    Public cdlFileIOOpen As System.Windows.Forms.OpenFileDialog
    Public cdlFileIOSave As System.Windows.Forms.SaveFileDialog
    Public WithEvents txtTitle As System.Windows.Forms.TextBox
    Public WithEvents txtBlurb As System.Windows.Forms.TextBox
    Public WithEvents tvwMenu As System.Windows.Forms.TreeView
    Public WithEvents lvwSheet As System.Windows.Forms.ListView

    'these variables are form level since used in other subroutines
    Dim nodA As TreeNode
    ''' <summary>
    ''' Row count taken when Open or DoSave starts; Open uses it both to decide whether to ask
    ''' before overwriting and to remove the old rows, and DoSave writes exactly this many question
    ''' rows.
    ''' </summary>
    Dim NumQ As Integer

    ''' <summary>
    ''' Draws the frame of an answer area on the PDF object passed in, at (x, y) and xdim by ydim in
    ''' its user units. optStyle 0 draws nothing, 1 only a line along the top edge, 2 a rectangle,
    ''' and 3 or 4 a coloured rectangle with a glyph from font F4 at each corner.
    ''' </summary>
    Private Sub DoBox(ByRef clpdf As Object, ByRef x As Single, ByRef y As Single, ByRef xdim As Single, ByRef ydim As Single, Optional ByRef col As Integer = 0) ' rectangle for answers
        Dim txt As String
        If optStyle = 0 Then Exit Sub
        txt = ""
        ' The thin line width is set before every style, so whatever was set earlier does not
        ' carry into the box.
        clpdf.SetLineWidth(0.01)
        If optStyle = 1 Then
            clpdf.MoveTo(x, y)
            clpdf.LineTo(x + xdim, y)
        End If
        If optStyle = 3 Then
            clpdf.SetColorStroke(RGB(255, 128, 128))
            clpdf.SetColorFill(RGB(255, 128, 128))
            txt = Chr(169)
        End If
        If optStyle = 4 Then
            clpdf.SetColorStroke(RGB(0, 0, 128))
            clpdf.SetColorFill(RGB(128, 128, 255))
            txt = Chr(168)
        End If
        ' The rectangle reaches 0.2 past each side: with x = 2 and xdim = 5 it starts at 1.8 and
        ' is 5.4 wide. Styles 3 and 4 use the colours set just above.
        If optStyle >= 2 Then clpdf.Rectangle(x - 0.2, y, xdim + 0.4, ydim, , 0.2)
        ' Stroke goes back to black after the coloured rectangle, so the corner glyphs and later
        ' drawing are not tinted.
        If optStyle >= 3 Then clpdf.SetColorStroke(0)
        If optStyle >= 3 Then
            ' The left glyphs sit on x - 0.2 and the right-aligned ones on x + xdim + 0.2,
            ' matching the rectangle edges; the lower pair is raised by ToUser(10) so it sits
            ' above the bottom edge.
            clpdf.DrawText(x - 0.2, y, txt, "F4", 14)
            clpdf.DrawText(x + xdim + 0.2, y, txt, "F4", 14, DoPDF.pdfTextAlign.pdfAlignRight)
            clpdf.DrawText(x - 0.2, y + ydim - clpdf.ToUser(10), txt, "F4", 14)
            clpdf.DrawText(x + xdim + 0.2, y + ydim - clpdf.ToUser(10), txt, "F4", 14, DoPDF.pdfTextAlign.pdfAlignRight)
            ' Fill is reset to black so later text is not drawn in the box colour.
            clpdf.SetColorFill(0)
        End If
    End Sub

    Public Sub mnuOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpen.Click ' allow a previously saved database to be shown again
        NumQ = lvwSheet.Items.Count 'number of questions already in list

        ' The question is asked only when rows exist and have unsaved changes; a clean sheet is
        ' replaced silently.
        If NumQ > 0 And DirtyFlag Then
            If MsgBox("Do you wish to overwrite the current worksheet?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Alert") = MsgBoxResult.No Then Exit Sub
        End If

        Dim j As Integer
        Dim qid, num As String
        Dim item As String()
        Dim fileReader As Microsoft.VisualBasic.FileIO.TextFieldParser

        ' The per-user folder is created first so that both dialogs can start in it.
        Dim UserPath As String = MathSet.UserPath & "\" & MathSet.UserName
        'make sure it exists
        System.IO.Directory.CreateDirectory(UserPath)

        qid = ""
        num = ""
        Try
            cdlFileIOOpen.ShowReadOnly = False 'no read only checkbox
            cdlFileIOOpen.Filter = AppName & " files (*" & FileSuffix & ")|*" & FileSuffix
            cdlFileIOSave.Filter = AppName & " files (*" & FileSuffix & ")|*" & FileSuffix
            cdlFileIOOpen.FilterIndex = 1
            cdlFileIOSave.FilterIndex = 1
            cdlFileIOOpen.InitialDirectory = UserPath
            cdlFileIOSave.InitialDirectory = UserPath
            If cdlFileIOOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The save dialog is preloaded with the opened name so a later Save As suggests
                ' the same file.
                cdlFileIOSave.FileName = cdlFileIOOpen.FileName
            Else
                ' A cancelled open clears the file-name flag, so the next Save asks for a name
                ' even if the sheet had one.
                SavefilenameFlag = False
                Exit Sub
            End If
        Catch
            MsgBox("File not opened", MsgBoxStyle.Exclamation, "Warning")
            SavefilenameFlag = False
            Exit Sub
        End Try

        ' Exam headings are reset to defaults before reading, so a file lacking a key gets the
        ' default rather than the previous sheet's value.
        ExamSchoolName = SchoolName
        ExamDate = MonthName(Month(Now)) & " " & Year(Now) 'month and year format
        ExamGroup = "[Set/Class]"
        ExamTime = "Time:"
        ExamRubric = stockrubric
        ExamTitle = "Mathematics"
        optExamStyle = False

        ' All formula checks are cleared first, so only those the file lists end up set.
        mnuClearAllFormulae.PerformClick()
        mnuheadFormulae.HideDropDown()

        ' Quoted fields are honoured, so text that DoSave quoted, including commas and doubled
        ' quotes, comes back as one field.
        fileReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(cdlFileIOOpen.FileName)
        fileReader.TextFieldType = FileIO.FieldType.Delimited
        fileReader.SetDelimiters(",")
        fileReader.HasFieldsEnclosedInQuotes = True
        Try
            Do
                ' Unknown keys are skipped. If rows run out before "End", ReadFields gives
                ' Nothing, item(0) throws and the Catch below ends the open.
                item = fileReader.ReadFields()
                qid = item(0).ToString
                num = item(1).ToString
                ' DoSave writes booleans as #TRUE#/#FALSE#; mapping them to 1 and 0 lets the same
                ' value pass through CInt, CShort or CBool.
                If num = "#TRUE#" Then num = "1"
                If num = "#FALSE#" Then num = "0"

                If qid = "Title" Then txtTitle.Text = num
                If qid = "Blurb" Then txtBlurb.Text = num
                If qid = "Examtitle" Then ExamTitle = num
                If qid = "Examrubric" Then ExamRubric = num
                If qid = "Schoolname" Then ExamSchoolName = num
                If qid = "Examdate" Then ExamDate = num
                If qid = "Examgroup" Then ExamGroup = num
                If qid = "Examtime" Then ExamTime = num

                ' Each value becomes the menu item's CheckState (0 unchecked, 1 checked, 2
                ' indeterminate); a value that is not a number throws and ends the open.
                If qid = "fTrapeziumArea" Then mnuTrapeziumArea.CheckState = CInt(num)
                If qid = "fCircleAreaCircumference" Then mnuCircleAreaCircumference.CheckState = CInt(num)
                If qid = "fPrismVolume" Then mnuPrismVolume.CheckState = CInt(num)
                If qid = "fCylinderVolumeArea" Then mnuCylinderVolumeArea.CheckState = CInt(num)
                If qid = "fConeVolumeArea" Then mnuConeVolumeArea.CheckState = CInt(num)
                If qid = "fSphereVolumeArea" Then mnuSphereVolumeArea.CheckState = CInt(num)
                If qid = "fPythagoras" Then mnuPythagoras.CheckState = CInt(num)
                If qid = "fSOHCAHTOA" Then mnuSOHCAHTOA.CheckState = CInt(num)
                If qid = "fSineCosineRule" Then mnuSineCosineRule.CheckState = CInt(num)
                If qid = "fQuadraticFormula" Then mnuQuadraticFormula.CheckState = CInt(num)

                ' CSng reads with the current culture, as CStr wrote it in DoSave.
                If qid = "SpaceBeforeMain" Then SpcBeforeMain = CSng(num)
                If qid = "SpaceBeforeSub" Then SpcBeforeSub = CSng(num)

                If qid = "FontName" Then optFontname = CShort(num)
                If qid = "FontSize" Then optFontsize = CShort(num)
                If qid = "Style" Then optStyle = CShort(num)

                If qid = "Formulae" Then optFormulae = CBool(num)
                If qid = "Examples" Then optExamples = CBool(num)
                If qid = "Exam" Then optExamStyle = CBool(num)
                ' A true "OnSheet" value gives working space 2 and a false one 0; DoSave writes
                ' only "WorkingSpace", which is stored as read.
                If qid = "OnSheet" Then optWorkingSpace = If(CBool(num), 2, 0)
                If qid = "WorkingSpace" Then optWorkingSpace = CShort(num)
                If qid = "HideAnswers" Then optHideAnswers = CBool(num)

                If qid = "MarginTop" Then MarginTop = CShort(num)
                If qid = "MarginBottom" Then MarginBottom = CShort(num)
                If qid = "MarginLeft" Then MarginLeft = CShort(num)
                If qid = "MarginRight" Then MarginRight = CShort(num)
                If qid = "Seed" Then optSeed = CShort(num)

            Loop Until qid = "End"
            'now to the data
        Catch
            ' The header failed, so the question list has not yet been cleared, though headings
            ' already read stay changed.
            fileReader.Close()
            MsgBox("Error opening file", MsgBoxStyle.Exclamation, "Warning")
            SavefilenameFlag = False
            Exit Sub
        End Try
        ' With no title in the file, the full path with the suffix removed is used as the title.
        If txtTitle.Text = "" Then txtTitle.Text = Replace(cdlFileIOOpen.FileName, FileSuffix, "")
        With lvwSheet
            If NumQ > 0 Then
                ' Rows are removed from the end so the indexes still to be removed do not shift.
                For j = NumQ - 1 To 0 Step -1
                    .Items.RemoveAt(j)
                Next j
            End If
            ' A row that cannot be read, such as one with a single field or an id of a node
            ' near the root, ends the open as a bad header does, and the file is let go.
            Try
            While Not fileReader.EndOfData
                item = fileReader.ReadFields()
                qid = item(0).ToString
                num = item(1).ToString
                ' Part counts are kept in 1..MaxParts: "0" or a non-numeric value becomes 1, and
                ' anything above MaxParts becomes MaxParts.
                If Val(num) < 1 Then num = "1"
                If Val(num) > MaxParts Then num = MaxParts
                'check it is a valid qid

                Dim foundNodes() As TreeNode = tvwMenu.Nodes.Find(qid, True)
                ' Find with searchAllChildren matches node keys at any depth, and the first match
                ' is used.
                If foundNodes.GetLength(0) > 0 Then 'exact match so ok
                    nodA = foundNodes(0)
                    j = .Items.Count
                    ' The row text is replaced by its 1-based position (three rows already present
                    ' gives "4"); subitem 1 holds the parts and subitem 2 reads "parent - node
                    ' [grandparent]". The node's Tag is what DoSave later writes as the id.
                    .Items.Add(nodA.Text).Text = j + 1
                    .Items(j).SubItems.Add(num)
                    .Items(j).SubItems.Add(nodA.Parent.Text + " - " + nodA.Text & "  [" & nodA.Parent.Parent.Text + "]")
                    .Items(j).ImageKey = nodA.ImageKey
                    .Items(j).Tag = nodA.Tag
                Else ' this question no longer exists
                    ' An unknown id with a "/" after its first character is retried with only the
                    ' part before it, so "abc/2" is looked up as "abc".
                    If InStr(qid, "/") > 1 Then 'has a trailing positioner value at the end - numeric qltype 
                        qid = Mid(qid, 1, InStr(qid, "/") - 1)
                        foundNodes = tvwMenu.Nodes.Find(qid, True)
                        If foundNodes.GetLength(0) > 0 Then
                            nodA = foundNodes(0)
                            j = .Items.Count
                            .Items.Add(nodA.Text).Text = j + 1
                            .Items(j).SubItems.Add(num)
                            .Items(j).SubItems.Add(nodA.Parent.Text + " - " + nodA.Text & "  [" & nodA.Parent.Parent.Text + "]")
                            .Items(j).ImageKey = nodA.ImageKey
                            .Items(j).Tag = nodA.Tag
                            ' The row was added under the shortened id, so the message gives its
                            ' new number, j + 1.
                            MsgBox(String.Format("Question {1} [{0}] is outdated and has been modified; please check your worksheet and re-save.", nodA.Parent.Text + " - " + nodA.Text, j + 1), MsgBoxStyle.Exclamation, AppName)
                        Else 'not there anymore so just ignore
                            ' The row is skipped; the number shown is the position it would have
                            ' taken.
                            MsgBox(String.Format("Question {1} [{0}] is outdated and has been deleted; please check your worksheet and re-save.", qid, .Items.Count + 1), MsgBoxStyle.Exclamation, AppName)
                        End If
                    Else 'no longer exists at all
                        MsgBox(String.Format("Question {1} [{0}] is outdated and has been deleted; please check your worksheet and re-save.", qid, .Items.Count + 1), MsgBoxStyle.Exclamation, AppName)
                    End If
                End If
            End While
            Catch
                MsgBox("Error opening file", MsgBoxStyle.Exclamation, "Warning")
                SavefilenameFlag = False
                Exit Sub
            Finally
                ' The parser is closed on success and on error alike, including the early Exit Sub
                ' in the Catch.
                fileReader.Close()
            End Try
        End With

        ' After a successful open the name is kept for Save, UpdateOptions runs once every option
        ' has been read, and the dirty flag is cleared last.
        Savefilename = cdlFileIOOpen.FileName
        SavefilenameFlag = True
        UpdateOptions()
        DirtyFlag = False
        Exit Sub

    End Sub


    Public Sub mnuPrintA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintA.Click ' print answers only
        ' An empty SchoolName stands for the demonstration version, which blocks printing answers;
        ' printing questions only stays allowed.
        If SchoolName = "" Then
            MsgBox("Cannot print answers in the demonstration version.", MsgBoxStyle.Information, "Alert")
        Else
            ' The print routine reads these two flags, so they are set before it is called.
            optShowQuestions = False
            optShowAnswers = True
            mnuPrint_Click()
        End If
    End Sub

    Public Sub mnuPrintQ_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintQ.Click 'print questions
        optShowQuestions = True
        optShowAnswers = False
        mnuPrint_Click()
    End Sub

    Public Sub mnuPrintQA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintQA.Click
        optShowQuestions = True
        optShowAnswers = True
        mnuPrint_Click()
    End Sub

    Public Sub mnuRegisterMP_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRegisterMP.Click
        ' InputBox returns "" when cancelled, so a cancel does nothing.
        Dim key As String = InputBox("Enter your registration key:", "Register")
        If key = "" Then Exit Sub
        ' The licence server decides; a refused key leaves the demonstration version in place.
        If Not LicenceServer.Register(key) Then MsgBox("The registration key was not accepted.", MsgBoxStyle.Exclamation, AppName)
    End Sub


    Public Sub mnuSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSave.Click 'saves the current paper
        ' A name is asked for only when neither Open nor an earlier Save As has set one.
        If SavefilenameFlag = False Then
            DoSave(True)
        Else
            DoSave(False)
        End If
    End Sub


    Public Sub mnuSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSaveAs.Click
        DoSave(True)
    End Sub

    Private Sub MainMenu1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MainMenu1.ItemClicked
        ' Only the item tagged "BUY" opens the purchase page; where no viewer can start, it says where the page is.
        If e.ClickedItem.Tag = "BUY" Then
            Try
                ' Process.Start hands the address to the system's default handler; if that fails,
                ' the Catch shows the address instead.
                System.Diagnostics.Process.Start(MathSet.MPWebBuy)
            Catch
                MsgBox("The purchase page is " & MathSet.MPWebBuy, MsgBoxStyle.Information, AppName)
            End Try
        End If

    End Sub

    Private Sub DoSave(ByRef saveas As Boolean)
        ' An empty list is not saved and leaves the dirty flag as it was.
        NumQ = lvwSheet.Items.Count 'number of questions already in list
        If NumQ = 0 Then Exit Sub

        If SchoolName = "" Then
            MsgBox("Saving is disabled in the demonstration version.", MsgBoxStyle.Information, "Alert")
            Exit Sub
        End If
        'save the diagram seed for next time
        optSeed = Int(Val(nudSeed.Value))

        ' Save As, and Save of a sheet not yet named, ask for the name in the folder Open uses.
        If saveas Then
            Dim UserPath As String = MathSet.UserPath & "\" & MathSet.UserName
            System.IO.Directory.CreateDirectory(UserPath)
            cdlFileIOSave.Filter = AppName & " files (*" & FileSuffix & ")|*" & FileSuffix
            cdlFileIOSave.FilterIndex = 1
            cdlFileIOSave.InitialDirectory = UserPath
            ' A cancelled dialog leaves the earlier name and flag unchanged.
            If cdlFileIOSave.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            Savefilename = cdlFileIOSave.FileName
            SavefilenameFlag = True
        End If

        ' The header keys mnuOpen_Click reads, then "End", then one row per question: its topic
        ' code and its number of parts. Text is quoted with any quote doubled, and booleans are
        ' written as #TRUE#/#FALSE#; the spacings are quoted, since a decimal comma would split them.
        Dim header As Object(,) = {{"Title", txtTitle.Text}, {"Blurb", txtBlurb.Text}, {"Examtitle", ExamTitle}, {"Examrubric", ExamRubric}, _
            {"Schoolname", ExamSchoolName}, {"Examdate", ExamDate}, {"Examgroup", ExamGroup}, {"Examtime", ExamTime}, _
            {"fTrapeziumArea", CInt(mnuTrapeziumArea.CheckState)}, {"fCircleAreaCircumference", CInt(mnuCircleAreaCircumference.CheckState)}, _
            {"fPrismVolume", CInt(mnuPrismVolume.CheckState)}, {"fCylinderVolumeArea", CInt(mnuCylinderVolumeArea.CheckState)}, _
            {"fConeVolumeArea", CInt(mnuConeVolumeArea.CheckState)}, {"fSphereVolumeArea", CInt(mnuSphereVolumeArea.CheckState)}, _
            {"fPythagoras", CInt(mnuPythagoras.CheckState)}, {"fSOHCAHTOA", CInt(mnuSOHCAHTOA.CheckState)}, _
            {"fSineCosineRule", CInt(mnuSineCosineRule.CheckState)}, {"fQuadraticFormula", CInt(mnuQuadraticFormula.CheckState)}, _
            {"SpaceBeforeMain", CStr(SpcBeforeMain)}, {"SpaceBeforeSub", CStr(SpcBeforeSub)}, _
            {"FontName", optFontname}, {"FontSize", optFontsize}, {"Style", optStyle}, {"Formulae", optFormulae}, {"Examples", optExamples}, _
            {"Exam", optExamStyle}, {"WorkingSpace", optWorkingSpace}, {"HideAnswers", optHideAnswers}, {"MarginTop", MarginTop}, _
            {"MarginBottom", MarginBottom}, {"MarginLeft", MarginLeft}, {"MarginRight", MarginRight}, {"Seed", optSeed}, {"End", 0}}
        ' Wraps text in quotes and doubles any inner quote, so He said "hi" becomes "He said
        ' ""hi""".
        Dim quote = Function(s As String) Chr(34) & Replace(s, Chr(34), Chr(34) & Chr(34)) & Chr(34)
        Dim i As Integer
        Dim v As Object
        Try
            ' The writer replaces any existing file and is closed by Using even when a write
            ' throws.
            Using fileWriter As New System.IO.StreamWriter(Savefilename)
                For i = 0 To header.GetUpperBound(0)
                    v = header(i, 1)
                    ' Integer values such as the CInt check states are written bare, booleans
                    ' become the markers, and any other type, strings included, is quoted.
                    If TypeOf v Is Boolean Then v = If(v, "#TRUE#", "#FALSE#") Else If TypeOf v IsNot Integer Then v = quote(v)
                    fileWriter.WriteLine(quote(header(i, 0)) & "," & v)
                Next
                For i = 0 To NumQ - 1
                    ' Question rows follow in list order, so reopening gives the same numbering.
                    fileWriter.WriteLine(quote(lvwSheet.Items(i).Tag) & "," & quote(lvwSheet.Items(i).SubItems(1).Text))
                Next
            End Using
        Catch
            MsgBox("File not saved", MsgBoxStyle.Exclamation, "Warning")
            Exit Sub
        End Try
        ' The dirty flag is cleared only once every row has been written.
        DirtyFlag = False

    End Sub

End Class
