' Event handlers for the main window's menus, its topic tree and its worksheet list. Closing the
' window goes through the Exit handler, so the close box and the Exit menu item share one path: an
' optional save prompt, then the program ends. The About, Options and exam-cover items each show
' another form, place it relative to this window and keep it on top. Collapse, Expand and Find
' first reset every tree node's font and background, and Find then highlights and reveals the
' nodes whose text matches. New empties the worksheet, resets the exam heading fields and shared
' options to defaults, and clears the formulae.
Partial Friend Class FrontEnd
    Inherits System.Windows.Forms.Form

    Friend WithEvents nudFontSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents picArrow As System.Windows.Forms.PictureBox
    Friend WithEvents nudMix As System.Windows.Forms.NumericUpDown
    Public WithEvents lblWorkingSpace As System.Windows.Forms.Label
    Public WithEvents cmbWorkingSpace As System.Windows.Forms.ComboBox
    Friend WithEvents mnuExamFrontCover As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkExam As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuheadFormulae As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrapeziumArea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCircleAreaCircumference As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPrismVolume As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCylinderVolumeArea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuConeVolumeArea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSphereVolumeArea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPythagoras As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSOHCAHTOA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSineCosineRule As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuQuadraticFormula As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClearAllFormulae As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents nudSeed As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudParts As System.Windows.Forms.NumericUpDown
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents butDelete As System.Windows.Forms.Button
    Friend WithEvents butPartsUp As System.Windows.Forms.Button
    Friend WithEvents butPartsDown As System.Windows.Forms.Button

    ''' <summary>
    ''' This runs after the form has closed, and calling the Exit handler here means the save prompt
    ''' and the End statement also run when the window is shut by its close box.
    ''' </summary>
    Private Sub FrontEnd_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        mnuExit_Click(mnuExit, New System.EventArgs)

    End Sub

#Region "Menu Events"

    Public Sub mnuAboutMP_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAboutMP.Click

        frmAbout.Show()
        ' This centres the About box on this window; for example, with Left 100, Width 800 and an
        ' About width of 400, Left becomes 100 + 0.5 × (800 − 400) = 300, and CInt rounds any half
        ' pixel.
        frmAbout.Left = CInt(Left + 0.5 * (Width - frmAbout.Width))
        frmAbout.Top = CInt(Top + 0.5 * (Height - frmAbout.Height))
        frmAbout.TopMost = True

        ' An empty SchoolName selects the demonstration text, and otherwise the school and its
        ' expiry date are shown; the release date is a fixed literal, shown in the current
        ' culture's long date format.
        frmAbout.lblLicensee.Text = If(SchoolName <> "", SchoolName & cr & "Licensed until " & ExpiryDate.ToLongDateString & ".", "Demonstration Version") & cr & cr & _
        "Software release date " & #2/23/2020#.ToLongDateString & "."
        frmAbout.lblTitle.Text = AppName & " " & MPVersion
        
    End Sub

    Public Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click

        ' The save question is asked only when there are unsaved changes, a school name is set and
        ' the sheet holds at least one item, and whatever the answer, the End that follows stops
        ' the program at once.
        If DirtyFlag And SchoolName <> "" And lvwSheet.Items.Count > 0 Then
            If MsgBox("Do you wish to save your worksheet first?", MsgBoxStyle.Question + vbYesNo, "Alert") = MsgBoxResult.Yes Then
                mnuSave_Click(mnuSave, New System.EventArgs)
            End If
        End If

        End

    End Sub

    Public Sub mnuEditOptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEditOptions.Click

        Options.Show()
        ' Options opens at a fixed offset from this window's top-left corner, 8 pixels in and 180
        ' down, rather than centred.
        Options.Left = Left + 8
        Options.Top = Top + 180
        Options.TopMost = True

    End Sub

    Private Sub mnuExamFrontCover_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExamFrontCover.Click

        ExamInfo.Show()
        ExamInfo.Left = Left + 8
        ExamInfo.Top = Top + 8
        ExamInfo.TopMost = True

    End Sub

