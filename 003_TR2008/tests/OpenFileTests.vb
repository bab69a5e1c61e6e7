Public Class OpenFileTests

    ''' <summary>
    ''' Opens Line.cmex (two robots, one lift-out) from a temporary folder through frmMain.OpenFile,
    ''' as File > Open and the command line do, and reads the tree it builds.
    ''' </summary>
    <Fact>
    Public Sub OpenFileFillsTheTreeWithRobotsLiftoutAndDecodedInstructions()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "tr2008-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim Cmex As String = Path.Combine(Folder, "Line.cmex")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Line.cmex"), Cmex)
        Dim f As TR2008.frmMain = TR2008.My.MyProject.Forms.frmMain
        ' The captions are checked in English, whatever language was chosen last.
        SaveSetting("TR2008", "Options", "Language", "English")
        Try
            f.Show()
            Assert.True(f.OpenFile(Cmex))

            Dim Machine As TreeNode = f.tvwBox.Nodes(0)
            Assert.Equal("Machine Line 7 Revision 2", Machine.Text)
            Assert.Equal({"Project", "Robot 01 RN30 Double A", "Robot 02 RC01F Fork B", "Lift-out 01 Unloader"},
                         Machine.Nodes.Cast(Of TreeNode).Select(Function(n) Split(n.Text, " PUversion")(0).Trim).ToArray)

            Dim Programs As TreeNode = Machine.Nodes(1).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Programs (2)")
            Dim Wash As TreeNode = Programs.Nodes(0)
            Assert.Equal("Prg N°01 Wash", Wash.Text)
            Assert.Equal(11, Wash.Nodes.Count)
            Assert.Matches("^ Call Subroutine 01 +Take basket$", Wash.Nodes(5).Text)
        Finally
            f.Closefile(False)
            f.Close()
            Directory.Delete(Folder, True)
        End Try
    End Sub

End Class
