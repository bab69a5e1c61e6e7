' Adds keyboard, menu and checkmark behaviour to the main form, which shows two trees whose nodes
' map to XML elements through lookup pairs: tvwBox over gDoc (NodePerXML/XMLPerNode) and tvwImp
' over iDoc (ImpNodePerXML/XMLPerImpNode). Shift+Ctrl letter shortcuts find the robot element
' around the current node and select the child section the letter names, while the shared
' HandleKeystroke flag decides whether the tree still processes the character. Version menu items
' are built from the available PU versions, and choosing one updates PUversion, the menu checks
' and the Project element's attribute. Transfer commands run only after CheckForLogger succeeds.
' ToggleCheckmark keeps node image keys and the XML "Checked" attribute in step, then spreads the
' state up or down the tree.
Imports System.Xml

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer Code"

#End Region
    ''' <summary>
    ''' Import-tree version of HandleShiftControlShortCut: same key map and lookup, but it resolves
    ''' nodes through iDoc, ImpNodePerXML/XMLPerImpNode and selects in tvwImp. When n has no parent
    ''' robot it falls back to the node of the first Robot child of iDoc's root element.
    ''' </summary>
    Private Sub HandleShiftControlShortCutImport(n As TreeNode, Key As String)
        'find the item name
        Dim ItemName As String = ""
        Dim RobotNode As TreeNode = GetParentRobot(n)
        Dim RobotKey As String = ""
        ' DocumentElement("Robot") returns only the first child element named Robot, so a document
        ' with several robots always falls back to the first one.
        If RobotNode Is Nothing Then RobotNode = ImpNodePerXML(iDoc.DocumentElement("Robot"))
        'found shift+key
        HandleKeystroke = True
        If Not RobotNode Is Nothing Then
            'nice shortcuts
            If XMLPerImpNode(RobotNode).Name = "Liftout" Then
                'Plan- menu item is not valid.
                If InStr("PMXYKCNATS2345", Key) > 0 Then Exit Sub
            End If
            ' Keys map either to a section name (ItemName) or to a program number (RobotKey). Any
            ' other key leaves both empty and nothing is selected.
            Select Case Key
                Case "M"
                    ItemName = "Messages"
                Case "P"
                    ItemName = "PrcNames"
                Case "I"
                    ItemName = "Inputs"
                Case "O"
                    ItemName = "Outputs"
                Case "F"
                    ItemName = "Flags"
                Case "C"
                    ItemName = "Cells"
                Case "T"
                    ItemName = "Timers"
                Case "N"
                    ItemName = "Numbers"
                Case "S"
                    ItemName = "Cases"
                Case "A"
                    ItemName = "Auxiliaries"
                Case "X"
                    ItemName = "CoordinatesX"
                Case "Y"
                    ItemName = "CoordinatesY"

                    ' Programs
                Case "G"
                    ' G and K select a numbered program under Programs instead of a section; the
                    ' shortcut list shows them as Prg N°65 and Prg N°66.
                    RobotKey = "65"
                Case "K"
                    RobotKey = "66"
                Case "1"
                    ItemName = "Programs"
                Case "2"
                    ItemName = "Subroutines"
                Case "3"
                    ItemName = "Indirect_Call_Subroutines"
                Case "4"
                    ItemName = "Procedures"
                Case "5"
                    ItemName = "Reserved_Subroutines"

            End Select

            Dim e As XmlElement = XMLPerImpNode(RobotNode)

            If Not e Is Nothing Then
                If ItemName.Length > 0 Then
                    Dim lItemElement As XmlElement
                    Select Case Key
                        ' These sections are direct children of the robot element. The remaining
                        ' letters (I, O, F, C, T, N, S, A) are looked up inside the robot's
                        ' Descriptions child.
                        Case "M", "X", "Y", "P", "1", "2", "3", "4", "5"
                            lItemElement = e(ItemName)
                        Case Else
                            Dim descElement As XmlElement = e("Descriptions")
                            lItemElement = descElement(ItemName)
                    End Select
                    'Selected root node.
                    Try
                        ' Any exception while selecting, such as a section missing from this
                        ' robot, is caught here. When gExec is False, Stop breaks into the
                        ' debugger.
                        RobotNode = ImpNodePerXML(lItemElement)
                        tvwImp.SelectedNode = RobotNode
                        RobotNode.Expand()
                    Catch ex As Exception
                        If gExec = False Then Stop
                    End Try
                ElseIf RobotKey.Length > 0 Then
                    Dim Progs As XmlElement = e("Programs")
                    ' Example: Key "G" gives the XPath R[@X='65'], which picks the first R child
                    ' of Programs whose X attribute is 65. When there is no match, the selection
                    ' stays unchanged.
                    Dim p As XmlNode = Progs.SelectSingleNode("R[@X='" & RobotKey & "']")
                    If Not p Is Nothing Then
                        RobotNode = ImpNodePerXML(p)
                        tvwImp.SelectedNode = RobotNode
                        RobotNode.Expand()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles a Shift+Ctrl+key shortcut in the project tree. It finds the robot or liftout that
    ''' owns n (or the first Robot in gDoc), maps the key to a section or program element, then
    ''' selects and expands that element's node in tvwBox. On a Liftout, the keys in
    ''' "PMXYKCNATS2345" are ignored.
    ''' </summary>
    Private Sub HandleShiftControlShortCut(n As TreeNode, Key As String)
        'find the item name

        Dim ItemName As String = ""
        Dim RobotNode As TreeNode = GetParentRobot(n)
        Dim RobotKey As String = ""
        ' Same first-Robot fallback as the import version, using gDoc.
        If RobotNode Is Nothing Then RobotNode = NodePerXML(gDoc.DocumentElement("Robot"))
        'found shift+key
        If Not RobotNode Is Nothing Then
            'nice shortcuts
            If XMLPerNode(RobotNode).Name = "Liftout" Then
                'Plan- menu item is not valid.
                If InStr("PMXYKCNATS2345", Key) > 0 Then Exit Sub
            End If
            Select Case Key
                Case "M"
                    ItemName = "Messages"
                Case "P"
                    ItemName = "PrcNames"
                Case "I"
                    ItemName = "Inputs"
                Case "O"
                    ItemName = "Outputs"
                Case "F"
                    ItemName = "Flags"
                Case "C"
                    ItemName = "Cells"
                Case "T"
                    ItemName = "Timers"
                Case "N"
                    ItemName = "Numbers"
                Case "S"
                    ItemName = "Cases"
                Case "A"
                    ItemName = "Auxiliaries"
                Case "X"
                    ItemName = "CoordinatesX"
                Case "Y"
                    ItemName = "CoordinatesY"

                    ' Programs
                Case "G"
                    RobotKey = "65"
                Case "K"
                    RobotKey = "66"
                Case "1"
                    ItemName = "Programs"
                Case "2"
                    ItemName = "Subroutines"
                Case "3"
                    ItemName = "Indirect_Call_Subroutines"
                Case "4"
                    ItemName = "Procedures"
                Case "5"
                    ItemName = "Reserved_Subroutines"

            End Select


            ' The robot element is fetched again because the Liftout check above only read its
            ' name.
            Dim e As XmlElement = XMLPerNode(RobotNode)

            If Not e Is Nothing Then
                If ItemName.Length > 0 Then
                    Dim lItemElement As XmlElement
                    Select Case Key
                        Case "M", "X", "Y", "P", "1", "2", "3", "4", "5"
                            lItemElement = e(ItemName)
                        Case Else
                            Dim descElement As XmlElement = e("Descriptions")
                            lItemElement = descElement(ItemName)
                    End Select
                    'Selected root node.
                    Try
                        ' Exceptions from a missing section are caught the same way as in the
                        ' import version, and execution breaks only when gExec is False.
                        RobotNode = NodePerXML(lItemElement)
                        tvwBox.SelectedNode = RobotNode
                        RobotNode.Expand()
                    Catch ex As Exception
                        If gExec = False Then Stop
                    End Try
                ElseIf RobotKey.Length > 0 Then
                    Dim Progs As XmlElement = e("Programs")
                    ' Program lookup uses the same XPath as the import version, R with attribute X
                    ' equal to RobotKey.
                    Dim p As XmlNode = Progs.SelectSingleNode("R[@X='" & RobotKey & "']")
                    If Not p Is Nothing Then
                        RobotNode = NodePerXML(p)
                        tvwBox.SelectedNode = RobotNode
                        RobotNode.Expand()
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shared by both trees. When other code has set HandleKeystroke to False, the next character
    ''' is marked handled so the tree ignores it. The flag is then reset to True, so only that one
    ''' keypress is suppressed.
    ''' </summary>
    Private Sub tvwBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tvwBox.KeyPress, tvwImp.KeyPress
        e.Handled = Not HandleKeystroke
        HandleKeystroke = True
    End Sub

    Private Sub tvwBox_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwBox.NodeMouseClick
        Dim P As TreeNode
        P = e.Node
        Dim i As clsNodeInfo = P.Tag
    End Sub

    Private Sub frmMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Only Escape (character 27) is acted on, and it closes the form. Every other key passes
        ' through unhandled.
        Select Case e.KeyChar
            Case ChrW(27)
                'escape ends program
                Me.Close()
                e.Handled = True
        End Select
    End Sub
    Private Sub Version_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The menu item's caption is used directly as the version identifier, so captions built in
        ' LoadVersions must match what ReadPUVersion accepts.
        Dim newVersion As String = DirectCast(sender, ToolStripMenuItem).Text
        ChangeVersion(newVersion)
    End Sub

    Private Sub LoadVersions()
        Dim Ver As String
        Dim newVersionMenuItem As ToolStripMenuItem = Nothing
        ' One menu item is created for each value in the available-versions dictionary, and every
        ' item shares the Version_Click handler.
        For Each Ver In XMLPUVersions.GetAvailablePUVersions.Values
            newVersionMenuItem = New ToolStripMenuItem(Ver)
            AddHandler newVersionMenuItem.Click, AddressOf Version_Click
            mnuVersions.DropDownItems.Add(newVersionMenuItem)
        Next

    End Sub

    ''' <summary>
    ''' Marks exactly the version menu items whose caption equals PUversion.Ver, and clears every
    ''' other check. It does nothing before any version has been loaded.
    ''' </summary>
    Private Sub RefreshVersionMenus()
        'PUversion - globally declared
        If PUversion Is Nothing Then Exit Sub
        'All Ver menus can be either checked or unchecked with no side effects. You can travel transparently between versions.

        Dim item As System.Windows.Forms.ToolStripMenuItem = Nothing
        For Each item In mnuVersions.DropDownItems
            item.Checked = (item.Text = PUversion.Ver)
        Next
    End Sub

    ''' <summary>
    ''' PUversion must be assigned before RefreshVersionMenus, because that method reads it to
    ''' decide which item to check.
    ''' </summary>
    Private Sub ChangeVersion(Ver As String)
        'Ver is a string like V201
        'Get the PU version translator. 
        PUversion = XMLPUVersions.ReadPUVersion(Ver)
        'Now update project element and use it for others
        RefreshVersionMenus()
        'Version is not XSD based, therefore it stays compatible with all SW versions.
        If gDoc Is Nothing = False Then
            Dim Project As XmlElement
            ' The version is stored as an attribute on the root's Project child, and then that
            ' node's caption is rebuilt so the tree shows the new value. With no Project element,
            ' only the global and the menus change.
            Project = gDoc.DocumentElement.SelectSingleNode("Project")
            If Not Project Is Nothing Then
                Project.SetAttribute("PUversion", Ver)
                Dim n As TreeNode = NodePerXML(Project)
                If Not n Is Nothing Then
                    n.Text = GetNodeCaption(n, Nothing, Nothing)
                End If
            End If
        End If
    End Sub


    Private Sub mnuQuickHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuQuickHelp.Click
        frmHelp.Show()
    End Sub

    Private Sub cmdQuickHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdQuickHelp.Click
        frmHelp.Show()
    End Sub

    ''' <summary>
    ''' Unlike the two handlers above, this one shows the help form modally, so the caller waits
    ''' until it closes.
    ''' </summary>
    Private Sub QuickHelpToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        frmHelp.ShowDialog()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        frmAbout.ShowDialog()
    End Sub

    Private Sub About(ByVal sender As Object, ByVal e As System.EventArgs)
        frmAbout.ShowDialog()
    End Sub

    ''' <summary>
    ''' Fills txtBox with the Shift+Ctrl letter shortcuts, followed by the shortcuts of each
    ''' top-level menu gathered by ListShortCuts, each menu group separated by a blank line.
    ''' </summary>
    Private Sub Shortcuts(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuShortcuts.Click
        Dim TabPosition As Integer
        Dim TabStops As Integer()
        txtBox.Clear()
        Using g As Graphics = txtBox.CreateGraphics(), f As New Font(txtBox.Font, FontStyle.Regular)
            ' One tab stop is placed just past the widest expected shortcut text. For example, if
            ' "Ctrl+Shift+F9" measures 80 pixels, the tab lands at 88 after the Double is
            ' converted to Integer.
            TabPosition = 1.1 * g.MeasureString("Ctrl+Shift+F9", f).Width
        End Using

        TabStops = New Integer() {TabPosition}
        txtBox.SelectionTabs = TabStops

        Dim ShortcutList As New System.Text.StringBuilder

        ShortcutList.AppendLine(gTR("Shortcuts") & " Shift + Ctrl + " & gTR("Letter"))
        ' Entries marked with an asterisk are the keys that HandleShiftControlShortCut rejects
        ' when the robot element is a Liftout.
        ShortcutList.AppendLine("*" & gTR("not valid for External Liftout"))
        ShortcutList.AppendLine("1   " & gTR("Program"))
        ShortcutList.AppendLine("2*  " & gTR("Subroutine"))
        ShortcutList.AppendLine("3*  " & gTR("Indirect Call Subroutine"))
        ShortcutList.AppendLine("4*  " & gTR("Procedure"))
        ShortcutList.AppendLine("5*  " & gTR("Reserved Subroutine"))
        ShortcutList.AppendLine("M*  " & gTR("Messages"))
        ShortcutList.AppendLine("P*  " & gTR("PrcNames"))
        ShortcutList.AppendLine("I   " & gTR("Inputs"))
        ShortcutList.AppendLine("O   " & gTR("Outputs"))
        ShortcutList.AppendLine("F   " & gTR("Flags"))
        ShortcutList.AppendLine("T*  " & gTR("Timers"))
        ShortcutList.AppendLine("N*  " & gTR("Numbers"))
        ShortcutList.AppendLine("S*  " & gTR("Cases"))
        ShortcutList.AppendLine("A*  " & gTR("Auxiliaries"))
        ShortcutList.AppendLine("X*  " & gTR("Coordinates") & " X")
        ShortcutList.AppendLine("Y*  " & gTR("Coordinates") & " Y")
        ' Texts passed through gTR are translated, while the program numbers are shown literally
        ' to match the RobotKey values.
        ShortcutList.AppendLine("G   " & "Prg N°65 (" & gTR("Restart") & ")")
        ShortcutList.AppendLine("K*  " & "Prg N°66 (" & gTR("Coordinates") & ")")
        ShortcutList.AppendLine()
        ShortcutList.AppendLine(gTR("Menu shortcuts"))
        ShortcutList.AppendLine()



        ' Menus are listed in this fixed order. To add a menu to the listing, add it to this
        ' array.
        For Each c As ToolStripMenuItem In {mnuFile, mnuUndoRedo, mnuTransfer, mnuImport, mnuTools}
            ListShortCuts(c, ShortcutList)
            ShortcutList.AppendLine()
        Next

        txtBox.Text = ShortcutList.ToString()

    End Sub

    ''' <summary>
    ''' When txtBox is editable, its text is written back only into a GeneralInfo element behind the
    ''' selected project node. For any other element, the edited text is dropped when focus leaves.
    ''' </summary>
    Private Sub txtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBox.Leave
        Dim sn As TreeNode = tvwBox.SelectedNode
        If sn Is Nothing Then Exit Sub
        Dim Element As XmlElement = DirectCast(sn.Tag, clsNodeInfo).XMLelement
        If txtBox.ReadOnly = False Then
            If Element.Name = "GeneralInfo" Then
                Element.InnerText = txtBox.Text
            Else
            End If
        End If
    End Sub

    Private Sub bgdWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgdWorker.DoWork
        ' The operation is chosen from the text stored in cmdStop.Tag. Any Tag other than "PRG_PC"
        ' or "PC_PRG" does nothing, and a Tag of Nothing throws on ToString.
        If cmdStop.Tag.ToString() = "PRG_PC" Then
            Programmer_PC(False)
        ElseIf cmdStop.Tag.ToString = "PC_PRG" Then
            PC_Programmer()
        End If
    End Sub
    ''' <summary>
    ''' Returns False only when all three conditions hold: the registry setting gives a Logger2008
    ''' path, a process named logger2008 is running, and the Logging.doNotRemove file exists in that
    ''' folder. In that case it also shows a message. Otherwise transfers may go ahead.
    ''' </summary>
    Private Function CheckForLogger() As Boolean
        'Check if logger has got the doNotRemove file.
        CheckForLogger = True
        Dim AppPath As String = GetSetting("Logger2008", "Information", "Path", "")
        If AppPath.Length > 0 Then
            If Process.GetProcessesByName("logger2008").Length > 0 Then
                AppPath = AppPath & "\Logging.doNotRemove"
                If fso.FileExists(AppPath) Then
                    Dim Caption As String = gTR("Logger is running")
                    Dim Msg As String = gTR("The DaltaNor Device is currently in use by Logger.") & vbNewLine & gTR("Cannot transfer at this time.") & vbNewLine & vbNewLine & gTR("Wait until Logger has finished.")
                    MsgBox(Msg, MsgBoxStyle.Information, Caption)
                    CheckForLogger = False
                Else
                    'Error in logger, The DaltaNor is there, but active object has not been created
                End If
            Else
                'all ok, logger is not running.
            End If
        Else
            'all ok, logger is not installed.
        End If
    End Function
    'Communicate with the controller, do the backup, clear robot's memory and compare.
    Private Sub cmdPRG_PC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuProgrammerPC.Click, cmdPRG_PC.Click
        'Check for Logger2008
        If CheckForLogger() Then
            ' Runs on the UI thread; the bgdWorker path goes through the same Programmer_PC(False)
            ' call.
            Programmer_PC(False)
        End If
    End Sub

    'Receive every robot and lift-out of the machine, each kept as its received file
    Private Sub mnuImportMachine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportMachine.Click
        If CheckForLogger() Then
            txtBox.Text = ""
            ' The XPath union takes every Robot and Liftout directly under Machine in document
            ' order. Each element's node is selected before Programmer_PC(True) runs, so the
            ' selected node changes on each pass. txtBox is cleared once before the loop.
            For Each obj As XmlElement In gDoc.SelectNodes("Machine/Robot | Machine/Liftout")
                tvwBox.SelectedNode = NodePerXML.Item(obj)
                Programmer_PC(True)
            Next
        End If
    End Sub

    'Communicate with the controller, backup old one, program robot to have new one and delete old one from robot's memory
    Private Sub cmdPC_PRG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPCProgrammer.Click, cmdPC_PRG.Click
        If CheckForLogger() Then
            PC_Programmer()
        End If
    End Sub


    Private Sub mnuToggle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToggle.Click
        ToggleCheckmark()
    End Sub
    Private Sub cmdToggle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdToggle.Click
        ToggleCheckmark()
    End Sub
    Private Sub cmdStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        ' Only hides the button here. Any other reaction to stopping depends on code that checks
        ' the button state.
        cmdStop.Visible = False
    End Sub

    ''' <summary>
    ''' Event-handler signature so this can be wired to a click directly. It always toggles the
    ''' current selection.
    ''' </summary>
    Friend Sub ToggleCheckmark(ByVal sender As Object, ByVal e As System.EventArgs)
        ToggleCheckmark()
    End Sub

    ''' <summary>
    ''' Toggles the checkmark state of sn, or of the selected node when sn is omitted. The node's
    ''' image key ("checked", "unchecked", "halfchecked") is kept in step with the element's
    ''' Checked="1" attribute where one applies, and the result is then spread to ancestors and, for
    ''' containers, to descendants.
    ''' </summary>
    Friend Sub ToggleCheckmark(Optional ByVal sn As TreeNode = Nothing)

        Dim Selected As TreeNode = tvwBox.SelectedNode
        Dim elName As String
        Dim Progs As String
        If sn Is Nothing = True Then
            Selected = tvwBox.SelectedNode
        Else
            Selected = sn
        End If
        If Selected Is Nothing Then Exit Sub
        Dim lElement As XmlElement = DirectCast(Selected.Tag, clsNodeInfo).XMLelement
        If lElement Is Nothing Then Exit Sub
        elName = lElement.Name
        ' Underscores become spaces so "Indirect_Call_Subroutines" matches the spaced words in
        ' Progs. Each name is also padded with spaces so only whole words match; for example, " R
        ' " does not match inside " Robot ".
        elName = Replace(elName, "_", " ")
        Progs = " Programs Subroutines Indirect Call Subroutines Procedures Reserved Subroutines"
        If InStr(Progs & " Machine Robot Liftout R Messages PrcNames ", " " & elName & " ") > 0 Then
            'Progs & Robot-R & Messages & PrcNames
            'Depends on child nodes. If nochildnodes. then toggle from false to true.
            If InStr(" R Messages PrcNames ", " " & elName & " ") > 0 Then
                'Don't expect a descendants.
                If Selected.Nodes.Count = 0 Then
                    'Don't allow -> image to checked. Ignore mouse button
                    Selected.ImageKey = "unchecked"
                    ' A leaf R, Messages or PrcNames node has nothing to transfer, so it is forced
                    ' to unchecked instead of toggling.
                    Selected.SelectedImageKey = Selected.ImageKey
                Else
                    ' Any key other than "checked", including "halfchecked", becomes "checked".
                    ' Only ImageKey is changed in this branch.
                    If Selected.ImageKey = "checked" Then
                        Selected.ImageKey = "unchecked"
                    Else
                        Selected.ImageKey = "checked"
                    End If
                    If Selected.ImageKey = "checked" Then
                        lElement.SetAttribute("Checked", "1")
                    Else
                        lElement.RemoveAttribute("Checked")
                    End If
                    ' Messages and PrcNames are linked: checking one applies the same state,
                    ' attribute and image to the other under the same robot, and then the
                    ' ancestors of each are updated.
                    If InStr(" Messages PrcNames ", " " & elName & " ") > 0 Then
                        Dim nR As TreeNode = GetParentRobot(Selected)
                        If Not nR Is Nothing Then
                            If elName = "Messages" Then
                                elName = "PrcNames"
                            Else
                                elName = "Messages"
                            End If
                            Dim SelectNode As XmlNode = DirectCast(nR.Tag, clsNodeInfo).XMLelement.SelectSingleNode(elName)
                            If Not SelectNode Is Nothing Then
                                lElement = SelectNode
                                If Selected.ImageKey = "checked" Then
                                    lElement.SetAttribute("Checked", "1")
                                Else
                                    lElement.RemoveAttribute("Checked")
                                End If
                                Dim n As TreeNode = NodePerXML(lElement)
                                n.ImageKey = Selected.ImageKey
                                n.SelectedImageKey = Selected.ImageKey
                                'Check if pu has some checks in box.
                                PropagateCheckmarkToAncestors(n)
                            End If
                        End If
                    End If
                    PropagateCheckmarkToAncestors(Selected)
                End If
            Else
                ' On a container, only "unchecked" becomes "checked"; both "checked" and
                ' "halfchecked" become "unchecked". The new key is pushed to every child subtree
                ' before the ancestors are recomputed.
                Dim NewImageKey As String = "unchecked"
                If Selected.ImageKey = "unchecked" Then NewImageKey = "checked"
                Selected.SelectedImageKey = NewImageKey
                Selected.ImageKey = NewImageKey
                Dim d As TreeNode
                For Each d In Selected.Nodes
                    PropagateCheckmarkToDescendants(d, NewImageKey)
                Next
                PropagateCheckmarkToAncestors(Selected)
            End If
        ElseIf Selected.Nodes.Count = 0 AndAlso InStr(" I D ", " " & lElement.Name & " ") > 0 Then
            'If it's not relative then it's an error.
            If InStr("CoordinatesX CoordinatesY", lElement.ParentNode.Name) = 0 Then
                Selected = Selected.Parent
                Dim NewImageKey As String = "unchecked"
                If Selected.ImageKey = "unchecked" Then NewImageKey = "checked"
                Selected.SelectedImageKey = NewImageKey
                Selected.ImageKey = NewImageKey
                PropagateCheckmarkToAncestors(Selected)
            End If
        End If
        ' After any toggle, each Robot under the root element is revisited. Those still showing
        ' "halfchecked" have their ancestors recomputed, so machine-level images reflect every
        ' robot and not just the one just changed.
        lElement = XMLPerNode(tvwBox.Nodes(0))
        Dim LRobot As XmlElement
        For Each LRobot In lElement.GetElementsByTagName("Robot")
            Selected = NodePerXML(LRobot)
            If Selected.ImageKey = "halfchecked" Then
                PropagateCheckmarkToAncestors(Selected)
            End If
        Next

    End Sub

End Class
