' Handles the user's editing actions on the main tree view tvwBox, whose nodes carry clsNodeInfo
' tags that point at elements of the XML document gDoc. Adding goes from Adder through
' AdderHandler, which creates the element, asks for a description or comment, renumbers it and
' records an undo entry through AdderTransaction. Edit opens frmEdit on an instruction and may
' offer to create the subroutine or procedure that the instruction calls. LocateOnOtherSide maps
' the selected element onto the matching element of the second document iDoc and selects it in
' tvwImp. Most actions do nothing while gLocked is set, and LoadingDocument is held True while the
' tree and the XML are changed together.
Option Explicit On

Imports TR2008.basGlobal
Imports System.IO
Imports System.Xml

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Clipboard to Copy a unique node
    'Clipboard to Copy a range of nodes

#Region "User actions in tree"

    ''' <summary>
    ''' Finds the element in iDoc that matches the element selected in tvwBox, then selects its node
    ''' in tvwImp. It walks down from the root of iDoc one level at a time, using a per-level key.
    ''' </summary>
    Private Sub LocateOnOtherSide(ByVal sender As Object, ByVal e As System.EventArgs)
        If gLocked Then Exit Sub
        Try
            ' Any failure to match leaves the Try through Exit Try and ends at the "Could not
            ' find" message below.
            Dim n As TreeNode = tvwBox.SelectedNode
            If n Is Nothing Then Exit Sub
            Dim xe = XMLPerNode(n)
            If xe Is Nothing Then Exit Sub
            ' The list is built from the selected element upward, so the last entry is the
            ' uppermost one below Machine.
            Dim xl As New List(Of XmlElement)
            'Get the parentage into a list of XmlElements
            Dim xer As XmlElement = iDoc.DocumentElement
            ' Machine itself is never added, so the path starts at its child. Every deeper level
            ' is added, including the selected element.
            Do
                xl.Add(xe)
                xe = xe.ParentNode
                If xe.Name = "Machine" Then Exit Do
            Loop While xe IsNot Nothing
            'Connect the elements as string
            Dim path As String
            ' Holds the match found at the current level. It becomes the context for the next,
            ' deeper level.
            Dim xer1 As XmlNode
            ' Walks from the uppermost element down. Each step searches only below the element
            ' matched in the previous step.
            For i As Integer = xl.Count - 1 To 0 Step -1
                xe = xl(i)
                path = xe.Name
                ' The level is counted from the top. For example, with four elements in the list,
                ' i = 3 gives level 0 and i = 0 gives level 3. Levels beyond 3 match by element
                ' name alone.
                Select Case xl.Count - 1 - i
                    Case 0  'This is the uppermost element
                        path &= "[@Number='" & xe.GetAttribute("Number") & "']"
                    ' At this level the name alone is the key, so the first child with that name
                    ' is taken.
                    Case 1  'These are all descendants of uppermost element
                    Case 2  'Here we search only for D and R nodes (I have only one level in between)
                        If xe.Name = "R" Or xe.Name = "D" Then
                            path &= "[@X='" & xe.GetAttribute("X") & "']"
                        End If
                    Case 3  'I have two levels in between (I nodes)
                        If xe.Name = "I" Then
                            Dim A As String = xe.GetAttribute("A")
                            If InStr(A, "'") > 0 Then
                                xer1 = Nothing
                                For Each xi As XmlElement In xer.GetElementsByTagName("I")
                                    If xi.GetAttribute("A") = A Then xer1 = xi : GoTo NodeFound
                                Next
                                If xer1 Is Nothing Then Exit Try
                            Else
                                path &= "[@A='" & A & "']"
                            End If
                        Else
                            path &= "[@X='" & xe.GetAttribute("X") & "']"
                        End If
                End Select
                ' The path is relative, so it matches only children of the element found in the
                ' previous step.
                xer1 = xer.SelectSingleNode(path)
                If xer1 Is Nothing Then Exit Try
