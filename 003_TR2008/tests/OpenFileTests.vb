Public Class OpenFileTests
    Inherits LineTest

    ''' <summary>
    ''' Opens Line.cmex (two robots, one lift-out) from a temporary folder through frmMain.OpenFile,
    ''' as File > Open and the command line do, and reads the tree it builds.
    ''' </summary>
    <Fact>
    Public Sub OpenFileFillsTheTreeWithRobotsLiftoutAndDecodedInstructions()
        OpenLine()
        Dim Machine As TreeNode = f.tvwBox.Nodes(0)
        Assert.Equal("Machine Line 7 Revision 2", Machine.Text)
        Assert.Equal({"Project", "Robot 01 RN30 Double A", "Robot 02 RC01F Fork B", "Lift-out 01 Unloader"},
                     Machine.Nodes.Cast(Of TreeNode).Select(Function(n) Split(n.Text, " PUversion")(0).Trim).ToArray)

        Dim Programs As TreeNode = Machine.Nodes(1).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Programs (2)")
        Dim Wash As TreeNode = Programs.Nodes(0)
        Assert.Equal("Prg N°01 Wash", Wash.Text)
        Assert.Equal(11, Wash.Nodes.Count)
        Assert.Matches("^ Call Subroutine 01 +Take basket$", Wash.Nodes(5).Text)
    End Sub

End Class
