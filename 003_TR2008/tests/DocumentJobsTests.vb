''' <summary>
''' Jobs 1-5 of issue 4: new project, file commands, lock and revision, tree editing, undo and
''' history, each through frmMain's own handlers or the methods they call.
''' </summary>
Public Class DocumentJobsTests
    Inherits LineTest

    ''' <summary>Builds the right-click menu of a node, as Tree_MouseDown does, and clicks the item the captions lead to.</summary>
    Private Sub ClickPopup(n As TreeNode, ParamArray Captions() As String)
        f.tvwBox.SelectedNode = n
        Dim Items As ToolStripItemCollection = CType(CallPrivate(f, "PreparePopup", n), ContextMenuStrip).Items
        Dim Item As ToolStripMenuItem = Nothing
        For Each Caption As String In Captions
            Item = Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text.StartsWith(Caption))
            Items = Item.DropDownItems
        Next
        Item.PerformClick()
    End Sub

    Private Shared Function Xml(n As TreeNode) As Xml.XmlElement
        Return CType(n.Tag, TR2008.clsNodeInfo).XMLelement
    End Function

    Private Shared Sub SetField(o As Object, Name As String, Value As Object)
        o.GetType.GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(o, Value)
    End Sub

    ''' <summary>The Wash program of robot 01 in Line.cmex, expanded.</summary>
    Private Function Wash() As TreeNode
        Dim n As TreeNode = f.tvwBox.Nodes(0).Nodes(1).Nodes.Cast(Of TreeNode).Single(Function(x) x.Text = "Programs (2)").Nodes(0)
        n.EnsureVisible()
        n.Expand()
        Return n
    End Function

    ''' <summary>
    ''' File > New: the template from Installations gets the robots and lift-outs typed in, is
    ''' written under the chosen name and opened.
    ''' </summary>
    <Fact>
    Public Sub NewProjectWritesTheTemplateWithTheCountsAndOpensIt()
        Dim Cmex As String = Path.Combine(Folder, "New.cmex")
        f.Show()
        Answer("2", "1")
        CallPrivate(f, "NewProject", Cmex)
        Dim Saved As XDocument = XDocument.Load(Cmex)
        Assert.Equal({"Robot A", "Robot B", "Liftout A"},
                     Saved.Root.Elements.Where(Function(x) x.Name = "Robot" OrElse x.Name = "Liftout").Select(Function(x) x.Name.LocalName & " " & x.@N).ToArray)
        Assert.Equal("2", Saved.Root.<Project>.@Robots)
        Assert.Equal({"Project", "Robot 01 RN30 Single A", "Robot 02 RN30 Single B", "Lift-out 01 A"},
                     f.tvwBox.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) Split(n.Text, " PUversion")(0).Trim).ToArray)
    End Sub

    ''' <summary>
    ''' Save As writes the file under the new name, resets Revision and Locked, reopens it and
    ''' puts it first in Openedcmex.txt.
    ''' </summary>
    <Fact>
    Public Sub SaveAsWritesTheNewFileAndReopensIt()
        OpenLine()
        Dim NewPath As String = Path.Combine(Folder, "Line2.cmex")
        CallPrivate(f, "SaveAs", NewPath)
        Dim Saved As XDocument = XDocument.Load(NewPath)
        Assert.Equal("0", Saved.Root.@Revision)
        Assert.Equal("Machine Line 7 Revision 0", f.tvwBox.Nodes(0).Text)
        Assert.Equal(NewPath, File.ReadAllLines(Path.Combine(TR2008.gAppPath, "Openedcmex.txt"))(0))
    End Sub

    ''' <summary>
    ''' Lock marks the file Locked="1" on disk; New Revision then writes the next free
    ''' "&lt;base&gt;.Rev N.cmex", unlocked, and opens it.
    ''' </summary>
    <Fact>
    Public Sub LockThenNewRevisionWritesTheNextRevisionUnlocked()
        Dim Cmex As String = OpenLine()
        ' Line.cmex is revision 2, so its revisions 1 and 2 stand beside it.
        File.Copy(Cmex, Path.Combine(Folder, "Line.Rev 1.cmex"))
        Dim Rev2 As String = Path.Combine(Folder, "Line.Rev 2.cmex")
        File.Copy(Cmex, Rev2)
        Assert.True(f.OpenFile(Rev2))
        CallPrivate(f, "LockFile")
        Assert.Equal("1", XDocument.Load(Rev2).Root.@Locked)
        CallPrivate(f, "NewRevision")
        Dim Rev3 As XDocument = XDocument.Load(Path.Combine(Folder, "Line.Rev 3.cmex"))
        Assert.Equal({"3", "0"}, {Rev3.Root.@Revision, Rev3.Root.@Locked})
        Assert.Equal("Machine Line 7 Revision 3", f.tvwBox.Nodes(0).Text)
    End Sub


    ''' <summary>
    ''' Properties: the robot type comes from Robot Data.cmb and resets the grip to that type's
    ''' first; a new description is typed in and passed on to the instructions that use it.
    ''' </summary>
    <Fact>
    Public Sub PropertiesChangeRobotTypeAndDescription()
        OpenLine()
        Dim Robot As TreeNode = f.tvwBox.Nodes(0).Nodes(1)
        ClickPopup(Robot, "Properties", "T = ", "RC01")
        Assert.Equal({"RC01", TR2008.RobotGrips("RC01")(1).ToString}, {Xml(Robot).GetAttribute("T"), Xml(Robot).GetAttribute("Grip")})
        Assert.Equal("RC01", GetSetting("TR2008", "LastUsed", "Robot Type"))
        Dim Input01 As TreeNode = Robot.Nodes(7).Nodes(0).Nodes(0)
        ' The instruction that uses input 01 gets the new description too, once confirmed.
        Answer("Basket on table", "Yes")
        ClickPopup(Input01, "Properties", "D = ")
        Assert.Equal("Basket on table", Xml(Input01).GetAttribute("D"))
        Assert.Equal("Basket on table", Xml(Wash().Nodes(2)).GetAttribute("C"))
    End Sub

    ''' <summary>
    ''' Edit opens frmEdit on the instruction: a value typed in its argument box and OK rewrite
    ''' the instruction; Cancel leaves it; Insert asks for a new instruction from the list.
    ''' </summary>
    <Fact>
    Public Sub EditInFrmEditChangesCancelsAndInserts()
        OpenLine()
        Dim Speed As TreeNode = Wash().Nodes(3)
        Answer(New Action(Of Form)(Sub(Box)
                                       Dim Argument As TextBox = AllControls(Box).OfType(Of TextBox).First(Function(x) x.Tag IsNot Nothing)
                                       Argument.Focus()
                                       Argument.Text = "4"
                                       CType(Box, TR2008.frmEdit).mnuOK.PerformClick()
                                   End Sub),
               New Action(Of Form)(Sub(Box) CType(Box, TR2008.frmEdit).mnuCancel.PerformClick()))
        ClickPopup(Speed, "Edit")
        Assert.Equal("S4", Xml(Speed).GetAttribute("A"))
        ClickPopup(Speed, "Edit")
        Assert.Equal("S4", Xml(Speed).GetAttribute("A"))
        Assert.StartsWith(" Speed 4", Wash().Nodes(3).Text)

        Answer(New Action(Of Form)(Sub(Box)
                                       CType(Box, TR2008.frmEdit).mnuNewInstruction.PerformClick()
                                       SetField(Box, "CurrentInstructionItem", CType(Box, TR2008.frmEdit).lstCode.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Empty Instruction"))
                                       CallPrivate(Box, "CodeChange")
                                   End Sub))
        ClickPopup(Wash().Nodes(6), "Insert")
        Assert.Equal(12, Wash().Nodes.Count)
        Assert.Equal("§", Xml(Wash().Nodes(6)).GetAttribute("A"))
    End Sub

    ''' <summary>
    ''' Add a flag to robot 01 (two robots: frmFlags "Select" gives the index, then the
    ''' description is typed; it is shared with robot 02 both ways, which puts its G instruction in
    ''' routine 65 of each robot), Remove an instruction after the confirmation, Change Index of an
    ''' output.
    ''' </summary>
    <Fact>
    Public Sub AddRemoveAndChangeIndex()
        OpenLine()
        Dim Descriptions As TreeNode = f.tvwBox.Nodes(0).Nodes(1).Nodes(7)
        Answer(New Action(Of Form)(Sub(Box)
                                       Dim Flags As TR2008.frmFlags = Box
                                       SetField(Flags, "CurrLi", Flags.lstFlags.Items(0))
                                       CallPrivate(Flags, "lstFlags_DoubleClick", Flags.lstFlags, EventArgs.Empty)
                                   End Sub), "Tank 1 free", "R2", "Yes")
        ClickPopup(Descriptions.Nodes(2), "Add", "")
        Assert.Equal({"01 Tank 1 free", "05 Tank 3 free"}, Xml(Descriptions.Nodes(2)).ChildNodes.Cast(Of Xml.XmlElement).Select(Function(x) x.GetAttribute("X") & " " & x.GetAttribute("D")).ToArray)
        Assert.Equal({"G01-02", "G01-01"}, {1, 2}.Select(Function(r) Xml(f.tvwBox.Nodes(0).Nodes(r).Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(x) Xml(x).GetAttribute("X") = "65")).SelectSingleNode("I[starts-with(@A,'G')]/@A").Value).ToArray)

        Answer("Yes")
        ClickPopup(Wash().Nodes(8), "Remove")
        Assert.Equal(10, Wash().Nodes.Count)
        Assert.Null(Xml(Wash()).SelectSingleNode("I[@A=""'30""]"))

        ' 02 is in use: Yes swaps the two outputs, Yes moves the instructions of 01 to 02.
        Answer("02", "Yes", "Yes")
        ClickPopup(Descriptions.Nodes(1).Nodes(0), "Change Index")
        Assert.Equal("02", Xml(Descriptions.Nodes(1)).SelectSingleNode("D[@D='Close gripper']/@X").Value)
        Assert.Equal({"O02", "o02"}, Xml(f.tvwBox.Nodes(0).Nodes(1)).SelectNodes(".//I[@C='Close gripper']/@A").Cast(Of Xml.XmlNode).Select(Function(a) a.Value).ToArray)

        Answer("05")
        ClickPopup(Descriptions.Nodes(1).Nodes(1), "Change Index")
        Assert.Equal({"01", "05"}, Xml(Descriptions.Nodes(1)).ChildNodes.Cast(Of Xml.XmlElement).Select(Function(x) x.GetAttribute("X")).ToArray)
    End Sub

    ''' <summary>
    ''' Comment (typed in), Commented, a Note written in frmInput, a Reminder, and Locate Routine
    ''' on a call, all from the instruction's right-click menu.
    ''' </summary>
    <Fact>
    Public Sub CommentNoteReminderAndLocateRoutine()
        OpenLine()
        Dim Move As TreeNode = Wash().Nodes(6)
        Answer("Over tank 3")
        ClickPopup(Move, "Comment")
        ClickPopup(Move, "Commented")
        Answer(New Action(Of Form)(Sub(Box)
                                       CType(Box, TR2008.frmInput).txtBox.Text = "Check the height"
                                       CType(Box, TR2008.frmInput).cmdOK.PerformClick()
                                   End Sub))
        ClickPopup(Move, "Note")
        ClickPopup(Move, "Reminder")
        Assert.Equal({"Over tank 3", "1", "Check the height", "1"},
                     {"C", "Commented", "Note", "Reminder"}.Select(Function(a) Xml(Move).GetAttribute(a)).ToArray)

        Wash().Collapse()
        ClickPopup(Wash().Nodes(5), "Locate Routine")
        Dim Routine As TreeNode = f.tvwBox.Nodes(0).Nodes(1).Nodes.Cast(Of TreeNode).Single(Function(x) x.Text = "Subroutines (1)").Nodes(0).Nodes(0)
        Assert.Equal("<01", Xml(Routine).GetAttribute("A"))
        Assert.True(Routine.IsVisible)
    End Sub

    ''' <summary>
    ''' Copy and Insert from the right-click menu, cut then paste (a move), and a drag with Ctrl
    ''' held: DragOver shows the CopyBefore cursor and the drop copies the node before the target.
    ''' </summary>
    <Fact>
    Public Sub CopyCutPasteAndDragDrop()
        OpenLine()
        ClickPopup(Wash().Nodes(4), "Copy")
        ClickPopup(Wash().Nodes(7), "Insert Move X 01")
        Assert.Equal({"#01", "*01", "I01", "S3", "X01", "C01", "X02", "X01", "*02", "'30", "P01", "J"},
                     Xml(Wash()).ChildNodes.Cast(Of Xml.XmlElement).Select(Function(x) x.GetAttribute("A")).ToArray)

        ' The root, with no parent, is refused like a first or last child.
        f.tvwBox.SelectedNode = f.tvwBox.Nodes(0)
        CallPrivate(f, "CutNodeToClipBoard", f.tvwBox, EventArgs.Empty)
        f.tvwBox.SelectedNode = Wash().Nodes(2)
        CallPrivate(f, "CutNodeToClipBoard", f.tvwBox, EventArgs.Empty)
        f.tvwBox.SelectedNode = Wash().Nodes(10)
        CallPrivate(f, "PasteNodeFromClipBoard", f.tvwBox, EventArgs.Empty)
        Assert.Equal({"#01", "*01", "S3", "X01", "C01", "X02", "X01", "*02", "'30", "I01", "P01", "J"},
                     Xml(Wash()).ChildNodes.Cast(Of Xml.XmlElement).Select(Function(x) x.GetAttribute("A")).ToArray)

        Dim Target As TreeNode = Wash().Nodes(2)
        Target.EnsureVisible()
        Dim At As Drawing.Point = f.tvwBox.PointToScreen(New Drawing.Point(Target.Bounds.X + 5, Target.Bounds.Y + 5))
        Dim Drag As New DragEventArgs(New DataObject(Wash().Nodes(8)), 8, At.X, At.Y, DragDropEffects.Move, DragDropEffects.Move)
        CallPrivate(f, "tvwBox_DragOver", f.tvwBox, Drag)
        Assert.NotEqual(Cursors.Default, f.tvwBox.Cursor)
        Assert.NotEqual(Cursors.No, f.tvwBox.Cursor)
        CallPrivate(f, "tvwBox_DragDrop", f.tvwBox, Drag)
        Assert.Equal({"#01", "*01", "'30", "S3", "X01", "C01", "X02", "X01", "*02", "'30", "I01", "P01", "J"},
                     Xml(Wash()).ChildNodes.Cast(Of Xml.XmlElement).Select(Function(x) x.GetAttribute("A")).ToArray)
    End Sub

    ''' <summary>
    ''' A routine inserted into Programs becomes a Prg, and every one of its return lines turns from R
    ''' into J; a routine with no return line is inserted as it is.
    ''' </summary>
    <Fact>
    Public Sub InsertingARoutineAsAProgramTurnsEachReturnIntoJ()
        OpenLine("<I A=""Y01"" C=""Up"" />", "<I A=""R"" C=""Up"" />",
                 "<I A=""B05"" C=""Tank 3 free"" />" & vbLf & "        <I A=""R"" C="""" />", "<I A=""B05"" C=""Tank 3 free"" />")
        Dim Robot As TreeNode = f.tvwBox.Nodes(0).Nodes(1)
        Dim Container = Function(Name As String) Robot.Nodes.Cast(Of TreeNode).Single(Function(x) x.Text.StartsWith(Name))
        Dim Program = Function(X As String) Xml(Container("Programs")).SelectSingleNode("R[@X='" & X & "']")
        ClickPopup(Container("Subroutines").Nodes(0), "Copy")
        Answer("2")
        ClickPopup(Container("Programs"), "Insert")
        Assert.Equal({"Prg", "#02 Y02 O01 I02 J J"}, {Program("02").Attributes("T").Value, String.Join(" ", Program("02").SelectNodes("I/@A").Cast(Of Xml.XmlNode).Select(Function(a) a.Value))})

        ClickPopup(Container("Procedures").Nodes(0), "Copy")
        Answer("3")
        ClickPopup(Container("Programs"), "Insert")
        Assert.Equal("#03 o01 B05", String.Join(" ", Program("03").SelectNodes("I/@A").Cast(Of Xml.XmlNode).Select(Function(a) a.Value)))
    End Sub

    ''' <summary>
    ''' Ctrl and Shift held, a left click marks each of two instructions; Ctrl+C copies both and Ctrl+V
    ''' pastes both before the selected one. Ctrl+Shift+M jumps to the robot's Messages.
    ''' </summary>
    <Fact>
    Public Sub MultiSelectCopiesEveryMarkedInstructionAndCtrlShiftJumps()
        OpenLine()
        f.tvwBox.SelectedNode = Wash().Nodes(1)
        CallPrivate(f, "tvwBox_KeyDown", f.tvwBox, New KeyEventArgs(Keys.ControlKey Or Keys.Control))
        CallPrivate(f, "tvwBox_KeyDown", f.tvwBox, New KeyEventArgs(Keys.ShiftKey Or Keys.Shift Or Keys.Control))
        For Each n As TreeNode In {Wash().Nodes(3), Wash().Nodes(4)}
            CallPrivate(f, "tvwBox_MouseUp", f.tvwBox, New MouseEventArgs(MouseButtons.Left, 1, n.Bounds.X + 5, n.Bounds.Y + 5, 0))
        Next
        CallPrivate(f, "tvwBox_KeyUp", f.tvwBox, New KeyEventArgs(Keys.ShiftKey Or Keys.Control))
        CallPrivate(f, "tvwBox_KeyDown", f.tvwBox, New KeyEventArgs(Keys.C Or Keys.Control))
        f.tvwBox.SelectedNode = Wash().Nodes(8)
        CallPrivate(f, "tvwBox_KeyDown", f.tvwBox, New KeyEventArgs(Keys.V Or Keys.Control))
        Assert.Equal({"#01", "*01", "I01", "S3", "X01", "C01", "X02", "*02", "S3", "X01", "'30", "P01", "J"},
                     Xml(Wash()).ChildNodes.Cast(Of Xml.XmlElement).Select(Function(x) x.GetAttribute("A")).ToArray)

        CallPrivate(f, "tvwBox_KeyDown", f.tvwBox, New KeyEventArgs(Keys.M Or Keys.Shift Or Keys.Control))
        Assert.Equal("Messages", Xml(f.tvwBox.SelectedNode).Name)
        Assert.Same(f.tvwBox.Nodes(0).Nodes(1), f.tvwBox.SelectedNode.Parent)
    End Sub

    ''' <summary>
    ''' Undo and Redo take back and redo a comment change and a removal; frmHistory lists them,
    ''' a double-click on its first line undoes everything, and Clear History empties the list.
    ''' </summary>
    <Fact>
    Public Sub UndoRedoAndHistory()
        OpenLine()
        Dim Move As Xml.XmlElement = Xml(Wash().Nodes(6))
        Answer("Over tank 3", "Yes")
        ClickPopup(Wash().Nodes(6), "Comment")
        ClickPopup(Wash().Nodes(8), "Remove")
        Assert.Equal(10, Wash().Nodes.Count)

        ' The refresh timer enables the menus; it runs here before each click.
        f.EnableControls()
        f.mnuUndo.PerformClick()
        Assert.Equal(11, Wash().Nodes.Count)
        Assert.Equal("'30", Xml(Wash().Nodes(8)).GetAttribute("A"))
        f.EnableControls()
        f.mnuUndo.PerformClick()
        Assert.Equal("Tank 3", Move.GetAttribute("C"))
        f.EnableControls()
        f.mnuRedo.PerformClick()
        Assert.Equal("Over tank 3", Move.GetAttribute("C"))

        f.mnuHistory.PerformClick()
        Dim History As TR2008.frmHistory = TR2008.My.MyProject.Forms.frmHistory
        Assert.Equal(3, History.tvwBox.Nodes.Count)
        History.tvwBox.SelectedNode = History.tvwBox.Nodes(0)
        CallPrivate(History, "tvwBox_DoubleClick", History.tvwBox, EventArgs.Empty)
        Assert.Equal("Tank 3", Move.GetAttribute("C"))
        Assert.Equal(-1, TR2008.CurrentUndoIndex)
        History.cmdClear.PerformClick()
        Assert.Empty(TR2008.UndoRedos)
    End Sub

End Class
