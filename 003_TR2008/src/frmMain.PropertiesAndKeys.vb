' Handles the context-menu and keyboard actions for the two tree views, where each tree node's Tag
' is a clsNodeInfo that carries the XML element it stands for. Property changes write an attribute
' and then re-caption the node. Re-indexing follows a fixed order: GetNewIndex asks for and
' validates a number, ChangeIndex handles a clash by swapping, TryRenumberSharedFlags checks flags
' shared with other robots, and then ReindexNode is called. After that, one of the
' ChangeInstructions overloads offers to rewrite instructions that used the old number. The
' KeyDown handlers turn shortcut keys into these and other tree edits, and they keep the
' form-level Shift, Control and HandleKeystroke flags up to date.
Imports System.Windows.Forms
Imports System.Xml
Imports System.Collections.Generic

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ' ##################################################################################
    ' BELOW THE EVENT HANDLERS FOR THE CONTEXTMENUSTRIP.
    ' ##################################################################################
    Private Sub ChangePropertyValue(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Every menu item shares this handler: the item's Tag names the attribute to set and the
        ' item's own text is the new value.
        Dim n As TreeNode = tvwBox.SelectedNode
        If n Is Nothing Then Exit Sub
        Dim myProperty As String = CType(sender, ToolStripMenuItem).Tag.ToString
        Dim NewValue As String = sender.ToString
        Dim xe As XmlElement = CType(n.Tag, clsNodeInfo).XMLelement

        Try
            xe.SetAttribute(myProperty, NewValue)
            ' The robot type and grip the user picked are saved in the VB application settings
            ' under TR2008/LastUsed.
            If xe.Name = "Robot" Then
                If myProperty = "T" Then SaveSetting("TR2008", "LastUsed", "Robot Type", NewValue)
                If myProperty = "Grip" Then SaveSetting("TR2008", "LastUsed", "Robot Grip", NewValue)
            End If
            ' Choosing a "TS" value also sets T to the value's first two characters, so T always
            ' holds that leading part.
            If myProperty = "TS" Then xe.SetAttribute("T", Microsoft.VisualBasic.Left(NewValue, 2))
        Catch ex As Exception
            ' If the attribute cannot be set, the change stops here and the node caption is left
            ' as it was.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try
        Select Case xe.Name
            Case "Robot"
                If myProperty = "T" Then
                    ' A new robot type brings the grip element at position 1 of that type's
                    ' RobotGrips entry with it, so Grip always belongs to the current type.
                    xe.SetAttribute("Grip", RobotGrips(NewValue)(1).ToString)
                End If
            Case "R"    'this can be control relay or DIO
                If myProperty = "Checked" Then
                    ToggleCheckmark()
                ElseIf myProperty = "T" AndAlso gExec = False Then
                    Stop 'not supported yet
                End If
            Case Else

        End Select
        ' The caption is rebuilt from the updated XML, so the tree shows the new value.
        basNodeAdderRemover.RenameNode(n, basXML.GetNodeCaption(n), True)
    End Sub
    Private Sub ChangeDescriptionIndex(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim n As TreeNode = tvwBox.SelectedNode
        If n Is Nothing Then Exit Sub

        ChangeIndex(n)
    End Sub
    ''' <summary>
    ''' Returns the node at the new index once the change is done. If the user declines a swap or a
    ''' shared-flag check fails, it returns the node that already holds the target index, and
    ''' nothing is changed.
    ''' </summary>
    Private Function ChangeIndex(ByVal n As TreeNode) As TreeNode
        '******************************************************************************
        '** FUNCTION: ChangeIndex(node)
        '** ACTION:  Handles context menu option "Change Index"
        '** PARAMS:  n = the node to re-index
        '******************************************************************************
        Dim a As XSDnodeAttribute = Nothing
        Dim OldIndex As String = ""
        Dim NewIndex As String
        Dim nSwop As TreeNode = Nothing
        Dim xSwop As XmlElement = Nothing
        Dim nSwopParent As TreeNode = Nothing
        Dim ElementName As String = ""
        Dim SwopNode As TreeNode = Nothing
        Dim cd As XSDNode = Nothing
        Dim xe As XmlElement = Nothing
        Dim xp As XmlElement = Nothing
        Dim Title As String = ""

        ' GetNewIndex fills cd, a, OldIndex, xe, xp, ElementName and Title by reference, and
        ' everything below depends on those values.
        NewIndex = GetNewIndex(n, cd, a, OldIndex, xe, xp, ElementName, Title)

        ' An empty result means the user cancelled or gave a value below the minimum. Any result
        ' that is not exactly two characters also stops the change.
        If NewIndex.Length <> 2 Then Exit Function
        If NewIndex = OldIndex Then Exit Function

        nSwopParent = n.Parent

        ' A D sibling under the same parent that already has the target X value triggers the swap
        ' question. The default button is No.
        Dim xSwop2 As XmlNode = xp.SelectSingleNode("descendant::D[@X='" & NewIndex & "']")
        If xSwop2 IsNot Nothing Then
            nSwop = CType(basXML.NodePerXML(CType(xSwop2, XmlElement)), TreeNode)
            Dim question As String = NewIndex & vbCrLf & gTR("Destination number already in use.")
            question &= vbCrLf & " " & OldIndex & " <==> " & NewIndex & " " & gTR("Swap indexes?")
            If MsgBox(question, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, Title) = MsgBoxResult.No Then
                Return nSwop
            End If
            ' Keeping the clashing element and node tells the swap overload of ChangeInstructions
            ' later to move that item to OldIndex.
            xSwop = CType(CType(nSwop.Tag, clsNodeInfo).XMLelement, XmlElement)
            SwopNode = nSwop
        End If

        'we should not allow re-numbering a shared flag to an used number
        If ElementName = "Flag" Then
            ' Flags are also checked and moved in the other robots that share this one. If any of
            ' those robots already uses NewIndex, nothing at all is changed.
            Dim retval As Boolean = TryRenumberSharedFlags(OldIndex, NewIndex, ElementName, n, xp, nSwopParent)
            If retval = False Then
                Return nSwop
            End If
        End If

        ' ********************************************************
        '  DO THE MAIN WORK HERE - INDEXING
        nSwop = basNodeAdderRemover.ReindexNode(xe, n.Parent, xp, NewIndex, cd)
        ' ReindexNode returns a new tree node for the element, so the selection and captions must
        ' be set on that returned node.
        tvwBox.SelectedNode = nSwop
        RefreshCaptions(nSwop)

        ' ********************************************************
        xe = CType(basXML.XMLPerNode(nSwop), XmlElement)
        Select Case ElementName
            ' Process names are renumbered without touching any instructions.
            Case "PrcName"
                'do-nothing
            Case Else

                ' With no clash, the user is only asked about instructions that used the old
                ' number. After a swap, both numbers' instructions are handled in one combined
                ' prompt.
                If SwopNode Is Nothing Then
                    ChangeInstructions(OldIndex, NewIndex, ElementName, nSwop, xp, n.Parent)
                Else
                    ChangeInstructions(xSwop, SwopNode, OldIndex, NewIndex, _
                                    ElementName, nSwop, xp, cd, nSwopParent)
                End If
        End Select
        Return nSwop
    End Function

    ''' <summary>
    ''' ff returns the element kind, taken from the parent node's type name. The last character is
    ''' dropped unless the name starts with "Coordinate", so "Flags" becomes "Flag", the value
    ''' ChangeIndex checks for.
    ''' </summary>
    Private Function GetNewIndex(ByVal n As TreeNode, ByRef cd As XSDNode, ByRef a As XSDnodeAttribute, ByRef OldIndex As String, ByRef xe As XmlElement, ByRef xp As XmlElement, ByRef ff As String, ByRef Title As String) As String
        Dim NewIndex As String = ""
        Dim newindexint As Integer
        cd = basNodeFinder.GetXSDnode(n)
        If cd IsNot Nothing Then
            xe = CType(XMLPerNode(n), XmlElement)
            If xe IsNot Nothing Then
                OldIndex = xe.GetAttribute("X")
                xp = CType(xe.ParentNode, XmlElement)
                ff = CType(n.Parent.Tag, clsNodeInfo).GetNodeType(True)
                If Not ff.StartsWith("Coordinate") Then
                    ff = Microsoft.VisualBasic.Left(ff, Len(ff) - 1)
                End If
                ' The dialog title shows the kind, the old index and the robot that owns the node,
                ' and the same title is used for any swap question.
                Title = gTR("Change Index") & " " & gTR(ff) & " " & OldIndex & " (" & basNodeFinder.GetParentRobot(n).Text & ")"

                'xp is the parent XMLelement to the node being renumbered.
                a = cd.Attributes.Item("X")

                ' Element types without an X attribute in the schema give back an empty string, so
                ' ChangeIndex does nothing for them.
                If a IsNot Nothing Then
                    Dim Min As Integer = a.Min
                    Dim Max As Integer = a.Max
                    ' The current index, read as an integer, is the default shown in the prompt,
                    ' and the input is limited to the schema's Min..Max range.
                    newindexint = CInt(OldIndex)
                    newindexint = basGlobal.GetUserIntegerInput(Min, Max, newindexint.ToString, gTR("New Index"), Title)
                    'above could throw an exception
                    If newindexint >= a.Min Then NewIndex = newindexint.ToString(a.FormatString)
                End If
            End If
        End If
        Return NewIndex
    End Function

    Private Function TryRenumberSharedFlags(ByVal OldIndex As String, ByVal NewIndex As String, ByVal ElementName As String, ByVal c As TreeNode, ByVal xp As XmlElement, ByVal p As TreeNode) As Boolean
        Dim cd As XSDNode = basNodeFinder.GetXSDnode(c)
        Dim rt As XmlElement = CType(XMLPerNode(basNodeFinder.GetParentRobot(c)), XmlElement)
        Dim ErrMess As String = ""
        Dim DoTheChange As Boolean = False
        Dim fl As clsFlag = New clsFlag(rt, OldIndex)
        Dim xx As XmlElement

        ' Each returned element is a robot whose Liftouts use this flag. The robot that owns the
        ' flag is skipped below because ChangeIndex re-indexes it itself.
        Dim ListOfRobots As List(Of XmlElement) = fl.SharingToOtherRobotsLiftouts()

        'ListOfRobots contains all Liftouts in the program where this flag is activated.
        'it may include the same robot(s) as where the flag lives normally - this case we should not check
        Dim NeedToReindex As New List(Of XmlElement)

        ' The loop makes at most two passes. On the first pass DoTheChange is False, so it only
        ' checks that no sharing robot already has NewIndex. If every robot passes, ErrMess
        ' becomes "OK" and the second pass re-indexes each robot's flag. The non-empty ErrMess
        ' then ends the loop. Example: robots A and B share flag 05 and the user asks for 07. Pass
        ' one finds no 07 in either robot, and pass two moves both flags to 07.
        Do
            For Each r As XmlElement In ListOfRobots
                If r Is rt Then Continue For

                Dim f1 As XmlNode = r.SelectSingleNode("descendant::Flags/D[@X='" & OldIndex & "']")
                If f1 IsNot Nothing Then
                    Dim xSwop1 As XmlElement = CType(f1, XmlElement)

                    Dim f2 As XmlNode = r.SelectSingleNode("descendant::Flags/D[@X='" & NewIndex & "']")
                    ' A robot that does not have the old flag at all is skipped without an error.
                    If f2 Is Nothing Then
                        If DoTheChange Then
                            xx = CType(f1, XmlElement)
                            Dim des As TreeNode = basXML.NodePerXML(xx)
                            ' The shared copy is re-indexed under its own parent in that robot.
                            ' The user is then asked about that robot's instructions on their own.
                            Dim newnod As TreeNode = basNodeAdderRemover.ReindexNode(xx, des.Parent, basXML.XMLPerNode(des.Parent), NewIndex, cd)
                            RefreshCaptions(c)
                            ChangeInstructions(OldIndex, NewIndex, ElementName, newnod, basXML.XMLPerNode(newnod.Parent), newnod.Parent)
                        End If
                    Else
                        ' A clash in any one robot ends the pass and makes the function return
                        ' False, and ChangeIndex then leaves the flag unchanged.
                        ErrMess = gTR("Too complex operation modifying shared flag in") & " " & NodePerXML(r).Text
                        ErrMess &= vbCrLf & gTR("The new index is in use") & " (" & OldIndex & " = > " & NewIndex & ")."
                        ErrMess &= vbCrLf & gTR("Please select another index.")
                        MsgBox(ErrMess, MsgBoxStyle.Exclamation)
                        DoTheChange = False
                        Exit For
                    End If
                End If
            Next
            If ErrMess.Length <> 0 Then Exit Do
            ErrMess = "OK"
            DoTheChange = True
        Loop

        Return DoTheChange
    End Function

    ''' <summary>
    ''' This is the swap overload. ChangeIndex always calls it with a non-null nSwop, which skips
    ''' the single-index prompt and leads to one combined prompt for both directions.
    ''' </summary>
    Private Sub ChangeInstructions(ByVal xSwop As XmlElement, ByVal nSwop As TreeNode, _
                                    ByVal OldIndex As String, ByVal NewIndex As String, _
                                    ByVal ff As String, ByVal n As TreeNode, _
                                    ByVal xp As XmlElement, ByVal cd As XSDNode, _
                                    ByVal p As TreeNode)
        Dim ca As String
        ' The lookup collects the instructions that refer to OldIndex for this kind of item, each
        ' paired with its text. It runs before the swapped node is moved so that the two sets stay
        ' apart.
        Dim OldInstructions As Dictionary(Of TreeNode, String) = basNodeFinder.GetAllInstructionsContaining(OldIndex, NewIndex, ff, n)
        If OldInstructions.Count > 0 Then
            'nTo's number is found in at least 1 instruction or para
            If nSwop Is Nothing Then
                ca = gTR("Modify instructions using old index for this item?") & vbCrLf & _
                            OldInstructions.Count & " " & gTR("Instructions")
                If MsgBox(ca, MsgBoxStyle.Question + _
                                MsgBoxStyle.YesNo, _
                                ff & " " & OldIndex & " > " & NewIndex) = MsgBoxResult.Yes Then
                    basNodeFinder.ModifyInstructionContaining(OldIndex, NewIndex, ff, OldInstructions)
                End If
            End If
        End If


        If nSwop IsNot Nothing Then
            ' The node that held NewIndex is moved to OldIndex under the same parent, which
            ' completes the exchange of the two numbers.
            nSwop = basNodeAdderRemover.ReindexNode(xSwop, p, xp, OldIndex, cd)
            xSwop = CType(CType(n.Tag, clsNodeInfo).XMLelement, XmlElement)
            RefreshCaptions(nSwop)
            ' Instructions using NewIndex are collected before any rewrite. Rewriting old to new
            ' first therefore cannot add items to this list that are then turned back.
            Dim NewInstructions As Dictionary(Of TreeNode, String) = basNodeFinder.GetAllInstructionsContaining(NewIndex, OldIndex, ff, nSwop)
            If OldInstructions.Count + NewInstructions.Count > 0 Then
                ca = gTR("Indices have been swapped") & " " & OldIndex & " <==> " & NewIndex
                ca &= vbCrLf & gTR("Modify instructions?") & vbCrLf & _
                        OldInstructions.Count + NewInstructions.Count & " " & _
                        gTR("Instructions")
                If MsgBox(ca, MsgBoxStyle.Question + MsgBoxStyle.YesNo, ff & " " & OldIndex & " <==> " & NewIndex) = MsgBoxResult.Yes Then
                    ' Both rewrites run together only after the user agrees. If the user declines,
                    ' the nodes stay swapped but the instructions keep their old numbers.
                    basNodeFinder.ModifyInstructionContaining(OldIndex, NewIndex, ff, OldInstructions)
                    basNodeFinder.ModifyInstructionContaining(NewIndex, OldIndex, ff, NewInstructions)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' This is the plain renumbering overload, used when the target index was free. The robot name
    ''' is added to the title because the shared-flag path calls it once for each robot.
    ''' </summary>
    Private Sub ChangeInstructions(ByVal OldIndex As String, ByVal NewIndex As String, _
                                    ByVal ff As String, ByVal n As TreeNode, _
                                    ByVal xp As XmlElement, ByVal p As TreeNode)
        Dim ca As String
        Dim OldInstructions As Dictionary(Of TreeNode, String) = basNodeFinder.GetAllInstructionsContaining(OldIndex, NewIndex, ff, n)

        If OldInstructions.Count > 0 Then
            'OldINdex number is found in at least 1 instruction or para
            Dim title As String = ff & " " & OldIndex & " > " & NewIndex & " (" & basNodeFinder.GetParentRobot(n).Text & ")"
            ca = gTR("Modify instructions using old index for this item?") & vbCrLf & _
                    OldInstructions.Count & " " & gTR("Instructions")

            If MsgBox(ca, MsgBoxStyle.YesNo + MsgBoxStyle.Question, title) = MsgBoxResult.Yes Then
                basNodeFinder.ModifyInstructionContaining(OldIndex, NewIndex, ff, OldInstructions)
            End If
        End If

    End Sub
    ''' <summary>
    ''' The Shift and Control fields only mean something while a key is held down, so they are
    ''' cleared when the key is released.
    ''' </summary>
    Private Sub tvwBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwBox.KeyUp
        'During the KeyDown Event Handler, this variable is true if the shift key is down
        Shift = False
        Control = False
    End Sub
    Private Sub tvwBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwBox.KeyDown
        'During the KeyDown Event Handler, this variable is true if the shift key is down
        Shift = False
        Control = False
        ' The modifier state is stored in form fields so that other handlers can read it while
        ' this key is down.
        Shift = e.Shift
        Control = e.Control

        Dim Selected As New List(Of TreeNode)
        If e.KeyCode = Keys.Escape Then
            ' Escape closes the form.
            Me.Close()
        End If

        ' handle the shortcut keys
        If basXML.gDoc Is Nothing Then Exit Sub

        Dim n As TreeNode = tvwBox.SelectedNode
        Dim a As XmlElement = Nothing
        If n Is Nothing Then
            ' Beeps when no node is selected, because every shortcut below needs one.
            Beep()
            Exit Sub
        Else
            a = CType(CType(n.Tag, clsNodeInfo).XMLelement, XmlElement)
        End If

        Dim cd As XSDnode

        If e.Control Then
            If e.Shift Then 'CTRL|SHIFT|xxxx shortcuts
                ' KeyCode is the virtual key code without the modifiers, so letters arrive as
                ' upper-case characters regardless of Caps Lock.
                HandleShiftControlShortCut(n, Chr(e.KeyCode))

            Else            'only CTRL|xxxx shortcuts
                Select Case e.KeyCode
                    Case Keys.V
                        PasteNodeFromClipBoard(tvwBox, New EventArgs())
                    Case Keys.C
                        CopyNodeToClipBoard(tvwBox, New EventArgs())
                    Case Keys.X
                        CutNodeToClipBoard(tvwBox, New EventArgs())
                    ' Ctrl+Space or Ctrl+Enter marks an instruction for merging. The first and
                    ' last children of the parent are never marked.
                    Case Keys.Space, Keys.Enter 'multiselect to merge instructions
                        If a.Name = "I" Then
                            If Not (n Is n.Parent.FirstNode Or n Is n.Parent.LastNode) Then Selected.Add(n)
                        End If

                End Select
            End If
            ' Any Ctrl combination clears HandleKeystroke, the flag shared with the tvwBox
            ' AfterSelect handler.
            HandleKeystroke = False 'TURN OFF FLAG USED BY HANDSHAKING WITH TVWbOX.AFTERSELECT PROCEDURE

        ElseIf e.Alt Then

            If e.KeyCode = Keys.Left Then
                ' Alt+Left passes True to Navigate and Alt+Right passes False.
                Navigate(True)
            ElseIf e.KeyCode = Keys.Right Then
                Navigate(False)
            End If

        ElseIf e.Shift Then
            'FLAG USED BY HANDSHAKE WITH TVWBOX.AFTERSELECT PROCEDURE
            If e.Alt Then HandleKeystroke = True
            ' Shift on an instruction marks it for multi-select, with the same first/last-child
            ' rule as Ctrl+Space.
            If a.Name = "I" Then
                If Not (n Is n.Parent.FirstNode Or n Is n.Parent.LastNode) Then Selected.Add(n)
            End If

        Else        'Event Handlers on simple keys, Triggered when a TVW has the focus.
            ' Trap all other keystrokes
            Select Case e.KeyCode
                Case Keys.F2 'rename a caption
                    ' F2 edits an instruction's text directly. For any other node it sets a
                    ' description.
                    If a.Name = "I" Then
                        Edit()

                    Else
                        GetAndSetDescription(n)
                    End If
                Case Keys.F3     'find
                    frmFind.Show(Me)
                Case Keys.F4     'add
                    ' F4 picks what to add from the node type. An instruction gets a new
                    ' instruction inserted. A D or R node gets a new sibling under its parent. A
                    ' container gets a child when its schema's first child type is D, or failing
                    ' that, R.
                    cd = basNodeFinder.GetXSDnode(n)
                    If cd IsNot Nothing Then
                        If a.Name = "I" Then
                            InsertInstructionHandler(n)
                        ElseIf a.Name = "D" Then
                            n = AdderHandler(n.Parent, cd)
                        Else
                            If cd.Children.Count > 0 AndAlso cd.Children(0).Name = "D" Then
                                cd = cd.Children(0)
                                n = AdderHandler(n, cd)
                            ElseIf a.Name = "R" Then
                                n = AdderHandler(n.Parent, cd)
                            Else
                                If cd.Children.Count > 0 AndAlso cd.Children(0).Name = "R" Then
                                    n = AdderHandler(n, cd.Children(0))
                                End If
                            End If
                        End If
                    Else
                        If Not gExec Then Stop ' don't arrive here
                    End If

                Case Keys.F5 'insert comment
                    If n.Parent Is Nothing Then Exit Sub
                    ' F5 on the first child of the parent sets a description. On any other node it
                    ' inserts a comment.
                    If n Is n.Parent.FirstNode Then GetAndSetDescription(n) Else Comment(n)

                Case Keys.F7 ' enable/dubler
                    ToggleCommented(n)
                Case Keys.Delete
                    Remove(n, e)
                Case Keys.Enter
                    If n.IsExpanded Then n.Collapse() Else n.Expand()
            End Select
        End If
        'Keep this outside the select - case structure, the state of this variable may be changed
        For Each p As TreeNode In Selected
            If p IsNot Nothing Then
                p.ImageKey = "multiple"
                p.SelectedImageKey = "multiple"
            End If
        Next
    End Sub
    Private Sub tvwImp_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwImp.KeyUp
        'During the KeyDown Event Handler, this variable is true if the shift key is down
        Shift = False
        Control = False
    End Sub
    ''' <summary>
    ''' The tvwImp tree takes copy shortcuts and multi-select but no editing keys.
    ''' </summary>
    Private Sub tvwImp_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwImp.KeyDown
        'During the KeyDown Event Handler, this variable is true if the shift key is down
        Shift = False
        Control = False
        Shift = e.Shift
        Control = e.Control

        Dim n As TreeNode = tvwImp.SelectedNode
        Dim a As XmlElement = Nothing
        If n Is Nothing Then
            Beep()
            Exit Sub
        Else
            a = CType(CType(n.Tag, clsNodeInfo).XMLelement, XmlElement)
        End If

        If e.Control Then
            Select Case e.KeyCode
                Case Keys.C
                    CopyNodeToClipBoard(tvwImp, New EventArgs())
                Case Keys.X
                    CopyNodeToClipBoard(tvwImp, New EventArgs())
            End Select
            HandleKeystroke = False 'TURN OFF FLAG USED BY HANDSHAKING WITH TVWbOX.AFTERSELECT PROCEDURE
            ' Ctrl+Shift combinations are passed to the import-specific shortcut handler. In
            ' KeyCode the letters are already upper case.
            If e.Shift Then
                HandleShiftControlShortCutImport(n, Chr(e.KeyCode))
            End If

        ElseIf e.Shift Then
            'FLAG USED BY HANDSHAKE WITH TVWBOX.AFTERSELECT PROCEDURE
            If e.Alt Then HandleKeystroke = True
            If a.Name = "I" Then
                Dim Selected As New List(Of TreeNode)
                ' Shift+Down marks the current instruction and the next one, and Shift+Up marks
                ' the current one and the previous one. The parent's first and last children are
                ' left out.
                If e.KeyCode = Keys.Down Then
                    If Not (n Is n.Parent.FirstNode Or n Is n.Parent.LastNode) Then Selected.Add(n)
                    If Not (n.NextNode Is n.Parent.LastNode) Then Selected.Add(n.NextNode)
                ElseIf e.KeyCode = Keys.Up Then
                    If Not (n Is n.Parent.FirstNode Or n Is n.Parent.LastNode) Then Selected.Add(n)
                    If Not (n.PrevNode Is n.Parent.FirstNode) Then Selected.Add(n.PrevNode)
                End If
                For Each p As TreeNode In Selected
                    If p IsNot Nothing Then
                        p.ImageKey = "multiple"
                        p.SelectedImageKey = "multiple"
                    End If
                Next
            End If

        End If
    End Sub
End Class