#End Region

#Region "TopicList"

    ''' <summary>
    ''' The tree is walked from the last index down to 0 at every level, so RemoveAt never shifts a
    ''' node that is still to be visited, and nodes deeper than the fourth level are never examined.
    ''' </summary>
    Private Sub WeedTopicList()

        'Remove any doubleup pedagogical options
        Dim t1, t2, t3, t4 As Integer

        For t1 = tvwMenu.Nodes.Count - 1 To 0 Step -1
            With tvwMenu.Nodes.Item(t1)
                For t2 = .Nodes.Count - 1 To 0 Step -1
                    With .Nodes.Item(t2)
                        For t3 = .Nodes.Count - 1 To 0 Step -1
                            With .Nodes.Item(t3)
                                For t4 = .Nodes.Count - 1 To 0 Step -1
                                    ' A fourth-level node is removed when its text starts with
                                    ' "@".
                                    If .Nodes.Item(t4).Text.Substring(0, 1) = "@" Then
                                        .Nodes.RemoveAt(t4)
                                    End If
                                Next
                                ' A third-level node is dropped only when nothing is left under it
                                ' and its Tag is empty, so a branch emptied from below is pruned
                                ' in the same pass, and the same test is then applied at levels
                                ' two and one.
                                If Me.tvwMenu.Nodes.Item(t1).Nodes.Item(t2).Nodes.Item(t3).GetNodeCount(False) = 0 And _
                                    Me.tvwMenu.Nodes.Item(t1).Nodes.Item(t2).Nodes.Item(t3).Tag = "" Then
                                    tvwMenu.Nodes.Item(t1).Nodes.Item(t2).Nodes.RemoveAt(t3)
                                End If
                            End With
                        Next
                        If tvwMenu.Nodes.Item(t1).Nodes.Item(t2).GetNodeCount(False) = 0 And tvwMenu.Nodes.Item(t1).Nodes.Item(t2).Tag = "" Then
                            tvwMenu.Nodes.Item(t1).Nodes.RemoveAt(t2)
                        End If
                    End With
                Next

                If Me.tvwMenu.Nodes.Item(t1).GetNodeCount(False) = 0 And Me.tvwMenu.Nodes.Item(t1).Tag = "" Then
                    Me.tvwMenu.Nodes.RemoveAt(t1)
                End If
            End With
        Next

    End Sub

    Public Sub mnuCollapse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCollapse.Click

        RecurseNodesRegular(tvwMenu.Nodes)
        tvwMenu.CollapseAll()

    End Sub

    Public Sub mnuExpand_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExpand.Click

        RecurseNodesRegular(tvwMenu.Nodes)
        tvwMenu.ExpandAll()

    End Sub

    ''' <summary>
    ''' Every node at every depth gets the regular default font and a white background, which
    ''' removes any highlight left by an earlier search, and all nodes share the single Font made
    ''' here.
    ''' </summary>
    Public Sub RecurseNodesRegular(ByVal col As TreeNodeCollection)

        Dim myFont As Font = New Font(Control.DefaultFont, FontStyle.Regular)

        For Each n As TreeNode In col
            n.NodeFont = myFont
            n.BackColor = Color.White
            If n.Nodes.Count > 0 Then
                RecurseNodesRegular(n.Nodes)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Wherever a node's Name differs from its Tag, at any depth, Name is set to the Tag's string
    ''' value.
    ''' </summary>
    Public Sub RecurseNodesCopyTag(ByVal col As TreeNodeCollection)

        For Each n As TreeNode In col
            If n.Name <> n.Tag Then
                n.Name = CStr(n.Tag)
            End If
            If n.Nodes.Count > 0 Then
                RecurseNodesCopyTag(n.Nodes)
            End If
        Next

    End Sub

    ''' <summary>
    ''' A node that matches is revealed, which expands its ancestors and scrolls to it, and is
    ''' painted yellow, while non-matching nodes are left as they were, so the caller resets colours
    ''' first.
    ''' </summary>
    Public Sub RecurseNodesFindText(ByVal col As TreeNodeCollection, ByVal t As String)

        For Each n As TreeNode In col
            ' t is a Like pattern matched against lower-case text, so the caller must lower-case
            ' it too, and enclose in brackets each [, ?, # and * that is to match itself.
            If LCase(n.Text) Like t Then
                n.EnsureVisible()
                n.BackColor = Color.Yellow
            End If
            If n.Nodes.Count > 0 Then
                RecurseNodesFindText(n.Nodes, t)
            End If
        Next

    End Sub

    Public Sub mnuFindTopic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFindTopic.Click

        ' Cancel and an empty entry both give an empty string, and either one ends the search.
        Dim t As String = InputBox("Enter word to find:", "Find")
        If t = "" Then Exit Sub
        ' Collapsing first means only the branches that hold matches are reopened by
        ' EnsureVisible.
        tvwMenu.CollapseAll()
        RecurseNodesRegular(tvwMenu.Nodes)
        ' Each [, ?, # or * typed is bracketed so Like treats it literally, and the text is
        ' wrapped in * to match anywhere; for example, "A*b" becomes "*a[*]b*".
        RecurseNodesFindText(tvwMenu.Nodes, "*" & System.Text.RegularExpressions.Regex.Replace(LCase(t), "[[?#*]", "[$0]") & "*")

    End Sub

    Public Sub mnuMPHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMPHelp.Click

        Dim helpfile As String
        ' The help PDF is looked for in AppPath, named after the application.
        helpfile = AppPath & "\" & AppName & " instructions.pdf"
        Try
            ' Opens the PDF with whatever program is registered for that file type. Shell starts
            ' it whether or not the file is there, so a missing file is raised here.
            If Not IO.File.Exists(helpfile) Then Throw New IO.FileNotFoundException(helpfile)
            Shell("rundll32.exe url.dll,FileProtocolHandler " & helpfile, AppWinStyle.MaximizedFocus)
        Catch
            ' A missing file and a Shell error both end at this one message.
            MsgBox("Help file is missing or damaged!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
        End Try

    End Sub

#End Region

    Public Sub mnuNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuNew.Click

        ' NumQ is set to the current item count, and the overwrite question appears only when the
        ' sheet has items and unsaved changes; answering No leaves everything untouched.
        NumQ = lvwSheet.Items.Count
        If NumQ > 0 And DirtyFlag Then
            If MsgBox("Do you wish to overwrite the current worksheet?", MsgBoxStyle.Question + vbYesNo, "Alert") = MsgBoxResult.No Then Exit Sub
        End If

        Dim i As Integer
        With lvwSheet
            If NumQ > 0 Then
                ' Items are removed from the last index down to 0, so each RemoveAt index stays
                ' valid.
                For i = NumQ - 1 To 0 Step -1
                    .Items.RemoveAt(i)
                Next
            End If
            ' The seed option goes back to 1, and the sheet is marked both unchanged and not yet
            ' saved to a file.
            optSeed = 1
            DirtyFlag = False
            SavefilenameFlag = False
        End With
        txtTitle.Text = ""
        txtBlurb.Text = ""

        ExamSchoolName = SchoolName
        ' ExamDate holds only the month name and the year, taken from Now.
        ExamDate = MonthName(Month(Now)) & " " & Year(Now)
        ExamGroup = "[Set/Class]"
        ExamTime = "Time:"
        ExamRubric = stockrubric
        ExamTitle = "Mathematics"
        optExamStyle = False

        ' PerformClick raises the Clear All item's Click event, so the formulae are cleared by the
        ' same handler as the menu, and UpdateOptions runs last so it sees every value reset
        ' above.
        mnuClearAllFormulae.PerformClick()
        mnuheadFormulae.HideDropDown()
        UpdateOptions()

    End Sub

End Class
