Imports System.Windows.Forms

''' <summary>
''' The main window as the program starts it: rows put on the sheet from the topic tree, every
''' leaf of the tree reaching a generator that fills every part with a question and an answer, and
''' the Help menu's Register and Instructions.
''' </summary>
Public Class FrontEndTests
    Private Shared ReadOnly f As FrontEnd = Started()

    Private Shared Function Started() As FrontEnd
        Started = New FrontEnd
        Started.Show()
    End Function

    Private Shared Function Rows() As String()
        Return f.lvwSheet.Items.Cast(Of ListViewItem).Select(Function(r) r.Text & "|" & r.SubItems(1).Text & "|" & r.SubItems(2).Text & "|" & CStr(r.Tag)).ToArray
    End Function

    <Fact>
    Public Sub SheetRowsFollowTheHandlers()
        f.nudParts.Value = 3
        f.tvwMenu.SelectedNode = f.tvwMenu.Nodes.Find("tables.7", True)(0)
        f.picArrow_Click(f.picArrow, EventArgs.Empty)
        f.picArrow_Click(f.tvwMenu, New TreeNodeMouseClickEventArgs(f.tvwMenu.Nodes.Find("surds.3", True)(0), MouseButtons.Left, 2, 0, 0))
        f.lvwSheet.Items(0).Selected = True
        f.butPartsUp.PerformClick()
        f.lvwSheet.Items(0).Selected = False
        f.lvwSheet.Items(1).Selected = True
        f.butPartsDown.PerformClick()
        Assert.Equal({"1|4|Times tables - 7 times table  [Number]|tables.7", "2|2|Surds - Rationalise a/√b  [Number]|surds.3"}, Rows())
        f.lvwSheet.Items(1).Selected = False
        f.lvwSheet.Items(0).Selected = True
        f.butDelete.PerformClick()
        Assert.Equal({"1|2|Surds - Rationalise a/√b  [Number]|surds.3"}, Rows())
        f.mnuPythagoras.PerformClick()
        Assert.True(f.mnuPythagoras.Checked And optFormulae)
        DirtyFlag = False
        f.mnuNew_Click(f, EventArgs.Empty)
        Assert.Empty(Rows())
        Assert.False(f.mnuPythagoras.Checked Or optFormulae)
    End Sub

    <Fact>
    Public Sub EveryLeafReachesAGenerator()
        AssertEveryPartFilled((From c In f.tvwMenu.Nodes.Cast(Of TreeNode) From a In c.Nodes.Cast(Of TreeNode) From t In a.Nodes.Cast(Of TreeNode) From l In t.Nodes.Cast(Of TreeNode) Select tag = CStr(l.Tag)), 4)
    End Sub

    <Fact>
    Public Sub FindTakesPatternCharactersAsText()
        For Each word In {"?", "["}
            Dim shown As New List(Of String), t = Answering(word, shown)
            f.mnuFindTopic_Click(Nothing, EventArgs.Empty)
            t.Stop()
            Dim nodes = AllNodes(f.tvwMenu.Nodes).ToList
            Assert.Equal(nodes.Where(Function(n) n.Text.Contains(word)).Count, nodes.Where(Function(n) n.BackColor = Drawing.Color.Yellow).Count)
        Next
    End Sub

    Private Shared Function AllNodes(ByVal c As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return c.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    <Fact>
    Public Sub RegisterRefusesAKeyAndStaysDemonstration()
        Dim shown As New List(Of String), t = Answering("ABCD-1234", shown)
        f.mnuRegisterMP_Click(Nothing, EventArgs.Empty)
        t.Stop()
        Assert.Equal({"Register", AppName}, shown.ToArray)
        Assert.True(SchoolName = "")
    End Sub

    <Fact>
    Public Sub InstructionsReachTheOpenerWithThePdfBesideTheProgram()
        ' stubs/rundll32.exe hands the path to xdg-open; the one here writes it down.
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "helptest")).FullName, opened = IO.Path.Combine(dir, "opened")
        IO.File.Delete(opened)
        IO.File.WriteAllText(IO.Path.Combine(dir, "xdg-open"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > " & opened & ".new && mv " & opened & ".new " & opened & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(dir, "xdg-open")).WaitForExit()
        Dim stubs = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs"))
        Environment.SetEnvironmentVariable("PATH", dir & ":" & stubs & ":" & Environment.GetEnvironmentVariable("PATH"))
        ' Under the test host, Application.StartupPath is the host's folder; the program is copied to this one.
        AppPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        ' An error from the handler would be a modal notice; the timer closes it and notes its title.
        Dim shown As New List(Of String), t = Answering("", shown)
        f.mnuMPHelp_Click(Nothing, EventArgs.Empty)
        t.Stop()
        Assert.Empty(shown)
        For i = 1 To 50
            If IO.File.Exists(opened) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Dim path = IO.File.ReadAllText(opened)
        Assert.EndsWith("/MATHSprint instructions.pdf", path)
        Assert.True(IO.File.Exists(path))
    End Sub
End Class
