' Handles the drag-and-drop rules, multi-selection icons, the import pane used for file
' comparison, and the note and reminder marks on the main tree. Each TreeNode's Tag holds a
' clsNodeInfo that links it to an XmlElement, and the lookup tables NodePerXML and XMLperNode map
' between the two in both directions. Note and reminder state lives in the XML as "Note" and
' "Reminder" attributes. SetNodeStyle turns that state into background colours and carries
' highlighting up to every ancestor. ToggleView loads or discards the import document;
' CompareFiles then clears the colours on both trees before calling Compare.
Imports System.Xml

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" _
        (ByVal hwnd As Integer, ByVal wMsg As Integer, _
         ByVal wParam As Integer, ByRef lParam As Object) As Integer

    ''' <summary>
    ''' Decides whether source s may be dropped on target tg, with rules chosen by the source's XML
    ''' element name. Replacer is set True for the cases that replace one robot's section with
    ''' another's. It stays True even when Ask shows a confirmation and the user answers No.
    ''' </summary>
    Private Function IsDropAllowed(ByVal s As TreeNode, ByVal tg As TreeNode, ByVal KeyState As Integer, ByRef Replacer As Boolean, Optional ByVal Ask As Boolean = False) As Boolean

        If gLocked Then Return False

        ' A node may not be dropped on itself, unless it is the node held in the clipboard (a
        ' paste).
        If Not s Is NodeInClipBoard Then
            If s Is tg Then Return False
        End If
        '----- get nodes from source, target and their parents
        If s.Parent Is Nothing Then Return False
        Dim nP As TreeNode = tg.Parent
        If nP Is Nothing Then Return False
        Dim nxP As XmlElement = CType(nP.Tag, clsNodeInfo).XMLelement 'XML parent
        If nxP.Name = "Project" Then Return False
        Dim ns As XmlElement = CType(s.Tag, clsNodeInfo).XMLelement 'XML source
        Dim txs As XmlElement = CType(s.Parent.Tag, clsNodeInfo).XMLelement 'XML source parent
        Dim tnR As TreeNode = GetParentRobot(s) 'containing robot of the source
        Dim nR As TreeNode = GetParentRobot(nP) 'containing robot of the target
        Dim tnL As XmlElement = Nothing 'XML of the containing robot of the source
        Dim nL As XmlElement = Nothing 'XML of the containing robot of the target
        If Not tnR Is Nothing Then tnL = CType(tnR.Tag, clsNodeInfo).XMLelement
        If Not nR Is Nothing Then nL = CType(nR.Tag, clsNodeInfo).XMLelement
        Dim nxt As XmlElement = CType(tg.Tag, clsNodeInfo).XMLelement 'XML target
        Dim s1 As String = ""
        Dim ReturnValue As Boolean = False
        ' The confirmation text is built only when both source and target lie inside a robot,
        ' since it names both robots.
        If Not (nR Is Nothing Or tnR Is Nothing) Then
            s1 = gTR("Replace") & " " & gTR(ns.Name) & vbCrLf & tnR.Text & " => " & nR.Text & " ?"
        End If
        Select Case ns.Name
            Case "I"
                ' An instruction may only land inside an "R" element. The source may not be the
                ' first or last child of its parent. The target may not be a first child unless
                ' bit 32 of KeyState is set.
                If nxP.Name = "R" Then
                    If Not (s Is s.Parent.FirstNode Or s Is s.Parent.LastNode) Then
                        If KeyState And 32 Then
                            ReturnValue = True
                        Else
                            If Not tg Is tg.Parent.FirstNode Then ReturnValue = True
                        End If
                    End If
                End If
            Case "R"
                If IsBothAncestorsRobotOrLiftout(ns, nxP) Then
                    Dim s9 As String = "Programs|Subroutines|Indirect_Call_Subroutines|Procedures|Reserved_Subroutines"
                    ' The target must be an "R" or a routine container. InStr matches any
                    ' substring of s9, so a name contained in a longer entry also passes.
                    ReturnValue = CType(tg.Tag, clsNodeInfo).XMLelement.Name = "R" Or InStr(s9, nxt.Name) > 0
                    If ReturnValue Then
                        ' The capacity check uses the container's XSD Max. When the target is an
                        ' "R", its parent is the container, so the drop is counted against the
                        ' siblings. Example: Max 3 with 2 existing children gives 2 < 3, so the
                        ' drop is allowed; with 3 children it is refused. Reassigning tg is local,
                        ' because it is passed ByVal.
                        Dim xsdS As XSDNode = GetXSDnode(tg)
                        If Not xsdS.Name = "R" Then xsdS = xsdS.Children(0)
                        If nxt.Name = "R" Then tg = tg.Parent
                        ReturnValue = tg.Nodes.Count < xsdS.Max
                    End If
                End If
            Case "D"
                'check if both are XML elements in list
                ReturnValue = txs.Name = nxP.Name And Not txs Is nxP
                If Not ReturnValue Then ReturnValue = txs.Name = nxt.Name And Not txs Is nxt
            Case "Robot", "Liftout"
                'source Robot or Liftout must fall on Machine
                ReturnValue = nxP.Name = "Machine" And nxt.Name = ns.Name
            Case "Descriptions", "Messages", "PrcNames", "CoordinatesX", "CoordinatesY"
                'source and target must lie in different robots of the same type
                'and the target parent must be one level above the source
                If Not (nR Is Nothing Or tnR Is Nothing) AndAlso Not nR Is tnR AndAlso nL.Name = tnL.Name Then
                    If nP.Level = s.Level - 1 Then
                        Replacer = True
                        If Ask Then ReturnValue = MsgBox(s1, vbQuestion Or vbYesNo) = vbYes Else ReturnValue = True
                    End If
                End If
            Case "D"
                'destination variable must fall on its section
                If InStr(" Outputs Inputs Flags Cells Timers Cases Auxiliaries Numbers", " " & txs.Name & " ") > 0 Then ReturnValue = nxP.Name = txs.Name
            Case Else
                ' Underscores are turned into spaces before the lookup, so
                ' "Indirect_Call_Subroutines" is looked up as "Indirect Call Subroutines".
                If RoutinesContainerToThreeLetterName.ContainsKey(Replace(ns.Name, "_", " ")) Then
                    If Not (nR Is Nothing Or tnR Is Nothing) AndAlso Not nR Is tnR AndAlso nL.Name = tnL.Name Then
                        If nP.Level = s.Level - 1 Then
                            Replacer = True
                            If Ask Then ReturnValue = MsgBox(s1, vbQuestion Or vbYesNo) = vbYes Else ReturnValue = True
                        End If
                    End If
                Else
                    'destination must be of same XML type
                    If txs.Name = "Descriptions" Then
                        If nxP.Name = "Descriptions" AndAlso Not nR Is tnR AndAlso nL.Name = tnL.Name Then
                            Replacer = True
                            If Ask Then ReturnValue = MsgBox(s1, vbQuestion Or vbYesNo) = vbYes Else ReturnValue = True
                        End If
                    End If
                End If
        End Select
        Return ReturnValue
    End Function

    Private Sub ScrollControl(ByRef objControl As System.Windows.Forms.Control, ByRef intDirection As Integer)
        ' Sends message &H115 to the control's window, with intDirection as wParam.
        SendMessage(objControl.Handle.ToInt32(), &H115, intDirection, VariantType.Null)
    End Sub

    ''' <summary>
    ''' Collects the work-tree nodes of every "I" element whose icon is "multiple", in document
    ''' order. Each element must have an entry in NodePerXML.
    ''' </summary>
    Private Function GetMultipleSelections() As List(Of TreeNode)
        Dim tnx As XmlElement, tn As TreeNode
        Dim ns As New List(Of TreeNode)
        For Each tnx In gDoc.GetElementsByTagName("I")
            tn = NodePerXML.Item(tnx)
            If tn.ImageKey = "multiple" Then ns.Add(tn)
        Next
        Return ns
    End Function
    ''' <summary>
    ''' Same as GetMultipleSelections, but for the import document iDoc and its own lookup table.
    ''' </summary>
    Private Function GetMultipleSelectionsImport() As List(Of TreeNode)
        Dim tnx As XmlElement, tn As TreeNode
        Dim ns As New List(Of TreeNode)
        For Each tnx In iDoc.GetElementsByTagName("I")
            tn = ImpNodePerXML.Item(tnx)
            If tn.ImageKey = "multiple" Then ns.Add(tn)
        Next
        Return ns
    End Function
    ''' <summary>
    ''' Restores the normal icon on each multi-selected instruction. An element whose "A" attribute
    ''' is "§" gets the transparent icon. The others get "line" when line numbers are shown, or
    ''' their own instruction icon otherwise.
    ''' </summary>
    Private Sub RemoveMultipleSelections()
        For Each n As TreeNode In GetMultipleSelections
            If XMLperNode.Item(n).GetAttribute("A") = "§" Then
                n.ImageKey = "transparent"
                n.SelectedImageKey = "transparent"
            Else
                Dim s As String = "line"
                If Not mnuShowLineNumbers.Checked Then s = GetInstructionIcon(n)
                n.ImageKey = s
                n.SelectedImageKey = s
            End If
        Next
    End Sub
    ''' <summary>
    ''' Import-tree counterpart of RemoveMultipleSelections, using XMLperImpNode.
    ''' </summary>
    Private Sub RemoveMultipleSelectionsImport()
        For Each n As TreeNode In GetMultipleSelectionsImport()
            If XMLperImpNode.Item(n).GetAttribute("A") = "§" Then
                n.ImageKey = "transparent"
                n.SelectedImageKey = "transparent"
            Else
                Dim s As String = "line"
                If Not mnuShowLineNumbers.Checked Then s = GetInstructionIcon(n)
                n.ImageKey = s
                n.SelectedImageKey = s
            End If
        Next
    End Sub

    Private Sub mnuImportFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuImportFile.Click
        ' The menu item and the toolbar button share one checked flag, so either one toggles the
        ' import pane.
        mnuImportFile.Checked = Not mnuImportFile.Checked
        ToggleView()
    End Sub
    Private Sub cmdImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdImport.Click
        mnuImportFile.Checked = Not mnuImportFile.Checked
        ToggleView()
    End Sub

    Private Sub cmdCompare_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCompare.Click
        CompareFiles()
    End Sub
    Private Sub mnuCompare_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCompare.Click
        CompareFiles()
    End Sub

    Private Sub CompareFiles()
        ' Comparison needs both the import pane and a loaded work document. Both trees are assumed
        ' to have a root node.
        If tvwImp.Visible AndAlso Not gDoc Is Nothing Then
            Cursor.Current = Cursors.WaitCursor
            Dim NodeInWorkAreaSelected As TreeNode = tvwBox.SelectedNode
            Dim NodeInImportAreaSelected As TreeNode = tvwImp.SelectedNode
            ' While gExec is set, both trees are hidden during the recolouring and the compare,
            ' and are shown again afterwards.
            If gExec Then
                tvwBox.Visible = False
                tvwImp.Visible = False
            End If
            Dim fo As New System.Drawing.Font(tvwBox.Font, FontStyle.Regular)
            ClearColors(tvwBox.Nodes(0), fo)
            ClearColors(tvwImp.Nodes(0), fo)
            Compare()
            tvwBox.Visible = True
            tvwImp.Visible = True
            ' The previous selections are scrolled back into view, falling back to the roots if
            ' nothing was selected.
            If NodeInWorkAreaSelected Is Nothing Then NodeInWorkAreaSelected = tvwBox.Nodes(0)
            If NodeInImportAreaSelected Is Nothing Then NodeInImportAreaSelected = tvwImp.Nodes(0)
            NodeInWorkAreaSelected.EnsureVisible()
            NodeInImportAreaSelected.EnsureVisible()
            Me.Refresh()
            Cursor.Current = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Recursively resets the compare status, the black-on-white colours and the regular font on n
    ''' and all its descendants, so Compare starts from a neutral tree.
    ''' </summary>
    Private Sub ClearColors(ByVal n As TreeNode, ByVal f As Drawing.Font)
        CType(n.Tag, clsNodeInfo).ClearCompareStatus()
        n.ForeColor = Color.Black
        n.BackColor = Color.White
        n.NodeFont = f
        For Each tn2 As TreeNode In n.Nodes
            ClearColors(tn2, f)
        Next
    End Sub

    Private Sub ToggleView()
        ' Showing the pane asks for a file. If the path is empty, the flag is unchecked and
        ' ToggleView runs again to take the hide branch.
        Dim ShowImportArea As Boolean = mnuImportFile.Checked
        tvwImp.Visible = ShowImportArea
        txtBox.Visible = Not ShowImportArea
        If ShowImportArea Then
            Dim fp As String = GetFileToOpen()
            If fp.Length = 0 Then
                mnuImportFile.Checked = False
                ToggleView()
                Exit Sub
            End If
            lblImpPath.Visible = ShowImportArea
            lblMachPath.Visible = ShowImportArea
            OpenFile(fp, tvwImp)
            lblImpPath.Text = fp
        Else
            ' Hiding the pane drops the import tree and iDoc, restores the window title, and
            ' clears the compare colours. It then reapplies the note and reminder colours, which
            ' ClearColors also wiped.
            lblImpPath.Visible = ShowImportArea
            lblMachPath.Visible = ShowImportArea
            Me.Text = CurrentPath()
            tvwImp.Nodes.Clear()
            iDoc = Nothing
            tvwImp.Tag = ""
            If tvwBox.Nodes.Count > 0 Then
                ClearColors(tvwBox.Nodes(0), New System.Drawing.Font(tvwBox.Font, FontStyle.Regular))
                RefreshNodeStyles()
            End If
            ClearCompareStatus()
        End If
    End Sub

    Private Sub mnuNotesAndReminders_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNotesAndReminders.Click
        Cursor.Current = Cursors.WaitCursor
        ' Collapsing the whole tree first means only the marked nodes end up revealed.
        With tvwBox.Nodes(0)
            .Collapse(False)
            .Expand()
        End With
        Cursor.Current = Cursors.Default
        mNotesAndReminders(tvwBox.Nodes(0))
    End Sub
    ''' <summary>
    ''' Calls EnsureVisible on each node with a non-empty Note or with Reminder "1", which expands
    ''' its ancestors. An exception is caught inside the call where it occurs, so only that node's
    ''' subtree is skipped and its siblings are still visited.
    ''' </summary>
    Private Sub mNotesAndReminders(ByVal n As TreeNode)
        Try
            Dim tnx As XmlElement = XMLperNode(n)
            If tnx.GetAttribute("Note").Length > 0 Or tnx.GetAttribute("Reminder") = "1" Then n.EnsureVisible()
            For Each tn2 As TreeNode In n.Nodes
                mNotesAndReminders(tn2)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Collects the marked nodes first (resetting every font along the way), then styles them.
    ''' SetNodeStyle also restyles each ancestor.
    ''' </summary>
    Public Sub RefreshNodeStyles()
        If tvwBox.Nodes.Count = 0 Then Exit Sub
        Dim l As New List(Of TreeNode)
        mFindNodesWithStyle(tvwBox.Nodes(0), l)
        For Each n As TreeNode In l
            SetNodeStyle(n)
        Next
    End Sub
    Private Sub mFindNodesWithStyle(ByVal n As TreeNode, ByVal nl As List(Of TreeNode))
        Dim tnx As XmlElement = CType(n.Tag, clsNodeInfo).XMLelement
        ' Reminder is tested before Note. A node whose Reminder is "0" is therefore not collected,
        ' even when it has a note.
        If tnx.HasAttribute("Reminder") Then
            If Not tnx.GetAttribute("Reminder") = "0" Then
                nl.Add(n)
            End If
        ElseIf tnx.HasAttribute("Note") Then
            If tnx.GetAttribute("Note").Length > 0 Then
                nl.Add(n)
            End If
        End If
        n.NodeFont = New System.Drawing.Font(tvwBox.Font, FontStyle.Regular)
        For Each tn2 As TreeNode In n.Nodes
            mFindNodesWithStyle(tn2, nl)
        Next
    End Sub
    ''' <summary>
    ''' Colours: note plus reminder is LightGreen, note only is Cyan, reminder only is Yellow, and
    ''' an unmarked node with a highlighted child is Beige. Multi-selected nodes also get blue text.
    ''' </summary>
    Public Sub SetNodeStyle(ByVal n As TreeNode)
        Dim nI As clsNodeInfo = CType(n.Tag, clsNodeInfo)
        If nI.SelectedAsMultiple Then n.ForeColor = Color.Blue
        Dim tnx As XmlElement = nI.XMLelement
        Dim r As Boolean = tnx.HasAttribute("Reminder") AndAlso Not tnx.GetAttribute("Reminder") = "0"
        If tnx.GetAttribute("Note").Length > 0 Then
            If r Then
                n.BackColor = Color.LightGreen
            Else
                n.BackColor = Color.Cyan
            End If
        ElseIf r Then
            n.BackColor = Color.Yellow
        ElseIf AnyChildrenNonWhiteBackground(n) Then
            n.BackColor = Color.Beige
        Else
            n.BackColor = Color.White
        End If
        ' White and a colour whose name is "0" both count as no highlight.
        If n.BackColor = Color.White OrElse n.BackColor.Name = "0" Then
            If AnyChildrenNonWhiteBackground(n) Then n.BackColor = Color.Beige
        End If
        ' Each ancestor is restyled in turn, so a change deep in the tree updates the Beige
        ' marking up to the root.
        While Not (n.Parent Is Nothing)
            n = n.Parent
            SetNodeStyle(n)
        End While
    End Sub
    ''' <summary>
    ''' True as soon as one child has a real background. With no such child, the function returns
    ''' the Boolean default, False.
    ''' </summary>
    Private Function AnyChildrenNonWhiteBackground(ByVal n As TreeNode) As Boolean
        For Each tn2 As TreeNode In n.Nodes
            If Not (tn2.BackColor = Color.White OrElse tn2.BackColor.Name = "0") Then Return True
        Next
    End Function

    ''' <summary>
    ''' When a node expands, any child still coloured Magenta has its normal style reapplied.
    ''' </summary>
    Private Sub tvwBox_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBox.AfterExpand
        Dim n As TreeNode = e.Node
        For Each tn2 As TreeNode In n.Nodes
            If tn2.BackColor = Color.Magenta Then SetNodeStyle(tn2)
        Next
    End Sub

    Private Sub Expand_Reminders(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExpandReminders.Click
        If tvwBox.Nodes.Count = 0 Then Exit Sub
        ' Selecting each match in turn expands the path to it. The last match in depth-first order
        ' ends up selected.
        ItemExpand(tvwBox.Nodes(0), "Reminder")
    End Sub
    Private Sub Expand_Notes(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExpandNotes.Click
        If tvwBox.Nodes.Count = 0 Then Exit Sub
        ItemExpand(tvwBox.Nodes(0), "Note")
    End Sub

    Private Sub Remove_Reminders(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRemoveReminders.Click
        If tvwBox.Nodes.Count = 0 Then Exit Sub
        Dim msg As String, s As String = mnuRemoveReminders.Text
        msg = ""
        ' Spanish questions need an opening "¿", so it is prefixed to the menu text.
        If CurrentLanguage = "Español" Then msg = "¿"
        msg = msg & s & "?"
        ' The default button is No, so pressing Enter does not delete anything.
        If MsgBox(msg, vbQuestion Or vbYesNo Or vbDefaultButton2, s) = vbYes Then
            ItemClear(tvwBox.Nodes(0), "Reminder")
            EnableControls()
        End If
    End Sub
    Private Sub Remove_Notes(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRemoveNotes.Click
        If tvwBox.Nodes.Count = 0 Then Exit Sub
        Dim msg As String, s As String = mnuRemoveNotes.Text
        msg = ""
        If CurrentLanguage = "Español" Then msg = "¿"
        msg = msg & s & "?"
        If MsgBox(msg, vbQuestion Or vbYesNo Or vbDefaultButton2, s) = vbYes Then
            ItemClear(tvwBox.Nodes(0), "Note")
            EnableControls()
        End If
    End Sub
    ''' <summary>
    ''' Removes attribute t from every element in the subtree, restyling only the nodes that had it.
    ''' </summary>
    Private Sub ItemClear(ByVal n As TreeNode, ByVal t As String)
        Dim tnx As XmlElement = CType(n.Tag, clsNodeInfo).XMLelement
        If tnx.HasAttribute(t) Then
            tnx.RemoveAttribute(t)
            SetNodeStyle(n)
        End If
        For Each tn As TreeNode In n.Nodes
            ItemClear(tn, t)
        Next
    End Sub

    ''' <summary>
    ''' A reminder counts only when its value is "1"; a note counts when it is non-empty.
    ''' </summary>
    Private Sub ItemExpand(ByVal n As TreeNode, ByVal t As String)
        Dim tnx As XmlElement = CType(n.Tag, clsNodeInfo).XMLelement
        If t = "Reminder" Then
            If tnx.GetAttribute(t) = "1" Then
                tvwBox.SelectedNode = n
            End If
        Else
            If tnx.GetAttribute(t).Length > 0 Then
                tvwBox.SelectedNode = n
            End If
        End If
        For Each tn As TreeNode In n.Nodes
            ItemExpand(tn, t)
        Next
    End Sub

    Private Sub Reminder(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tn As TreeNode = tvwBox.SelectedNode
        If tn Is Nothing Then Exit Sub
        Dim tnx As XmlElement = CType(tn.Tag, clsNodeInfo).XMLelement
        ' A missing attribute is treated as "0", so the first toggle sets the reminder to "1".
        If Not tnx.HasAttribute("Reminder") Then tnx.SetAttribute("Reminder", "0")
        If tnx.GetAttribute("Reminder") = "0" Then
            tnx.SetAttribute("Reminder", "1")
        Else
            tnx.SetAttribute("Reminder", "0")
        End If
        SetNodeStyle(tn)
    End Sub
    Private Sub Note(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tn As TreeNode = tvwBox.SelectedNode
        If tn Is Nothing Then Exit Sub
        Dim nI As clsNodeInfo = CType(tn.Tag, clsNodeInfo)
        Dim tnx As XmlElement = nI.XMLelement
        If Not tnx.HasAttribute("Note") Then tnx.SetAttribute("Note", "")
        Dim txtB As String = tnx.GetAttribute("Note")
        Dim cap As String = tn.Text
        Dim lbl As String = gTR("Note")
        ' Disposing the default instance makes the next access create a fresh frmInput, so no
        ' state from the previous dialog remains.
        frmInput.Dispose()
        frmInput.Text = cap
        frmInput.txtBox.Text = txtB
        frmInput.ShowDialog()
        Dim s As String = frmInput.txtBox.Text
        ' On Cancel the attribute keeps its old value, which is an empty string if it was just
        ' created above. Otherwise the trimmed text is stored.
        If Not frmInput.Cancelled Then
            s = s.Trim()
            tnx.SetAttribute("Note", s)
        End If
        SetNodeStyle(tn)
    End Sub

    Private Sub ToggleReminder(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReminder.Click
        Reminder(sender, e)
    End Sub
    Private Sub ToggleNote(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNote.Click
        Note(sender, e)
    End Sub
    Private Sub ToggleText()
        ' Only items whose runtime type is exactly ToolStripLabel follow the menu check;
        ' subclasses are matched by name and are left alone.
        For Each o As Object In ToolBar.Items
            If o.GetType.Name = "ToolStripLabel" Then
                Dim tsl As ToolStripLabel = CType(o, ToolStripLabel)
                tsl.Visible = mnuTextInToolBar.Checked
            End If
        Next
    End Sub

End Class
