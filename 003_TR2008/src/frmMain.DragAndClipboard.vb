' Keeps the main form's menus, toolbar buttons and status labels in step with the loaded XML
' document, lock state, navigation and undo history, and implements dragging and clipboard
' transfer of nodes between the tree views. EnableControls derives most toolbar button states from
' their menu counterparts, so the menu items are computed first. Drags can start in tvwBox or
' tvwImp; tvwBox_DragOver chooses the effect and custom cursor and leaves the node under the
' pointer selected, and tvwBox_DragDrop hands that selected node to CopyTheNode. Copy and Cut fill
' either the single NodeInClipBoard or the list NodesInClipBoard, and the RemoveAtFirstPaste flag
' on each node's clsNodeInfo tag decides whether a paste moves or copies. All of this shares the
' XMLPerNode and XMLPerImpNode maps from tree node to XML element and the LoadingDocument flag.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Xml

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recomputes enabled, visible and text state from global state and also prunes stale clipboard
    ''' entries, so it has to be called again after any change to the tree, the document, the lock
    ''' or the clipboard.
    ''' </summary>
    Sub EnableControls()

        ' The refresh timer stays stopped while a transmission is ongoing.
        tmrRefresh.Enabled = Not TransMissionOngoing

        Dim thisNode As TreeNode
        thisNode = tvwBox.SelectedNode

        ' Disable menu import when no USB programmer is connected
        mnuImportMachine.Enabled = Not (gDoc Is Nothing) AndAlso FoundUSBdevice
        mnuClose.Enabled = Not gDoc Is Nothing
        mnuSaveAs.Enabled = Not gDoc Is Nothing
        ' Save is offered only when the XML has unsaved changes and the document is not locked;
        ' the save button copies this value further down.
        mnuSave.Enabled = DirtyXML() AndAlso gLocked = False
        mnuFindReplace.Enabled = Not gDoc Is Nothing
        mnuNotes.Enabled = Not gDoc Is Nothing
        mnuReminders.Enabled = Not gDoc Is Nothing
        mnuCollapseTree.Enabled = Not gDoc Is Nothing
        mnuProgramListing.Enabled = Not gDoc Is Nothing
        mnuFindReplace.Enabled = Not gDoc Is Nothing
        mnuClose.Enabled = Not gDoc Is Nothing
        mnuComments.Enabled = Not gDoc Is Nothing
        mnuUpdateAllComments.Enabled = Not gDoc Is Nothing

        ' Lock and removing the latest revision need an unlocked document while a new revision
        ' needs a locked one, so with a document open exactly one of mnuLock and mnuNewRev is
        ' enabled.
        mnuLock.Enabled = Not (gDoc Is Nothing) AndAlso gLocked = False
        mnuNewRev.Enabled = Not (gDoc Is Nothing) AndAlso gLocked = True
        mnuRemoveLatestRevision.Enabled = Not (gDoc Is Nothing) AndAlso gLocked = False

        'Disable again for this site
        If Meridian Then
            ' These overrides run after the lock-based settings, so with Meridian set the three
            ' revision items stay disabled whatever the lock state.
            mnuLock.Enabled = False
            mnuNewRev.Enabled = False
            mnuRemoveLatestRevision.Enabled = False
        End If

        mnuToggle.Enabled = Not thisNode Is Nothing

        'Statusbars
        ToolBar.Visible = mnuShowToolBar.Checked
        MenuBar.Visible = mnuShowMenuBar.Checked

        'Back And Forward
        BackMenu.Enabled = CurrentNavigateIndex > 0
        ' Back needs an entry before CurrentNavigateIndex and Forward one after it; with three
        ' entries and index 2 only Back is enabled.
        ForwardMenu.Enabled = CurrentNavigateIndex < NavigationList.Count - 1
        ClearNavHistoryMenu.Enabled = NavigationList.Count > 0

        '54 Statusbar date
        StatusDate.Text = Now.ToString

        mnuListLiftOutSpeeds.Enabled = Not gDoc Is Nothing

        'Check if a robot is chosen for transfer and a USB programmer is connected
        Dim thisRobot As XmlElement
        ' Both transfer directions need a robot chosen for transfer and a USB device; reading from
        ' the programmer into the PC also needs an unlocked document.
        thisRobot = GetRobotForTransfer("")
        mnuPCProgrammer.Enabled = Not (thisRobot Is Nothing) AndAlso FoundUSBdevice
        mnuProgrammerPC.Enabled = Not (thisRobot Is Nothing) AndAlso gLocked = False AndAlso FoundUSBdevice

        'Import
        mnuImport.Enabled = Not gDoc Is Nothing
        ' Compare needs both a document and a visible import tree.
        mnuCompare.Enabled = Not gDoc Is Nothing And tvwImp.Visible

        'Tools
        mnuConfigurationOfFlags.Enabled = Not gDoc Is Nothing
        mnuCheckProgram.Enabled = Not gDoc Is Nothing
        mnuTools.Enabled = Not gDoc Is Nothing
        mnuModifiedNodes.Enabled = Not (gDoc Is Nothing) AndAlso DirtyXML()

        mnuListPrg66.Enabled = Not gDoc Is Nothing
        mnuListIOs.Enabled = Not gDoc Is Nothing

        'Toolbar buttons
        Dim ToolTipsText As String
        Dim ToolTipsTextFont As Font
        Dim ToolTipsTextColor As Color


        ' GetNodeCount(True) counts nodes at every depth, not only the roots; the status label
        ' shows this total followed by the current robot's text, or the selected node's text when
        ' no robot is current.
        Dim nCount As Integer = tvwBox.GetNodeCount(True)

        ToolTipsText = nCount.ToString & " " & gTR("Items")

        If CurrentRobot Is Nothing Then
            If thisNode IsNot Nothing Then
                ToolTipsText = ToolTipsText & " - " & thisNode.Text
            End If
        Else
            ToolTipsText = ToolTipsText & " - " & CurrentRobot.Text
        End If

        StatusLabel.Text = ToolTipsText

        'NodeInClipboard
        If Not LoadingDocument Then
            'Useless to run algoritm on 1000 nodes when the treeview is empty
            If tvwBox.Nodes.Count > 0 Then
                'IF NodeInClipBoard = nothing then remove detached nodes from NodesInClipBoard
                If NodeInClipBoard Is Nothing Then
                    ' Removing from NodesInClipBoard inside For Each invalidates the enumerator,
                    ' so each removal jumps back with Continue While and restarts the scan; the
                    ' loop ends only after a full pass removes nothing, costing up to one extra
                    ' pass per removed node. None of this runs while LoadingDocument is set or
                    ' tvwBox is empty.
                    Dim ListIsDirty As Boolean
                    ListIsDirty = True
                    While ListIsDirty
                        For Each thisNode In NodesInClipBoard
                            ' A node with no TreeView has been detached; a node still in a tree
                            ' must also still have an entry in its tree's map, XMLPerImpNode for
                            ' tvwImp and XMLPerNode for any other tree.
                            If thisNode.TreeView Is Nothing Then
                                NodesInClipBoard.Remove(thisNode)
                                Continue While
                            Else
                                'Check if the Node is really in a treeview
                                If thisNode.TreeView Is tvwImp Then
                                    If XMLPerImpNode.ContainsKey(thisNode) = False Then
                                        'This node is not in the XMLPerImpNode
                                        NodesInClipBoard.Remove(thisNode)
                                        Continue While
                                    End If
                                Else
                                    If (XMLPerNode.ContainsKey(thisNode)) = False Then
                                        'This node is not in the XMLPerNode
                                        NodesInClipBoard.Remove(thisNode)
                                        Continue While
                                    End If
                                End If
                            End If
                        Next
                        ListIsDirty = False
                    End While
                Else
                    'If NodeInClipBoard is set then..
                    'Check if this node is not detached from a treeview
                    If (XMLPerNode.ContainsKey(NodeInClipBoard)) = False Then
                        'This node is not in the XMLPerNode
                        NodeInClipBoard = Nothing
                    End If
                End If
            End If
        End If
        ' Defaults for the clipboard label are black text in the label's own font and a Ctrl+C
        ' hint shown only when a document is open, so with no document and an empty clipboard the
        ' label ends up empty.
        ToolTipsText = ""
        ToolTipsTextColor = Color.Black
        ToolTipsTextFont = lblNodeInClipboard.Font

        If gDoc Is Nothing = False Then
            ToolTipsText = gTR("Use Ctrl+C to copy a node to the clipboard.")
        End If
        If NodeInClipBoard Is Nothing Then
            'Show nodes in multiple select
            If NodesInClipBoard.Count > 0 Then
                Dim nCountText As String
                nCountText = NodesInClipBoard.Count.ToString

                ' A multi-node clipboard shows only the number of nodes, in navy.
                ToolTipsText = nCountText & " " & gTR("nodes in Clipboard")
                ToolTipsTextColor = Color.Navy
                ToolTipsTextFont = New Font(ToolTipsTextFont, FontStyle.Regular)
                ' Red italic marks a cut; only the first node is checked, since CutNodeToClipBoard
                ' and CopyNodeToClipBoard set the flag on every node of the list together.
                If CType(NodesInClipBoard.Item(0).Tag, clsNodeInfo).RemoveAtFirstPaste Then
                    ToolTipsTextColor = Color.Red
                    ToolTipsTextFont = New Font(ToolTipsTextFont, FontStyle.Italic)
                End If
            End If
        Else
            'Show node in clipboard
            ToolTipsText = NodeInClipBoard.Text
            Try
                ' For an "I" element the first five characters of the caption are dropped with
                ' Mid$ from position 6; the Try swallows any exception from the lookup, leaving
                ' the full caption for a node without an XMLPerNode entry.
                If XMLPerNode(NodeInClipBoard).Name = "I" Then
                    ToolTipsText = Mid$(ToolTipsText, 6)
                End If
            Catch ex As Exception
            End Try
            'remove multiple spaces
            ToolTipsText = Replace(ToolTipsText, "  ", " ")
            lblNodeInClipboard.ToolTipText = gTR("Click to clear node in clipboard")
            ToolTipsTextColor = Color.Navy
            ToolTipsTextFont = New Font(ToolTipsTextFont, FontStyle.Regular)
            If CType(NodeInClipBoard.Tag, clsNodeInfo).RemoveAtFirstPaste Then
                ToolTipsTextColor = Color.Red
                ToolTipsTextFont = New Font(ToolTipsTextFont, FontStyle.Italic)
            End If
        End If

        lblNodeInClipboard.Text = ToolTipsText
        lblNodeInClipboard.Font = ToolTipsTextFont
        lblNodeInClipboard.ForeColor = ToolTipsTextColor

        ' Define all buttons
        cmdClose.Enabled = mnuClose.Enabled
        cmdSave.Enabled = mnuSave.Enabled
        cmdClose.Enabled = mnuClose.Enabled
        cmdProgramListing.Enabled = mnuProgramListing.Enabled
        cmdLock.Enabled = mnuLock.Enabled
        cmdNewRev.Enabled = mnuNewRev.Enabled
        cmdToggle.Enabled = mnuToggle.Enabled
        BackButton.Enabled = BackMenu.Enabled
        ForwardButton.Enabled = ForwardMenu.Enabled
        cmdPRG_PC.Enabled = mnuProgrammerPC.Enabled
        cmdPC_PRG.Enabled = mnuPCProgrammer.Enabled
        cmdFind.Enabled = mnuFindReplace.Enabled
        cmdImport.Enabled = mnuImport.Enabled
        cmdFlagsSummary.Enabled = mnuTools.Enabled
        cmdCompare.Enabled = mnuCompare.Enabled

        If mnuImportFile.Checked Then
            ' While the import file view is checked, the import button shows the close image
            ' instead.
            cmdImport.Image = imgBox.Images("closeImport")
        Else
            cmdImport.Image = imgBox.Images("import")
        End If

        ' A CurrentUndoIndex of -1 means nothing is left to undo and redo needs a later entry;
        ' with 4 entries and index 3 only undo is enabled.
        cmdUndo.Enabled = UndoRedos.Count > 0 AndAlso CurrentUndoIndex > -1
        cmdRedo.Enabled = UndoRedos.Count > 0 AndAlso CurrentUndoIndex < UndoRedos.Count - 1
        mnuUndo.Enabled = cmdUndo.Enabled
        mnuRedo.Enabled = cmdRedo.Enabled

        mnuHistory.Enabled = UndoRedos.Count > 0
        cmdHistory.Visible = UndoRedos.Count > 0

        cmdIOs.Enabled = mnuListIOs.Enabled
        cmdPrg66.Enabled = mnuListPrg66.Enabled

        ' If Global.UseMoveInstructions True then menu Import PRG66 and Programmer app. slightly different
        mnuUseMoveInstructions.Visible = UseMoveInstructions

    End Sub


    '*************************************************************************
    ' Tree handling Events
    ' NodeDrag
    ' Tree_DragEnter
    ' Tree_GiveFeedback
    ' tvwImp_DragOver
    ' tvwBox_DragOver
    ' tvwBox_DragDrop
    '==========================================================================================
    Private Sub NodeDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwBox.ItemDrag, tvwImp.ItemDrag

        ' Starts a move drag from either tree with the dragged TreeNode as data. DoDragDrop blocks
        ' until the drop or cancel, so the cursor resets below run only after the whole drag and
        ' undo the cursors set during DragOver.
        Dim myTreeView As TreeView
        If e.Item.GetType.ToString = "System.Windows.Forms.TreeNode" Then
            myTreeView = CType(e.Item, TreeNode).TreeView
            'Drag & Drop, start Drag operation
            myTreeView.DoDragDrop(e.Item, DragDropEffects.Move)
            'Dragging is finished

            'Reset cursor
            tvwBox.Cursor = System.Windows.Forms.Cursors.Default
            tvwImp.Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' On entering either tree, whatever effect the source allows is accepted; the decision for
    ''' each position is made in the DragOver handlers.
    ''' </summary>
    Private Sub Tree_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwBox.DragEnter, tvwImp.DragEnter
        e.Effect = e.AllowedEffect
    End Sub

    ''' <summary>
    ''' Turning off the default cursors lets the DragOver handlers keep the cursors they set on the
    ''' trees, the No cursor or entries from CustomCursors.
    ''' </summary>
    Private Sub Tree_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles tvwBox.GiveFeedback, tvwImp.GiveFeedback
        ' Use the custom cursors
        e.UseDefaultCursors = False
    End Sub


    ''' <summary>
    ''' tvwImp reports Move so the drag keeps going over it, but it shows the No cursor to mark it
    ''' as no target.
    ''' </summary>
    Private Sub tvwImp_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwImp.DragOver
        e.Effect = DragDropEffects.Move

        ' No dropping on tvwImport
        tvwImp.Cursor = System.Windows.Forms.Cursors.No

    End Sub

    ''' <summary>
    ''' Chooses effect and cursor for each pointer position over tvwBox. Selecting the node under
    ''' the pointer matters because tvwBox_DragDrop takes its target from SelectedNode, not from the
    ''' drop coordinates.
    ''' </summary>
    Private Sub tvwBox_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwBox.DragOver

        ' Check if the Data is of type TreeNode
        If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then Exit Sub

        Dim targetPoint As System.Drawing.Point
        Dim targetNode As TreeNode, dropNode As TreeNode
        Dim sourceTEW As TreeView
        Dim dragCursor As String = ""

        ' e.X and e.Y are screen coordinates, so they are converted to the sender's client area
        ' before the hit test.
        sourceTEW = CType(sender, TreeView)
        ' Get the client coordinate of the DragDrop action
        targetPoint = sourceTEW.PointToClient(New Point(e.X, e.Y))
        ' Get the current node
        targetNode = tvwBox.GetNodeAt(targetPoint)
        dropNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
        ' This also runs when no node is under the pointer, clearing the selection.
        tvwBox.SelectedNode = targetNode
        ' Exit if we have reached past the last node
        If targetNode Is Nothing Then
            Exit Sub
        End If
        ' Scroll when near the top or bottom edge
        If targetPoint.Y < 20 Then Scroller(-1, targetNode)
        ' Within 20 pixels of the top or bottom edge, Scroller brings the neighbouring node into
        ' view, so the tree scrolls by about one node per DragOver event.
        If targetPoint.Y > tvwBox.ClientSize.Height - 20 Then Scroller(1, targetNode)
        ' Select the node if the target is valid
        If IsDropAllowed(dropNode, targetNode, e.KeyState, False, False) Then
            ' Within tvwBox, KeyState bit &H8 (Ctrl) copies and bit &H4 (Shift) moves; with
            ' neither the effect is None, so a plain drag inside tvwBox drops nothing. A node
            ' coming from tvwImp is always offered as a copy.
            If dropNode.TreeView Is tvwBox Then
                If (e.KeyState And &H8) = &H8 Then
                    ' CTRL key was pressed
                    ' Copy child to target node
                    e.Effect = e.AllowedEffect
                    dragCursor = "CopyBefore"
                ElseIf (e.KeyState And &H4) = &H4 Then
                    ' SHIFT key was pressed
                    ' Move child to target node
                    e.Effect = e.AllowedEffect
                    dragCursor = "MoveBefore"
                Else
                    ' No key was pressed
                    e.Effect = DragDropEffects.None
                    dragCursor = ""
                End If
            Else
                ' Source was Import TEW
                e.Effect = e.AllowedEffect
                dragCursor = "CopyBefore"
            End If
            ' For a dragged "R" element over one of the listed container elements, the cursor
            ' switches to the as-child variant. InStr tests for a substring of the pipe-separated
            ' list, so the length check stops short names such as "R" from matching inside
            ' "Reserved_Subroutines".
            If CType(dropNode.Tag, clsNodeInfo).XMLelement.Name = "R" Then
                ' For subroutine nodes, copy twice option
                Dim CopyTwiceNode As String
                Dim FirstChildLevelXML As XmlElement
                CopyTwiceNode = "Programs|Subroutines|Indirect_Call_Subroutines|Procedures|Reserved_Subroutines"
                FirstChildLevelXML = CType(targetNode.Tag, clsNodeInfo).XMLelement
                If FirstChildLevelXML.Name.Length > 5 Then
                    If InStr(CopyTwiceNode, CType(targetNode.Tag, clsNodeInfo).XMLelement.Name) > 0 Then
                        If (e.KeyState And &H8) = &H8 Or dropNode.TreeView Is tvwImp Then
                            ' CTRL key was pressed
                            ' Copy child to target node
                            dragCursor = "CopyAsChild"
                        Else
                            ' No key was pressed
                            dragCursor = "MoveAsChild"
                        End If
                    End If
                End If
            End If
        Else
            ' When IsDropAllowed refuses the position, both the effect and the cursor say no drop.
            e.Effect = DragDropEffects.None
            tvwBox.Cursor = System.Windows.Forms.Cursors.No
            Exit Sub
        End If
        ' An empty dragCursor, the no-key case, leaves tvwBox's cursor as it already was.
        If dragCursor.Length > 0 Then tvwBox.Cursor = CustomCursors(dragCursor)
    End Sub

    ' -1 = up, +1 = down
    Private Sub Scroller(ByVal Direction As Integer, ByVal targetNode As TreeNode)
        ' Up uses the previous sibling, or the parent for a first child; down uses only the next
        ' sibling, so over a last child nothing scrolls. EnsureVisible scrolls just far enough to
        ' show that node.
        Dim dummyNode As TreeNode = Nothing
        If Direction = 1 Then
            dummyNode = targetNode.NextNode
        Else
            dummyNode = targetNode.PrevNode
            If dummyNode Is Nothing Then dummyNode = targetNode.Parent
        End If
        If Not dummyNode Is Nothing Then dummyNode.EnsureVisible()
    End Sub

    ''' <summary>
    ''' The target is the SelectedNode left by tvwBox_DragOver rather than the drop point;
    ''' CopyTheNode receives KeyState, so Ctrl held at release still means copy.
    ''' </summary>
    Private Sub tvwBox_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwBox.DragDrop
        ' Check if the Data is of type TreeNode
        If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then Exit Sub
        Dim dropNode As TreeNode, targetNode As TreeNode
        ' Capture drop node
        dropNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
        ' Capture target node
        targetNode = tvwBox.SelectedNode
        ' Exit if we have reached past the last node
        If targetNode Is Nothing Then
            Exit Sub
        End If
        ' Transfer nodes
        CopyTheNode(dropNode, targetNode, e.KeyState)
    End Sub

    ''' <summary>
    ''' Pastes the clipboard before CurrentNode. The multi-node path inserts XML elements directly
    ''' and builds their tree nodes with LoadNodeAt, recording each insert as an undo transaction;
    ''' the single-node path hands off to CopyTheNode.
    ''' </summary>
    Private Sub PasteNodeFromClipBoard(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim myTreeView As TreeView = CType(sender, TreeView)
        Dim DroppedOnNode As TreeNode = Nothing
        Dim targetNode As TreeNode
        Dim NewNode As XmlElement
        targetNode = CurrentNode

        If NodeInClipBoard Is Nothing Then
            If NodesInClipBoard.Count = 0 Then
                Beep()
                Exit Sub
            End If
            ' parentEqual = false (folowing 2 arguments)
            If Not IsDropAllowed(NodesInClipBoard(0), targetNode, 0, False, False) Then
                ' Only the first clipboard node is checked with IsDropAllowed; the others are
                ' inserted at the same place without a check of their own.
                Beep()
                Exit Sub
            End If
            Dim NewNodesInClipBoard As New List(Of TreeNode)
            'Get the location where to copy to
            Dim AfterXMLElement As XmlElement
            Dim ParentXMLElement As XmlElement
            ' Every node is inserted before the same AfterXMLElement, so the pasted nodes keep
            ' their clipboard order; pasting A and B before T gives A, B, T.
            AfterXMLElement = XMLPerNode(targetNode)
            ParentXMLElement = XMLPerNode(targetNode.Parent)

            ' LoadingDocument stays True for the whole batch, which also makes EnableControls skip
            ' its clipboard pruning while nodes are removed.
            LoadingDocument = True

            Dim i As Integer
            i = 0
            While i < NodesInClipBoard.Count
                DroppedOnNode = NodesInClipBoard(i)
                Dim OldXMLElement As XmlElement
                ' From tvwBox the whole element is cloned with its children; from tvwImp a new
                ' element is created in gDoc with only the attributes copied, so no child elements
                ' come across.
                If DroppedOnNode.TreeView Is tvwBox Then
                    OldXMLElement = XMLPerNode(DroppedOnNode)
                    NewNode = OldXMLElement.Clone()
                Else
                    OldXMLElement = XMLPerImpNode(DroppedOnNode)
                    'Create a blanc new node with the same node name
                    NewNode = gDoc.CreateElement(OldXMLElement.Name)
                    'Copy all attributes
                    Dim thisAttribute As XmlAttribute
                    For Each thisAttribute In OldXMLElement.Attributes
                        NewNode.SetAttribute(thisAttribute.Name, thisAttribute.Value)
                    Next
                End If

                Dim newXMLNode As XmlElement
                ' InsertBefore returns the inserted element, which LoadNodeAt turns into a tree
                ' node under targetNode.Parent placed relative to targetNode; that node joins the
                ' new clipboard list.
                newXMLNode = ParentXMLElement.InsertBefore(NewNode, AfterXMLElement)
                NewNodesInClipBoard.Add(LoadNodeAt(newXMLNode, targetNode.Parent, targetNode))
                ' StartComplex and EndComplex bracket the transactions of each pasted node.
                StartComplex()
                AdderTransaction(newXMLNode, "")
                ' For a cut, the original is deleted once its copy is in place. The index is not
                ' advanced because Remove shifts the next node into slot i, so cutting three nodes
                ' reads index 0 three times; for a copy i moves on.
                If CType(DroppedOnNode.Tag, clsNodeInfo).RemoveAtFirstPaste Then
                    'Cut, remove DroppedOnNode now
                    Dim DeleteXMLelement As XmlElement
                    Dim DeleteXMLNexSibling As XmlElement = Nothing
                    DeleteXMLelement = OldXMLElement.ParentNode
                    ' The original's parent and next sibling are passed to DeleteTransaction along
                    ' with the element, recording where it sat.
                    If Not OldXMLElement.NextSibling Is Nothing Then
                        DeleteXMLNexSibling = OldXMLElement.NextSibling
                    End If
                    DeleteTransaction(OldXMLElement, DeleteXMLelement, DeleteXMLNexSibling, DroppedOnNode.Text, "")
                    EndComplex()
                    'Remove selected node
                    RemoveNodeAndChildren(DroppedOnNode)
                    NodesInClipBoard.Remove(DroppedOnNode)
                Else
                    i += 1
                End If
                EndComplex()
            End While

            ' Elements were inserted and removed directly, so the parent is validated once and the
            ' node dictionaries are rebuilt from tvwBox before anything looks nodes up again.
            ValidateXMLnode(ParentXMLElement)
            'Recreate the dictionary lists
            MakeTreeNodeDictionary(tvwBox)

            ' The clipboard now holds the newly pasted tree nodes instead of the originals.
            NodesInClipBoard = NewNodesInClipBoard
            LoadingDocument = False
            RenumberInstructions(targetNode)
            tvwBox.SelectedNode = targetNode

        Else
            If Not targetNode Is Nothing Then
                Dim SourceXMLelement As XmlElement
                SourceXMLelement = CType(NodeInClipBoard.Tag, clsNodeInfo).XMLelement
                If Not IsDropAllowed(NodeInClipBoard, targetNode, 0, False, False) Then
                    Beep()
                    Exit Sub
                End If
                ' KeyState 8 asks CopyTheNode for a Ctrl copy, though a RemoveAtFirstPaste flag
                ' still turns it into a move there; whatever it returns, including Nothing,
                ' becomes the single clipboard node.
                NodeInClipBoard = CopyTheNode(NodeInClipBoard, targetNode, 8)
            End If
        End If

        EnableControls()

    End Sub

    ''' <summary>
    ''' Marks nodes to be moved on the next paste without removing anything yet. A multi-selection
    ''' fills NodesInClipBoard with every node flagged; otherwise CurrentNode becomes
    ''' NodeInClipBoard.
    ''' </summary>
    Private Sub CutNodeToClipBoard(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim targetNode As TreeNode
        ' capture targetnode
        targetNode = CurrentNode

        'First try multiselect
        Dim NodesList As List(Of TreeNode)
        NodesList = GetMultipleSelections()
        If NodesList.Count > 0 Then

            NodesInClipBoard = GetMultipleSelections()
            ' The loop reuses targetNode as its variable, so it no longer holds CurrentNode
            ' afterwards.
            For Each targetNode In NodesInClipBoard
                CType(targetNode.Tag, clsNodeInfo).RemoveAtFirstPaste = True
            Next
            NodeInClipBoard = Nothing
        ElseIf (targetNode Is Nothing = False) Then

            'No select nodes, then do not allow for first or last node
            Dim ThisClassInstance As clsNodeInfo
            ThisClassInstance = CType(targetNode.Tag, clsNodeInfo)

            ' A node with no previous or no next sibling, the first or last of its branch, is not
            ' cut.
            If targetNode.PrevNode Is Nothing Or targetNode.NextNode Is Nothing Then Exit Sub

            NodeInClipBoard = targetNode
            ThisClassInstance.RemoveAtFirstPaste = True


            ' The single node is also kept in NodesInClipBoard, added only if not already present.
            If Not NodesInClipBoard.Contains(targetNode) Then NodesInClipBoard.Add(targetNode)
        End If

    End Sub

    ''' <summary>
    ''' Fills the clipboard for copying. The sender decides which tree's current node and selection
    ''' helper are used, and for a multi-selection RemoveAtFirstPaste is cleared on every node so
    ''' the paste copies.
    ''' </summary>
    Private Sub CopyNodeToClipBoard(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim targetNode As TreeNode

        Dim myTV As TreeView = tvwBox
        Try
            myTV = CType(sender, TreeView)
        Catch ex As Exception
            ' When gExec is False, Stop breaks into the debugger; either way the copy is abandoned
            ' for a sender that is not a TreeView.
            If Not gExec Then Stop
            Exit Sub
        End Try

        'First try multiselect
        Dim NodesList As List(Of TreeNode)
        ' Capture target node
        If myTV Is tvwImp Then
            targetNode = CurrentImpNode
            NodesList = GetMultipleSelectionsImport()
        Else
            targetNode = CurrentNode
            NodesList = GetMultipleSelections()
        End If

        ' When copied from tvwImp, the list holds import nodes, which PasteNodeFromClipBoard
        ' rebuilds from XMLPerImpNode.
        If NodesList.Count > 0 Then

            NodesInClipBoard = NodesList
            NodeInClipBoard = Nothing

            For Each targetNode In NodesInClipBoard
                CType(targetNode.Tag, clsNodeInfo).RemoveAtFirstPaste = False
            Next

        ElseIf targetNode Is Nothing = False Then
            Dim ThisClassInstance As clsNodeInfo
            ThisClassInstance = CType(targetNode.Tag, clsNodeInfo)

            'Allow only instructions in clipboard that are not first or last in their branch
            If ThisClassInstance.XMLelement.Name = "I" Then
                If targetNode.Parent.FirstNode Is targetNode Or targetNode.Parent.LastNode Is targetNode Then Exit Sub
            End If

            NodeInClipBoard = targetNode

            If Not NodesInClipBoard.Contains(targetNode) Then NodesInClipBoard.Add(targetNode)
        End If

    End Sub


    ''' <summary>
    ''' Used by both drag-drop and single-node paste: copies or moves dropNode before targetNode
    ''' through CopyOrMoveNode, then renumbers, renames and propagates checkmarks. Returns the new
    ''' tree node, or Nothing when IsDropAllowed refuses.
    ''' </summary>
    Private Function CopyTheNode(ByVal dropNode As TreeNode, ByVal targetNode As TreeNode, ByVal KeyState As Integer) As TreeNode
        Dim NewNode As System.Windows.Forms.TreeNode = Nothing
        Dim parentEqual As Boolean, MoveNode As Boolean
        ' Confirm drop (check if node can be dropped on the spot)
        If IsDropAllowed(dropNode, targetNode, KeyState, parentEqual, True) Then
            Cursor.Current = Cursors.WaitCursor
            ' A move happens only within tvwBox without Ctrl (KeyState bit 8); anything from
            ' tvwImp is copied.
            MoveNode = ((dropNode.TreeView Is tvwBox) AndAlso (KeyState And 8) = 0)
            Dim existingNode As TreeNode = Nothing
            ' Place child node in selected node
            If parentEqual Then
                MoveNode = False
                ' Child node of parent node was moved to higher level
                Dim FirstChildLevel As TreeNode, LevelAHumanWouldSee As XmlElement, DeleteXMLelement As XmlElement
                FirstChildLevel = targetNode
                If FirstChildLevel.Level = dropNode.Level Then
                    'IsDropAllowed sets targetNode one level higher when levels would be equal
                    FirstChildLevel = FirstChildLevel.Parent
                End If
                LevelAHumanWouldSee = CType(FirstChildLevel.Tag, clsNodeInfo).XMLelement
                DeleteXMLelement = CType(dropNode.Tag, clsNodeInfo).XMLelement
                Dim ExistingNodeXMLelement As System.Xml.XmlNode
                ' The child:: axis looks only at direct children and returns the first element
                ' with that name.
                ExistingNodeXMLelement = LevelAHumanWouldSee.SelectSingleNode("child::" & DeleteXMLelement.Name)
                If Not ExistingNodeXMLelement Is Nothing Then
                    existingNode = NodePerXML(CType(ExistingNodeXMLelement, XmlElement))
                End If
            End If
            ' Copy node and its children, place it next to the original node
            Dim StoreDroppedOnNode(3) As Object
            ' For clipboard nodes the RemoveAtFirstPaste flag replaces every earlier decision, so
            ' a cut node moves even with Ctrl or parentEqual, and a copied node is copied even on
            ' a plain drag.
            If dropNode Is NodeInClipBoard OrElse NodesInClipBoard.Contains(dropNode) Then MoveNode = CType(dropNode.Tag, clsNodeInfo).RemoveAtFirstPaste
            ' StoreDroppedOnNode is a four-slot array handed to CopyOrMoveNode and not read here.
            NewNode = CopyOrMoveNode(dropNode, targetNode, "Before", MoveNode, StoreDroppedOnNode)
            ' LoadingDocument stays True through renumbering and renaming and is reset before
            ' returning.
            LoadingDocument = True
            If Not NewNode Is Nothing Then
                Me.Refresh()
                ' In case we moved the node to a higher level, remove the original node
                If parentEqual Then
                    If Not existingNode Is Nothing Then RemoveNodeAndChildren(existingNode)
                End If
                ' Select the new node
                tvwBox.SelectedNode = NewNode
                Dim newXML As XmlElement = CType(NewNode.Tag, clsNodeInfo).XMLelement
                ' Renumbering of robots and liftouts runs when a Robot or Liftout element is
                ' pasted.
                If InStr(" Robot Liftout", " " & newXML.Name) > 0 Then
                    ' If a robot or Liftout is pasted, do renumbering
                    RenumberRobotsAndLiftouts(Nothing)
                End If
                ' Instructions are renumbered starting from the new node and then reselected;
                ' other elements get a caption computed from their content.
                If newXML.Name = "I" Then
                    RenumberInstructions(NewNode)
                    tvwBox.SelectedNode = NewNode
                Else
                    RenameNode(NewNode, GetNodeCaption(NewNode, Nothing, Nothing), True)
                End If
                ' A pasted "R" also changes its parent's caption, so the parent is renamed too.
                If newXML.Name = "R" Then
                    RenameNode(NewNode.Parent, GetNodeCaption(NewNode.Parent, Nothing, Nothing), True)
                End If
                PropagateCheckmarkToAncestors(NewNode)
            End If
            LoadingDocument = False
            Cursor.Current = Cursors.Default
        Else
            If Not gExec Then Stop
        End If
        Return NewNode
    End Function

End Class
