''' <summary>
''' A form that drives a robot-and-liftout simulation. On load it translates its controls, then
''' builds a tree view from the program document: top elements, sequences, devices, subroutines and
''' instructions. The shared dictionaries NodesByXelement and XelementsByNode link each tree node to
''' its XElement. Those links let status reports from receiveOnThisThread, stop lines, the history
''' tree and the current-instruction menu find the node for any element. The unit combo box,
''' CurrentIpu and mCurrentNode hold the current selection, which the status label and button
''' colours reflect. UpdateTimer refreshes that display until the form closes.
''' </summary>
Public Class frmSimulation

    ''' <summary>
    ''' Running number used by GetInstructionText. It restarts at 0 on each instruction that has no
    ''' earlier "I" sibling, so numbering restarts for every subroutine as nodes are loaded in
    ''' document order.
    ''' </summary>
    Private LineCounter As Integer = 0
    ''' <summary>
    ''' Filled in LanguageInit and handed to TagTranslator by Translator.
    ''' </summary>
    Private Translates As New List(Of Object)
    ''' <summary>
    ''' Nodes of "Robot" and "Liftout" elements, each in load order. RepositionIpuCombo and
    ''' GetParentIPU index them with the element's Number attribute minus one.
    ''' </summary>
    Private Robots, Liftouts As New List(Of TreeNode)
    ''' <summary>
    ''' Node of the unit whose report last arrived through receiveOnThisThread. It is used as the
    ''' message box text and as the InputBox title.
    ''' </summary>
    Private mCurrentIpuNode As TreeNode
    Private CurrentIpu As IPU
    ''' <summary>
    ''' Node highlighted in tvwBox and blinked by BlinkNodeTimer. It is mostly set through
    ''' StopBlinkAndSetCurrentNode, but the Stop and Step buttons assign it directly.
    ''' </summary>
    Private mCurrentNode As TreeNode
    ''' <summary>
    ''' Robot and Liftout nodes together, in document order. The combo box items are added in this
    ''' same order, so a combo index is a position in this list.
    ''' </summary>
    Private IpuNodes As New List(Of TreeNode)
    Private Loaded As Boolean
    ''' <summary>
    ''' Counts the nodes created since the last reset. LoadProgramTree and HistoryButton_Click put
    ''' it into their per-unit status reports.
    ''' </summary>
    Private kk As Integer
    ''' <summary>
    ''' Every node created by LoadNode is registered in both dictionaries. Because Dictionary.Add
    ''' throws on a duplicate key, each element and each node can appear only once.
    ''' </summary>
    Private NodesByXelement As New Dictionary(Of XElement, TreeNode)
    Private XelementsByNode As New Dictionary(Of TreeNode, XElement)

    ''' <summary>
    ''' Closing the form raises FormClosing and FormClosed, which do the actual shutdown.
    ''' </summary>
    Private Sub StopButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StopSimButton.Click


        Me.Close()

    End Sub

    ''' <summary>
    ''' Stopping UpdateTimer here ensures that no further ticks reach UpdateStatus after the form
    ''' has closed.
    ''' </summary>
    Private Sub frmSimulation_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Loaded = False
        UpdateTimer.Stop()
    End Sub

    ''' <summary>
    ''' Order on close: the simulation report is made first, then the simulation is stopped, then
    ''' the window position is saved.
    ''' </summary>
    Private Sub frmSimulation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        MakeSimulatonReport("")
        StopSimulation(True)
        SavePosition(Me)

    End Sub

    ''' <summary>
    ''' Translation comes before positioning and before the controls are filled. Loaded becomes True
    ''' only after LoadControls has built the tree and selected a unit.
    ''' </summary>
    Private Sub frmSimulation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LanguageInit()

        SetPosition(Me)
        LoadControls()
        Loaded = True
        ' The Stop statement breaks into the debugger when this instance is not the one held in
        ' SimForm.
        If Not Me Is SimForm Then Stop

    End Sub

    Private Sub LanguageInit()
        ' When gExec is True, a runtime error skips to the next statement; otherwise errors are
        ' raised normally. The same pattern opens most procedures below.
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        Translates = PopulateTranslationTags(Me, Nothing, Nothing, Nothing, Nothing)
        ' These five buttons are left out of the list handed to TagTranslator. EditButton's text
        ' in particular is set at run time ("EDIT" or "...JMP").
        Translates.Remove(EditButton) : Translates.Remove(ProgramButton)
        Translates.Remove(StartButton) : Translates.Remove(StopButton)
        Translates.Remove(StepButton)


        Translator()


    End Sub


    ''' <summary>
    ''' Builds the tree first, because the combo items, the default unit and CurrentIpu all come
    ''' from IpuNodes, Robots and the node tags.
    ''' </summary>
    Private Sub LoadControls()
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        Cursor.Current = Cursors.WaitCursor
        LoadProgramTree()

        'Populate Controls
        CurrentIPUCombo.Items.Clear()
        For Each n As TreeNode In IpuNodes
            CurrentIPUCombo.Items.Add(n.Text)
        Next
        ' Reads Robots(0), so this needs at least one Robot element in the document.
        CurrentIPUCombo.Text = Robots(0).Text
        CurrentIPUCombo.SelectedIndex = 0
        ' Called directly as well as through the event. This way mCurrentNode, CurrentIpu and the
        ' status label are set even if assigning the index raised no event.
        CurrentIPUCombo_SelectedIndexChanged(Nothing, Nothing)

        ' Each entry starts with its factor, and Val reads only that leading number. For example,
        ' "60 One hour / minute" gives 60, so one simulated hour passes per real minute.
        DropListFactor.Items.Clear()
        DropListFactor.Items.Add("1 " & gTR("No acceleration of time"))
        DropListFactor.Items.Add("2 " & gTR("times"))
        DropListFactor.Items.Add("5 " & gTR("times"))
        DropListFactor.Items.Add("10 " & gTR("times"))
        DropListFactor.Items.Add("20 " & gTR("times"))
        DropListFactor.Items.Add("30 " & gTR("times"))
        DropListFactor.Items.Add("40 " & gTR("times"))
        DropListFactor.Items.Add("50 " & gTR("times"))
        DropListFactor.Items.Add("60 " & gTR("One hour") & " / " & gTR("minute"))
        DropListFactor.Items.Add("120 " & gTR("Two hours") & " / " & gTR("minute"))
        DropListFactor.Items.Add("300 " & gTR("Five hours") & " / " & gTR("minute"))
        DropListFactor.Items.Add("600 " & gTR("Ten hours") & " / " & gTR("minute"))
        DropListFactor.Items.Add("720 " & gTR("Twelve hours") & " / " & gTR("minute"))
        DropListFactor.Items.Add("1440 " & gTR("One day") & " / " & gTR("minute"))
        DropListFactor.Items.Add("2880 " & gTR("Two days") & " / " & gTR("minute"))
        DropListFactor.Items.Add("3600 " & gTR("One hour") & " / " & gTR("second"))
        DropListFactor.Items.Add("7200 " & gTR("Two hours") & " / " & gTR("second"))
        DropListFactor.Items.Add("18000 " & gTR("Five hours") & " / " & gTR("second"))

        ' The stored index defaults to 13, which is the "1440" entry (one day per minute).
        ' Assigning SelectedIndex raises SelectedIndexChanged, which runs AccelerationOfTime.
        DropListFactor.SelectedIndex = Val(GetSetting(My.Application.Info.Title, "Option", "AccFactorIndex", "13"))

        ' Sets AccFactor directly from the selected text, whether or not the event handler already
        ' did.
        AccFactor = Val(DropListFactor.Text)


        ' Offers 0 to 10 saved cycles, starting at 3. Choosing 0 disables HistoryButton through
        ' SavedCyclesCombo_SelectedIndexChanged.
        SavedCyclesCombo.Items.Clear()
        For ii As Integer = 0 To 10
            SavedCyclesCombo.Items.Add(ii)
        Next
        SavedCyclesCombo.Text = "3" : SaveCycles = 3

        ' The timer starts only after CurrentIpu has been set, because UpdateStatus reads it on
        ' every tick.
        UpdateTimer.Start()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the display line for an "I" element in three parts: a line-number prefix, the decoded
    ''' instruction padded to the longest instruction width plus one, and the element's "C"
    ''' attribute. For example, with LongestInstruction 20, the third numbered line reads "03 - "
    ''' followed by the instruction padded to 21 characters and then its comment.
    ''' </summary>
    Private Function GetInstructionText(ByVal x As XElement) As String
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        ' Static, so the longest-instruction width is read from CurrentVersion only once per form
        ' instance.
        Static LongestInstruction As Integer = -1
        If LongestInstruction = -1 Then LongestInstruction = CurrentVersion.LongestInstruction

        Dim vb As IEnumerable(Of XElement)

        Dim Instruction As String = CurrentVersion.DecodeInstruction(x)
        vb = x.ElementsBeforeSelf("I")
        Dim LineNbr As String = "     "
        Dim nme As String = GetAttribute(x, "A")
        ' On a sequence of elements, Value returns Nothing when the sequence is empty, meaning
        ' there is no earlier "I" sibling. That first instruction gets "00 - " and resets the
        ' counter.
        If vb.Value Is Nothing Then
            LineCounter = 0 : LineNbr = "00 - "
        ElseIf Not (nme.StartsWith("§") Or GetAttribute(x, "Commented") = "1") Then
            LineCounter += 1 : LineNbr = LineCounter.ToString("00") & " - "

        End If

        Dim a As String = CurrentVersion.DecodeInstruction(x)

        ' Commented lines leave the whole instruction column blank and print the decoded text
        ' after it. This shifts them right of the normal instruction column.
        If GetAttribute(x, "Commented") = "1" Then
            Instruction = LineNbr & StrDup(LongestInstruction + 1, " ") & a & " " & GetAttribute(x, "C")
        Else
            Instruction = LineNbr & PadString(a, LongestInstruction + 1, " ", False, False) & GetAttribute(x, "C")
        End If

        Return Instruction

    End Function

    ''' <summary>
    ''' Walks exactly five levels: top element, sequence, device, subroutine and instruction.
    ''' Anything nested deeper is not loaded. Robot and Liftout sequences are recorded in Robots or
    ''' Liftouts and in IpuNodes.
    ''' </summary>
    Private Sub LoadProgramTree()

        kk = 0

        Dim Rapport As String = ""
        ' Hiding the tree and wrapping the loop in BeginUpdate/EndUpdate avoids a repaint for
        ' every node added.
        tvwBox.Visible = False


        tvwBox.BeginUpdate()
        For Each aaa As XElement In docCmex.Elements()
            Dim TreeNodeA As TreeNode = LoadNode(Nothing, aaa)
            For Each sequence As XElement In aaa.Elements
                Dim TreeNodeS As TreeNode = LoadNode(TreeNodeA, sequence)
                Dim name As String = sequence.Name.ToString
                If name = "Robot" Or name = "Liftout" Then
                    If name = "Robot" Then Robots.Add(TreeNodeS) Else Liftouts.Add(TreeNodeS)
                    IpuNodes.Add(TreeNodeS)
                End If
                For Each device As XElement In sequence.Elements
                    Dim TreeNodeD As TreeNode = LoadNode(TreeNodeS, device)
                    For Each subroutine As XElement In device.Elements
                        Dim TreeNodeR As TreeNode = LoadNode(TreeNodeD, subroutine)
                        For Each instruction As XElement In subroutine.Elements
                            Dim TreeNodeI As TreeNode = LoadNode(TreeNodeR, instruction)

                        Next
                    Next
                Next
                ' Appends "name=count" for each sequence, where the count is taken from kk. For
                ' example, a sequence with two devices, each holding one subroutine of three
                ' instructions, reports 1 + 2 + 2 + 6 = 11.
                Rapport &= TreeNodeS.Text & "=" & kk & "  "
                kk = 0
            Next
        Next

        ' Only the first root and the unit nodes are expanded, so devices and subroutines start
        ' collapsed.
        tvwBox.Nodes(0).Expand()
        For Each n As TreeNode In IpuNodes
            n.Expand()
        Next

        tvwBox.EndUpdate()
        tvwBox.Visible = True

        ProgramStatusLabel.Text = Rapport


    End Sub


    ''' <summary>
    ''' Adds one node for x under parent, or at the root when parent is Nothing. Its text is chosen
    ''' by element name. The node's Tag is the element itself, which is how other handlers get from
    ''' a node back to its XElement, the IPUs key and the unit.
    ''' </summary>
    Private Function LoadNode(ByVal parent As TreeNode, ByVal x As XElement) As TreeNode

        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        Dim Item As TreeNode

        Dim nodeCollection As TreeNodeCollection = tvwBox.Nodes

        If parent Is Nothing Then
            'Nodecollection already points to Top Level Nodes 
        Else
            'Set nodecollection to Children Node of Parent
            nodeCollection = parent.Nodes
        End If

        Dim NodeText As String = x.Name.ToString

        Select Case x.Name.ToString

            Case "I"
                NodeText = GetInstructionText(x)

            Case "D"
                ' Device text is "X - D". For example, X="4" and D="Gripper" give "4 - Gripper".
                NodeText = GetAttribute(x, "X") & " - " & GetAttribute(x, "D")

            ' Subroutine text is built from T, the two-digit number from X, and the comment of the
            ' subroutine's first "I" child. For example, T="Sub" and X="3" give "Sub N°03 "
            ' followed by that comment.
            Case "R"
                Dim iNode As XElement = x.Element("I")
                Dim N As Integer = GetAttribute(x, "X")
                Dim T As String = GetAttribute(x, "T")
                NodeText = T & " N°" & N.ToString("00") & " " & GetAttribute(iNode, "C")

            Case "Robot", "Liftout"
                NodeText = GetAttribute(x, "N") & " " & GetAttribute(x, "T")

            Case Else
                ' Any element name without its own case is passed through gTR.
                NodeText = gTR(NodeText)

        End Select

        Item = nodeCollection.Add(NodeText)

        Item.Tag = x
        ' Counted for the per-sequence totals shown in ProgramStatusLabel.
        kk += 1
        NodesByXelement.Add(x, Item) : XelementsByNode.Add(Item, x)
        Return Item

    End Function

    Friend Sub Translator()
        TagTranslator(Translates)
    End Sub

    ''' <summary>
    ''' Handles a report about one unit, passed as Value. The unit's XElement must already be in
    ''' NodesByXelement, otherwise the lookup throws. Only "Status" and "Ready to Edit" reports
    ''' change the display; any other Type only updates CurrentIpu and mCurrentIpuNode.
    ''' </summary>
    Friend Sub receiveOnThisThread(ByVal Type As String, ByVal Value As Object)
        Dim IPU As IPU = Value
        CurrentIpu = IPU
        mCurrentIpuNode = NodesByXelement.Item(IPU.xElement)

        Select Case Type
            Case "Status"
                ' Running, idle and service reports are ignored here. UpdateTimer shows those
                ' through UpdateStatus.
                If IPU.Status = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped Or IPU.Status = dralaliaRobotOrLiftoutStatus.dralalia_3_Stepping Then
                    Dim x As XElement = IPU.xCurrentInstruction
                    If Not x Is Nothing Then

                        StopBlinkAndSetCurrentNode(NodesByXelement.Item(x))


                        ' While stepping, the instruction is painted yellow and the selection is
                        ' cleared, so the yellow is not hidden by the selection highlight. When
                        ' stopped, the node blinks instead and is left unselected at the end.
                        If IPU.Status = dralaliaRobotOrLiftoutStatus.dralalia_3_Stepping Then
                            mCurrentNode.BackColor = Color.Yellow
                            tvwBox.SelectedNode = Nothing

                        Else
                            BlinkSelectedNode(False)

                        End If
                        ' If this changes the index, CurrentIPUCombo_SelectedIndexChanged runs and
                        ' calls StopBlinkAndSetCurrentNode with the unit's node.
                        CurrentIPUCombo.SelectedIndex = IpuNodes.IndexOf(mCurrentIpuNode)
                        ' Passes Stopped even when the unit is stepping.
                        UpdateIpuButtons(dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped)
                    End If

                End If

            Case "Ready to Edit"
                If IPU.Status = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped Then
                    ' Moves the selection to the unit node itself, not to an instruction, before
                    ' the modal message box.
                    StopBlinkAndSetCurrentNode(NodesByXelement.Item(IPU.xElement))
                    CurrentIPUCombo.SelectedIndex = IpuNodes.IndexOf(mCurrentIpuNode)
                    UpdateIpuButtons(dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped)
                    EditButton.Text = "EDIT" : EditButton.BackColor = Color.Cyan
                    MsgBox("Ready to Edit" & vbCrLf & mCurrentIpuNode.Text, MsgBoxStyle.Information)

                End If


        End Select
        Return


    End Sub

    Private Sub SetCurrentNode(ByVal n As TreeNode)
        StopBlinkAndSetCurrentNode(n)


    End Sub

    ''' <summary>
    ''' Val reads the leading number of the chosen entry, so "120 Two hours / minute" gives 120.
    ''' Picking the factor already in use does nothing. Otherwise, the seconds since SimStarted are
    ''' added to AccSimTime, every unit's timers are reinitialised, and the time references are
    ''' restarted, so time from then on runs at the new factor.
    ''' </summary>
    Private Sub AccelerationOfTime(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DropListFactor.SelectedIndexChanged

        Dim t As String = DropListFactor.Text
        Dim ACC As Integer = Val(t)
        If AccFactor <> ACC Then

            AccSimTime += gNow.Subtract(SimStarted).TotalSeconds
            SimulationLog.AppendLine(vbTab & vbTab & "Changed acceleration factor to " & t)
            LogEvent("Changed acceleration factor to " & t)

            For Each ipu As IPU In IPUs.Values
                ipu.ReinitializeTimers()
            Next
            SimStarted = gNow
            AccFactor = ACC
            AccChanged = RunSW.Elapsed.Ticks : TimeCorrection = 0
            ' Saves the index so that LoadControls restores it the next time the form opens.
            SaveSetting(My.Application.Info.Title, "Option", "AccFactorIndex", DropListFactor.SelectedIndex.ToString())
        End If

    End Sub

    ''' <summary>
    ''' Selecting a unit selects its node. It also hides the three pop-up lists, whose contents
    ''' belonged to the previous unit, and looks up the IPU using the node's XElement tag as the
    ''' key.
    ''' </summary>
    Private Sub CurrentIPUCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurrentIPUCombo.SelectedIndexChanged
        StopBlinkAndSetCurrentNode(IpuNodes(CurrentIPUCombo.SelectedIndex))
        IOsListView.Visible = False : CellsListView.Visible = False : MessagesListView.Visible = False
        CurrentIpu = IPUs(mCurrentNode.Tag)
        UpdateStatus()
    End Sub

    Private Sub EnableControls()

    End Sub

    ''' <summary>
    ''' Shows program, next program and code cell. For example, CurrentProgram 3, NextProgram 5 and
    ''' CodeCell 12 give "Prg 03=&gt;05  Code Cell=12". When the programs are equal, the "=&gt;"
    ''' part is left out. Idle and Service mode replace the whole text.
    ''' </summary>
    Private Sub UpdateStatus()

        Dim Tag As Object = mCurrentNode.Tag

        Dim IPU As IPU = CurrentIpu
        If IPU Is Nothing Then Exit Sub

        Dim Stat As String, AddText As String = ""

        If IPU.CurrentProgram <> IPU.NextProgram Then AddText = "=>" & IPU.NextProgram.ToString("00")
        Stat = "Prg " & IPU.CurrentProgram.ToString("00") & AddText & "  Code Cell=" & IPU.CodeCell.ToString("00")

        If IPU.Status = dralaliaRobotOrLiftoutStatus.dralalia_0_Idle Then Stat = gTR("Idle")
        If IPU.Status = dralaliaRobotOrLiftoutStatus.dralalia_2_Service Then Stat = gTR("Service mode")
        StatusLabel.Text = Stat : UpdateIpuButtons(IPU.Status)


    End Sub

    Private Sub StatusLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabel.Click

    End Sub

    ''' <summary>
    ''' Runs on every UpdateTimer interval while the form is open.
    ''' </summary>
    Private Sub UpdateTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateTimer.Tick

        UpdateStatus()
        HistoryStatusLabel.Text = "Baskets Loaded = " & BasketsLoaded.Count
    End Sub

    ''' <summary>
    ''' Colours the single-unit buttons for the given status. When the main Start All button still
    ''' shows its idle colour, it checks every unit and switches the main buttons to their running
    ''' colours only if all are Running. Stopped works the same way for Stop All. Idle and Service
    ''' change no colours here.
    ''' </summary>
    Private Sub UpdateIpuButtons(ByVal sentStatus As dralaliaRobotOrLiftoutStatus)

        Dim ipu As IPU = CurrentIpu

        Select Case sentStatus

            Case dralaliaRobotOrLiftoutStatus.dralalia_1_Running

                LedLabel.BackColor = Color.RosyBrown : StepButton.BackColor = Color.DarkKhaki
                StopButton.BackColor = Color.RosyBrown : StartButton.BackColor = Color.Lime
                If StartAllButton.BackColor = Color.DarkOliveGreen Then
                    Dim k As Boolean = True
                    For Each n As TreeNode In IpuNodes
                        If IPUs(n.Tag).Status <> dralaliaRobotOrLiftoutStatus.dralalia_1_Running Then
                            k = False : Exit For
                        End If
                    Next
                    If k Then ToggleMainButtonColors(True)
                End If
                EditButton.BackColor = Color.SlateGray

            Case dralaliaRobotOrLiftoutStatus.dralalia_3_Stepping
                StartButton.BackColor = Color.DarkOliveGreen
                StopButton.BackColor = Color.RosyBrown : StepButton.BackColor = Color.Yellow
                EditButton.BackColor = Color.SlateGray


            Case dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped
                StepButton.BackColor = Color.DarkKhaki
                StartButton.BackColor = Color.DarkOliveGreen
                StopButton.BackColor = Color.Red : LedLabel.BackColor = Color.Red
                If StopAllButton.BackColor = Color.RosyBrown Then
                    Dim k As Boolean = True
                    For Each n As TreeNode In IpuNodes
                        If IPUs(n.Tag).Status <> dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped Then
                            k = False : Exit For
                        End If
                    Next
                    If k Then ToggleMainButtonColors(False)
                End If

        End Select

        ' Runs after the Select for every status, so EditButton's colour and text always end up
        ' following the unit's edit request.
        If ipu.editRequest Then
            EditButton.BackColor = Color.Cyan : EditButton.Text = "...JMP"
        Else
            EditButton.BackColor = Color.SlateGray : EditButton.Text = "EDIT"
        End If


    End Sub

    ''' <summary>
    ''' The colours set here also act as state: UpdateIpuButtons compares StartAllButton and
    ''' StopAllButton against DarkOliveGreen and RosyBrown to decide whether to recheck all units.
    ''' </summary>
    Public Sub ToggleMainButtonColors(ByVal Running As Boolean)
        If Running Then
            StopAllButton.BackColor = Color.RosyBrown
            StartAllButton.BackColor = Color.Lime
        Else
            StopAllButton.BackColor = Color.Red
            StartAllButton.BackColor = Color.DarkOliveGreen
        End If

    End Sub

    ''' <summary>
    ''' Tells the two main buttons apart by control name. StopAllButton calls EmergencyStop; the
    ''' other starts every unit. Both then repaint the main and unit buttons for the new state.
    ''' </summary>
    Private Sub MainButtons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartAllButton.Click, StopAllButton.Click


        Dim Running As Boolean = False
        HideAllListViews()
        Dim X As dralaliaRobotOrLiftoutStatus = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped
        If CType(sender, Button).Name = "StopAllButton" Then
            EmergencyStop()
        Else
            X = dralaliaRobotOrLiftoutStatus.dralalia_1_Running
            Running = True
            StartAll()
        End If

        ToggleMainButtonColors(Running)
        UpdateIpuButtons(X)

    End Sub

    ''' <summary>
    ''' Acts on CurrentIpu only, except for the program button, which sets the next program of every
    ''' unit. The status is read before the click is applied, and that earlier status is what
    ''' UpdateIpuButtons receives at the end.
    ''' </summary>
    Private Sub IpuButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles EditButton.Click, StartButton.Click, StopButton.Click, StepButton.Click, ProgramButton.Click

        HideAllListViews()

        Dim ipu As IPU = CurrentIpu, b As Button = CType(sender, Button)
        Dim stat As dralaliaRobotOrLiftoutStatus = ipu.Status
        Select Case b.Name
            Case EditButton.Name
                ipu.editRequest = True : b.Text = "...JMP" : b.BackColor = Color.Cyan

            Case StartButton.Name


                ipu.Status = dralaliaRobotOrLiftoutStatus.dralalia_1_Running

            ' After stopping, the node of the current instruction becomes mCurrentNode without
            ' being selected. Any exception from the lookup is discarded.
            Case StopButton.Name
                ipu.Status = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped
                Dim CurrInstr As XElement
                Try
                    CurrInstr = ipu.xCurrentInstruction
                    If Not CurrInstr Is Nothing Then
                        LedLabel.BackColor = Color.Red
                        mCurrentNode = NodesByXelement.Item(CurrInstr)
                    End If
                Catch ex As Exception

                End Try

            Case StepButton.Name

                ipu.Status = dralaliaRobotOrLiftoutStatus.dralalia_3_Stepping
                Dim CurrInstr As XElement
                Try
                    ' A red background marks a stop line, as set in ToggleStopLine_Click. Any
                    ' other highlight on the previous node is cleared to white.
                    If mCurrentNode.BackColor <> Color.Red Then mCurrentNode.BackColor = Color.White

                    CurrInstr = CurrentIpu.xCurrentInstruction
                    If Not CurrInstr Is Nothing Then

                        LedLabel.BackColor = Color.RosyBrown : LedLabel.BackColor = Color.Red
                        mCurrentNode = NodesByXelement.Item(CurrInstr)

                    End If
                Catch ex As Exception

                End Try


            Case ProgramButton.Name

                ' The prompt allows 1 to 66 and defaults to the current program. A result of 0 or
                ' less changes nothing.
                Dim nProg As Integer = GetUserIntegerInput(1, 66, ipu.CurrentProgram.ToString, gTR("Enter number for Next Program"), gTR("Next Program"))
                If nProg > 0 Then
                    For Each ipu In IPUs.Values
                        ipu.NextProgram = nProg
                    Next
                End If
                UpdateStatus()


            Case EditButton.Name


        End Select

        UpdateIpuButtons(stat)


    End Sub

    Private Sub StatusChanged()

    End Sub


    ''' <summary>
    ''' Rebuilds tvwHistory from each unit's History list, in IpuNodes order, with one top node per
    ''' unit. kk is reset per unit so HistoryStatusLabel can show "unit=count" for each.
    ''' </summary>
    Private Sub HistoryButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HistoryButton.Click

        Cursor.Current = Cursors.WaitCursor
        tvwHistory.BeginUpdate()
        tvwHistory.Nodes.Clear()
        Dim Rapporto As String = ""
        For Each n As TreeNode In IpuNodes


            kk = 0
            Dim ipu As IPU = IPUs.Item(n.Tag)
            Dim hst As List(Of ExecutedInstruction) = ipu.History()
            Dim ipuH As TreeNode = tvwHistory.Nodes.Add(n.Text)

            For Each i As ExecutedInstruction In hst
                PopulateHistoryTree(i, ipuH)
            Next
            ipuH.Expand()
            Rapporto &= n.Text & "=" & kk & "  "
        Next

        tvwHistory.EndUpdate()
        Cursor.Current = Cursors.Default
        HistoryStatusLabel.Text = Rapporto


    End Sub

    ''' <summary>
    ''' The blink timer repeatedly reselects mCurrentNode. Returning early when the node is already
    ''' current keeps those reselections from stopping the blink.
    ''' </summary>
    Private Sub tvwBox_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBox.AfterSelect
        If e.Node Is mCurrentNode Then Exit Sub
        StopBlinkAndSetCurrentNode(e.Node)
        RepositionIpuCombo(e.Node)

    End Sub

    ''' <summary>
    ''' Climbs from n towards the root until it meets a Robot or Liftout element. The root itself is
    ''' never examined. The unit's Number becomes a combo position, with liftouts placed after all
    ''' robots. For example, with two robots, Liftout 1 gives j = 3 and index 2. If no unit is
    ''' found, j stays -1 and the combo is left alone.
    ''' </summary>
    Private Sub RepositionIpuCombo(ByVal n As TreeNode)
        Dim j As Integer = -1, x As XElement

        Do While n.Parent IsNot Nothing
            x = n.Tag
            If x.Name = "Robot" Or x.Name = "Liftout" Then
                j = Val(x.Attribute("Number").Value)
                If x.Name = "Liftout" Then j += Robots.Count
                Exit Do
            End If

            n = n.Parent

        Loop

        If j > 0 Then
            ' Changing the index runs CurrentIPUCombo_SelectedIndexChanged, which moves the
            ' current node to the unit node.
            If CurrentIPUCombo.SelectedIndex <> j - 1 Then CurrentIPUCombo.SelectedIndex = j - 1
        End If

    End Sub

    ''' <summary>
    ''' Works as a toggle: a second click hides the visible list. Otherwise the list is filled for
    ''' CurrentIpu and shown just above the button.
    ''' </summary>
    Private Sub MesagesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MessagesButton.Click
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        HideAllListViews(MessagesListView)

        If MessagesListView.Visible Then MessagesListView.Visible = False : Exit Sub

        ReloadMessagesList(CurrentIpu)

        MessagesListView.Visible = True
        ' The button's location is relative to Panel2, so it is converted to screen and then to
        ' form coordinates. Moving up by the list height puts the list's bottom edge at the
        ' button's top.
        Dim P As Drawing.Point = SplitContainer1.Panel2.PointToScreen(MessagesButton.Location)
        P = Me.PointToClient(P) : P.Y -= MessagesListView.Height
        MessagesListView.Location = P

    End Sub

    ''' <summary>
    ''' Lists the unit's "Messages" children as "X = D". The list is then resized to end at the last
    ''' item, so this expects at least one message.
    ''' </summary>
    Private Sub ReloadMessagesList(ByVal ipu As IPU)
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        MessagesListView.Items.Clear()

        MessagesListView.Columns(0).Text = gTR("Messages")

        Dim cuts As XElement = ipu.xElement.Element("Messages")
        Dim X As ListViewItem = Nothing
        Dim n As Integer
        For Each cut As XElement In cuts.Elements
            n = Val(cut.Attribute("X").Value)
            X = MessagesListView.Items.Add(cut.Attribute("X").Value & " = " & cut.Attribute("D").Value)
        Next
        MessagesListView.ClientSize = New Size(MessagesListView.ClientSize.Width, X.Bounds.Bottom)


    End Sub

    ''' <summary>
    ''' Val takes the leading index of the clicked row, and Mid from character 6 drops the "NN = "
    ''' prefix to prefill the prompt. An empty answer changes nothing. A change is stored only when
    ''' RobotMessages already holds the key "*NN" for the unit's bus address. For example, row "07 =
    ''' Door open" edits key "*07".
    ''' </summary>
    Private Sub MessagesListView_Change(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MessagesListView.MouseDoubleClick

        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        Dim theItem As ListViewItem
        theItem = MessagesListView.GetItemAt(e.X, e.Y)
        If Not theItem Is Nothing Then

            Dim theIndex As Integer = Val(theItem.Text)
            Dim ipu As IPU = CurrentIpu
            Dim Text As String = InputBox(gTR("Change the message (does not alter the original cmex-file)"), mCurrentIpuNode.Text, Mid(theItem.Text, 6))
            If Text.Length > 0 Then
                If RobotMessages.ContainsKey(ipu.ni.DralaliaBusAddress) Then
                    Dim r As Dictionary(Of String, String) = RobotMessages.Item(ipu.ni.DralaliaBusAddress)
                    If r.ContainsKey("*" & theIndex.ToString("00")) Then
                        r.Item("*" & theIndex.ToString("00")) = Text
                        theItem.Text = theIndex.ToString("00") & " = " & Text
                    End If

                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' Removes the trailing six characters "Button" from the clicked button's name. For example,
    ''' "OutputsButton" gives "Outputs", which is used both as the column title and as the child of
    ''' "Descriptions" to read. Inputs is used unless the button is Outputs or Flags.
    ''' </summary>
    Private Sub ReloadIOsList(ByVal ipu As IPU, ByVal button As Button)

        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        Dim typ As String = Mid(button.Name, 1, button.Name.Length - 6)
        Dim IO As Dictionary(Of Integer, Boolean) = ipu.Inputs
        Select Case button.Name
            Case OutputsButton.Name
                IO = ipu.Outputs
            Case FlagsButton.Name
                IO = ipu.Flags
        End Select


        IOsListView.Items.Clear()

        IOsListView.Columns(0).Text = gTR(typ)

        Dim lines As XElement = ipu.xElement.Element("Descriptions").Element(typ)
        Dim n As Integer
        Dim li As ListViewItem = Nothing
        For Each line As XElement In lines.Elements
            n = Val(line.Attribute("X").Value)
            li = IOsListView.Items.Add(line.Attribute("X").Value & " = " & line.Attribute("D").Value)
            ' Setting Checked raises ItemCheck. IOsButton_Click clears IOsListView.Tag before this
            ' reload, so IOsListView_ItemCheck does not write these values back.
            li.Checked = IO(n)
        Next

        IOsListView.ClientSize = New Size(IOsListView.ClientSize.Width, li.Bounds.Bottom)


    End Sub

    ''' <summary>
    ''' Lists cell 00 first, then each described cell with its value. It makes sure the reserved
    ''' cells 63 and 65 are always listed, and 64 only for unit Number "1". Cells that appear
    ''' without a description show the value of Cells(0). For example, descriptions for cells 1, 2
    ''' and 64 give the rows 00, 01, 02, 63, 64, 65.
    ''' </summary>
    Private Sub ReloadCellsList(ByVal ipu As IPU)
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        CellsListView.Items.Clear()

        CellsListView.Columns(0).Text = gTR("Cells")

        Dim lines As XElement = ipu.xElement.Element("Descriptions").Element("Cells")

        Dim Li As ListViewItem, ReservedCells As String = ""

        Li = CellsListView.Items.Add("00 = " & ipu.Cells(0).ToString("00") & " - " & gTR("Latest lecture"))

        For Each line As XElement In lines.Elements
            Dim n As Integer = Val(line.Attribute("X").Value)
            If {63, 64, 65}.Contains(n) Then
                ReservedCells &= " " & n.ToString("00")
                ' When cell 64 is described but 63 was not seen before it, a temporary-cell row 63
                ' is inserted ahead of it and recorded, so the check after the loop does not add
                ' it again.
                If n = 64 Then
                    If InStr(ReservedCells, "63") = 0 Then Li = CellsListView.Items.Add("63 = " & ipu.Cells(0).ToString("00") & " - " & gTR("Temporary cell")) : ReservedCells &= " 63"

                End If
            End If
            Li = CellsListView.Items.Add(line.Attribute("X").Value & " = " & ipu.Cells(n).ToString("00") & " - " & line.Attribute("D").Value)

        Next

        If InStr(ReservedCells, "63") = 0 Then Li = CellsListView.Items.Add("63 = " & ipu.Cells(0).ToString("00") & " - " & gTR("Temporary cell"))

        If ipu.xElement.Attribute("Number").Value = "1" Then
            If InStr(ReservedCells, "64") = 0 Then Li = CellsListView.Items.Add("64 = " & ipu.Cells(0).ToString("00") & " - " & gTR("Accepted code"))
        End If

        If InStr(ReservedCells, "65") = 0 Then Li = CellsListView.Items.Add("65 = " & ipu.Cells(0).ToString("00") & " - " & gTR("Waste basket cell"))

        CellsListView.ClientSize = New Size(CellsListView.ClientSize.Width, Li.Bounds.Bottom)


    End Sub

    ''' <summary>
    ''' Works as a toggle, like the messages button, and places the cells list above CellsButton.
    ''' </summary>
    Private Sub CellsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CellsButton.Click

        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        IOsListView.Visible = False
        HideAllListViews(CellsListView)

        If CellsListView.Visible Then CellsListView.Visible = False : Exit Sub

        ReloadCellsList(CurrentIpu)

        CellsListView.Visible = True

        Dim P As Drawing.Point = SplitContainer1.Panel2.PointToScreen(CellsButton.Location)

        P = Me.PointToClient(P) : P.Y -= CellsListView.Height
        CellsListView.Location = P

    End Sub

    ''' <summary>
    ''' Tag records which of the three buttons filled the list. Clicking the same button while the
    ''' list is visible hides it; clicking another one reloads the list for that button's type.
    ''' </summary>
    Private Sub IOsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InputsButton.Click, OutputsButton.Click, FlagsButton.Click

        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        HideAllListViews(IOsListView)

        Dim button As Button = CType(sender, Button)

        ' The single-line If makes Exit Sub depend on both conditions: the list must be visible
        ' and must have been filled by this same button.
        If IOsListView.Visible Then IOsListView.Visible = False : If IOsListView.Tag Is button Then Exit Sub
        IOsListView.Tag = Nothing : ReloadIOsList(CurrentIpu, button)
        IOsListView.Tag = button : IOsListView.Visible = True

        Dim P As Drawing.Point = SplitContainer1.Panel2.PointToScreen(button.Location)

        P = Me.PointToClient(P) : P.Y -= IOsListView.Height
        IOsListView.Location = P

    End Sub

    ''' <summary>
    ''' Clicking a list's column header hides that list.
    ''' </summary>
    Private Sub IOsListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles IOsListView.ColumnClick, MessagesListView.ColumnClick, CellsListView.ColumnClick
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        If sender Is IOsListView Then IOsListView.Visible = False
        If sender Is MessagesListView Then MessagesListView.Visible = False
        If sender Is CellsListView Then CellsListView.Visible = False
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so e.NewValue is the state being set. The
    ''' change goes into the Inputs, Outputs or Flags dictionary chosen by the button stored in Tag,
    ''' at the number read from the row text. For example, row "12 = ..." writes entry 12. A Tag of
    ''' Nothing marks a reload in progress, and the change is then ignored.
    ''' </summary>
    Private Sub IOsListView_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles IOsListView.ItemCheck

        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        Dim IO As Dictionary(Of Integer, Boolean) = CurrentIpu.Inputs

        If IOsListView.Tag IsNot Nothing Then

            Dim b As Button = CType(IOsListView.Tag, Button)
            Select Case b.Name
                Case OutputsButton.Name
                    IO = CurrentIpu.Outputs
                Case FlagsButton.Name
                    IO = CurrentIpu.Flags
            End Select

            Dim n As Integer = Val(IOsListView.Items(e.Index).Text)

            ' Writes until the dictionary reads back the new state.
            Do While IO(n) <> (e.NewValue = CheckState.Checked)

                IO(n) = e.NewValue = CheckState.Checked
            Loop


        End If

    End Sub

    ''' <summary>
    ''' Asks for a value from 0 to 65 for the double-clicked cell. A result of -1 or less changes
    ''' nothing. The write is repeated until the cell reads back the value.
    ''' </summary>
    Private Sub CellsListView_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CellsListView.MouseDoubleClick

        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        Dim theItem As ListViewItem
        theItem = CellsListView.GetItemAt(e.X, e.Y)
        If Not theItem Is Nothing Then

            Dim theCell As Integer = Val(theItem.Text)
            Dim N As Integer = GetUserIntegerInput(0, 65, CurrentIpu.Cells(theCell).ToString, "Enter new value for cell", theItem.Text)
            If N > -1 Then
                Dim n2 As Integer
                If N <> CurrentIpu.Cells(theCell) Then
                    n2 = 0
                    Do While CurrentIpu.Cells(theCell) <> N
                        n2 += 1
                        CurrentIpu.Cells(theCell) = N
                        If n2 > 1 Then Stop
                    Loop
                    ' The Mid statement overwrites the two characters after "NN = ". For example,
                    ' "05 = 03 - desc" becomes "05 = 09 - desc" when 9 is entered.
                    Mid(theItem.Text, 6, 2) = N.ToString("00")
                End If


            End If


        End If

    End Sub

    ''' <summary>
    ''' Hides the messages, cells and IO lists, except any passed in Except.
    ''' </summary>
    Private Sub HideAllListViews(ByVal ParamArray Except() As ListView)
        For Each l As ListView In {MessagesListView, CellsListView, IOsListView}
            If Not Except.Contains(l) Then l.Visible = False
        Next

    End Sub

    Private Sub tvwBox_DrawNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles tvwBox.DrawNode


    End Sub

    ''' <summary>
    ''' A right click selects the node under the pointer, so the context menu acts on that node.
    ''' </summary>
    Private Sub tvwBox_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles tvwBox.MouseDown
        If (e.Button = MouseButtons.Right) Then
            ' Get the node at the current mouse pointer location.
            Dim n As TreeNode = tvwBox.GetNodeAt(e.X, e.Y)
            If (n IsNot Nothing) Then StopBlinkAndSetCurrentNode(n)
        End If
    End Sub


    Private Sub popupMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles popupMenu.Opening
        PreparePopupMenu()
    End Sub

    ''' <summary>
    ''' Enables the line commands only for instruction ("I") nodes. This happens only while the
    ''' current unit is stopped or stepping; otherwise the menu items keep whatever enabled state
    ''' they had before.
    ''' </summary>
    Private Sub PreparePopupMenu()

        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        Dim n As TreeNode = mCurrentNode
        If n Is Nothing Then Exit Sub
        Dim status As dralaliaRobotOrLiftoutStatus = CurrentIpu.Status
        If Not (status = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped Or status = dralaliaRobotOrLiftoutStatus.dralalia_3_Stepping) Then Exit Sub
        Dim x As XElement = n.Tag, enabled As Boolean
        enabled = x.Name = "I"

        ToggleStopLineMenu.Enabled = enabled
        RunToSelectedLineMenu.Enabled = enabled
        SetNextInstructionMenu.Enabled = enabled
        StepIntoMenu.Enabled = enabled
        StepOverMenu.Enabled = enabled
        StepIntoMenu.Enabled = enabled



    End Sub

    Private Sub Node_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NodeToolMenu.Click

    End Sub

    ''' <summary>
    ''' Selects the node of the unit's current instruction, if that element was loaded into the
    ''' tree.
    ''' </summary>
    Private Sub ShowCurrentInstruction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowCurrentInstructionMenu.Click
        Dim x As XElement = CurrentIpu.xCurrentInstruction
        If Not x Is Nothing Then
            If NodesByXelement.ContainsKey(x) Then tvwBox.SelectedNode = NodesByXelement.Item(x) Else Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Needs a selected node. It switches the current unit from Stopped to Running; from any other
    ''' status it switches to Stopped.
    ''' </summary>
    Private Sub StartContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartContinueMenu.Click
        Dim n As TreeNode = tvwBox.SelectedNode

        If Not n Is Nothing Then
            Dim x As XElement = n.Tag
            If CurrentIpu.Status = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped Then
                CurrentIpu.Status = dralaliaRobotOrLiftoutStatus.dralalia_1_Running
            Else
                CurrentIpu.Status = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped
            End If


        End If


    End Sub

    ''' <summary>
    ''' Toggles a stop line on the selected instruction. A red background and membership in
    ''' CurrentIpu.StopLines change together, then the node blinks and stays selected.
    ''' </summary>
    Private Sub ToggleStopLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleStopLineMenu.Click

        If Not ToggleStopLineMenu.Enabled Then Exit Sub
        Dim n As TreeNode = tvwBox.SelectedNode

        If Not n Is Nothing Then
            Dim x As XElement = n.Tag
            If x.Name = "I" Then
                Dim c As Color = Color.Red
                If n.BackColor = Color.Red Then
                    If CurrentIpu.StopLines.Contains(x) Then CurrentIpu.StopLines.Remove(x)
                    c = Color.White
                Else
                    If Not CurrentIpu.StopLines.Contains(x) Then CurrentIpu.StopLines.Add(x)

                End If
                n.BackColor = c : BlinkSelectedNode()
            End If

        End If

    End Sub

    Private Sub SetNextInstruction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetNextInstructionMenu.Click

    End Sub

    Private Sub StepInto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StepIntoMenu.Click

    End Sub

    Private Sub StepOver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StepOverMenu.Click

    End Sub

    Private Sub RunToSelectedLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunToSelectedLineMenu.Click

    End Sub

    ''' <summary>
    ''' Restarts the count of seven blinks. Selected decides whether the node ends up selected or
    ''' unselected when the blinking stops.
    ''' </summary>
    Private Sub BlinkSelectedNode(Optional ByVal Selected As Boolean = True)
        blinkCounter = 0
        BlinkNodeTimer.Start() : mSelected = Selected
    End Sub

    ''' <summary>
    ''' Stops any blink in progress before moving the selection, so a running blink cannot reselect
    ''' the old node.
    ''' </summary>
    Private Sub StopBlinkAndSetCurrentNode(ByVal n As TreeNode)
        BlinkNodeTimer.Stop()
        mCurrentNode = n : tvwBox.SelectedNode = n
    End Sub

    Private blinkCounter As Integer
    Private mSelected As Boolean = True
    ''' <summary>
    ''' Each tick alternately clears and restores the selection of mCurrentNode. After seven ticks
    ''' it stops and leaves the selection as mSelected asks. Blink is Static, so its phase carries
    ''' over from one blink run to the next.
    ''' </summary>
    Private Sub BlinkNodeTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlinkNodeTimer.Tick
        blinkCounter += 1 : Static Blink As Boolean
        If Blink Then tvwBox.SelectedNode = Nothing Else tvwBox.SelectedNode = mCurrentNode
        Blink = Not Blink
        If blinkCounter = 7 Then
            BlinkNodeTimer.Stop()
            If mSelected Then tvwBox.SelectedNode = mCurrentNode Else tvwBox.SelectedNode = Nothing
            tvwBox.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Adds one node per executed instruction, using that element's program-tree text, and recurses
    ''' into Children. With TimeStampsCheck set, a 10-character time is put in front. Between 1 and
    ''' 999, the time is rounded to milliseconds: 12.34567 becomes " 12.346   ". At 1 or below, it
    ''' is shown in microseconds right-aligned: 0.000123 becomes "       123". At 999 or above it
    ''' stays "000.000000".
    ''' </summary>
    Private Sub PopulateHistoryTree(ByVal i As ExecutedInstruction, ByVal n As TreeNode)

        Dim s As String = ""

        If TimeStampsCheck.Checked Then
            s = "000.000000"
            Dim t As Double = i.timeStamp
            If t > 1 Then
                If t < 999 Then
                    ' Commas are replaced with points because Val accepts only a point as the
                    ' decimal separator, whatever the current culture writes.
                    Dim j As Double = Math.Round(t, 3), v As String = Replace(j.ToString, ",", ".")
                    j = Val(v) : v = Replace(j.ToString("#.000"), ",", ".")
                    Dim z As Integer = InStr(v, ".")
                    s = StrDup(3 - Strings.Left(v, z - 1).Length, " ") & v & StrDup(6 - Mid(v, z + 1).Length, " ")
                End If
            Else
                Dim j As Double = Math.Round(t * 1000000), v As String = j.ToString("0")
                j = Val(v) : v = j.ToString

                s = StrDup(s.Length - v.Length, " ") & v
            End If

            s &= " | "
        End If

        Dim p As TreeNode = n.Nodes.Add(s & NodesByXelement.Item(i.element).Text)
        kk += 1

        For Each t As ExecutedInstruction In i.Children
            PopulateHistoryTree(t, p)
        Next
    End Sub

    Private Sub SavedCyclesCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavedCyclesCombo.SelectedIndexChanged
        ' With 0 saved cycles the History button is disabled.
        HistoryButton.Enabled = SavedCyclesCombo.SelectedIndex <> 0
    End Sub

    ''' <summary>
    ''' Climbs from n until it meets a Robot or Liftout element and returns that unit's node from
    ''' Robots or Liftouts, using Number minus one. For example, Robot 2 gives Robots(1). If no unit
    ''' is found before the root, it returns Nothing.
    ''' </summary>
    Private Function GetParentIPU(ByVal n As TreeNode) As TreeNode
        Do While n.Parent IsNot Nothing

            Dim x As XElement = n.Tag
            If x.Name = "Robot" Or x.Name = "Liftout" Then
                Dim y As List(Of TreeNode) = Liftouts
                If x.Name = "Robot" Then y = Robots
                Dim p As Integer = Val(x.Attribute("Number").Value)
                Return y(p - 1)
            End If

            n = n.Parent
        Loop
        Return Nothing

    End Function
End Class
