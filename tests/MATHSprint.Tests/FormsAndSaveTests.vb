''' <summary>
''' The Options and exam front cover windows as FrontEnd opens them, the About box, and Save:
''' what a change in a window reaches, and what Save writes for File > Open to read back.
''' </summary>
Public Class FormsAndSaveTests
    ''' <summary>
    ''' Uses the program's default form instances, so the FrontEnd, Options and ExamInfo reached
    ''' here are the same objects that the menu handlers open and update.
    ''' </summary>
    Private ReadOnly Forms As Global.MATHSprint.My.MyProject.MyForms = Global.MATHSprint.My.MyProject.Forms

    <Fact>
    Public Sub OptionsControlsSetPrintOptions()
        ' FrontEnd is made first: under Mono its designer part sets optFontsize through nudFontSize.
        Dim fe = Forms.FrontEnd
        ' Sets known values before the window opens, so the checks that follow can show that
        ' Options reads the globals on opening and writes them back on each change.
        optStyle = 2 : optHideAnswers = False : SpcBeforeSub = 0.2 : optFontsize = 12 : MarginTop = 10 : DirtyFlag = False
        fe.mnuEditOptions_Click(Nothing, EventArgs.Empty)
        Dim o = Forms.Options
        ' Lets the newly shown Options window handle its pending messages, so its controls hold
        ' the loaded values before they are read.
        Windows.Forms.Application.DoEvents()
        Assert.Equal(2, o.cmbStyle.SelectedIndex)
        ' Loading the current values into the controls must not count as an edit, or every sheet
        ' would be marked unsaved just by opening Options.
        Assert.False(DirtyFlag)
        ' Each control writes its global at once, with no OK step, so the asserts straight after
        ' the four changes already see the new values.
        o.cmbStyle.SelectedIndex = 4
        o.chkHideAnswers.Checked = True
        o.nudSpcBeforeSub.Value = 0.7D
        o.nudMarginTop.Value = 25
        Assert.Equal(4, optStyle)
        Assert.True(optHideAnswers)
        Assert.Equal(0.7F, SpcBeforeSub)
        Assert.Equal(25, MarginTop)
        Assert.True(DirtyFlag)
        o.butClose.PerformClick()
    End Sub

    <Fact>
    Public Sub ExamInfoControlsSetExamFieldsAndFrontEnd()
        Dim fe = Forms.FrontEnd
        ' Starts with the exam flag off on both windows and the sheet clean, so the later asserts
        ' show what the ExamInfo controls change.
        ExamGroup = "[Set/Class]" : optExamStyle = False : DirtyFlag = False
        fe.mnuExamFrontCover.PerformClick()
        Dim x = Forms.ExamInfo
        Assert.Equal("[Set/Class]", x.txtGroup.Text)
        Assert.False(DirtyFlag)
        x.txtGroup.Text = "10X"
        x.txtRubric.Text = "Answer all." & vbCrLf & "No calculators."
        x.chkExam.Checked = True
        Assert.Equal("10X", ExamGroup)
        Assert.Equal("Answer all." & vbCrLf & "No calculators.", ExamRubric)
        Assert.True(optExamStyle)
        ' The exam tick box on ExamInfo also sets the matching box on FrontEnd, so the two always
        ' show the same exam setting.
        Assert.True(fe.chkExam.Checked)
        Assert.True(DirtyFlag)
        x.butClose.PerformClick()
    End Sub

    <Fact>
    Public Sub AboutShowsDemonstrationVersion()
        Forms.FrontEnd.mnuAboutMP_Click(Nothing, EventArgs.Empty)
        Assert.StartsWith("Demonstration Version", Forms.frmAbout.lblLicensee.Text)
        Assert.EndsWith(" V5.03", Forms.frmAbout.lblTitle.Text)
        Forms.frmAbout.butOK.PerformClick()
        Assert.False(Forms.frmAbout.Visible)
    End Sub

    ''' <summary>Builds a sheet of the given topic codes, each with 3 parts, on a fresh FrontEnd.</summary>
    Private Function Sheet(ByVal file As String, ParamArray codes() As String) As FrontEnd
        ' Each row matches the sheet layout: the text is its position, SubItems(1) is the number
        ' of parts, SubItems(2) is the shown name, and Tag is the topic code that Save writes.
        Dim fe As New FrontEnd
        For Each c In codes
            With fe.lvwSheet.Items.Add(CStr(fe.lvwSheet.Items.Count + 1))
                .SubItems.Add("3") : .SubItems.Add(c) : .Tag = c
            End With
        Next
        ' With a file name already set, Save writes to it without asking for one, and DirtyFlag
        ' starts set so the test can check that Save clears it.
        Savefilename = file : SavefilenameFlag = True : DirtyFlag = True
        Return fe
    End Function

    <Fact>
    Public Sub SaveWritesHeaderEndAndRowsAsOpenReadsThem()
        Dim file = IO.Path.GetTempFileName()
        Dim fe = Sheet(file, "surds.1/2", "tables.7", "prime.3")
        ' Changes only the middle row's part count, so the rows read back must keep their order
        ' and their own counts: 3, 10, 3.
        fe.lvwSheet.Items(1).SubItems(1).Text = "10"
        ' A title with embedded quotes checks that Save quotes and doubles them, so the CSV parser
        ' returns the text unchanged.
        fe.txtTitle.Text = "Year 10 ""revision"""
        fe.nudSeed.Value = 77
        fe.mnuPythagoras.CheckState = Windows.Forms.CheckState.Checked
        optStyle = 3 : optHideAnswers = True : SpcBeforeMain = 0.5 : ExamRubric = "Answer all." & vbCrLf & "Show working."
        ' A non-empty school name is what lets Save write at all; the Finally block clears it
        ' again so later tests stay in the demonstration state.
        SchoolName = "Test School"
        Try
            fe.mnuSave_Click(Nothing, EventArgs.Empty)
        Finally
            SchoolName = ""
        End Try
        Dim head As New Dictionary(Of String, String), rows As New List(Of String)
        ' Reads the file as quoted CSV: key,value header rows up to the row whose first field is
        ' End, then one code,parts row for each sheet row.
        Using p As New FileIO.TextFieldParser(file)
            p.TextFieldType = FileIO.FieldType.Delimited : p.SetDelimiters(",") : p.HasFieldsEnclosedInQuotes = True
            Dim f = p.ReadFields()
            Do Until f(0) = "End"
                head(f(0)) = f(1) : f = p.ReadFields()
            Loop
            While Not p.EndOfData
                f = p.ReadFields() : rows.Add(f(0) & "|" & f(1))
            End While
        End Using
        For Each k In Split("Title Blurb Examtitle Examrubric Schoolname Examdate Examgroup Examtime fTrapeziumArea fCircleAreaCircumference fPrismVolume fCylinderVolumeArea fConeVolumeArea fSphereVolumeArea fPythagoras fSOHCAHTOA fSineCosineRule fQuadraticFormula SpaceBeforeMain SpaceBeforeSub FontName FontSize Style Formulae Examples Exam WorkingSpace HideAnswers MarginTop MarginBottom MarginLeft MarginRight Seed")
            Assert.True(head.ContainsKey(k), k)
        Next
        Assert.Equal("Year 10 ""revision""", head("Title"))
        Assert.Equal("Answer all." & vbCrLf & "Show working.", head("Examrubric"))
        Assert.Equal("1", head("fPythagoras"))
        Assert.Equal("0", head("fSOHCAHTOA"))
        Assert.Equal(0.5F, CSng(head("SpaceBeforeMain")))
        Assert.Equal("3", head("Style"))
        ' Booleans are written as #TRUE# and numbers as plain text, the forms this parser reads
        ' back.
        Assert.Equal("#TRUE#", head("HideAnswers"))
        Assert.Equal("77", head("Seed"))
        Assert.Equal({"surds.1/2|3", "tables.7|10", "prime.3|3"}, rows.ToArray())
        ' A successful Save clears DirtyFlag, so closing afterwards gives no unsaved-changes
        ' prompt.
        Assert.False(DirtyFlag)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub OpenWarnsOfARowItCannotReadAndLetsTheFileGo()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".msw")
        ' The row after End has a code but no parts field, which is the unreadable row that should
        ' raise a warning.
        IO.File.WriteAllText(file, "Title,Sheet" & vbCrLf & "End,0" & vbCrLf & "tables.7" & vbCrLf)
        Dim fe As New FrontEnd
        DirtyFlag = False
        ' The helper answers the Open dialog with this path and records the title of each window
        ' it closes, in order.
        Dim shown As New List(Of String), t = Answering(file, shown)
        fe.mnuOpen_Click(Nothing, EventArgs.Empty)
        t.Stop()
        Assert.Equal({"Open", "Warning"}, shown.ToArray)
        ' After the warning the sheet is not taken as loaded from this file, so no save name is
        ' kept.
        Assert.False(SavefilenameFlag)
        ' Opening with FileShare.None fails if Open still holds a handle to the file, so getting
        ' through this block shows the file was let go.
        Using s As New IO.FileStream(file, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub SaveInDemonstrationVersionWritesNothing()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".msp")
        Dim fe = Sheet(file, "tables.7")
        ' The notice is modal: a timer on this thread closes it from inside its message loop.
        Dim shown As New List(Of String), t = Answering("", shown)
        SchoolName = ""
        fe.mnuSave_Click(Nothing, EventArgs.Empty)
        t.Stop()
        ' Without a school name Save shows one notice and writes nothing, so DirtyFlag stays set.
        Assert.Equal({"Alert"}, shown.ToArray)
        Assert.False(IO.File.Exists(file))
        Assert.True(DirtyFlag)
    End Sub
End Class
