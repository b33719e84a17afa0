''' <summary>
''' The print options window, opened modeless from Print Options. It shows the option globals when
''' it loads and whenever FrontEnd.UpdateOptions runs; a change in a control writes its global and
''' marks the sheet changed, and a change of font size or working space, which FrontEnd shows as
''' well, also refreshes FrontEnd through UpdateOptions.
''' </summary>
Partial Class Options

    ' True until the window has loaded and while its controls are filled from the globals, so
    ' neither the designer's starting values nor the filling is taken as a change.
    Private Loading As Boolean = True

    Private Sub Options_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UpdateOptions()
    End Sub

    ''' <summary>
    ''' Shows the globals in the controls. FrontEnd.UpdateOptions calls it while the window is open.
    ''' </summary>
    Public Sub UpdateOptions()
        Loading = True
        ' The font list is the one the PDF code picks from, so the index is optFontname.
        If cmbFont.Items.Count = 0 Then cmbFont.Items.AddRange(fontlist)
        cmbFont.SelectedIndex = optFontname
        nudFontSize.Value = optFontsize
        cmbStyle.SelectedIndex = optStyle
        cmbWorkingSpace.SelectedIndex = optWorkingSpace
        chkFormulae.Checked = optFormulae
        chkExamples.Checked = optExamples
        chkHideAnswers.Checked = optHideAnswers
        nudMarginTop.Value = MarginTop
        nudMarginBottom.Value = MarginBottom
        nudMarginLeft.Value = MarginLeft
        nudMarginRight.Value = MarginRight
        nudSpcBeforeMain.Value = CDec(SpcBeforeMain)
        nudSpcBeforeSub.Value = CDec(SpcBeforeSub)
        Loading = False
    End Sub

    Private Sub OptionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFont.SelectedIndexChanged, nudFontSize.ValueChanged, cmbStyle.SelectedIndexChanged, cmbWorkingSpace.SelectedIndexChanged, chkFormulae.CheckedChanged, chkExamples.CheckedChanged, chkHideAnswers.CheckedChanged, nudMarginTop.ValueChanged, nudMarginBottom.ValueChanged, nudMarginLeft.ValueChanged, nudMarginRight.ValueChanged, nudSpcBeforeMain.ValueChanged, nudSpcBeforeSub.ValueChanged
        If Loading Then Exit Sub
        If sender Is cmbFont Then optFontname = cmbFont.SelectedIndex
        If sender Is nudFontSize Then optFontsize = nudFontSize.Value
        If sender Is cmbStyle Then optStyle = cmbStyle.SelectedIndex
        If sender Is cmbWorkingSpace Then optWorkingSpace = cmbWorkingSpace.SelectedIndex
        If sender Is chkFormulae Then optFormulae = chkFormulae.Checked
        If sender Is chkExamples Then optExamples = chkExamples.Checked
        If sender Is chkHideAnswers Then optHideAnswers = chkHideAnswers.Checked
        If sender Is nudMarginTop Then MarginTop = nudMarginTop.Value
        If sender Is nudMarginBottom Then MarginBottom = nudMarginBottom.Value
        If sender Is nudMarginLeft Then MarginLeft = nudMarginLeft.Value
        If sender Is nudMarginRight Then MarginRight = nudMarginRight.Value
        If sender Is nudSpcBeforeMain Then SpcBeforeMain = nudSpcBeforeMain.Value
        If sender Is nudSpcBeforeSub Then SpcBeforeSub = nudSpcBeforeSub.Value
        DirtyFlag = True
        If sender Is nudFontSize OrElse sender Is cmbWorkingSpace Then FrontEnd.UpdateOptions()
    End Sub

    Private Sub butClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butClose.Click
        Close()
    End Sub

End Class
