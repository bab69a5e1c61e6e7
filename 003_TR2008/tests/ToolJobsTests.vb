Imports System.Reflection

''' <summary>
''' Jobs 6 to 11 of the tools, import, help and option menus, each run on a copy of Line.cmex
''' through frmMain's own handlers.
''' </summary>
Public Class ToolJobsTests

    Private Folder As String = Path.Combine(Path.GetTempPath(), "tr2008-" & Guid.NewGuid.ToString("N"))

    ''' <summary>A copy of Line.cmex under Name, with each pair of Edits replaced in its text.</summary>
    Private Function Cmex(Name As String, ParamArray Edits As String()) As String
        Directory.CreateDirectory(Folder)
        Dim s As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Line.cmex"))
        For i As Integer = 0 To Edits.Length - 1 Step 2
            s = s.Replace(Edits(i), Edits(i + 1))
        Next
        Dim p As String = Path.Combine(Folder, Name)
        File.WriteAllText(p, s)
        Return p
    End Function

    ''' <summary>Runs one of frmMain's private handlers, as its menu, key or button does.</summary>
    Private Shared Function Run(f As Object, Name As String, ParamArray Args As Object()) As Object
        Return f.GetType.GetMethod(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(f, Args)
    End Function

    ''' <summary>
    ''' Closes every message box as it opens (Mono's Process.Start can't open a .txt, and the
    ''' handlers tell so in a message box), counting them.
    ''' </summary>
    Private MessageBoxes As Integer
    Private Function CloseMessageBoxes() As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each fm As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If fm.GetType.Name = "MessageBoxForm" Then MessageBoxes += 1 : fm.Close()
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    Private Shared Function Instruction(Tree As TreeView, Robot As Integer, Line As Integer) As TreeNode
        Dim Programs As TreeNode = Tree.Nodes(0).Nodes(Robot).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text.StartsWith("Programs"))
        Return Programs.Nodes(0).Nodes(Line)
    End Function

    ''' <summary>
    ''' Job 6: a second file shown in the import tree, compared (changed instruction red, changed
    ''' comment green), and an instruction copied from it with Ctrl+C there and Ctrl+V in the main tree.
    ''' </summary>
    <Fact>
    Public Sub ImportCompareAndCopyFromTheImport()
        Dim Main As String = Cmex("Line.cmex")
        Dim Other As String = Cmex("Other.cmex", "<I A=""S3"" C=""50 % of maximum Speed"" />", "<I A=""S4"" C=""Full speed"" />",
                                   "<I A=""#01"" C=""Rinse"" />", "<I A=""#01"" C=""Rinse twice"" />")
        Dim f As TR2008.frmMain = TR2008.My.MyProject.Forms.frmMain
        SaveSetting("TR2008", "Options", "Language", "English")
        Try
            f.Show()
            Assert.True(f.OpenFile(Main))
            ' Import > Import File, past its file dialog.
            f.mnuImportFile.Checked = True
            f.tvwImp.Visible = True
            f.OpenFile(Other, f.tvwImp)
            Run(f, "mnuCompare_Click", f.mnuCompare, EventArgs.Empty)
            ' The changed instruction is missing on each side (yellow) and marks its program red; the
            ' changed comment is green.
            Assert.Equal(Color.Yellow, Instruction(f.tvwBox, 1, 3).BackColor)
            Assert.Equal(Color.Yellow, Instruction(f.tvwImp, 1, 3).BackColor)
            Assert.Equal(Color.Red, Instruction(f.tvwBox, 1, 3).Parent.ForeColor)
            Assert.Equal(Color.White, Instruction(f.tvwImp, 1, 4).BackColor)
            Assert.Equal(Color.Green, Instruction(f.tvwImp, 2, 0).ForeColor)

            f.tvwImp.SelectedNode = Instruction(f.tvwImp, 1, 3)
            Run(f, "tvwImp_KeyDown", f.tvwImp, New KeyEventArgs(Keys.Control Or Keys.C))
            f.tvwBox.SelectedNode = Instruction(f.tvwBox, 1, 4)
            Run(f, "tvwBox_KeyDown", f.tvwBox, New KeyEventArgs(Keys.Control Or Keys.V))
            Dim Wash As TreeNode = Instruction(f.tvwBox, 1, 0).Parent
            Assert.Equal(12, Wash.Nodes.Count)
            Assert.Matches("^ Speed 4 +Full speed$", Wash.Nodes(4).Text)
            Assert.Equal("S4", TR2008.basXML.gDoc.SelectNodes("//Robot[@N='A']/Programs/R/I")(4).Attributes("A").Value)
        Finally
            f.Closefile(False)
            f.Close()
            Directory.Delete(Folder, True)
        End Try
    End Sub

    ''' <summary>
    ''' Job 7: every listing and report of the Tools menu and the program listing, on a file with a
    ''' note, a reminder and a commented instruction.
    ''' </summary>
    <Fact>
    Public Sub ToolsListingsAndReports()
        Dim Main As String = Cmex("Line.cmex", "<I A=""I01"" C=""Basket present"" />", "<I A=""I01"" C=""Basket present"" Note=""Check sensor"" />",
                                  "<I A=""Y02"" C=""Down"" />", "<I A=""Y02"" C=""Down"" Reminder=""1"" />",
                                  "<I A=""'30"" C=""..."" />", "<I A=""'30"" C=""..."" Commented=""1"" />")
        Dim f As TR2008.frmMain = TR2008.My.MyProject.Forms.frmMain
        SaveSetting("TR2008", "Options", "Language", "English")
        Dim t As Timer = CloseMessageBoxes()
        Try
            f.Show()
            Assert.True(f.OpenFile(Main))

            f.mnuProgramListing.PerformClick()
            Dim s As String = File.ReadAllText(Main & ".html")
            Assert.Contains("<tr><td style='padding-right :2em'><strong>Program 01</strong></td><td>Wash</td></tr>", s)
            Assert.Contains("<tr><td style='padding-right :2em'>Share Flag 05 with Robot 02</td><td>Tank 3 free</td></tr>", s)

            f.mnuCheckProgram.PerformClick()
            s = File.ReadAllText(Main & " Check.html")
            Assert.Matches("(?s)<h2>Robot 01 RN30 Double A</h2>.*Unused Descriptions.*Outputs: 02.*<h2>Robot 02", s)

            f.mnuListPrg66.PerformClick()
            s = File.ReadAllText(Path.ChangeExtension(Main, "txt"))
            Assert.Matches("Robot 02 RC01F Fork B\r?\n Program 66 +Positions\r?\n Move X 01 +Tank 3\r?\n", s)
            f.mnuListIOs.PerformClick()
            s = File.ReadAllText(Path.ChangeExtension(Main, "txt"))
            Assert.Matches("Robot 01 RN30 Double A Outputs\r?\n01 - Close gripper\r?\n02 - Lamp", s)
            Application.DoEvents()

            f.mnuConfigurationOfFlags.PerformClick()
            Assert.Contains("R01 <=> R02: 05 Tank 3 free", f.txtBox.Text)

            f.mnuFlagsSummary.PerformClick()
            Dim Flags As TR2008.frmFlags = TR2008.My.MyProject.Forms.frmFlags
            Assert.Equal({"05", "R01 <=> R02", "Tank 3 free", "Tank 3 free", ""},
                         Flags.lstFlags.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(i) i.Text).ToArray)
            Flags.Close()

            f.mnuGeneralInfo.PerformClick()
            Assert.StartsWith("Cleaning line 7", f.txtBox.Text)

            f.mnuSummaryOfDescriptions.PerformClick()
            Assert.Matches("<tr><td>F 05</td><td>Tank 3 free.*R01, R02</td></tr>", File.ReadAllText(Main & " Summary.html"))

            f.mnuListLiftOutSpeeds.PerformClick()
            For Each Robot As String In {"A", "B"}
                Dim Speeds As String = Path.Combine(TR2008.basGlobal.gAppPath, "List Lift Out Speeds, Robots " & Robot & ".html")
                Assert.Contains("<h3>List Lift Out Speeds, Robots " & Robot & "</h3>", File.ReadAllText(Speeds))
                File.Delete(Speeds)
            Next

            Dim Noted As TreeNode = Instruction(f.tvwBox, 1, 2)
            Dim Reminded As TreeNode = Instruction(f.tvwBox, 1, 0).Parent.NextNode.Nodes(4)
            f.mnuCollapseTree.PerformClick()
            f.mnuNotesAndReminders.PerformClick()
            Assert.True(Noted.Parent.IsExpanded And Reminded.Parent.IsExpanded)

            f.mnuShowCommented.PerformClick()
            Assert.Equal(Color.Magenta, Instruction(f.tvwBox, 1, 8).BackColor)
            ' The two .txt listings each told in a message box that Mono could not open the file; the
            ' lift-out speeds asked whether to open theirs.
            Assert.Equal(3, MessageBoxes)
        Finally
            t.Dispose()
            f.Closefile(False)
            f.Close()
            Directory.Delete(Folder, True)
        End Try
    End Sub

End Class
