''' <summary>
''' Jobs 6 to 11 of the tools, import, help and option menus, each run on a copy of Line.cmex
''' through frmMain's own handlers.
''' </summary>
Public Class ToolJobsTests
    Inherits LineTest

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
        OpenLine()
        Dim Other As String = WriteCopy("Other.cmex", "<I A=""S3"" C=""50 % of maximum Speed"" />", "<I A=""S4"" C=""Full speed"" />",
                                        "<I A=""#01"" C=""Rinse"" />", "<I A=""#01"" C=""Rinse twice"" />",
                                        "<I A=""G05-02"" C=""Tank 3 free"" />" & vbLf & "        <I A=""J"" C="""" />", "<I A=""G05-02"" C=""Tank 3 free"" />")
        ' Import > Import File, past its file dialog.
        f.mnuImportFile.Checked = True
        f.tvwImp.Visible = True
        f.OpenFile(Other, f.tvwImp)
        CallPrivate(f, "mnuCompare_Click", f.mnuCompare, EventArgs.Empty)
        ' The changed instruction is missing on each side (yellow) and marks its program red; the
        ' changed comment is green.
        Assert.Equal(Color.Yellow, Instruction(f.tvwBox, 1, 3).BackColor)
        Assert.Equal(Color.Yellow, Instruction(f.tvwImp, 1, 3).BackColor)
        Assert.Equal(Color.Red, Instruction(f.tvwBox, 1, 3).Parent.ForeColor)
        Assert.Equal(Color.White, Instruction(f.tvwImp, 1, 4).BackColor)
        Assert.Equal(Color.Green, Instruction(f.tvwImp, 2, 0).ForeColor)
        ' The End of Program missing at the end of the other Prg N°66 is marked too.
        Assert.Equal(Color.Yellow, Instruction(f.tvwBox, 1, 0).Parent.NextNode.LastNode.BackColor)

        f.tvwImp.SelectedNode = Instruction(f.tvwImp, 1, 3)
        CallPrivate(f, "tvwImp_KeyDown", f.tvwImp, New KeyEventArgs(Keys.Control Or Keys.C))
        f.tvwBox.SelectedNode = Instruction(f.tvwBox, 1, 4)
        CallPrivate(f, "tvwBox_KeyDown", f.tvwBox, New KeyEventArgs(Keys.Control Or Keys.V))
        Dim Wash As TreeNode = Instruction(f.tvwBox, 1, 0).Parent
        Assert.Equal(12, Wash.Nodes.Count)
        Assert.Matches("^ Speed 4 +Full speed$", Wash.Nodes(4).Text)
        Assert.Equal("S4", TR2008.basXML.gDoc.SelectNodes("//Robot[@N='A']/Programs/R/I")(4).Attributes("A").Value)
    End Sub

    ''' <summary>
    ''' Job 7: every listing and report of the Tools menu and the program listing, on a file with a
    ''' note, a reminder and a commented instruction.
    ''' </summary>
    <Fact>
    Public Sub ToolsListingsAndReports()
        Dim Main As String = OpenLine("<I A=""I01"" C=""Basket present"" />", "<I A=""I01"" C=""Basket present"" Note=""Check sensor"" />",
                                      "<I A=""Y02"" C=""Down"" />", "<I A=""Y02"" C=""Down"" Reminder=""1"" />",
                                      "<I A=""'30"" C=""..."" />", "<I A=""'30"" C=""..."" Commented=""1"" />",
                                      "<Cases />", "<Cases><D X=""01"" D=""Full load"" /></Cases>")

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
        s = File.ReadAllText(Main & " Summary.html")
        Assert.Contains("<tr><td>F 05</td><td>Tank 3 free<br />R01, R02</td></tr>", s)
        Assert.Contains("<tr><td>S 01</td><td>Full load<br />R01, R02</td></tr>", s)
        Assert.Contains("<tr><td>M 01</td><td>Waiting for basket<br />R01<br />Waiting for tank 3<br />R02<br />Lifting<br />L01</td></tr>", s)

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
        ' lift-out speeds asked whether to open theirs (Yes: Mono's failure is ignored).
        Assert.Equal(3, Answered)
    End Sub

    ''' <summary>
    ''' Job 8: frmFind finds the Move X instructions by mask, replaces one with a new comment,
    ''' deletes two others, goes to a fourth; then Collapse Tree.
    ''' </summary>
    <Fact>
    Public Sub FindReplaceDeleteGoToAndCollapse()
        OpenLine()
        f.mnuFindReplace.PerformClick()
        Dim Find As TR2008.frmFind = TR2008.My.MyProject.Forms.frmFind
        Find.txtBox.Text = "Move X ##"
        Find.cmdSearch.PerformClick()
        Assert.Equal(6, Find.lstResult.Items.Count)

        Find.lstResult.Items(0).Checked = True
        Find.txtReplace.Text = "Move X 03;Over tank 5"
        Find.chkReplace.Checked = True
        Find.cmdReplace.PerformClick()
        Dim Wash As Xml.XmlElement = CType(TR2008.basXML.gDoc.SelectSingleNode("//Robot[@N='A']/Programs/R"), Xml.XmlElement)
        Assert.Equal("X03", Wash.ChildNodes(4).Attributes("A").Value)
        Assert.Equal("Over tank 5", Wash.ChildNodes(4).Attributes("C").Value)

        Find.lstResult.Items(1).Checked = True
        Find.lstResult.Items(2).Checked = True
        Dim Positions As Xml.XmlElement = CType(CType(Find.lstResult.Items(2).Tag, TreeNode).Tag, TR2008.clsNodeInfo).XMLelement
        CallPrivate(Find, "EnableControls")
        Find.cmdDelete.PerformClick()
        Assert.Equal(10, Wash.SelectNodes("I").Count)
        Assert.False(Wash.OuterXml.Contains("A=""X02"""))
        Assert.Null(Positions.ParentNode)

        Dim Rinse As ListViewItem = Find.lstResult.Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(1).Text = "Prg N°01 Rinse")
        Rinse.Selected = True
        Find.cmdGoto.PerformClick()
        Assert.Same(Rinse.Tag, f.tvwBox.SelectedNode)

        f.mnuCollapseTree.PerformClick()
        Assert.True(f.tvwBox.Nodes(0).IsExpanded)
        Assert.Equal("", String.Join(",", f.tvwBox.Nodes(0).Nodes.Cast(Of TreeNode).Where(Function(n) n.IsExpanded).Select(Function(n) n.Text)))
    End Sub

    ''' <summary>
    ''' Job 9: PU version changed from the Versions menu; comments replaced with frmComments, then
    ''' rebuilt by Update Everything (the old ones kept in a backup file), then all removed.
    ''' </summary>
    <Fact>
    Public Sub VersionsAndComments()
        Dim Main As String = OpenLine()
        f.mnuVersions.DropDownItems.Cast(Of ToolStripMenuItem).Single(Function(m) m.Text = "01.01").PerformClick()
        Assert.Equal("01.01", TR2008.basXML.gDoc.SelectSingleNode("Machine/Project/@PUversion").Value)
        Assert.StartsWith("Project PUversion=01.01", f.tvwBox.Nodes(0).Nodes(0).Text.Trim)
        f.mnuVersions.DropDownItems.Cast(Of ToolStripMenuItem).Single(Function(m) m.Text = "01.02").PerformClick()

        Dim Comments As TR2008.frmComments = TR2008.My.MyProject.Forms.frmComments
        Comments.FindTextBox.Text = "Tank"
        Comments.ReplaceTextBox.Text = "Bath"
        CallPrivate(Comments, "GoButton_Click", Comments.GoButton, EventArgs.Empty)
        Assert.Equal(0, TR2008.basXML.gDoc.SelectNodes("//I[contains(@C,'Tank')]").Count)
        Assert.Equal("Bath 3", TR2008.basXML.gDoc.SelectSingleNode("//Robot[@N='A']/Programs/R/I[@A='X02']/@C").Value)

        f.mnuUpdateAllComments.PerformClick()
        Dim Backup As String = Path.Combine(Folder, "Line (with original comments).cmex")
        Assert.Contains("C=""Bath 3""", File.ReadAllText(Backup))
        Assert.Equal("Tank 3", TR2008.basXML.gDoc.SelectSingleNode("//Robot[@N='A']/Programs/R/I[@A='X02']/@C").Value)
        Assert.Contains("C=""Tank 3""", File.ReadAllText(Main))

        f.mnuRemoveAllComments.PerformClick()
        Dim Saved As New Xml.XmlDocument
        Saved.Load(Main)
        Assert.True(Saved.SelectNodes("//I").Cast(Of Xml.XmlElement).All(Function(i) i.GetAttribute("C") = ""))
    End Sub

    ''' <summary>
    ''' Job 10: options (line numbers, confirmations, comment modification), view toggles, the
    ''' language and the Back / Forward / Clear history navigation. Every setting is set back.
    ''' </summary>
    <Fact>
    Public Sub OptionsViewLanguagesAndNavigation()
        OpenLine()
        Dim Wash As TreeNode = Instruction(f.tvwBox, 1, 0).Parent
        f.mnuShowLineNumbers.PerformClick()
        Assert.Matches("^00 - Program 01 +Wash$", Wash.Nodes(0).Text)
        Assert.Matches("^10 - End of Program", Wash.Nodes(10).Text)
        f.mnuShowLineNumbers.PerformClick()
        Assert.Matches("^ Program 01 +Wash$", Wash.Nodes(0).Text)

        Dim Ask As Boolean = f.mnuAskForConfirmation.Checked
        f.mnuAskForConfirmation.PerformClick()
        Assert.Equal(CInt(Not Ask).ToString, GetSetting("TR2008", "OptionMenus", "mnuAskForConfirmation"))
        f.mnuAskForConfirmation.PerformClick()
        Assert.Equal(Ask, f.mnuAskForConfirmation.Checked)

        f.mnuAutomaticComment.PerformClick()
        Assert.False(f.mnuAskForConfirmationComment.Checked Or f.mnuNoModificationComment.Checked)
        Assert.EndsWith("= " & f.mnuAutomaticComment.Text, f.mnuCommentModification.Text)
        f.mnuAskForConfirmationComment.PerformClick()
        Assert.False(f.mnuAutomaticComment.Checked)

        f.mnuShowToolBar.PerformClick()
        Assert.False(f.ToolBar.Visible)
        f.mnuShowToolBar.PerformClick()
        Assert.True(f.ToolBar.Visible)
        f.mnuTextInToolBar.PerformClick()
        Assert.True(f.ToolBar.Items.OfType(Of ToolStripLabel).All(Function(l) Not l.Visible))
        f.mnuTextInToolBar.PerformClick()
        Assert.Equal("-1", GetSetting("TR2008", "Options", "Show Text"))

        f.mnuLanguages.DropDownItems.Cast(Of ToolStripItem).Single(Function(m) m.Text = "Italiano").PerformClick()
        Assert.Equal("Opzioni", f.mnuOptions.Text)
        Assert.Equal("Italiano", GetSetting("TR2008", "Options", "Language"))
        f.mnuLanguages.DropDownItems.Cast(Of ToolStripItem).Single(Function(m) m.Text = "English").PerformClick()
        Assert.Equal("Options", f.mnuOptions.Text)

        For Each n As TreeNode In {Wash.Nodes(1), Wash.Nodes(2), Wash.Nodes(3)}
            f.tvwBox.SelectedNode = n
        Next
        f.BackMenu.PerformClick()
        Assert.Same(Wash.Nodes(2), f.tvwBox.SelectedNode)
        f.ForwardMenu.PerformClick()
        Assert.Same(Wash.Nodes(3), f.tvwBox.SelectedNode)
        f.ClearNavHistoryMenu.PerformClick()
        Assert.False(f.BackMenu.Enabled Or f.ForwardMenu.Enabled)
    End Sub

    ''' <summary>
    ''' Job 11: Quick Help on the selected instruction, the shortcuts and the message parameter
    ''' tables in the text box, and About.
    ''' </summary>
    <Fact>
    Public Sub HelpMenu()
        OpenLine()
        f.tvwBox.SelectedNode = Instruction(f.tvwBox, 1, 4)
        f.mnuQuickHelp.PerformClick()
        Dim Help As TR2008.frmHelp = TR2008.My.MyProject.Forms.frmHelp
        Application.DoEvents()
        Assert.Equal("Move X ##", Help.lstInstructions.SelectedItem)
        Assert.StartsWith("Move X ## (ASCII = X##)", Help.txtHelp.Text)

        f.mnuShortcuts.PerformClick()
        Assert.Matches("Ctrl\+L\t+File - Program Listing", f.txtBox.Text)
        f.mnuParameterInMessage.PerformClick()
        Assert.Contains("Position index 45 corresponds to 'j'", f.txtBox.Text)

        f.mnuAbout.PerformClick()
        Assert.Equal(1, Answered)
        Assert.Contains("Tool for programming Dralalia Robots", TR2008.My.MyProject.Forms.frmAbout.lblInfo.Text)
    End Sub

End Class
