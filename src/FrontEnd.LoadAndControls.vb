Partial Friend Class FrontEnd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the globals that nothing else sets, builds the pools, weeds the topic tree and copies
    ''' each Tag into its node's Name for Open's lookups, then starts a new sheet. SchoolName stays
    ''' empty: this is the demonstration version.
    ''' </summary>
    Private Sub FrontEnd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AppName = "MATHSprint"
        FileSuffix = ".msw"
        AppPath = Application.StartupPath
        UserPath = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), AppName)
        UserName = Environment.UserName
        cr = vbCrLf
        ' Purchasing is a billing service; the Buy item opens the stand-in page copied beside the program.
        MPWebBuy = IO.Path.Combine(AppPath, "buy.html")
        stockrubric = "Answer ALL the questions." & cr & "Write your answers in the spaces provided." & cr & "You must show all your working."

        DecimalSeparator = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ListSeparator = Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator

        TxTopicDoesNotExist = "This topic is not available."
        TxWorkOut = "Work out:"
        TxWorkOutAllDigits = "Work out, writing down all the figures on your calculator display:"
        TxWorkOutAllFactors = "Work out all the factors of:"
        TxListAllFactors = "List all the factors of:"
        TxWriteAsProductOfPrimeFactors = "Write as a product of prime factors:"
        TxFindHCF = "Find the highest common factor (HCF) of:"
        TxFindLCM = "Find the lowest common multiple (LCM) of:"
        TxCancelDownFraction = "Cancel down to the simplest form:"
        TxFillInMissingNumber = "Fill in the missing number:"
        TxConvertFractions = "Convert:"
        TxToMixed = " to a mixed number"
        TxToTopHeavy = " to an improper fraction"
        TxConvertRecurringToFraction = "Convert to a fraction in its simplest form:"
        TxSimplifySurds = "Simplify, rationalising the denominator where necessary:"
        TxSimplifyInIndexForm = "Simplify, leaving your answer in index form:"
        TxShadeVennRegions = "Shade the region on the Venn diagram:"
        TxIdentifyVennRegions = "Describe the shaded region in set notation:"
        TxSimplify = "Simplify:"
        TxSolve = "Solve:"
        TxMultiplyOutSimplify = "Multiply out and simplify:"
        TxFactorise = "Factorise:"
        TxSimplifyAFAP = "Simplify as far as possible:"
        TxMakeXSubject = "Make <x> the subject of the formula:"
        TxSolveByFactorising = "Solve by factorising:"
        TxSolveQuadFormulaSurd = "Solve, giving your answers in surd form:"
        TxSolveQuadFormulaDecimal = "Solve, giving your answers to 2 decimal places:"
        TxSolveSimultaneous = "Solve the simultaneous equations:"
        TxShadeUnwantedRegion = "Shade the region that is not required:"
        TxIdentifyUnshadedRegion = "Write down the inequalities that define the unshaded region:"

        FormulaTrapezium = "Area of a trapezium = <f(>1<f\>2<f)>(<a> + <b>)<h>"
        FormulaCircle = "Circumference of a circle = 2π<r> = π<d>" & NL & "Area of a circle = π<r><2>"
        FormulaPrism = "Volume of a prism = area of cross-section <#times> length"
        FormulaCylinder = "Volume of a cylinder = π<r><2><h>" & NL & "Curved surface area of a cylinder = 2π<r><h>"
        FormulaCone = "Volume of a cone = <f(>1<f\>3<f)>π<r><2><h>" & NL & "Curved surface area of a cone = π<r><l>"
        FormulaSphere = "Volume of a sphere = <f(>4<f\>3<f)>π<r><3>" & NL & "Surface area of a sphere = 4π<r><2>"
        FormulaPythag = "Pythagoras' theorem: <a><2> + <b><2> = <c><2>"
        FormulaSOHCAHTOA = "sin <#theta> = <f(>opposite<f\>hypotenuse<f)>    cos <#theta> = <f(>adjacent<f\>hypotenuse<f)>    tan <#theta> = <f(>opposite<f\>adjacent<f)>"
        FormulaTriangleABC = "Sine rule: <f(><a><f\>sin A<f)> = <f(><b><f\>sin B<f)> = <f(><c><f\>sin C<f)>" & NL & "Cosine rule: <a><2> = <b><2> + <c><2> <#minus> 2<b><c> cos A" & NL & "Area of a triangle = <f(>1<f\>2<f)><a><b> sin C"
        FormulaQuadratic = "The solutions of <a><x><2> + <b><x> + <c> = 0, where <a> <#notequal> 0, are <x> = <f(><#minus><b> <#plusminus> <root><b><2> <#minus> 4<a><c><\root><f\>2<a><f)>"

        ' Default print options; Options and Open change them, New leaves them.
        optFontname = 0
        optFontsize = 12
        optStyle = 1
        optWorkingSpace = 2
        optFormulae = False
        optExamples = False
        optHideAnswers = False
        MarginTop = 15
        MarginBottom = 15
        MarginLeft = 15
        MarginRight = 15
        SpcBeforeMain = 0.5
        SpcBeforeSub = 0.2

        RandomClass = New Random(1)
        classpdf = New DoPDF
        resetvars()

        WeedTopicList()
        RecurseNodesCopyTag(tvwMenu.Nodes)
        mnuNew_Click(Me, EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' Shows the option variables in the controls, and in Options and ExamInfo while they are open
    ''' (each shows them through its own UpdateOptions). It sets no DirtyFlag.
    ''' </summary>
    Public Sub UpdateOptions()

        nudSeed.Value = optSeed
        nudFontSize.Value = optFontsize
        cmbWorkingSpace.SelectedIndex = optWorkingSpace
        chkExam.Checked = optExamStyle
        For Each f As Form In Application.OpenForms
            If f IsNot Me AndAlso f.GetType.GetMethod("UpdateOptions") IsNot Nothing Then CObj(f).UpdateOptions()
        Next

    End Sub

    ''' <summary>
    ''' Double-clicking a question leaf, or clicking the arrow with one selected, adds it to the sheet
    ''' as Open builds a row, with nudParts parts. Courses, areas and topics have no Tag and add nothing.
    ''' </summary>
    Public Sub picArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picArrow.Click, tvwMenu.NodeMouseDoubleClick

        nodA = If(TypeOf e Is TreeNodeMouseClickEventArgs, CType(e, TreeNodeMouseClickEventArgs).Node, tvwMenu.SelectedNode)
        If nodA Is Nothing OrElse CStr(nodA.Tag) = "" Then Exit Sub
        Dim j As Integer
        With lvwSheet
            j = .Items.Count
            .Items.Add(nodA.Text).Text = j + 1
            .Items(j).SubItems.Add(CStr(nudParts.Value))
            .Items(j).SubItems.Add(nodA.Parent.Text + " - " + nodA.Text & "  [" & nodA.Parent.Parent.Text + "]")
            .Items(j).ImageKey = nodA.ImageKey
            .Items(j).Tag = nodA.Tag
        End With
        DirtyFlag = True

    End Sub

    ''' <summary>
    ''' Removes the selected rows, from the last up, and numbers the rest again from 1.
    ''' </summary>
    Private Sub butDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDelete.Click

        Dim i As Integer
        With lvwSheet
            For i = .Items.Count - 1 To 0 Step -1
                If .Items(i).Selected Then .Items.RemoveAt(i) : DirtyFlag = True
            Next
            For i = 0 To .Items.Count - 1
                .Items(i).Text = i + 1
            Next
        End With

    End Sub

    ''' <summary>
    ''' Gives each selected row one part more or one less, within 1 to MaxParts, and shows the first
    ''' one's count in nudParts.
    ''' </summary>
    Private Sub butPartsUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPartsUp.Click, butPartsDown.Click

        For Each it As ListViewItem In lvwSheet.SelectedItems
            it.SubItems(1).Text = Math.Max(1, Math.Min(MaxParts, Val(it.SubItems(1).Text) + If(sender Is butPartsUp, 1, -1)))
            DirtyFlag = True
        Next
        If lvwSheet.SelectedItems.Count > 0 Then nudParts.Value = Val(lvwSheet.SelectedItems(0).SubItems(1).Text)

    End Sub

    ''' <summary>
    ''' A formula item checks or unchecks itself (CheckOnClick); checking one turns the formulae print on.
    ''' </summary>
    Private Sub mnuFormula_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTrapeziumArea.Click, mnuCircleAreaCircumference.Click, mnuPrismVolume.Click, mnuCylinderVolumeArea.Click, mnuConeVolumeArea.Click, mnuSphereVolumeArea.Click, mnuPythagoras.Click, mnuSOHCAHTOA.Click, mnuSineCosineRule.Click, mnuQuadraticFormula.Click

        If sender.Checked Then optFormulae = True
        DirtyFlag = True
        UpdateOptions()

    End Sub

    ''' <summary>
    ''' Unchecks all ten formulae and turns the formulae print off; New and Open call it first.
    ''' </summary>
    Private Sub mnuClearAllFormulae_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearAllFormulae.Click

        For Each m As ToolStripMenuItem In mnuheadFormulae.DropDownItems.OfType(Of ToolStripMenuItem)()
            m.CheckState = CheckState.Unchecked
        Next
        optFormulae = False
        DirtyFlag = True
        UpdateOptions()

    End Sub

    ''' <summary>
    ''' The font size, working space and exam style shown here go to their variables; a change made
    ''' here, not one UpdateOptions shows, marks the sheet changed.
    ''' </summary>
    Private Sub nudFontSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudFontSize.ValueChanged
        If optFontsize <> nudFontSize.Value Then optFontsize = nudFontSize.Value : DirtyFlag = True : UpdateOptions()
    End Sub

    Private Sub cmbWorkingSpace_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbWorkingSpace.SelectedIndexChanged
        If optWorkingSpace <> cmbWorkingSpace.SelectedIndex Then optWorkingSpace = cmbWorkingSpace.SelectedIndex : DirtyFlag = True : UpdateOptions()
    End Sub

    Private Sub chkExam_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExam.CheckedChanged
        If optExamStyle <> chkExam.Checked Then optExamStyle = chkExam.Checked : DirtyFlag = True : UpdateOptions()
    End Sub

End Class
