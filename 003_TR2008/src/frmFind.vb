' Find-and-replace window over the instruction tree shown in frmMain.tvwBox. On load it lists the
' robot nodes under the tree root, fills a combo with instruction display templates and builds the
' result columns. Searching wraps the criteria text in a Like pattern, passes it with the selected
' robots to AllInstructionsLike, and lists each match with its TreeNode kept in the item Tag. Each
' change to the replacement text runs EnableControls, which turns that text into an ASCII mask
' through TestMask and Display_Mask and keeps it in cmdReplace.Tag. Replace then writes the mask
' into each checked node's XML "A" attribute, and Delete removes the checked nodes.
Imports System.Xml

Public Class frmFind

    ''' <summary>
    ''' Controls whose untranslated caption is copied into Tag during Load, so Translator always
    ''' translates from the original text; until Load fills it, Translator only sets the tooltips.
    ''' </summary>
    Private Translates As Collection = New Collection

    Public Sub Translator()
        ' The Tag, not the current Text, is the gTR key, so calling this again after a language
        ' change does not feed already translated text back into gTR.
        For Each D As Control In Translates
            D.Text = gTR(D.Tag.ToString)
        Next
        ToolTipStandard.SetToolTip(txtReplace, gTR("Separate a comment with ';' (semicolon)"))
        Dim msg1 As String = gTR("'#' can be used to represent any single digit")
        msg1 &= vbNewLine & gTR("'?' can be used to represent any single letter")
        msg1 &= vbNewLine & gTR("'*' can be used to represent any sequence of characters")
        ToolTipStandard.SetToolTip(txtBox, msg1)
    End Sub

    Private Sub frmFind_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub FillCombo()
        cboBox.Items.Clear()
        Dim first As String
        Dim d As String
        ' Codes starting with any of "#<>=?§" never appear in the list; every code starting with
        ' "*" adds the same "[*] ##" entry instead of its own Display.
        For Each Ins As Instruction In PUversion.Instructions.Values
            first = Strings.Left(Ins.Code, 1)
            If InStr("#<>=?§", first) = 0 Then
                If first = "*" Then
                    d = "[*] ##"
                Else
                    d = Ins.Display
                End If
                cboBox.Items.Add(d)
            End If
        Next
        ' When the tree has a selected node whose "A" attribute maps to a known instruction, that
        ' instruction becomes the initial criteria. Its "* ##" display is shown as "[*] ##" to
        ' match the list entries. txtBox is assigned last, so it ends up holding the decoded
        ' instruction text.
        If cboBox.Items.Count > 0 Then
            cboBox.SelectedItem = cboBox.Items(0)
            Dim C As TreeNode = frmMain.tvwBox.SelectedNode
            If C IsNot Nothing Then
                Dim X As XmlElement = CType(C.Tag, clsNodeInfo).XMLelement
                Dim s As String = MakeKeyFromASCII(X.GetAttribute("A"))
                If s.Length > 0 Then
                    If PUversion.Instructions.ContainsKey(s) Then
                        Dim SelIns As Instruction = PUversion.Instructions(s)
                        If SelIns IsNot Nothing Then
                            d = SelIns.Display
                            If d = "* ##" Then d = "[*] ##"
                            cboBox.Text = d
                            txtBox.Text = DecodeEncodeInstruction(X.GetAttribute("A"), True, False)
                        End If
                    End If
                End If
            End If

        End If
    End Sub

    Private Sub frmFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With an empty tree the form loads without the robot list, columns, translations or
        ' initial control states.
        If frmMain.tvwBox.Nodes.Count = 0 Then Exit Sub
        Dim s As String
        Dim N1 As TreeNode = frmMain.tvwBox.Nodes(0)
        Dim N2 As TreeNode = N1.FirstNode
        lstRobots.Items.Clear()
        ' Walks only the root's direct children and skips the "Project" node. RefreshResult later
        ' reads list index i as root child i + 1, so the list order must follow the tree with the
        ' skipped node first.
        Do While Not N2 Is Nothing
            s = CType(N2.Tag, clsNodeInfo).GetNodeType(False)
            If s <> "Project" Then
                lstRobots.Items.Add(N2.Text)
            End If
            N2 = N2.NextNode
        Loop
        Dim N As Integer
        ' All robots start selected, so a search covers every robot unless the user narrows it.
        For N = 0 To lstRobots.Items.Count - 1
            lstRobots.SelectedIndices.Add(N)
        Next
        FillCombo()

        Dim R As Rectangle
        Dim W As Integer
        With lstResult
            .HeaderStyle = ColumnHeaderStyle.Clickable
            .View = View.Details
            R = lstResult.ClientRectangle
            ' Column widths come from a third of the client width. For a 600-pixel list, W = 200
            ' gives Instruction 200, Routine 200, Robot 100 and Comment 400.
            W = R.Width \ 3
            Dim H As ColumnHeader
            H = New ColumnHeader
            H.Text = gTR("Instruction")
            .Columns.Add(H)
            H.Width = W
            H = New ColumnHeader
            H.Text = gTR("Routine")
            .Columns.Add(H)
            H.Width = W
            H = New ColumnHeader
            H.Text = gTR("Robot")
            .Columns.Add(H)
            H.Width = W \ 2
            H = New ColumnHeader
            H.Text = gTR("Comment")
            .Columns.Add(H)
            H.Width = W * 2
        End With

        ' The original captions go into Tag before Translator runs, because Translator reads its
        ' keys from Tag.
        Translates = New Collection
        Translates.Add(Me)
        Translates.Add(lblReplace)
        Translates.Add(lblCriteria)
        Translates.Add(cmdCheckAll)
        Translates.Add(cmdGoto)
        Translates.Add(cmdSearch)
        Translates.Add(cmdReplace)
        Translates.Add(cmdDelete)
        Translates.Add(chkRemove)
        Translates.Add(chkReplace)
        For Each D As Control In Translates
            D.Tag = D.Text
        Next
        Translator()
        EnableControls()
        ' Delay used after a result is selected, before focus is handed back to the main form.
        tmrFocus.Interval = 200
        cmdSearch.Focus()
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub frmMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            ' Esc closes the window and Enter runs the search.
            Case Chr(27) : Me.Close()
            Case Chr(13) : RefreshResult()
            Case Else 'nop
        End Select
    End Sub

    Private Sub cboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBox.SelectedIndexChanged
        ' Setting txtBox also fires txtBox_TextChanged, which copies the template into txtReplace.
        txtBox.Text = cboBox.Text
        EnableControls()
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        RefreshResult()
    End Sub

    Public Sub RefreshResult()
        ' M maps each selected list index, as a string, to its robot node; this is the search
        ' scope passed to AllInstructionsLike.
        If txtBox.Text.Length = 0 Then Exit Sub
        Dim M As Dictionary(Of String, TreeNode) = New Dictionary(Of String, TreeNode)
        Dim mainNode As TreeNode = frmMain.tvwBox.Nodes(0)
        Dim i As Integer
        Dim Robot As TreeNode
        For Each i In lstRobots.SelectedIndices
            Try
                Robot = mainNode.Nodes(i + 1)
                M.Add(i.ToString, Robot)
            Catch ex As Exception
                If Not gExec Then Stop
            End Try
        Next i
        ' *** HACK ***
        Dim predicate As String = "*" & txtBox.Text & "*"
        ' A length of 26 means 24 characters of criteria, the two-digit-duty form. For example,
        ' "PWM Out 03 DutyCycle 50%" becomes "*PWM Out 03 DutyCycle #50%*", so a stored
        ' three-digit duty ending in 50 also matches.
        If Strings.Left(predicate, 4) = "*PWM" AndAlso predicate.Length = 26 Then
            'If is a PWM instruction and DutyCycle had 3 digits gives problem. Replace with 2 digits
            predicate = "*PWM Out " & Mid(predicate, 10, 2) & " DutyCycle #" & Mid(predicate, 23, 2) & "%*"
        End If
        '' *** END HACK ***

        Dim AllInstructions As Dictionary(Of String, TreeNode)
        Dim InstructionLine As String = ""
        Dim tmp As Date = Now
        Dim longPredicate As Boolean = True
        Try
            ' Probe: Like throws on a malformed pattern, such as a lone '['. When it throws,
            ' longPredicate stays True and the first '[' and the following ']' are wrapped as
            ' literals "[[]" and "[]]". N + 2 moves past the inserted bracket. For "*A[1*", the
            ' result is "*A[[]1*" and the ']' search starts after it.
            If "123" Like predicate Then
            End If
            longPredicate = False
        Catch ex As Exception
            Dim N As Integer
            Dim Words() As String = Split("[ ]", " ")
            Dim S As String
            For Each S In Words
                N = InStr(N + 1, predicate, S)
                If N > 0 Then
                    predicate = Strings.Left(predicate, N - 1) & "[" & S & "]" & Mid(predicate, N + 1)
                    N = N + 2
                End If
            Next S
        End Try
        AllInstructions = AllInstructionsLike(M, predicate, longPredicate)
        lblFound.Text = gTR("Found") + ": " & AllInstructions.Count

        ' The sorter is removed before refilling, so items are not re-sorted during each insert;
        ' clicking a column sets it again.
        lstResult.ListViewItemSorter = Nothing
        lstResult.Items.Clear()
        Dim N1 As TreeNode

        Dim I1 As ListViewItem
        Dim Node As TreeNode
        Dim Xnode As XmlElement

        For Each Node In AllInstructions.Values
            N1 = GetParentRobot(Node)
            InstructionLine = Node.Text
            ' When line numbers are shown, the node text carries a prefix, so characters 6 to 45
            ' are taken and trimmed.
            If frmMain.mnuShowLineNumbers.Checked Then
                InstructionLine = Mid(InstructionLine, 6, 40).Trim
            End If
            I1 = lstResult.Items.Add(InstructionLine)
            I1.Tag = Node
            ' Columns hold the parent node text as Routine, the robot found by GetParentRobot, and
            ' the XML comment "C".
            I1.SubItems.Add(Node.Parent.Text)
            I1.SubItems.Add(N1.Text)
            Xnode = CType(Node.Tag, clsNodeInfo).XMLelement
            I1.SubItems.Add(Xnode.GetAttribute("C"))
        Next
        EnableControls()
    End Sub

    Private Sub cmdReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplace.Click
        Dim msg As String = ""
        Dim tmp As String = ""
        Dim N As Integer = 0
        ' If nothing is checked, the user is told what to do instead. The first hint appears only
        ' when there are no results yet.
        If lstResult.CheckedItems.Count = 0 Then
            If lstResult.Items.Count = 0 Then
                msg = gTR("First find the instructions subject to replacement.") + vbNewLine
            End If
            msg = msg + gTR("Check the specific instructions that you want to be replaced.")
            MsgBox(msg, MsgBoxStyle.Information, Text)
            Exit Sub
        End If
        ' Uses the mask built by EnableControls, not the raw txtReplace text. A ';' splits it into
        ' mask and comment. The comment part is used only when chkReplace is checked; otherwise
        ' tmp stays empty.
        Dim Newvalue As String = cmdReplace.Tag.ToString
        Dim x As Integer = InStr(Newvalue, ";")
        If x > 0 Then
            If chkReplace.Checked Then
                tmp = Mid(Newvalue, x + 1)
            Else
                tmp = ""
            End If
            Newvalue = Trim(Strings.Left(Newvalue, x - 1))
        End If
        Dim I As ListViewItem
        Dim s As String = ""
        ' The confirmation lists at most 11 instruction names, then "...", and adds the total
        ' count when more than 11 are checked.
        For Each I In Me.lstResult.CheckedItems
            N += 1
            Dim Nodo As TreeNode = CType(I.Tag, TreeNode)
            If N < 12 Then
                s &= vbNewLine & Strings.Left(Nodo.Text, 44).Trim
                If N = 11 Then s &= vbNewLine & "..."
            End If
        Next
        If N > 11 Then s = s & vbNewLine & N & " " & gTR("Instructions")
        If chkReplace.Checked Then
            msg = gTR("Comment in replaced instructions:") + " " & tmp & vbNewLine
        ElseIf chkRemove.Checked Then
            msg = gTR("Comments will be removed from replaced instructions.") + vbNewLine
        End If
        msg = msg + gTR("The following instructions will be replaced:")
        ' Cancel is the default button, so pressing Enter does not start the replacement.
        If MsgBox(msg & s, MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2, gTR("Replace")) = MsgBoxResult.Cancel Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        Dim F As XmlElement
        Dim Node As TreeNode
        Dim comm As String
        Dim A As String
        ' Tree redraw is suspended while the XML and captions change, and EndUpdate resumes it.
        frmMain.tvwBox.BeginUpdate()
        Dim q As Integer
        Dim Newvalue1 As String = ""
        For Each I In Me.lstResult.CheckedItems
            Node = CType(I.Tag, TreeNode)
            A = ""
            If Not Node Is Nothing Then
                F = CType(Node.Tag, clsNodeInfo).XMLelement
                ' Nodes whose caption contains the translated "Problem decoding" text are left
                ' unchanged.
                If InStr(1, Node.Text, gTR("Problem decoding"), vbTextCompare) = 0 Then
                    A = F.GetAttribute("A")
                    comm = F.GetAttribute("C")
                    If chkRemove.Checked Then comm = ""
                    ' With neither checkbox checked, each node keeps its own comment. With only
                    ' chkRemove checked, tmp stays empty, so the comment is cleared.
                    If Not chkReplace.Checked AndAlso Not chkRemove.Checked Then tmp = comm
                    Newvalue1 = Newvalue
                    q = 1
                    ' Each '#' in the mask takes the character at the same position of the old "A"
                    ' value, or "0" past its end. For example, mask "AB#C#" over "XY5Z7" gives
                    ' "AB5C7".
                    Do
                        q = InStr(q, Newvalue1, "#")
                        If q = 0 Then Exit Do
                        If q <= A.Length Then
                            Mid(Newvalue1, q, 1) = Mid(A, q, 1)
                        Else
                            Mid(Newvalue1, q, 1) = "0"
                        End If
                    Loop
                    F.SetAttribute("A", Newvalue1)
                    F.SetAttribute("C", tmp)
                    I.Checked = False
                    ' Rebuilds the tree caption from the updated XML. The list row is then shown
                    ' in bold green with its new comment (subitem 3) and caption.
                    RenameNode(Node, GetNodeCaption(Node, Nothing, Nothing), True)
                    Dim B As System.Drawing.Font = New System.Drawing.Font(I.Font, Drawing.FontStyle.Bold)
                    I.ForeColor = Color.FromArgb(0, 150, 0)
                    I.Font = B
                    I.SubItems(3).Text = F.GetAttribute("C")
                    I.Text = Strings.Left(Node.Text, 43).Trim
                    If frmMain.mnuMarkAndEpandModifiedNodes.Checked Then
                        Node.EnsureVisible()
                        Node.BackColor = Color.Magenta
                    End If
                End If
            End If
        Next
        frmMain.tvwBox.EndUpdate()
        ' Checked items were cleared in the loop, so the toggle button is reset to its "Check All"
        ' state.
        Me.cmdCheckAll.Text = gTR("Check All")
        EnableControls()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub EnableControls()
        If Not Visible Then Exit Sub
        Dim Tester As String = ""
        Dim comm As String = ""
        ' Search needs criteria text and at least one selected robot. Replace needs replacement
        ' text, at least one checked result and, further down, a valid mask.
        cmdSearch.Enabled = txtBox.Text.Length > 0 AndAlso lstRobots.SelectedItems.Count > 0
        Tester = txtReplace.Text
        cmdCheckAll.Enabled = Me.lstResult.Items.Count > 0
        cmdGoto.Enabled = lstResult.SelectedItems.Count > 0
        cmdDelete.Enabled = lstResult.CheckedItems.Count > 0
        cmdReplace.Enabled = Tester.Length > 0 AndAlso lstResult.CheckedItems.Count > 0
        chkReplace.Enabled = False
        chkRemove.Enabled = False
        If cmdReplace.Enabled Then
            Dim t As String
            ' Normalises the duty to three digits before mask lookup, on the local copy only. For
            ' 25 characters ("PWM Out 12 DutyCycle 150%") the first duty digit at position 22
            ' becomes "0". For 24 characters a "0" is inserted after position 21.
            If Strings.Left(Tester, 3) = "PWM" Then
                If Tester.Length = 25 Then
                    Mid(Tester, 22, 1) = "0"
                ElseIf Tester.Length = 24 Then
                    Tester = Strings.Left(Tester, 21) & "0" & Mid(Tester, 22)
                End If
            End If
            cmdReplace.Tag = TestMask(Tester)
            t = Strings.Left(Tester, 3)
            ' Instructions with these three-letter prefixes get an empty mask, so they cannot be
            ' used as a replacement: the button stays disabled and the text turns red.
            If t = "Jmp" OrElse t = "Ret" OrElse t = "Prc" OrElse t = "Sub" OrElse t = "SbR" OrElse t = "SbX" OrElse t = "Prg" Then
                cmdReplace.Tag = ""
            End If
            If cmdReplace.Tag.ToString.Length > 0 Then
                txtReplace.ForeColor = Color.Black
            Else
                cmdReplace.Enabled = False
                txtReplace.ForeColor = Color.Red
            End If
            Dim x As Integer = InStr(Tester, ";")
            ' chkReplace is offered only when a non-empty comment follows ';'. chkRemove is
            ' enabled whenever replacing is allowed.
            If x > 0 Then comm = Trim(Mid(Tester, x + 1))
            chkReplace.Enabled = comm.Length > 0
            If Not chkReplace.Enabled Then chkReplace.Checked = False
            chkRemove.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Splits off any ";comment", builds the mask from the display part, and re-appends ";comment"
    ''' only when a mask was found. An empty result is what EnableControls treats as invalid.
    ''' </summary>
    Private Function TestMask(ByVal Tester As String) As String
        'Prendo il Display del testo inserito nella textbox
        Dim tMask As String = ""
        Dim comm As String = ""
        Dim N As Integer
        Dim Display As String
        Display = Trim(Tester)
        N = InStr(Display, ";")
        If N > 0 Then
            comm = ";" & Trim(Mid(Display, N + 1))
            Display = Strings.Left(Display, N - 1)
        End If
        tMask = Display_Mask(Display)
        If tMask.Length > 0 Then tMask &= comm
        Return tMask

    End Function

    ''' <summary>
    ''' Turns every digit into '#' and looks the resulting template up in
    ''' XMLPUVersions.DisplayToMask to get the ASCII mask. For each argument of that instruction, in
    ''' Arguments order, it finds the next occurrence of the argument's Mask in the template and in
    ''' the ASCII mask. It then copies the user's actual characters from Display into the ASCII mask
    ''' at that spot. An unknown template returns "", and an exception returns tMask2 as it stood.
    ''' </summary>
    Private Function Display_Mask(ByVal Display As String) As String
        'Torna la Mask di un istruzione partendo dal Display
        Dim MaskInst As String = ""
        Dim tMask2 As String = ""
        Dim TestoLavoro As String
        TestoLavoro = Display
        Dim Inst As Instruction
        Try
            For N As Integer = 1 To TestoLavoro.Length
                If IsNumeric(Mid(TestoLavoro, N, 1)) Then Mid(TestoLavoro, N, 1) = "#"
            Next
            ' The three-digit duty template is looked up in its "##0%" form, matching the '0' that
            ' EnableControls forces into the first duty digit.
            If TestoLavoro = "PWM Out ## DutyCycle ###%" Then TestoLavoro = "PWM Out ## DutyCycle ##0%"
            If XMLPUVersions.DisplayToMask.ContainsKey(TestoLavoro) Then
                tMask2 = XMLPUVersions.DisplayToMask(TestoLavoro)
                Inst = GetInstructionFromASCII(tMask2)
                ' For masks starting with 't' or 'T', the looked-up mask is replaced by a fixed
                ' "##'##\"##,#" layout before the arguments are copied in. After copying, a "0" is
                ' inserted before its last character.
                If Strings.Left(tMask2, 1).ToLower = "t" Then 'Fill time function ascii template with fill time mask
                    tMask2 = Strings.Left(tMask2, 1) & "##'##""##,#"
                End If
                Dim P As Integer = 1
                Dim P2 As Integer = 1
                For Each Di As Argument In Inst.Arguments.Values
                    ' P and P2 advance past each filled argument, so repeated argument masks are
                    ' matched left to right; the first search starts at position 2.
                    P = InStr(P + 1, TestoLavoro, Di.Mask)
                    P2 = InStr(P2 + 1, tMask2, Di.Mask)
                    For N As Integer = 0 To Di.Mask.Length - 1
                        Mid(tMask2, N + P2, 1) = Mid(Display, N + P, 1)
                    Next
                    P = P + Di.Mask.Length - 1
                    P2 = P2 + Di.Mask.Length - 1
                Next Di
                If Strings.Left(tMask2, 1).ToLower = "t" Then
                    tMask2 = Strings.Left(tMask2, tMask2.Length - 1) & "0" & Strings.Right(tMask2, 1)
                End If
            End If
        Catch ex As Exception
        End Try
        Return tMask2
    End Function
    Private Sub lstRobots_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstRobots.Click
        EnableControls()
    End Sub
    Private Sub txtBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBox.TextChanged
        Dim r As String = txtBox.Text
        ' The combo shows "[*]" for codes starting with "*", so the prefix is turned back into "*"
        ' for the replacement text.
        If r.StartsWith("[*]") Then
            r = "*" & Mid(r, 4)
        End If
        txtReplace.Text = r
    End Sub
    Private Sub txtReplace_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReplace.TextChanged
        EnableControls()
    End Sub

    Private Sub chkRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRemove.Click
        EnableControls()
    End Sub

    Private Sub chkReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReplace.Click
        EnableControls()
    End Sub

    Private Sub cmdGoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGoto.Click
        If lstResult.SelectedItems.Count = 0 Then Exit Sub
        frmMain.tvwBox.SelectedNode = CType(Me.lstResult.SelectedItems(0).Tag, TreeNode)
    End Sub

    Private Sub cmdCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckAll.Click
        ToggleCheckmarks()
    End Sub
    Private Sub ToggleCheckmarks()
        Dim t As String
        t = cmdCheckAll.Text
        ' The button caption holds the toggle state: after the switch, "Uncheck All" means every
        ' item gets checked.
        If t = gTR("Check All") Then
            t = gTR("Uncheck All")
        Else
            t = gTR("Check All")
        End If
        cmdCheckAll.Text = t
        Dim IsChecked As Boolean = (t = gTR("Uncheck All"))
        Dim I As ListViewItem
        For Each I In Me.lstResult.Items
            I.Checked = IsChecked
        Next
        EnableControls()

    End Sub
    Private Sub lstResult_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstResult.ColumnClick
        Me.lstResult.ListViewItemSorter = New ListViewItemComparer(e.Column)
    End Sub

    Private Sub lstResult_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstResult.ItemCheck
        ' ItemCheck fires before the item's checked state changes, so EnableControls is deferred
        ' to the timer tick, when CheckedItems is up to date.
        tmrEnable.Enabled = True
    End Sub

    Private Sub lstResult_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstResult.SelectedIndexChanged
        If lstResult.SelectedItems.Count > 0 Then
            Dim A As ListViewItem = lstResult.SelectedItems(0)
            If Not A Is Nothing Then
                ' Selecting a result selects its node in the main tree; after tmrFocus's delay the
                ' main form is activated.
                frmMain.tvwBox.SelectedNode = CType(Me.lstResult.SelectedItems(0).Tag, TreeNode)
                tmrFocus.Enabled = True
            End If
        End If
    End Sub

    Private Sub tmrEnable_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrEnable.Tick
        EnableControls()
        tmrEnable.Enabled = False
    End Sub

    Private Sub tmrFocus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFocus.Tick
        ' One-shot: the timer disables itself before activating the main form.
        tmrFocus.Enabled = False
        frmMain.Activate()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        If Me.lstResult.CheckedItems.Count = 0 Then Exit Sub
        Dim Msg As String = gTR("This will remove the selected instructions.")
        Dim mess As MsgBoxStyle = MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.DefaultButton2
        If MsgBox(Msg, mess, gTR("Replace")) = MsgBoxResult.Cancel Then Exit Sub
        Dim I As ListViewItem
        Dim Node As TreeNode
        ' Looping over a copy of the items keeps the iteration valid if the list changes while
        ' nodes are removed.
        For Each I In New ArrayList(Me.lstResult.Items)
            If I.Checked Then
                Node = CType(I.Tag, TreeNode)
                RemoveNodeAndChildren(Node)
            End If
        Next
    End Sub
End Class
