Imports System.Windows.Forms

''' <summary>
''' The main window as the program starts it: rows put on the sheet from the topic tree, and every
''' leaf of the tree reaching a generator that fills every part with a question and an answer.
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
End Class
