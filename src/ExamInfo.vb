''' <summary>
''' The exam front cover window, opened modeless from its menu item. It shows the exam globals when
''' it loads and whenever FrontEnd.UpdateOptions runs; a change in a control writes its global and
''' marks the sheet changed, and a change of the exam style, which FrontEnd shows as chkExam, also
''' refreshes FrontEnd through UpdateOptions.
''' </summary>
Partial Class ExamInfo

    ' True until the window has loaded and while its controls are filled from the globals, so
    ' neither the designer's starting values nor the filling is taken as a change.
    Private Loading As Boolean = True

    Private Sub ExamInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UpdateOptions()
    End Sub

    ''' <summary>
    ''' Shows the globals in the controls. FrontEnd.UpdateOptions calls it while the window is open.
    ''' </summary>
    Public Sub UpdateOptions()
        Loading = True
        txtSchoolName.Text = ExamSchoolName
        txtTitle.Text = ExamTitle
        txtGroup.Text = ExamGroup
        txtDate.Text = ExamDate
        txtTime.Text = ExamTime
        txtRubric.Text = ExamRubric
        chkExam.Checked = optExamStyle
        Loading = False
    End Sub

    Private Sub ExamChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSchoolName.TextChanged, txtTitle.TextChanged, txtGroup.TextChanged, txtDate.TextChanged, txtTime.TextChanged, txtRubric.TextChanged, chkExam.CheckedChanged
        If Loading Then Exit Sub
        If sender Is txtSchoolName Then ExamSchoolName = txtSchoolName.Text
        If sender Is txtTitle Then ExamTitle = txtTitle.Text
        If sender Is txtGroup Then ExamGroup = txtGroup.Text
        If sender Is txtDate Then ExamDate = txtDate.Text
        If sender Is txtTime Then ExamTime = txtTime.Text
        If sender Is txtRubric Then ExamRubric = txtRubric.Text
        If sender Is chkExam Then optExamStyle = chkExam.Checked
        DirtyFlag = True
        If sender Is chkExam Then FrontEnd.UpdateOptions()
    End Sub

    Private Sub butClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butClose.Click
        Close()
    End Sub

End Class
