' Menu handlers and helpers that edit the XML program document shown in the tree view tvwBox. Each
' tree node's Tag holds a clsNodeInfo whose XMLelement is the element being changed, and after
' each XML change the node caption is rebuilt with GetNodeCaption and RenameNode. Instructions are
' "I" elements inside "R" routines, and the first instruction of a routine carries the routine
' name in its "C" attribute. "D" elements hold descriptions indexed by "X", which instructions
' reference as arguments. Renaming a description or a routine runs ModifyComments, which
' regenerates the "C" comment of every instruction that refers to it, inside a
' StartComplex/EndComplex bracket. Each menu event handler returns at once while gLocked is set.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.ComponentModel

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

#End Region

#Region "Functions that act upon the XML document"

    ''' <summary>
    ''' Routes the edit by the node's position. The first child of a parent is the routine-name
    ''' entry, so it goes to GetAndSetDescription. Any later child has its instruction comment
    ''' edited by Comment. Nodes without a parent are ignored.
    ''' </summary>
    Private Sub EditComment(ByVal sender As Object, ByVal e As System.EventArgs)
        If gLocked Then Exit Sub
        Dim n As TreeNode = tvwBox.SelectedNode
        If n Is Nothing Then Exit Sub
        Dim prevnode As TreeNode = n.Parent
        If prevnode Is Nothing Then Exit Sub
        If n Is prevnode.FirstNode Then GetAndSetDescription(n, "") : Exit Sub

        Comment(n)
    End Sub
    ''' <summary>
    ''' Edits the "C" comment of an "I" element through an input box prefilled with the comment
    ''' basNodeFinder would generate. Returns True only when the attribute was written. Cancel and
    ''' non-instruction elements leave the default False.
    ''' </summary>
    Private Function Comment(ByVal n As TreeNode) As Boolean
        If gLocked Then Exit Function
        If n Is Nothing Then Exit Function
        Dim xe As XmlElement = CType(n.Tag, clsNodeInfo).XMLelement
        If xe Is Nothing Then Exit Function
        If xe.Name = "I" Then
            ' The title takes the first three characters of the caption and up to 31 characters
            ' from position 4. For example, the caption "012 Move to home" gives "012" and "Move
            ' to home".
            Dim Title As String = gTR("Comment to Line") & " " & Strings.Left(n.Text, 3).Trim & ": " & Mid(n.Text, 4, 31).Trim
            Dim Msg As String = gTR("Enter text for Comment") & Chr(13) & Chr(10) & gTR("A spacebar character erases the content") & Chr(13) & Chr(10)
            Dim default_value As String = basNodeFinder.GetDefaultCommentToInstruction(xe, Nothing, False, False)
            Dim s As String = InputBox(Msg, Title, default_value)
            ' InputBox returns an empty string on Cancel, so nothing changes. A single space
            ' passes this check and is trimmed to an empty comment, which is how the "spacebar
            ' erases" hint in the prompt works.
            If s.Length = 0 Then Return False
            xe.SetAttribute("C", s.Trim)
            RenameNode(n, GetNodeCaption(n, Nothing, Nothing), True)
            Return True
        End If
    End Function

    Private Sub InsertInstruction(ByVal sender As Object, ByVal e As System.EventArgs)
        If gLocked Then Exit Sub
        Dim n As TreeNode = tvwBox.SelectedNode
        If n Is Nothing Then Exit Sub
        InsertInstructionHandler(n)
    End Sub
    ''' <summary>
    ''' Inserts a new "I" element directly before the selected instruction and mirrors it in the
    ''' tree. A routine's first child is refused with a beep, so a new instruction can never precede
    ''' the routine-name entry.
    ''' </summary>
    Private Sub InsertInstructionHandler(ByVal n As TreeNode)
        If gLocked Then Exit Sub
        Dim xeNextChild As XmlElement = XMLPerNode(n)
        If xeNextChild Is Nothing Then Exit Sub
        If n.Parent Is Nothing Then Beep() : Exit Sub
        If n.Parent.FirstNode Is n Then Beep() : Exit Sub

        'This insert is only implemented on an instruction level and not at routine level
        'Therefore the parent node is always an XmlElement with name "R"
        Dim xeParent As XmlElement = CType(xeNextChild.ParentNode, XmlElement)

        ' The translated placeholder in "A" is only temporary; Edit at the end lets the user
        ' rename the new node right away.
        Dim xe As XmlElement = gDoc.CreateElement("I")
        xe.SetAttribute("A", gTR("NewInstruction"))

        ' InsertBefore returns the inserted node, so xe now refers to the element that is actually
        ' in the document.
        xe = CType(xeNextChild.ParentNode.InsertBefore(xe, xeNextChild), XmlElement)
        ValidateXMLnode(xeParent)

        ' LoadNodeAt places the new tree node under the same parent before n, matching the XML
        ' order; the node dictionary is then refreshed before the new node is selected.
        Dim new_node As TreeNode = LoadNodeAt(xe, n.Parent, n)
        MakeTreeNodeDictionary(tvwBox)
        tvwBox.SelectedNode = new_node
        Edit() 'rename node text
    End Sub

    Private Sub Remove(ByVal sender As Object, ByVal e As System.EventArgs)
        If gLocked Then Exit Sub
        Dim n As TreeNode = tvwBox.SelectedNode
        If n Is Nothing Then Exit Sub
        If Not IsRemovable(n) Then Beep() : Exit Sub
        Dim parent_node As TreeNode = n.Parent
        If parent_node Is Nothing Then Exit Sub

        ' The node type drives both the confirmation text and the removal branch. Values include
        ' "Robot", "R", "D", "I", or a group name such as "Descriptions".
        Dim caption As String = CType(n.Tag, clsNodeInfo).GetNodeType(False)
        Dim msg As String = gTR("Are you sure to delete this item?") & Chr(13) & Chr(10) & n.Text
        Dim msg_descriptions As String = gTR("Are you sure to delete all these items?") & Chr(13) & Chr(10) & n.Text
        Dim msg2 As String = ""
        Dim list_instructions As List(Of TreeNode) = Nothing

        Select Case caption
            Case "Robot", "Liftout"
                msg2 = gTR("The complete robot or liftout will be removed") & Chr(13) & Chr(10) & msg
            Case "Descriptions", "Messages", "PrcNames"
                msg2 = gTR("All Descriptions will be removed") & Chr(13) & Chr(10) & msg_descriptions
            Case "CoordinatesX", "CoordinatesY"
                msg2 = gTR("All Coordinate descriptions will be removed") & Chr(13) & Chr(10) & msg_descriptions
            Case "R"
                msg2 = gTR("The routine will be removed") & Chr(13) & Chr(10) & msg
            Case "D", "I"
                msg2 = msg
                If caption = "D" Then
                    'get all instructions that use the description
                    Dim xe As XmlElement = XMLPerNode(n)
                    ' Derives the argument name from the parent element's name. For example,
                    ' "Messages" becomes "Message", and "CoordinatesX" becomes "Coordinates" and
                    ' then "CoordinateX".
                    Dim sParam As String = xe.ParentNode.Name
                    sParam = Strings.Left(sParam, sParam.Length - 1)
                    If sParam = "Coordinates" Then sParam = "Coordinate" & Strings.Right(xe.ParentNode.Name, 1)
                    ' Dependent instructions are collected before anything is deleted, so they can
                    ' be highlighted or offered for removal afterwards.
                    list_instructions = basNodeFinder.AllInstructionsUsingArgument(basNodeFinder.GetParentRobot(n), sParam, CInt(xe.GetAttribute("X")))
                    If list_instructions.Count > 0 Then msg2 = msg2 & Chr(13) & Chr(10) & Chr(13) & Chr(10) & gTR("The description is used in") & " " & list_instructions.Count & " " & gTR("instructions").ToLower
                    'get all routines that use the flag
                    If XMLPerNode(parent_node).Name = "Flags" Then
                        Dim flags As Dictionary(Of XmlElement, Dictionary(Of String, clsFlag)) = frmFlags.GetFlags()
                        ' Sharing details for a flag are looked up only when the flag dictionary
                        ' has more than one XmlElement key.
                        If flags.Keys.Count > 1 Then
                            Dim s As String = frmFlags.SharedString(flags, xe.GetAttribute("X"))
                            If s.Length > 0 Then msg2 = msg2 & Chr(13) & Chr(10) & gTR("The flag is shared as follows:") & Chr(13) & Chr(10) & s
                        End If
                    End If
                End If
            ' For other node types, the message depends on the parent's type: a group under
            ' Descriptions or under a Robot/Liftout is cleared as a whole.
            Case Else
                Select Case CType(n.Parent.Tag, clsNodeInfo).GetNodeType(False)
                    Case "Descriptions"
                        msg2 = gTR("All Descriptions will be removed") & ", " & gTR(caption) & Chr(13) & Chr(10) & msg_descriptions
                    Case "Robot", "Liftout"
                        msg2 = gTR("All routines will be removed") & ", " & gTR(caption) & Chr(13) & Chr(10) & msg_descriptions
                    Case Else
                        msg2 = msg
                End Select
        End Select

        ' Yes is the default, so with confirmation switched off, or no message built, deletion
        ' goes ahead without asking.
        Dim result As MsgBoxResult = MsgBoxResult.Yes
        If msg2.Length > 0 AndAlso mnuAskForConfirmation.Checked Then
            If Not (list_instructions Is Nothing OrElse list_instructions.Count <= 0) Then
                msg2 = msg2 & Chr(13) & Chr(10) & Chr(13) & Chr(10) & gTR("Cancel to show instructions where this item is used.")
                ' OkCancel (1) Or AbortRetryIgnore (2) gives 3, the value of YesNoCancel, so the
                ' box shows Yes, No and Cancel with the second button as default. Cancel marks
                ' every using instruction in magenta and then stops like No.
                result = MsgBox(msg2, MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, n.Text)
                If result = MsgBoxResult.Cancel Then
                    For Each item As TreeNode In list_instructions
                        item.EnsureVisible()
                        item.BackColor = Color.Magenta
                    Next
                End If
            Else
                result = MsgBox(msg2, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, n.Text)
            End If
        End If
        If result <> MsgBoxResult.Yes Then Exit Sub

        Dim sel As TreeNode = Nothing
        Select Case caption
            Case "Robot", "Liftout"
                RemoveNodeAndChildren(n)
                ' The InStr test is true for both captions in this branch, so renumbering always
                ' follows the removal of a robot or liftout.
                If InStr(" Robot Liftout", " " & caption) > 0 Then RenumberRobotsAndLiftouts(Nothing)
                UpdateProjectAttributes()
            Case "R", "I", "D"
                ' The description's caption is saved before the node disappears, because the later
                ' prompt about dependent instructions shows it.
                If caption = "D" Then msg2 = n.Text
                If caption = "R" Then
                    sel = n.Parent
                    ' The parent caption shows the routine count after removal. A parent with 5
                    ' child nodes becomes "(4)".
                    RenameNode(sel, gTR(CType(sel.Tag, clsNodeInfo).GetNodeType(False)) & " (" & (sel.Nodes.Count - 1) & ")", True)
                End If
                ' The neighbour is picked before removal so the selection moves to the next
                ' sibling, or to the previous one when the removed node was last.
                sel = n.NextNode
                If sel Is Nothing Then sel = n.PrevNode
                RemoveNodeAndChildren(n)
                If Not sel Is Nothing Then tvwBox.SelectedNode = sel
            Case "Descriptions"
                ' Clears the items of each child group under Descriptions while keeping the group
                ' nodes themselves.
                For Each n In n.Nodes
                    RemoveAllChildNodesOfAParent(n)
                Next
            Case "CoordinatesX", "CoordinatesY", "Messages", "PrcNames"
                RemoveAllChildNodesOfAParent(n)
            Case Else
                Select Case CType(n.Parent.Tag, clsNodeInfo).GetNodeType(False)
                    Case "Descriptions"
                        RemoveAllChildNodesOfAParent(n)
                    Case "Robot", "Liftout"
                        RemoveAllChildNodesOfAParent(n)
                        ' The group node stays in place but is emptied, so its caption is reset to
                        ' a count of zero.
                        n.Text = gTR(caption) & " (0)"
                    Case Else
                        RemoveNodeAndChildren(n)
                End Select
        End Select
        ' Dependent instructions are offered for deletion only for a description that was in use,
        ' and only when the option is enabled.
        If caption = "D" AndAlso Not (list_instructions Is Nothing OrElse list_instructions.Count <= 0) AndAlso mnuAskToRemoveInstructions.Checked Then
            msg = gTR("Remove all instructions using this description?") & Chr(13) & Chr(10) & msg2
            Dim style As MsgBoxStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2
            If MsgBox(msg, style) = MsgBoxResult.Yes Then
                For Each item As TreeNode In list_instructions
                    RemoveNodeAndChildren(item)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Regenerates the "C" comment of every instruction that refers to xe, unless the option
    ''' disables this. Returns True on every path, including when the user declines.
    ''' </summary>
    Private Function ModifyComments(ByVal n As TreeNode, ByVal s As String, ByVal xe As XmlElement, Optional ByVal Desc As String = "") As Boolean
        Dim result As Boolean = True
        If Not mnuNoModificationComment.Checked Then
            Dim parent_robot As TreeNode = basNodeFinder.GetParentRobot(n)
            Dim list_instructions As New List(Of TreeNode)
            ' The parent name decides the lookup. "R" means xe is a routine's name instruction, so
            ' the routine's callers are searched. Otherwise the argument name is derived, e.g.
            ' "CoordinatesY" becomes "CoordinateY" and "Flags" becomes "Flag".
            Dim caption As String = xe.ParentNode.Name
            Dim last_char As String = Strings.Right(caption, 1)
            If caption = "R" Then
                list_instructions = basNodeFinder.AllInstructionsCallingRoutine(xe)
            Else
                If InStr("XY", last_char) > 0 Then
                    caption = "Coordinate" & last_char
                Else
                    caption = Strings.Left(caption, caption.Length - 1)
                End If
                list_instructions = basNodeFinder.AllInstructionsUsingArgument(parent_robot, caption, CInt(xe.GetAttribute("X")))
            End If
            If list_instructions.Count > 0 Then
                Dim msg As String
                ' The question is asked only when no Desc is supplied; the calls in
                ' GetAndSetDescription always pass "".
                If mnuAskForConfirmationComment.Checked AndAlso Desc.Length = 0 Then
                    msg = list_instructions.Count.ToString & " " & gTR("comments to instructions will be modified") & Chr(13) & Chr(10) & gTR("Continue?")
                    ' Answering No closes the undo group through EndComplex and leaves all
                    ' instruction comments unchanged; the attribute the caller already wrote
                    ' stays.
                    If MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, xe.GetAttribute("X") & " " & s) = MsgBoxResult.No Then EndComplex() : Return True
                End If
                If xe.ParentNode.Name = "Flags" AndAlso Desc.Length = 0 Then
                    'the SetAttribute event with 'X' as the AttributeName arg as above
                    'does not produce the modification event in clsGeneralMLcontainer.
                    'So the shared flags in all modified flag elements are
                    'renamed here
                    basNodeFinder.RenameSharedFlags(xe)
                End If

                Dim xeSelected As XmlElement = Nothing
                Dim xeRobot As XmlElement = XMLPerNode(parent_robot)
                ' BeginUpdate and EndUpdate suppress redrawing while many nodes are renamed in one
                ' pass.
                tvwBox.BeginUpdate()
                For Each node As TreeNode In list_instructions
                    ' Each changed instruction's routine is collapsed. When marking is on,
                    ' EnsureVisible re-expands only the paths to modified nodes.
                    node.Parent.Collapse()
                    xeSelected = CType(node.Tag, clsNodeInfo).XMLelement
                    ' The comment is rebuilt from the instruction and its robot element, so it
                    ' picks up the new description or routine name.
                    s = basNodeFinder.GetDefaultCommentToInstruction(xeSelected, xeRobot, False, True)
                    xeSelected.SetAttribute("C", s)
                    s = GetNodeCaption(node, Nothing, Nothing)
                    basNodeAdderRemover.RenameNode(node, s, True)
                    If mnuMarkAndEpandModifiedNodes.Checked Then
                        node.EnsureVisible()
                        node.BackColor = Color.Magenta
                    End If
                Next
                tvwBox.EndUpdate()
                ' Without marking, only the edited node itself is scrolled into view.
                If Not mnuMarkAndEpandModifiedNodes.Checked Then n.EnsureVisible()
            End If
        End If
        Return result
    End Function

#End Region


#Region "Change names and properties (Rename)"

    ''' <summary>
    ''' Sets the "D" text of a description, or the routine name held in "C" by a routine's first
    ''' instruction; a non-empty Desc skips the prompt. Returns False when locked, nothing is
    ''' editable or input is empty, True when unchanged, and otherwise ModifyComments' result.
    ''' </summary>
    Friend Function GetAndSetDescription(ByVal n As TreeNode, Optional ByVal Desc As String = "") As Boolean
        If gLocked Then Return False
        If n Is Nothing Then Return False
        Dim xe As XmlElement = CType(n.Tag, clsNodeInfo).XMLelement
        If xe Is Nothing Then Return False
        GetAndSetDescription = True
        Dim s As String = Desc.Trim
        If xe.Name = "D" Then
            If s.Length = 0 Then
                s = InputBox(n.Parent.Text & " " & n.Text, gTR("Description") & " " & n.Parent.Text, xe.GetAttribute("D"))
                s = s.Trim
            End If
            If s.Length = 0 Then Return False
            ' Unchanged text returns True without opening an undo group or touching instruction
            ' comments.
            If s = xe.GetAttribute("D") Then Exit Function 'no change
            If xe.ParentNode.Name = "Messages" Then
                Dim max_length As Integer = 40
                ' The pattern "[[]??[]]" matches a bracketed two-character prefix such as "[AB]".
                ' Such messages may reach 44 characters, i.e. 40 after the prefix. Longer input is
                ' cut to the limit.
                If Strings.Left(s, 4) Like "[[]??[]]" Then max_length = 44
                If s.Length > max_length Then s = Strings.Left(s, max_length)
            End If
            StartComplex() 'don't make Undo boxes that combine the following two actions in one go
            xe.SetAttribute("D", s.Trim)
            RenameNode(n, GetNodeCaption(n, Nothing, Nothing), True)
            GetAndSetDescription = ModifyComments(n, s, xe, "")
            EndComplex()
        ElseIf xe.Name = "I" Then
            ' Only a routine's first instruction holds its name; any other instruction returns
            ' False here.
            If Not n Is n.Parent.FirstNode Then Return False
            If s.Length = 0 Then
                s = InputBox(n.Parent.Text, gTR("Name of Routine") & " " & n.Parent.Text, xe.GetAttribute("C"))
                s = s.Trim
            End If
            If s.Length = 0 Then Return False
            StartComplex() 'don't make Undo boxes that combine the following two actions in one go
            xe.SetAttribute("C", s.Trim)
            RenameNode(n, GetNodeCaption(n, Nothing, Nothing), True)
            GetAndSetDescription = ModifyComments(n, s, xe, "")
            EndComplex()
            ' The routine node's caption is rebuilt as well after its name instruction changed.
            n.Parent.Text = GetNodeCaption(n.Parent, Nothing, Nothing)
        End If
    End Function

    Private Sub ChangeProperty(ByVal sender As Object, ByVal e As System.EventArgs)
        If gLocked Then Exit Sub
        ' The menu item's Tag carries the XSDnodeAttribute that describes the property to edit.
        ChangePropertyHandler(CType(CType(sender, ToolStripMenuItem).Tag, XSDnodeAttribute))
    End Sub
    ''' <summary>
    ''' Edits one attribute of the selected element according to schema description a. "X" is
    ''' refused with a message, and "D" and "N" use text prompts. Other attributes use a pattern or
    ''' an integer range; one with neither a pattern nor Min &lt; Max is left unchanged.
    ''' </summary>
    Private Sub ChangePropertyHandler(ByVal a As XSDnodeAttribute)
        If gLocked Then Exit Sub
        Dim n As TreeNode = tvwBox.SelectedNode
        If n Is Nothing Then Exit Sub
        Dim xe As XmlElement = CType(n.Tag, clsNodeInfo).XMLelement
        If xe Is Nothing Then Exit Sub
        If a Is Nothing Then Exit Sub
        Dim translated_name As String = gTR(a.Name)
        Dim info As String = ""
        Select Case a.Name
            Case "X"
                info = gTR("Use the Change Index Menu to modify this property!")
            Case "D"
                GetAndSetDescription(n, "")
            Case "N"
                Dim s As String = InputBox(n.Text, gTR("Name") & " " & n.Text, xe.GetAttribute("N"))
                If s.Length = 0 Then Exit Sub
                xe.SetAttribute("N", s.Trim)
                RenameNode(n, GetNodeCaption(n, Nothing, Nothing), True)
            Case Else
                ' The pattern from GetPatternString is checked with VB's Like operator. The prompt
                ' repeats until the input matches, is cancelled empty, or the user declines to
                ' retry.
                If a.Pattern.Length > 0 Then
                    Dim pattern_string As String = basXML.GetPatternString(a.Pattern)
                    Do
                        Dim s As String = InputBox(gTR("Enter value according to the pattern") & "; " & pattern_string & Chr(13) & Chr(10) & n.Text, n.Text, xe.GetAttribute(a.Name))
                        If s.Length = 0 Then Exit Do
                        s = s.Trim
                        ' Input made only of spaces trims to empty, is accepted, and stores an
                        ' empty value.
                        If s.Length = 0 OrElse (s Like pattern_string) Then
                            Select Case a.Name
                                Case "PUversion"
                                    'process changed PU Versions in case they came from the combobox shortcut popup
                                    If Not XMLPUVersions.isVersionValid(s) Then Exit Sub
                                    ChangeVersion(s)
                                    Exit Sub
                                Case Else
                                    xe.SetAttribute(a.Name, s)
                                    n.Text = GetNodeCaption(n, Nothing, Nothing)
                            End Select
                            Exit Do
                        Else
                            If MsgBox(gTR("The entered value does not conform with the pattern") & Chr(13) & Chr(10) & s & " <> " & pattern_string & Chr(13) & Chr(10) & gTR("Retry?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, gTR(xe.Name)) = MsgBoxResult.No Then
                                Exit Do
                            End If
                        End If
                    Loop
                Else
                    ' Range editing needs Min < Max. A result is written only when it is at least
                    ' Min, formatted with the attribute's FormatString.
                    If a.Min < a.Max Then
                        Dim old_value As String = xe.GetAttribute(a.Name)
                        Dim x As Integer = basGlobal.GetUserIntegerInput(a.Min, a.Max, old_value, gTR("New Value"), a.Name)
                        If x >= a.Min Then
                            xe.SetAttribute(a.Name, Format(x, a.FormatString))
                            n.Text = GetNodeCaption(n, Nothing, Nothing)
                        End If
                    End If
                End If
        End Select
        ' info is only set in the "X" case, so this box appears only after that refusal.
        If info.Length > 0 Then MsgBox(info, MsgBoxStyle.Information, gTR("Properties") & " " & translated_name)
    End Sub


#End Region

End Class