NodeFound:
                xer = xer1
            Next
            ' After the loop, xer is the deepest matched element in iDoc.
            Dim nr As TreeNode = ImpNodePerXML(xer)
            tvwImp.SelectedNode = nr
            nr.EnsureVisible()
            tvwImp.Focus()
            Exit Sub
        Catch ex As Exception
            ' When gExec is set the error text is suppressed. Control still falls through to the
            ' "Could not find" message.
            If Not gExec Then MsgBox(ex.Message)
        End Try
        'If we come here it's because we exitted the loop with a break
        MsgBox("Could not find node on other side!", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Clicking the label empties both the single-node clipboard and the range clipboard.
    ''' </summary>
    Private Sub lblNodeInClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNodeInClipboard.Click
        NodeInClipBoard = Nothing
        NodesInClipBoard = New List(Of TreeNode)
    End Sub

    ''' <summary>
    ''' Menu handler for adding a child. The clicked menu item's Tag holds the XSDNode that
    ''' describes the element type to create.
    ''' </summary>
    Private Sub Adder(ByVal sender As Object, ByVal e As System.EventArgs)
        If gLocked Then Exit Sub
        Dim n As TreeNode = tvwBox.SelectedNode
        If n Is Nothing Then Exit Sub
        Dim dn As XSDNode = DirectCast(sender, ToolStripMenuItem).Tag
        Dim xe As XmlElement = DirectCast(n.Tag, clsNodeInfo).XMLelement
        Dim nr As TreeNode = Nothing
        ' Instructions go to their own insertion handler. A D or R node gets a sibling by adding
        ' under its parent, and any other node gets a new child.
        If xe.Name = "I" Then
            'In case of an instruction, everything is different
            InsertInstructionHandler(n)
            Exit Sub
        ElseIf xe.Name = "D" Then            'Adding a new instruction in a procedure
            nr = AdderHandler(n.Parent, dn)
        ElseIf xe.Name = "R" Then            'Adding a new procedure in a program
            nr = AdderHandler(n.Parent, dn)
        Else
            nr = AdderHandler(n, dn)
        End If
    End Sub

    ''' <summary>
    ''' Creates one element of type dn under the element of node n and completes it with user input.
    ''' It returns the new tree node, or Nothing when the limit is reached, the user cancels, or the
    ''' node is removed again.
    ''' </summary>
    Private Function AdderHandler(ByVal n As TreeNode, ByVal dn As XSDNode) As TreeNode
        If gLocked Then Return Nothing
        If dn Is Nothing Then Return Nothing    'Hidden attributes were selected
        Dim xe As XmlElement = DirectCast(n.Tag, clsNodeInfo).XMLelement
        Dim Description As String = ""
        Dim FlagsName As String = ""
        ' GetElementsByTagName counts every descendant with that name, not only direct children,
        ' so nested elements also count toward dn.Max.
        If xe.GetElementsByTagName(dn.Name).Count >= dn.Max Then
            MsgBox(gTR("Maximum number of Items has been reached") & vbCrLf & _
                   dn.Name & " = " & dn.Max, MsgBoxStyle.Exclamation, n.Parent.Text)
            Return Nothing
        End If
        'Realize
        LoadingDocument = True
        Dim xel As XmlElement = Nothing
        ' The number of Robot plus Liftout elements in the whole document decides whether a Flags
        ' entry needs a robot choice.
        Dim RobotsOrLiftouts As Integer = gDoc.GetElementsByTagName("Robot").Count + gDoc.GetElementsByTagName("Liftout").Count
        If xe.Name = "Flags" Then                               'Special tags related to Flags for RoboJet
            If RobotsOrLiftouts = 1 Then
                xel = CreateAndAddNode(dn, xe, n, "")           'Only one RoboJet in machine
            Else
                ' With several robots or liftouts, the user picks a flags index in frmFlags,
                ' scoped to the robot two levels above the Flags element.
                Dim xep As XmlElement = xe.ParentNode.ParentNode
                If IsFormOpen("frmFlags") Then frmFlags.Close()
                ' The default instance is disposed so that the next access to frmFlags builds a
                ' fresh form.
                frmFlags.Dispose()
                frmFlags.Mode = "Select"
                frmFlags.Robot = xep
                Description = ""                                'Do NOT set this frmFlags.SelectedName
                ' If the dialog is not confirmed, xel stays Nothing and the function returns
                ' Nothing below.
                If frmFlags.ShowDialog() = DialogResult.OK Then
                    FlagsName = frmFlags.SelectedIndex             '1-6 used for description of Flags 
                    xel = CreateAndAddNode(dn, xe, n, FlagsName)   '1-6 used for mapping Outputs
                End If
            End If
        Else                                                    'Normal tags
            xel = CreateAndAddNode(dn, xe, n, "")
        End If
        If xel Is Nothing Then LoadingDocument = False : Return Nothing
        Dim nr As TreeNode = NodePerXML(xel)
        tvwBox.SelectedNode = nr
        ' Elements that carry a D attribute must have a description. An empty or cancelled
        ' InputBox removes the new node again.
        If xel.HasAttribute("D") Then
            Description = InputBox(n.Text & " " & xel.GetAttribute("X"), _
                                   gTR("Description"), xel.GetAttribute("D")).Trim
            If Description.Length > 0 Then
                xel.SetAttribute("D", Description)
            Else
                RemoveNodeAndChildren(nr)
                nr = Nothing
            End If
            ' Only a kept Flags entry chosen through frmFlags also gets a flags configuration for
            ' its robot.
            If xe.Name = "Flags" And RobotsOrLiftouts > 1 And nr IsNot Nothing Then
                AddFlagsConfiguration(xe.ParentNode.ParentNode, n, FlagsName, Description)
            End If
            LoadingDocument = False
        Else
            Select Case dn.Name
                Case "R"                                'Find the procedure name
                    ' A T of "Prc" marks a procedure. Its name is kept as a description node under
                    ' the sibling PrcNames element, keyed by the procedure's X.
                    If xel.GetAttribute("T") = "Prc" Then
                        Dim GoToDescription As Boolean
                        Dim nd As TreeNode = NodePerXML(xe.ParentNode.SelectSingleNode("PrcNames"))
                        Dim PrcDescNode = GetOrAddDescriptionNode(nd, xel.GetAttribute("X"), GoToDescription)
                        ' If the user accepts a description, it is copied into C of the
                        ' procedure's first instruction. Otherwise the whole new procedure is
                        ' removed.
                        If GetAndSetDescription(PrcDescNode, "") Then
                            Dim ie As XmlElement = DirectCast(nr.FirstNode.Tag, clsNodeInfo).XMLelement
                            ie.SetAttribute("C", DirectCast(PrcDescNode.Tag, clsNodeInfo).XMLelement.GetAttribute("D"))
                            ' GoToDescription is set by GetOrAddDescriptionNode, apparently when
                            ' it created the description node. In that case the new description
                            ' also gets its own undo entry.
                            If GoToDescription Then
                                AdderTransaction(XMLPerNode(PrcDescNode), "")
                            End If
                        Else
                            RemoveNodeAndChildren(nr)
                            nr = Nothing
                        End If
                    Else                                'This must be a subroutine call
                        ' Subroutines need a comment on their first instruction. If Comment
                        ' returns False, the subroutine is discarded.
                        If Not Comment(nr.FirstNode) Then
                            RemoveNodeAndChildren(nr)
                            nr = Nothing
                        End If
                    End If
                Case "Robot", "Liftout"
                    If dn.Name = "Robot" Then
                        ' A new robot takes the type last used, read from the application settings
                        ' (default "RN30"). Its Grip is the second entry of RobotGrips for that
                        ' type.
                        Dim RobotType As String = GetSetting("TR2008", "LastUsed", "Robot Type", "RN30")
                        xel.SetAttribute("T", RobotType)                        'Last Used
                        RobotType = RobotGrips(RobotType)(1).ToString
                        xel.SetAttribute("Grip", RobotType)
                    End If
                    ' Every robot and liftout is renumbered after an insertion, and the project
                    ' attributes are refreshed to match.
                    RenumberRobotsAndLiftouts(Nothing)
                    UpdateProjectAttributes()
            End Select
        End If
        If nr IsNot Nothing Then
            ValidateXMLnode(DirectCast(nr.Tag, clsNodeInfo).XMLelement)
            Select Case xel.Name
                Case "D", "R"
                    If xe.Name <> "Flags" Then
                        ' ChangeIndex may replace the node, for example when it is re-positioned
                        ' by index. The returned node and its element are used from then on.
                        Dim r As TreeNode = ChangeIndex(nr)
                        If r IsNot Nothing Then
                            nr = r
                            xel = XMLPerNode(nr)
                        End If
                        ' New entries under an element whose name starts with "Coordinate" also
                        ' get a matching instruction in system program 66.
                        If Strings.Left(xe.Name, "Coordinate".Length) = "Coordinate" Then AffectPrg66(xel)
                    End If
            End Select
            RefreshCaptions(nr, False)
            ' Selecting can fail when the node is not visible, so the error is ignored.
            Try
                tvwBox.SelectedNode = nr
            Catch ex As Exception   'no visible node when edit before first node in procedure
            End Try
            ' The undo entry is recorded for the final node, and the node dictionary is rebuilt
            ' because nodes may have been added or replaced.
            AdderTransaction(XMLPerNode(nr), "")
            MakeTreeNodeDictionary(tvwBox)
        End If
        LoadingDocument = False
        Return nr
    End Function

    Private Sub AffectPrg66(ByVal xe As XmlElement)
        Try
            Dim Side As String = Strings.Right(xe.ParentNode.Name, 1)
            Dim xet As XmlElement = xe.ParentNode.ParentNode
            Dim xit As XmlNode = xet.SelectSingleNode("descendant::Programs/R[@X='66']")
            If xit IsNot Nothing Then
                'The system Program66 exists --> has to be updated
                xet = xit
                xit = Nothing
                xit = xet.SelectSingleNode("I[@A='" & Side & xe.GetAttribute("X") & "']")
                If xit Is Nothing Then
                    Dim dn As XSDNode = GetXSDnode(NodePerXML(xet).Nodes(0))
                    Dim nt As TreeNode = NodePerXML(xet)
                    Dim n0 As TreeNode = nt.LastNode
                    'Create the node manually
                    Dim xec As XmlElement = gDoc.CreateElement("I")
                    xec.SetAttribute("A", Side & xe.GetAttribute("X"))
                    xec.SetAttribute("C", xe.GetAttribute("D"))
                    'Insert before the last Instruction node
                    xec = xet.InsertBefore(xec, xet.LastChild)
                    ValidateXMLnode(xet)
                    'Load it to the tree
                    Dim nc As TreeNode = LoadNodeAt(xec, nt, n0)
                    'Refresh the dictionary
                    MakeTreeNodeDictionary(tvwBox)
                End If
            End If
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the caption of n and of every node below it, recursively. Each level calls
    ''' BeginUpdate and EndUpdate in pairs on the tree chosen by Imp.
    ''' </summary>
    Private Sub RefreshCaptions(ByVal n As TreeNode, Optional ByVal Imp As Boolean = False)
        If n Is Nothing Then Exit Sub
        If Imp Then tvwImp.BeginUpdate() Else tvwBox.BeginUpdate()
        RenameNode(n, GetNodeCaption(n, Nothing, Nothing), True)
        For Each nc As TreeNode In n.Nodes
            RefreshCaptions(nc, Imp)
        Next
        If Imp Then tvwImp.EndUpdate() Else tvwBox.EndUpdate()
    End Sub

    Private Sub RefreshNodeIcons(ByVal Imp As Boolean)
        If gDoc Is Nothing Then Exit Sub
        tvwBox.BeginUpdate()
        Dim root As XmlElement
        If Imp Then
            root = iDoc.DocumentElement
        Else
            root = gDoc.DocumentElement
        End If
        Dim xn As TreeNode
        For Each xe As XmlNode In root.SelectNodes("descendant::I")
            xn = Nothing
            Dim xmlRef As XmlElement = xe
            If Imp Then
                xn = ImpNodePerXML(xmlRef)
            Else
                xn = NodePerXML(xmlRef)
            End If
            SetInstructionIcon(xn)
        Next
        tvwBox.EndUpdate()
    End Sub

    ''' <summary>
    ''' Menu handler. It toggles the comment state of the selected node.
    ''' </summary>
    Private Sub ToggleCommented(ByVal sender As Object, ByVal e As System.EventArgs)
        If gLocked Then Exit Sub
        Dim n As TreeNode = tvwBox.SelectedNode
        If n Is Nothing Then Exit Sub
        ToggleCommented(n)
    End Sub

    ''' <summary>
    ''' Only instructions can be commented. The first and last instructions of a block and any
    ''' instruction whose A starts with "§" are refused with a beep.
    ''' </summary>
    Private Sub ToggleCommented(ByVal n As TreeNode)
        If gLocked Then Exit Sub
        If n Is Nothing Then Exit Sub
        Dim xel As XmlElement = DirectCast(n.Tag, clsNodeInfo).XMLelement
        If xel Is Nothing Then Exit Sub
        If xel.Name <> "I" Then Exit Sub
        If (n Is n.Parent.FirstNode) OrElse (n Is n.Parent.LastNode) OrElse (Strings.Left(xel.GetAttribute("A"), 1) = "§") Then Beep() : Exit Sub
        ' Any Commented value other than "1", including a missing attribute, becomes "1".
        If xel.GetAttribute("Commented") = "1" Then
            xel.SetAttribute("Commented", "0")
        Else
            xel.SetAttribute("Commented", "1")
        End If
        n.Text = GetNodeCaption(n, Nothing, Nothing)
    End Sub

    Private Sub EditInstruction(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not gLocked Then Edit()
    End Sub

    Private Sub tvwBox_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwBox.NodeMouseDoubleClick
        If Not gLocked Then Edit()
    End Sub

    ''' <summary>
    ''' Edits the selected node. For an instruction it opens frmEdit, then handles cancel,
    ''' renumbering, creation of a called block and undo entries. For a D element it edits the
    ''' description.
    ''' </summary>
    Private Sub Edit()
        If gLocked Then Exit Sub
        Dim n As TreeNode = tvwBox.SelectedNode
        If n Is Nothing Then Exit Sub
        Dim xe As XmlElement = DirectCast(n.Tag, clsNodeInfo).XMLelement
        If xe Is Nothing Then Exit Sub
        If xe.Name = "I" Then
            ' The first and last instructions of a block are fixed and cannot be edited.
            If (n Is n.Parent.FirstNode) OrElse (n Is n.Parent.LastNode) Then Beep() : Exit Sub
            If xe.GetAttribute("Commented") = "1" Then
                Dim s As String = gTR("Uncomment instruction for editing?")
                If MsgBox(s, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then _
                    Exit Sub
                ToggleCommented(n)
            End If
            ' The old A and C values are kept so that a cancel can restore them and so that undo
            ' entries can record them.
            Dim oldvalue = xe.GetAttribute("A")
            Dim olddesc = xe.GetAttribute("C")
            LoadingDocument = True
            'Don't create a brand new form as this takes several seconds @ program start, just dispose and redim
            frmEdit.Dispose()
            frmEdit.XmlElement = xe
            ' An instruction whose A still equals the translated "NewInstruction" text was just
            ' inserted and has not yet been defined.
            Dim IsAddingInstruction As Boolean = (xe.GetAttribute("A") = gTR("NewInstruction"))
            frmEdit.ShowDialog()
            Select Case xe.GetAttribute("A")
                ' The editor leaves A at the placeholder or sets "Cancel" when nothing was
                ' accepted. A new instruction is then deleted, and an existing one gets its old
                ' values back.
                Case gTR("NewInstruction"), "Cancel"
                    If IsAddingInstruction Then
                        Dim nn As TreeNode = n.NextNode
                        RemoveNodeAndChildren(n)
                        tvwBox.SelectedNode = nn
                    Else
                        xe.SetAttribute("A", oldvalue)
                        xe.SetAttribute("C", olddesc)
                    End If
                Case Else
                    RenameNode(n, GetNodeCaption(n, Nothing, Nothing), True)
                    If IsAddingInstruction Then
                        ' Renumbering replaces the tree node, so n is looked up again from its
                        ' element.
                        RenumberInstructions(n)
                        n = NodePerXML(xe) 'This node was replaced
                    End If
                    If IsAddingInstruction Then tvwBox.SelectedNode = n.NextNode
                    If IsAddingInstruction Then SetInstructionIcon(n)
                    'After edit P21 with a parameter, check if Sub exists, if not create
                    Dim a As String = xe.GetAttribute("A")
                    ' The first letter of A picks the call kind, and c becomes the target block's
                    ' prefix. For example, "P12" gives InStr("CPs", "P") = 2, so c is "=" (a
                    ' procedure), and the target looked for is "=12".
                    Dim r As String = Strings.Left(a, 1)
                    Dim c As String = ""
                    If InStr("CPsHK", r) > 0 Then
                        'Only JUMP and CALL have subroutines
                        If InStr("HK", r) > 0 Then
                            'HOME and GO have hardcoded subroutines
                            If Strings.Right(a, 3) = "c00" Then GoTo HardcodedSub
                            c = Mid("<=?", InStr("cPS", Mid(a, 4, 1)), 1)
                        Else
                            c = Mid("<=?", InStr("CPs", r), 1)
                        End If
                        ' The last two characters of A give the number of the called block.
                        Dim snr As String = Strings.Right(xe.GetAttribute("A"), 2)
                        Dim Rn As TreeNode = GetParentRobot(n)
                        If Rn IsNot Nothing Then
                            Dim xeR As XmlElement = DirectCast(Rn.Tag, clsNodeInfo).XMLelement
                            ' The search covers the whole robot, so a matching block in any
                            ' section counts as present.
                            Dim xs As XmlNode = xeR.SelectSingleNode("descendant::I[@A='" & c & snr & "']")
                            If xs Is Nothing Then
                                Dim Missing As String = gTR("Block needed in call") & ": '"
                                Missing &= DecodeEncodeInstruction(xe.GetAttribute("A"), True, False) & "'" & vbCrLf & vbCrLf
                                Missing &= gTR("Do you want to create now?") & " " & DecodeEncodeInstruction(c & snr, True, False)
                                If MsgBox(Missing, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    Dim target As String
                                    Select Case c
                                        Case "<" : target = "Subroutines"
                                        Case "=" : target = "Procedures"
                                        Case "?" : target = "Reserved_Subroutines"
                                    End Select
                                    xs = xeR.Item(target)
                                    If xs IsNot Nothing Then
                                        Dim xed As XmlElement = xs                          'The Procedures element in XML
                                        Dim nd As TreeNode = NodePerXML(xed)                'The Procedures element in Tree
                                        ' The new block's type is the first child type allowed
                                        ' under the target container, and snr is passed as its
                                        ' number.
                                        Dim dn As XSDNode = GetXSDnode(nd)                  'The XSDnode of a child procedure
                                        Dim xep As XmlElement = CreateAndAddNode(dn.Children(0), xed, nd, snr)
                                        Dim np As TreeNode = NodePerXML(xep)
                                        'The Child Procedure Description
                                        Dim xei As XmlElement = Nothing
                                        If np IsNot Nothing Then
                                            Dim d As String = xe.GetAttribute("C")
                                            ' Periods are removed before deciding whether the
                                            ' instruction already has a usable comment.
                                            d = Replace(d, ".", "").Trim
                                            If d.Length = 0 Then
                                                ' With no usable comment, the user is asked for one.
                                                ' For a procedure this is the PrcNames description,
                                                ' copied into C of its first instruction; for a
                                                ' subroutine it is the comment of its first
                                                ' instruction.
                                                If c = "=" Then
                                                    'This tricks GetAndSetDescription into opening a new Description window
                                                    Dim PrcDescNode = GetOrAddDescriptionNode(NodePerXML(xeR.Item("PrcNames")), snr, False)
                                                    GetAndSetDescription(PrcDescNode, "")
                                                    xei = DirectCast(np.FirstNode.Tag, clsNodeInfo).XMLelement
                                                    xei.SetAttribute("C", DirectCast(PrcDescNode.Tag, clsNodeInfo).XMLelement.GetAttribute("D"))
                                                Else
                                                    Comment(np.FirstNode)
                                                    d = DirectCast(np.FirstNode.Tag, clsNodeInfo).XMLelement.GetAttribute("C")
                                                End If
                                                xe.SetAttribute("C", d)
                                            Else
                                                'If the comment of the input instruction is not empty and we ask for a procedure
                                                'then we also use it for the description, to be consistent
                                                If c = "=" Then
                                                    Dim PrcDescNode = GetOrAddDescriptionNode(NodePerXML(xeR.Item("PrcNames")), snr, False)
                                                    DirectCast(PrcDescNode.Tag, clsNodeInfo).XMLelement.SetAttribute("D", d)
                                                    RefreshCaptions(PrcDescNode, False)
                                                End If
                                                DirectCast(np.FirstNode.Tag, clsNodeInfo).XMLelement.SetAttribute("C", d)
                                            End If
                                            ValidateXMLnode(DirectCast(np.Tag, clsNodeInfo).XMLelement)
                                            RefreshCaptions(n, False)
                                            RefreshCaptions(np, False)
                                            ' The last node of the new block is selected and the
                                            ' block is expanded, so the user can continue there.
                                            tvwBox.SelectedNode = np.Nodes(np.Nodes.Count - 1)
                                            np.Expand()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
HardcodedSub:
            End Select
            LoadingDocument = False
            ' The node may have been removed above, so undo entries are recorded only while it is
            ' still in a tree.
            If n IsNot Nothing AndAlso n.TreeView IsNot Nothing Then
                If IsAddingInstruction Then
                    Try
                        AdderTransaction(xe, "")
                    Catch ex As Exception
                        If Not gExec Then MsgBox(ex.Message)
                    End Try
                Else
                    Try
                        Dim at As XmlAttribute = Nothing
                        ' Each changed attribute gets its own change entry with its old and new
                        ' values. The loop finds the XmlAttribute object to pass along.
                        If oldvalue <> xe.GetAttribute("A") Then
                            For Each at In xe.Attributes
                                If at.Name = "A" Then Exit For
                            Next
                            ChangeTransaction(xe, n, at, oldvalue, xe.GetAttribute("A"))
                        End If
                        If olddesc <> xe.GetAttribute("C") Then
                            For Each at In xe.Attributes
                                If at.Name = "C" Then Exit For
                            Next
                            ChangeTransaction(xe, n, at, olddesc, xe.GetAttribute("C"))
                        End If
                    Catch ex As Exception
                        If Not gExec Then MsgBox(ex.Message)
                    End Try
                End If
            End If
        ElseIf xe.Name = "D" Then
            ' Description elements are edited through the description dialog instead of frmEdit.
            GetAndSetDescription(n, "")
        End If
    End Sub


#End Region

End Class
