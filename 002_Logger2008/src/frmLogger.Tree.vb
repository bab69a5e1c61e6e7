' Runs the logger main form's tree of plant nodes and the menus around it. Node data lives in the
' clsNodeInfo object in each TreeNode's Tag, so every handler casts the Tag before acting. The
' check handlers keep logic wire subscriptions and alarm check marks in line with the tree. The
' context menu handlers open dialogs for baskets, maintenance, interventions and node properties.
' The command handlers open report forms or send fixed byte commands to the robots. The flags `al`
' and `InhibitCascade` stop check and selection handlers from re-entering while the code itself
' changes check marks or list selection.
Imports System.Drawing.Printing

Partial Public Class frmLogger
    Inherits System.Windows.Forms.Form

    Private Sub CheckUSB(ByVal Silent As Boolean)
        'Checks USB to identify if logger connected. Shows result.
        Dim msg As String = "", Img As String, Tip As String
        ' The interim image shows a check is in progress. FoundUSBdevice is cleared first, so a
        ' lookup that fails or throws leaves it False.
        cmdUSBstatus.Image = imgUSB.Images("USB_CHECK32")
        FoundUSBdevice = False
        If usb IsNot Nothing Then
            Try
                If usb.lookForLogger() Then
                    FoundUSBdevice = True
                    ' Silent only suppresses the message boxes; the button image and tooltip below
                    ' are updated in every case.
                    If Not Silent Then Call FoundUSBdeviceMessage()
                Else
                    If Not Silent Then Call CouldNotFindDaltaNordeviceMessage()
                End If
            Catch ex As Exception
                If Not Silent Then GiveErrorMessage(ex.Message, mnuCheckUsb.Text, "")
            End Try
        Else
            If Not Silent Then CouldNotCreateDaltaNorObjectMessage()
        End If

        ' Defaults to the off icon and text, and switches to on only when lookForLogger returned
        ' True.
        Img = "USB_OFF32"
        Tip = "OFF"
        If FoundUSBdevice Then
            Img = "USB_ON32"
            Tip = "ON"
        End If
        cmdUSBstatus.Image = imgUSB.Images(Img)
        cmdUSBstatus.ToolTipText = Tip
    End Sub

    Private Sub mnuExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExpand.Click
        If tvwBox.Nodes.Count > 0 Then Call ExpandCollapseNodes(tvwBox.Nodes(0), True)
    End Sub

    Private Sub mnuCollapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCollapse.Click
        If tvwBox.Nodes.Count > 0 Then Call ExpandCollapseNodes(tvwBox.Nodes(0), False)
    End Sub
    ''' <summary>
    ''' Walks the subtree depth first, applying Expand or Collapse to every node.
    ''' </summary>
    Friend Sub ExpandCollapseNodes(ByVal n As TreeNode, ByVal Expander As Boolean)
        'Expands all if True, collapses all if False
        Dim c As TreeNode
        If Expander Then n.Expand() Else n.Collapse()
        For Each c In n.Nodes
            Call ExpandCollapseNodes(c, Expander)
        Next
        ' After a collapse, the root, gCleaningLine and its "Module" children are expanded again,
        ' so the top structure stays visible. For example, collapsing from the root still leaves
        ' each module under the cleaning line open.
        If Not Expander Then
            tvwBox.Nodes(0).Expand()
            For Each n In gCleaningLine.Nodes
                If CType(n.Tag, clsNodeInfo).XmlElement.Name = "Module" Then
                    n.Expand()
                End If
            Next
            gCleaningLine.Expand()
        End If
    End Sub

    Private Sub mnuToolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolbar.Click
        ToolStripMain.Visible = mnuToolbar.Checked
        ' CInt(True) is -1 in VB, so Math.Abs stores "1" when checked and "0" when not.
        SaveSetting("Dralalia Logger 2008", "Options", "Toolbar-frmLogger", Math.Abs(CInt(mnuToolbar.Checked)).ToString)
    End Sub
    Sub cmdToggleText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToggleText.Click
        ToggleText()
        ' Stored without Math.Abs, so the setting reads "-1" when checked and "0" when not.
        SaveSetting("Dralalia Logger 2008", "Options", "Show Text", CInt(mnuToggleText.Checked).ToString)
    End Sub
    Private Sub ToggleText()
        ' Only ToolStripLabel items are touched. Labels whose name occurs inside "SimLabel
        ' HelpLabel" keep their visibility whatever the toggle.
        For Each o In ToolStripMain.Items
            If o.GetType.Name = "ToolStripLabel" Then
                Dim lbl As ToolStripLabel = o
                If InStr("SimLabel HelpLabel", lbl.Name) = 0 Then lbl.Visible = mnuToggleText.Checked
            End If
        Next
    End Sub

    Private Sub RegisterVisit(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterVisitMenu.Click
        ' When gExec is set, runtime errors are skipped line by line; otherwise they are raised
        ' normally.
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim sel As TreeNode
        sel = tvwBox.SelectedNode
        If sel Is Nothing Then Exit Sub
        Dim n As clsNodeInfo
        n = sel.Tag
        If n Is Nothing Then Exit Sub
        ' Only Position nodes that have an XML element in XmlByNode can carry the RegisterVisit
        ' attribute.
        If n.Type <> "Position" Then Exit Sub
        If Not XmlByNode.ContainsKey(sel) Then Exit Sub
        If EnsureSupervisor(True) Then
            ' The menu's Checked state is already the new value when this runs. It is copied to
            ' the node info and written to the XML as "1" or "0".
            n.RegisterVisit = RegisterVisitMenu.Checked
            Dim ch As String
            ch = "0"
            If n.RegisterVisit Then ch = "1"
            XmlByNode(sel).SetAttribute("RegisterVisit", ch)
        Else
            ' Without supervisor rights the menu check is flipped back, so it keeps matching the
            ' unchanged node value.
            RegisterVisitMenu.Checked = Not RegisterVisitMenu.Checked
        End If

    End Sub

    Private Sub tvwBox_BeforeCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwBox.BeforeCheck
        Dim cni As clsNodeInfo = e.Node.Tag
        If cni.Type <> "Maintenance" Then
            If cni.LogicWire Then
            ElseIf cni.Type = "Accessory" Then
            Else
                ' Other nodes can be checked only when they carry a bus id; a DralaliaBusId of 0
                ' cancels the check. Maintenance, logic wire and accessory nodes are always
                ' allowed.
                e.Cancel = CType(e.Node.Tag, clsNodeInfo).DralaliaBusId = 0
            End If
        End If
    End Sub
    Private Sub tvwBox_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBox.AfterCheck
        ' Ignored while the main menu is disabled, and while `al` is set, which happens while this
        ' handler unchecks child nodes itself.
        If mnuStrip.Enabled = False Then Exit Sub
        If al Then Exit Sub

        Dim HasUpdated As Boolean = False
        ' Check changes made from code raise the event with Action Unknown, so only user clicks
        ' get past here. The `n.Parent.Checked` assignments below therefore do not cascade back
        ' into this handler.
        If e.Action <> TreeViewAction.Unknown Then
            Dim n As TreeNode = e.Node
            Dim cni As clsNodeInfo = n.Tag
            ' Checking the Logic_Wires group node clears it instead: the group and all its wire
            ' children are unchecked, and a subscription is removed for each child that was
            ' checked.
            If cni.Type = "Logic_Wires" Then
                n.Checked = False
                al = True
                For Each nd In n.Nodes
                    If nd.Checked Then
                        Dim k As String = clsSubscription.MakeKey(nd.Tag)
                        Subscriptions.Remove(k)
                        HasUpdated = True
                    End If
                    nd.Checked = False
                Next
                al = False
            Else
                ' Alarm check marks are saved before the maintenance and basket alarm state are
                ' updated from the new check.
                Call SaveAlarmCheckMarks()
                If cni.XmlElement.Name = "Maintenance" Then
                    cni.Maintenance.GeneratesAlarm = n.Checked
                    cni.Maintenance.CheckStatus("")
                End If
                If cni.DralaliaBusId > 0 Then
                    If gActiveAlarms.ContainsKey(cni.DralaliaBusId) Then
                        Call AlarmAffectsBaskets(gActiveAlarms(cni.DralaliaBusId), cni)
                    End If
                End If
                If cni.LogicWire Then
                    If n.Checked Then
                        ' Checking a wire also checks its parent group and adds a subscription for
                        ' the wire.
                        n.Parent.Checked = True
                        Call clsSubscription.AddLogicWire(cni)
                        HasUpdated = True
                        If Not gExec Then
                            If cni.LogicMax.Length = 0 Then
                            End If
                        End If
                    Else
                        Dim k As String = clsSubscription.MakeKey(cni)
                        If Subscriptions.ContainsKey(k) Then
                            Subscriptions.Remove(k)
                            HasUpdated = True
                        End If
                    End If
                    ' The parent's check mirrors whether any sibling wire is still checked. With
                    ' two wires where only the other one stays checked, the parent stays checked;
                    ' when neither is checked, it is cleared.
                    If Not n.Checked Then
                        Dim AnyChecked As Boolean = False
                        For Each c In n.Parent.Nodes
                            If c.Checked Then
                                AnyChecked = True
                                Exit For
                            End If
                        Next
                        n.Parent.Checked = AnyChecked
                    End If
                End If
            End If
            ' Subscriptions are refreshed once, after all removals and additions, and only if any
            ' of them happened.
            If HasUpdated Then Call clsSubscription.RefreshLogicWireSubscriptions(False)
        End If
    End Sub
    Private Sub tvwBox_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwBox.NodeMouseClick
        ' Selecting the node under the pointer on click or mouse down makes the right-click menu,
        ' which reads SelectedNode, act on the node that was clicked.
        Dim t As TreeNode = tvwBox.GetNodeAt(e.X, e.Y)
        If t IsNot Nothing Then tvwBox.SelectedNode = t
    End Sub
    Private Sub tvwBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwBox.MouseDown
        Dim t As TreeNode = tvwBox.GetNodeAt(e.X, e.Y)
        If t IsNot Nothing Then tvwBox.SelectedNode = t
    End Sub
    Private Sub tvwBox_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwBox.MouseMove
        Dim n As TreeNode
        n = tvwBox.GetNodeAt(e.X, e.Y)
        ' Hovering a node rebuilds the context menu and its tooltip for it, so the tooltip text is
        ' current before it is shown.
        If n IsNot Nothing Then PrepareContextMenu(n)
        If Not gExec Then staLabel.Text = e.Location.ToString + " " + MousePosition.ToString
    End Sub

    Private Sub mnuPopup_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuPopup.Opening
        Call PrepareContextMenu(tvwBox.SelectedNode)
    End Sub
    ''' <summary>
    ''' Sets which menu items are visible for the node's element type and fills in the ID and basket
    ''' texts. It also sets the node's tooltip, and it returns early for logic wire nodes.
    ''' </summary>
    Friend Sub PrepareContextMenu(ByVal n As TreeNode)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If n Is Nothing Then Exit Sub
        Dim cni As clsNodeInfo = Nothing
        Dim x As System.Xml.XmlElement = Nothing
        cni = n.Tag
        If cni Is Nothing Then Exit Sub
        x = cni.XmlElement
        If x Is Nothing Then Exit Sub
        If cni Is Nothing Then Exit Sub
        If cni.LogicWire Then Exit Sub
        mnuBasket.Visible = cni.Baskets.Count > 0
        MaxBasketsMenu.Visible = x.Name = "Position"
        RegisterVisitMenu.Visible = cni.Type = "Position"
        If cni.Type = "Position" Then
            RegisterVisitMenu.Checked = cni.RegisterVisit
            MaxBasketsMenu.Text = gTR("Max baskets") & " = " & cni.MaxBaskets
        End If
        EditMaintenanceMenu.Visible = x.Name = "Maintenance"
        MaintenanceDoneMenu.Visible = x.Name = "Maintenance"
        RemoveMaintenanceMenu.Visible = x.Name = "Maintenance"
        ' InStr tests whether the element name occurs as a substring of the list. Maintenance,
        ' Digital_Alarm, Master_Basket and Logic_Wires nodes therefore hide the add maintenance
        ' and intervention items.
        AddMaintenanceMenu.Visible = InStr("Maintenance, Digital_Alarm, Master_Basket, Logic_Wires", x.Name) = 0
        mnuIntervention.Visible = InStr("Maintenance, Digital_Alarm, Master_Basket, Logic_Wires", x.Name) = 0
        Dim a As String = ""
        Dim pcx As New List(Of String)
        Dim msg As String = ""
        ' Each non-empty or positive identifier adds one translated "label=value" part. For
        ' example, PosID "P3" and address 12 join as "PositionID='P3' | Address=12".
        If cni.PosID.Length > 0 Then pcx.Add(gTR("PositionID") + "='" + cni.PosID + "'")
        If cni.DralaliaBusAddress > 0 Then pcx.Add(gTR("Address") + "=" + CStr(cni.DralaliaBusAddress))
        If cni.DralaliaBusId > 0 Then pcx.Add(gTR("BusID") + "=" + CStr(cni.DralaliaBusId))
        If cni.DralaliaBusLabel.Length > 0 Then pcx.Add(gTR("BusLabel") + "=" + cni.DralaliaBusLabel)
        If cni.PositionsString.Length > 0 Then pcx.Add(gTR("Positions") + "=" + cni.PositionsString)
        If cni.LogicWireKey.Length > 0 Then pcx.Add("LogicWireKey=" + cni.LogicWireKey)
        Dim k As String
        For Each k In pcx
            msg += a + k
            a = " | "
        Next
        n.ToolTipText = msg
        mnuID.Text = msg
        mnuID.Visible = msg.Length > 0

        ' The menu shows only the first basket; when there are more, a count suffix such as " (3
        ' baskets)" is appended.
        If cni.Baskets.Count > 0 Then
            Dim b As Basket = cni.Baskets(0)
            If cni.Baskets.Count > 1 Then
                msg = " (" & cni.Baskets.Count & " " & gTR("baskets") & ")"
            Else
                msg = ""
            End If
            With mnuBasket
                .Text = gTR("Basket") + " " + gTR("Number") + " " + CStr(b.Number) + " " + gTR("Code") + " " + CStr(b.Code) + msg
            End With
        End If
        ' By this point msg holds the basket count suffix when the node has baskets, and the ID
        ' text when it has none.
        Sep1.Visible = msg.Length > 0 Or cni.Baskets.Count > 0
        Sep2.Visible = InStr("Maintenance, Digital_Alarm, Master_Basket, Logic_Wires", x.Name) = 0
    End Sub

    Private Sub mnuBasket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBasket.Click
        If tvwBox.SelectedNode Is Nothing Then Exit Sub
        Dim n As clsNodeInfo = tvwBox.SelectedNode.Tag
        If n.Baskets.Count = 0 Then Exit Sub
        ' Rebuilds the menu data for the selected node before the basket dialog receives that
        ' node.
        Call PrepareContextMenu(tvwBox.SelectedNode)
        frmBasket.Node = tvwBox.SelectedNode
        frmBasket.ShowDialog(Me)
    End Sub

    Private Sub mnuIntervention_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIntervention.Click
        Dim sel As TreeNode = tvwBox.SelectedNode
        If sel Is Nothing Then Exit Sub
        ' The logic wires group is recognised by its translated caption, and no intervention is
        ' opened for it.
        If sel.Text = gTR("Logic Wires") Then Exit Sub
        If sel IsNot Nothing Then
            frmIntervention.Node = sel
            frmIntervention.ShowDialog(Me)
        End If
    End Sub

    Private Sub MaintenanceClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditMaintenanceMenu.Click
        If gExec Then On Error Resume Next Else On Error GoTo 0

        Dim sel As TreeNode
        sel = tvwBox.SelectedNode
        If sel Is Nothing Then Exit Sub
        Dim n As clsNodeInfo
        n = sel.Tag
        If n Is Nothing Then Exit Sub
        If n.XmlElement.Name <> "Maintenance" Then Exit Sub
        Dim m As clsMaintenance
        m = n.Maintenance
        If m Is Nothing Then Exit Sub
        Call ShowMaintenance(m)
    End Sub
    Private Sub MaintenanceDoneMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaintenanceDoneMenu.Click
        ' No null check is made on the Tag here; when gExec is set, a missing node info is skipped
        ' by the error mode rather than stopping the handler.
        If gExec Then On Error Resume Next Else On Error GoTo 0

        Dim sel As TreeNode
        sel = tvwBox.SelectedNode
        If sel Is Nothing Then Exit Sub
        Dim n As clsNodeInfo = sel.Tag
        Dim m As clsMaintenance = n.Maintenance
        If m Is Nothing Then Exit Sub
        ' The maintenance is reset only after the user confirms with Yes.
        If ResetMaintenanceMessage(sel) = Windows.Forms.DialogResult.Yes Then
            m.MaintenanceDone()
        End If
    End Sub
    Private Sub ShowMaintenance(ByVal m As clsMaintenance)
        Dim f As frmMaintenance
        f = New frmMaintenance()
        ' The dialog receives the result of EnsureSupervisor(False) as its Supervisor flag.
        f.Supervisor = EnsureSupervisor(False)
        f.Maintenance = m
        f.ShowDialog()
    End Sub

    Private Sub tvwBox_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBox.AfterSelect
        If gExec Then On Error Resume Next Else On Error GoTo 0
        ' `InhibitCascade` is set by ShowPositionInList while it selects a list item. A selection
        ' event raised during that step exits here, and the flag is cleared after the call
        ' returns.
        If InhibitCascade Then Exit Sub
        Call ShowPositionInList(e.Node)
        InhibitCascade = False
    End Sub
    Private Sub ShowPositionInList(ByVal n As TreeNode)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim cni As clsNodeInfo = n.Tag
        If cni.LogicWire Then Exit Sub
        InhibitCascade = True
        Dim p As TreeNode
        p = n
        ' Climbs from the clicked node to its nearest "Position" ancestor, or the node itself, and
        ' selects that position's item in the list. If no such ancestor exists, nothing is
        ' selected.
        While p IsNot Nothing
            If CType(p.Tag, clsNodeInfo).XmlElement.Name = "Position" Then Exit While
            p = p.Parent
        End While
        If p Is Nothing Then Exit Sub
        cni = p.Tag
        If cni.ListItem IsNot Nothing Then
            With cni.ListItem
                .Selected = True
                .EnsureVisible()
            End With
        End If
    End Sub

    Private Sub tvwBox_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwBox.NodeMouseDoubleClick
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim cni As clsNodeInfo
        cni = e.Node.Tag
        If cni Is Nothing Then Exit Sub
        ' Maintenance nodes open the maintenance editor. Any other node opens the properties
        ' window, loading its tree on first use, or moves that window to this node.
        Select Case cni.XmlElement.Name
            Case "Maintenance"
                If cni.Maintenance IsNot Nothing Then Call ShowMaintenance(cni.Maintenance)
            Case Else
                If frmProps.tvwbox.Nodes.Count = 0 Then
                    ' Hiding before Show(Me) lets the window be shown again with this form as
                    ' owner.
                    frmProps.Hide()
                    frmProps.Show(Me)
                    frmProps.LoadTree()
                Else
                    frmProps.TryToSetNode(e.Node)
                End If
        End Select
    End Sub
    Private Sub AddMaintenance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddMaintenanceMenu.Click
        If gExec Then On Error Resume Next Else On Error GoTo 0

        Dim sel As TreeNode
        sel = tvwBox.SelectedNode
        If sel Is Nothing Then Exit Sub
        Dim n As clsNodeInfo = sel.Tag
        If n Is Nothing Then Exit Sub
        Dim m As clsMaintenance
        m = n.Maintenance
        ' Adding is offered only when the node has no maintenance yet and supervisor rights are
        ' granted.
        If m Is Nothing Then
            If EnsureSupervisor(False) Then
                Dim x As TreeNode
                x = AddMaintenance(sel, m)
                ' The new node's info gets a reference back to its tree node, and check marks are
                ' saved, before the editor opens.
                CType(x.Tag, clsNodeInfo).Node = x
                Call SaveAlarmCheckMarks()
                Call ShowMaintenance(m)
            End If
        End If
    End Sub
    Private Sub RemoveMaintenance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveMaintenanceMenu.Click
        If gExec Then On Error Resume Next Else On Error GoTo 0

        Dim sel As TreeNode
        sel = tvwBox.SelectedNode
        If sel Is Nothing Then Exit Sub
        Dim n As clsNodeInfo = sel.Tag
        If n Is Nothing Then Exit Sub
        Dim m As clsMaintenance
        m = n.Maintenance
        If m IsNot Nothing Then
            ' Removal also requires supervisor rights.
            If EnsureSupervisor(False) Then RemoveMaintenance(sel)
        End If
    End Sub

    Private Sub lstBox_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstBox.ColumnClick
        ' Sorts the list by the clicked column.
        Call SortMyListView(lstBox, e.Column, False, False)
    End Sub

    Private Sub NodePropertiesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NodePropertiesMenu.Click
        frmProps.Hide()
        frmProps.Show(Me)
        If frmProps.tvwbox.Nodes.Count = 0 Then
            frmProps.LoadTree()
        End If
    End Sub

#Region " Command buttons "
    Private Sub cmdAlarms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAlarms.Click, mnuAlarms.Click
        Call ShowOrActivateForm(frmAlarms)
    End Sub

    Private Sub mnuInstrumentsReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInstruments.Click, mnuInstruments.Click
        Call ShowOrActivateForm(frmInstruments)
    End Sub

    Private Sub cmdDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDatabase.Click, mnuDatabase.Click
        ' The baskets form's Mode is reset before it is shown or activated.
        frmBaskets.Mode = ""
        Call ShowOrActivateForm(frmBaskets)
    End Sub

    Private Sub BasketsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBaskets.Click, mnuBaskets.Click
        Call ShowOrActivateForm(frmCurrent)
    End Sub

    Private Sub mnuPrintout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintout.Click, cmdPrintout.Click
        Call ShowOrActivateForm(frmPrintout)
    End Sub


    Private Sub cmdMaintenances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMaintenances.Click, mnuMaintenances.Click
        Call ShowOrActivateForm(frmMaintenances)
    End Sub

    Private Sub cmdInterventions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InterventionsMenu.Click, cmdInterventions.Click
        Call ShowOrActivateForm(frmInterventions)
    End Sub
    Private Sub mnuStopIPU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStopIPU.Click
        ' The command is sent only while a transmission is in progress.
        If TransMissionOngoing Then Call StopInDebug()
    End Sub
    ''' <summary>
    ''' Sends a fixed three-byte command, then waits about one second while pumping window messages.
    ''' UI events can therefore run during the wait.
    ''' </summary>
    Sub StopInDebug()
        Dim msg(2) As Byte, t1 As DateTime
        msg(0) = &H1
        msg(1) = &H49
        msg(2) = &HD
        Call SendMessageToRobots(msg)
        t1 = Now
        While Now.Subtract(t1).TotalSeconds <= 1
            Application.DoEvents()
        End While
    End Sub

    Private Sub mnuStepIPU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStepIPU.Click
        If Not TransMissionOngoing Then Exit Sub
        Dim msg(3) As Byte
        ' Same four-byte form as the start command; the two differ only in the third byte.
        msg(0) = &H1B
        msg(1) = &H1
        msg(2) = &H47
        msg(3) = &HD
        Call SendMessageToRobots(msg)
    End Sub

    Private Sub mnuStartIPU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStartIPU.Click
        If Not TransMissionOngoing Then Exit Sub
        Dim msg(3) As Byte
        msg(0) = &H1B
        msg(1) = &H1
        msg(2) = &H48
        msg(3) = &HD
        Call SendMessageToRobots(msg)
    End Sub

    Private Sub EditToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuIPU.Click
        If TransMissionOngoing Then
            Dim msg(2) As Byte
            msg(0) = &H1
            msg(1) = &H46
            msg(2) = &HD
            Call SendMessageToRobots(msg)
        End If
    End Sub

#End Region 'Command buttons


    Private Sub cmdClearList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lstBox.Items.Clear()
    End Sub


    Private Sub mnuToggleList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Hiding the list shows the log list, and the debug list's contents are discarded.
        lstBox.Visible = Not lstBox.Visible
        ShowDebugList(Not lstBox.Visible)
        If Not lstBox.Visible Then lstBox.Items.Clear()
    End Sub

    Private Sub mnuDebugList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDebugList.Click
        ShowDebugList(mnuDebugList.Checked)
    End Sub
    ''' <summary>
    ''' Switches between the debug list and the log list by visibility and z-order. The debug list's
    ''' toolbar follows its visibility, and its items are cleared when hidden.
    ''' </summary>
    Private Sub ShowDebugList(ByVal Show As Boolean)
        lstBox.Visible = Show
        ToolStripListBox.Visible = Show
        If Show Then
            lstBox.BringToFront()
            ToolStripListBox.Visible = True
        Else
            lstLog.BringToFront()
            lstBox.Items.Clear()
            ToolStripListBox.Visible = False
        End If
    End Sub

    Private Sub lstLog_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstLog.MouseEnter
    End Sub
    Private Sub lstLog_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstLog.MouseMove
        ' Each log item's Tag is a TreeNode whose own Tag is the clsNodeInfo. The basket popup is
        ' filled only for positions with MaxBaskets above 1 that hold at least one basket.
        currentPositionInBasketList = Nothing
        Dim info As ListViewHitTestInfo
        info = lstLog.HitTest(e.Location)
        Dim eItem As ListViewItem = info.Item
        If Not (eItem Is Nothing) Then
            Dim n As TreeNode = eItem.Tag
            Dim c As clsNodeInfo = n.Tag
            If c.MaxBaskets > 1 Then
                If c.Baskets.Count > 0 Then
                    currentPositionInBasketList = c
                    refreshBasketsList()
                End If
            End If
            ' The popup sits 10 pixels right of and below the pointer and fills the rest of the
            ' client area. For example, in a 400x300 client area with the pointer at (100,50), it
            ' is 290 by 240.
            Dim pt As Point = e.Location
            pt.Offset(New Point(10, 10))
            lstBaskets.Location = pt
            lstBaskets.Size = New Size(lstLog.ClientRectangle.Width - e.X - 10, lstLog.ClientRectangle.Height - e.Y - 10)
            lstBaskets.Visible = (c.MaxBaskets > 1 AndAlso c.Baskets.Count > 0)
        Else
            lstBaskets.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the popup list from the current position's baskets: one row per basket, showing its
    ''' oven position index rounded to two decimals and its number and code.
    ''' </summary>
    Private Sub refreshBasketsList()
        If currentPositionInBasketList Is Nothing Then Exit Sub
        Dim item As ListViewItem
        Dim groupItem As ListViewItem.ListViewSubItem
        lstBaskets.Items.Clear()
        For Each bk In currentPositionInBasketList.Baskets
            item = lstBaskets.Items.Add(Math.Round(bk.OvenPositionIndex, 2).ToString)
            groupItem = item.SubItems.Add(gTR("Basket") + " N°")
            groupItem.Text = groupItem.Text + " " + CStr(bk.Number) + ", " + gTR("code") + " = " + CStr(bk.Code)
            ' The duration of the basket's last visit is appended when it has any visits.
            If bk.Visits.Count > 0 Then
                Dim x As Visit = bk.Visits.Last
                groupItem.Text = groupItem.Text + " " + gTR("Duration") + " = " + x.DurationString
            End If
        Next
    End Sub
End Class
