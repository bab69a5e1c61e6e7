' Compiled only when the BOOT symbol is not defined, this part of the main logger form holds its
' menu, button and timer handlers along with the message boxes that other code calls to inform or
' question the user. Most menu clicks open a dialog, and those needing rights first pass
' EnsureSupervisor. The list-clearing choices keep one menu item checked and store the threshold
' through SaveSetting and GetSetting. Selecting a row in lstLog selects its node in tvwBox, with
' InhibitCascade guarding against re-entry. Licence entry loops through a label until CheckLicence
' accepts a key or the user gives up, and operator login reuses frmLogin before refreshing
' lblOperator and the session.
#If Not BOOT Then
Imports Logger2008.PublicDictionariesListsObjects
Imports Logger2008.DralaliaGenerics
Imports DaltaNor
Partial Public Class frmLogger
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Item count above which lstBox is emptied when a threshold is chosen, with 0 meaning never;
    ''' SetClearList loads it and UncheckOther changes and stores it.
    ''' </summary>
    Dim AutomaticClearAfter As Integer

    Private Sub lstLog_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstLog.SelectedIndexChanged
        ' InhibitCascade is raised while this handler moves the tree selection, so any handler
        ' reacting to that move can tell it came from here; every path past this guard lowers it
        ' again.
        If InhibitCascade Then Exit Sub
        If lstLog.SelectedItems.Count > 0 Then
            InhibitCascade = True
            ' Only the first selected row counts; its Tag holds the tree node the entry belongs
            ' to, and EnsureVisible expands and scrolls the tree so that node is shown.
            Dim lvi As ListViewItem = lstLog.SelectedItems(0)
            If Not lvi Is Nothing Then
                tvwBox.SelectedNode = lvi.Tag
                tvwBox.SelectedNode.EnsureVisible()
            End If
        End If
        InhibitCascade = False
    End Sub

    Private Sub mnuCellContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCellContents.Click
        frmCells.ShowDialog(Me)
    End Sub

    Private Sub SaveLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveLogToolStripMenuItem.Click
        SaveLog(True)
    End Sub
    Private Sub ClearNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearNow.Click
        ' Both the message list and lstBox are emptied at once, whatever threshold is set.
        ClearListMessage()
        lstBox.Items.Clear()
    End Sub
    Private Sub ItemsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu1000.Click
        ' Each of the four threshold items sends itself to UncheckOther, which does the shared
        ' work.
        UncheckOther(mnu1000)
    End Sub

    Private Sub mnu10000_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu10000.Click
        UncheckOther(mnu10000)
    End Sub

    Private Sub mnu100_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu100.Click
        UncheckOther(mnu100)
    End Sub
    Private Sub mnuNever_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNever.Click
        UncheckOther(mnuNever)
    End Sub

    ''' <summary>
    ''' Acts only when the clicked item is now checked: it unchecks the other three so a single
    ''' choice stays marked, maps the item to its threshold, trims lstBox at once and stores the
    ''' value. Example: choosing mnu100 with 250 items listed sets AutomaticClearAfter to 100 and
    ''' removes all 250 items, not just the oldest 150. If the item is unchecked, nothing changes
    ''' and the stored threshold stays as it was.
    ''' </summary>
    Private Sub UncheckOther(ByVal Sender As ToolStripMenuItem)
        If Sender.Checked Then
            If Sender Is mnuNever Then
            Else
                mnuNever.Checked = False
            End If
            If Sender Is mnu10000 Then
            Else
                mnu10000.Checked = False
            End If
            If Sender Is mnu1000 Then
            Else
                mnu1000.Checked = False
            End If
            If Sender Is mnu100 Then
            Else
                mnu100.Checked = False
            End If
            If Sender Is mnuNever Then AutomaticClearAfter = 0
            If Sender Is mnu10000 Then AutomaticClearAfter = 10000
            If Sender Is mnu1000 Then AutomaticClearAfter = 1000
            If Sender Is mnu100 Then AutomaticClearAfter = 100
            ' A threshold of 0 (Never) skips the trim entirely.
            If AutomaticClearAfter > 0 Then
                If lstBox.Items.Count > AutomaticClearAfter Then
                    lstBox.Items.Clear()
                End If
            End If
            ' Stored as text under section Options, key ClearList; SetClearList reads the same key
            ' back.
            SaveSetting("Dralalia Logger 2008", "Options", "ClearList", AutomaticClearAfter.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Restores the threshold, defaulting to "0" (Never) when nothing is stored. A stored number
    ''' other than 0, 100, 1000 or 10000 is still used as the threshold but checks no menu item, and
    ''' non-numeric text makes CInt throw.
    ''' </summary>
    Private Sub SetClearList()
        AutomaticClearAfter = CInt(GetSetting("Dralalia Logger 2008", "Options", "ClearList", "0"))
        Select Case AutomaticClearAfter
            Case 0
                mnuNever.Checked = True
            Case 100
                mnu100.Checked = True
            Case 1000
                mnu1000.Checked = True
            Case 10000
                mnu10000.Checked = True
        End Select
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click, mnuContents.Click
        ' CheckAndProduceImages runs before the help window opens; frmHelp is shown modelessly, so
        ' this handler returns straight away.
        CheckAndProduceImages()
        frmHelp.Show()
    End Sub
    Private Sub RecreateHelp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecreateHelpMenu.Click
        basDocumentation.RecreateHelp()
    End Sub

    Private Sub IconsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IconsToolStripMenuItem.Click
        frmIcons.ShowDialog()
    End Sub

    Private Sub mnuSynchronizeWithFSAFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchronizeWithFSAFile.Click
        ' FSA synchronisation runs only once EnsureSupervisor(True) returns True.
        If EnsureSupervisor(True) Then
            FSA.Open_FSA()
        End If
    End Sub

    Private Sub StartNewDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStartNewDB.Click
        ' With gExec set, a runtime error continues at the next statement instead of stopping;
        ' otherwise error trapping is switched off and errors propagate to the caller.
        If gExec Then On Error Resume Next Else On Error GoTo 0
        ' With no open database there is nothing to save, so the menu does nothing.
        If gDB Is Nothing Then Exit Sub
        Dim DR As DialogResult = StartNewDatabaseMessage()
        If DR = Windows.Forms.DialogResult.Yes Then
            If EnsureSupervisor(True) Then
                Dim np As String = StartNewDatabase()
                ' StartNewDatabase returns the path the old database was saved under; an empty
                ' string is treated as failure.
                If np.Length > 0 Then
                    DatabaseSavedAsMessage(np)
                Else
                    DatabaseCouldNotBeCreatedMessage()
                End If
            End If
        End If
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click, mnuSettings.Click
        frmSettings.ShowDialog()
    End Sub

    Private Sub cmdCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCheck.Click
        If tvwBox.Nodes.Count = 0 Then Exit Sub
        ' The toolbar button's own checked state is the target state, and the walk begins at the
        ' first root node only, so other root nodes are not visited.
        CheckUncheckAll(tvwBox.Nodes(0), CType(sender, ToolStripButton).Checked)
        ' Check marks are saved once, after the whole tree has been updated.
        SaveAlarmCheckMarks()
    End Sub

    ''' <summary>
    ''' Logic_Wires nodes and their subtree are skipped. LogicWire nodes stop the walk below them.
    ''' Accessory nodes take the new state. Any other node with DralaliaBusId 0 or PositionsString "0"
    ''' is always left unchecked, whatever the button says.
    ''' </summary>
    Private Sub CheckUncheckAll(ByVal n As TreeNode, ByVal Checked As Boolean)
        ' Every node reached must carry a clsNodeInfo in its Tag, or the cast throws.
        Dim b As clsNodeInfo = CType(n.Tag, clsNodeInfo)
        Dim sn As TreeNode
        ' A Logic_Wires node keeps its own check state and its children are never visited.
        If b.Type = "Logic_Wires" Then
        Else
            If b.LogicWire Then
                Exit Sub
            ElseIf b.Type = "Accessory" Then
                n.Checked = Checked
            Else
                If b.DralaliaBusId = 0 Then
                    n.Checked = False
                ElseIf b.PositionsString = "0" Then
                    n.Checked = False
                Else
                    n.Checked = Checked
                End If
            End If
            ' Depth-first recursion: children are visited only after their parent has been set,
            ' and a LogicWire child ends only its own branch.
            For Each sn In n.Nodes
                CheckUncheckAll(sn, Checked)
            Next
        End If
    End Sub


    Private Sub cmdSMS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSMS.Click, SMSmenu.Click
        ' The SMS dialog opens only after EnsureSupervisor(False) agrees; otherwise the click is
        ' ignored.
        If EnsureSupervisor(False) Then frmSMS.ShowDialog(Me)
    End Sub

    Private Sub mnuOperators_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOperators.Click
        If EnsureSupervisor(False) Then frmOperators.ShowDialog()
    End Sub

    ''' <summary>
    ''' Turns a customer's application key into a licence key; cancelling the InputBox returns an
    ''' empty string and ends here, and CreateLicence returning an empty string is reported by
    ''' LicenceKeyNotMadeMessage.
    ''' </summary>
    Private Sub ObtainLicence(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLicence.Click
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim title As String = gTR("Logger Licence Key")
        Dim Key As String = InputBox("Customer's application key", title)
        If Key.Length > 0 Then
            Dim lk As String = CreateLicence(Key)
            If lk.Length > 0 Then LicenceKeySavedAsMessage(lk) Else LicenceKeyNotMadeMessage()
        End If
    End Sub

    Private Sub EnableLicence_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnableLicence.Click
        EnableLicence()
    End Sub
    ''' <summary>
    ''' Each rejected key jumps back to legalKey to ask again. An empty entry leaves the loop and
    ''' the outcome depends on gLicence: when set, the last entry is written to Licence.txt in the
    ''' application folder, overwriting it, and the licence application file is removed; when not
    ''' set, answering Yes to the retry question starts over.
    ''' </summary>
    Private Sub EnableLicence()
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim LK As String = ""
        Dim LicName As String = gAppPath & "\Licence.txt"
        Dim msg As String = gTR("Licence was not found, please register your Licence")
legalKey:
        LK = InputBox(msg, mnuEnableLicence.Text)
        If LK.Length > 0 Then
            If CheckLicence(LK) Then
            Else
                GoTo legalKey
            End If
        End If
        If gLicence Then
            FoundDralaliaLoggerLicenceMessage(LK)
            ' OpenTextFile with ForWriting and create set to True makes the file if needed and
            ' replaces its contents; TristateFalse writes it as ASCII.
            With fso.OpenTextFile(LicName, Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateFalse)
                .Write(LK)
            End With
            LicName = gAppPath & "\Logge Licence Application.txt"
            If fso.FileExists(LicName) Then
                ' The True argument forces deletion even when the file is read-only.
                fso.DeleteFile(LicName, True)
            End If
        Else
            Dim DR As DialogResult = LoggerLicenceNotFoundMessage()
            If DR = Windows.Forms.DialogResult.Yes Then GoTo legalKey
        End If
    End Sub
    ''' <summary>
    ''' Variant used while producing help: the prompt opens at screen position 100,100, prefilled
    ''' with the current key, and the method writes no file and shows no message. It returns on an
    ''' empty entry or an accepted key and loops on any other.
    ''' </summary>
    Friend Sub EnableLicenceForHelp()
        Dim l As String = GetLicenceKey()
        Dim LK As String = ""
        Dim LicName As String = gAppPath & "\Licence.txt"
        Dim msg As String = gTR("Licence was not found, please register your Licence")
legalKey:
        LK = InputBox(msg, mnuEnableLicence.Text, l, 100, 100)
        If LK.Length = 0 Then Exit Sub
        If CheckLicence(LK) Then Exit Sub
        GoTo legalKey
    End Sub

    Private Sub LoginOperator(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoginOperator.Click
        OperatorLogin()
    End Sub
    Private Sub OperatorLogin()
        ' DialogResult is preset to Cancel and the form closed before being shown modally again,
        ' so a result left from an earlier showing is not read as a fresh one.
        frmLogin.DialogResult = Windows.Forms.DialogResult.Cancel
        frmLogin.Close()
        Try
            frmLogin.ShowDialog()
            Dim msg As String
            ' lblOperator.Tag holds the untranslated default caption; without it, neither the
            ' label nor the session is touched.
            If lblOperator.Tag Is Nothing Then Exit Sub
            msg = gTR(lblOperator.Tag.ToString)
            ' With an operator logged in, the label shows the name and login time, for example
            ' "name (14:05:32)"; otherwise it shows the translated default caption.
            If gOperatorID > 0 Then
                msg = gOperator & " (" & gNow().ToLongTimeString & ")"
            End If
            lblOperator.Text = msg
            ' The session is restarted after every completed login dialog, whoever ends up logged
            ' in.
            StartStopSession(True, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lblOperator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOperator.Click
        OperatorLogin()
    End Sub
    ''' <summary>
    ''' Clears the operator ID first, so True comes back only when the login dialog set a new
    ''' positive ID. OperatorClosing is set on frmLogin before it is shown.
    ''' </summary>
    Private Function RequireOperatorClosing() As Boolean
        gOperatorID = 0
        frmLogin.OperatorClosing = True
        OperatorLogin()
        Return (gOperatorID > 0)
    End Function

    Private Sub staLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles staLabel.Click
    End Sub
    Private Sub tmrMaintenance_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMaintenance.Tick, mnuCheckMaintenances.Click
        ' Skipped while help is being produced, for both the timer tick and the menu item.
        If basDocumentation.ProducingHelp Then Exit Sub
        CheckMaintenances()
    End Sub
    ''' <summary>
    ''' Calls CheckStatus with an empty string on every node info found under the XML name
    ''' Maintenance; both the maintenance timer and its menu item end up here.
    ''' </summary>
    Public Sub CheckMaintenances()
        'Select All where "maintenance" exist
        For Each ni As clsNodeInfo In basGlobal.GetNodeInfosOfXmlName("Maintenance", Nothing, False, "")
            ni.Maintenance.CheckStatus("")
        Next
    End Sub

    Public Sub StartSimulationMenu_Click() Handles StartSimulationMenu.Click, SimButton.Click
        ' The same menu item and button toggle the simulation, and EnableControls refreshes the
        ' controls after either change.
        If SimulationOnGoing Then
            StopSimulation(False)
        Else
            StartSimulation()
        End If
        EnableControls()
    End Sub

    Private Sub tmrSimulate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSimulate.Tick
        ' Each tick of tmrSimulate handles one round of pending messages through TreatMessages.
        TreatMessages()
    End Sub

    Private Sub DimensionsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DimensionsMenu.Click
        frmDimensions.ShowDialog()
    End Sub

    Private Sub CoordinatesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoordinatesMenu.Click
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim el As Xml.XmlElement = CType(gCleaningLine.Tag, clsNodeInfo).XmlElement
        ' A missing Commited attribute on the cleaning line's XML element is taken to mean
        ' dimensions are undefined; the user may define them first, and answering No still opens
        ' the coordinates dialog.
        If el.HasAttribute("Commited") Then
            frmCoordinates.ShowDialog()
        Else
            Dim DR As DialogResult = DefineDimensionsMessage()
            If DR = Windows.Forms.DialogResult.Yes Then
                frmDimensions.ShowDialog()
            Else
                frmCoordinates.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Debug listing of digital alarms plus every instrument node: for each, the node text is
    ''' printed, then the text of each affected position, then a blank line. Debug.Print output
    ''' appears only in debug builds.
    ''' </summary>
    Private Sub TestInstrumentsAndDigitalAlarmsPositions()
        Dim ln As List(Of clsNodeInfo) = GetNodeInfosOfXmlName("Digital_Alarm", Nothing, False, "")
        For Each n As TreeNode In gInstruments
            ln.Add(CType(n.Tag, clsNodeInfo))
        Next
        For Each ni As clsNodeInfo In ln
            Dim lo As List(Of TreeNode) = ni.AffectedPositions()
            Debug.Print(ni.Node.Text)
            For Each n As TreeNode In lo
                Debug.Print(n.Text)
            Next
            Debug.Print("")
        Next
    End Sub

    Private Sub staDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles staDate.Click
        ' Saves the log exactly as the Save Log menu item does.
        SaveLog(True)
        If gExec Then
        End If
    End Sub

    ''' <summary>
    ''' Checks the even bus addresses 160 through 190 (16 addresses), reading the first node
    ''' registered at each, and returns False at the first robot found running. Example: if 164 is
    ''' running, msg is shown once when non-empty, False is returned and 166 onwards are not
    ''' checked. Addresses with no registered node count as stopped.
    ''' </summary>
    Friend Shared Function EnsureAllRobotsStopped(ByVal msg As String, ByVal tit As String, ByVal type As MsgBoxStyle) As Boolean
        For busId As Byte = 160 To 190 Step 2
            If NodesByBusAddress.ContainsKey(busId) Then
                Dim ni As clsNodeInfo = CType(NodesByBusAddress(busId)(0).Tag, clsNodeInfo)
                If ni.Status = dralaliaRobotOrLiftoutStatus.dralalia_1_Running Then
                    If msg.Length > 0 Then MsgBox(msg, type, tit)
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    Friend Sub CloseSimulatorMessage()
        Dim msg As String
        msg = gTR("Please close Simulator before closing the application.")
        MyMsgBox(msg, MsgBoxStyle.Information, gTR("Closing"))
    End Sub
    Friend Function AreYouSureToCloseMessage() As Boolean
        Dim tit As String = gTR("Logger is on")
        ' True only when the user answers Yes.
        Dim msg As String = tit & "." & vbCrLf & vbCrLf & gTR("Are you sure to close?")
        Return (MyMsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, tit) = Windows.Forms.DialogResult.Yes)
    End Function
    Friend Function BasketStillInLineMessage() As DialogResult
        Dim msg As String = gTR("There are still baskets in the line!")
        msg &= vbCrLf & gTR("These baskets will be saved as they are.")
        msg &= vbCrLf & gTR("All robots must be stopped before recovery file can be produced.")
        msg &= vbCrLf & gTR("Please stop all robots before closing Logger.")
        msg &= vbCrLf & gTR("Are you sure to stop?")
        ' DefaultButton2 makes No the default, so pressing Enter does not stop the logger.
        Dim Options As MsgBoxStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2
        Return MyMsgBox(msg, Options, gTR("Stop Logger"))
    End Function

    Friend Sub LoggerStoppedDueToDisconnection()
        Dim msg As String = "Logger was stoped due to disconnection from the DaltaNor Device"
        MyMsgBox(gTR(msg), MsgBoxStyle.Exclamation)
    End Sub
    Friend Sub CouldNotStartNewSessionMessage()
        MyMsgBox(gTR("Could not start a new Dralalia Logger session!"), MsgBoxStyle.Exclamation)
    End Sub
    Friend Sub OperatorMustBeLoggedInMessage()
        ' The dialog shows the translated text, while LogEvent records the untranslated text.
        Dim msg As String = "An operator must be logged in to start Dralalia Logger!"
        MyMsgBox(gTR(msg), MsgBoxStyle.Exclamation, gTR("Start Logger"))
        LogEvent("Logger was not started." & vbCrLf & msg)
    End Sub
    Friend Sub MustReadParametersMessage()
        Dim msg As String = "Must read a program file to get the messages with parameters for each robot."
        MyMsgBox(gTR(msg) & vbCrLf & gTR("Dralalia Logger will not start."), MsgBoxStyle.Exclamation, gTR("Start Logger"))
        LogEvent("Logger was not started." & vbCrLf & msg)
    End Sub
    Friend Sub MustReadIOsMapping()
        Dim msg As String = "Must read IOs mapping file to register activation of accessories (setting in section Logger)"
        MyMsgBox(gTR(msg) & vbCrLf & gTR("Dralalia Logger will not start."), MsgBoxStyle.Exclamation, gTR("Start Logger"))
        LogEvent("Logger was not started." & vbCrLf & msg)
    End Sub
    Friend Function AskToStopLoggerMessage(ByVal timeout As Integer) As DialogResult
        ' The timeout in seconds is placed between two translated fragments, for example "... more
        ' than 30 seconds.".
        Dim msg As String = gTR("Subscriptions are taking more than") & " " & timeout & " " & gTR("seconds") & "." & vbCrLf & gTR("Check USB-connection to the machine.") & vbCrLf & vbCrLf & gTR("Stop Logger?")
        Dim Options As MsgBoxStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2
        Return MyMsgBox(msg, Options)
    End Function
    Friend Function AskToContinueAnywayMessage(ByVal nt As String) As DialogResult
        Dim msg As String = gTR("The machine is not responding.") & nt & vbCrLf & gTR("Check USB-connection to the machine.") & vbCrLf & vbCrLf & gTR("Continue anyway?")
        Dim Options As MsgBoxStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2
        Return MyMsgBox(msg, Options)
    End Function

    Friend Sub RemovedSubscriptionsMessage(ByVal m As String)
        m = gTR("The following subscriptions were removed:") & vbCrLf & vbCrLf & m
        MyMsgBox(m, MsgBoxStyle.Exclamation, gTR("Prepare Subscriptions"))
    End Sub

    Friend Sub CouldNotCreateDaltaNorObjectMessage()
        Dim msg As String = gTR("Could not create DaltaNor object.")
        ' Err.Description holds the last runtime error, so this must run right after the failed
        ' creation, before Err is cleared.
        msg &= vbCrLf & Err.Description
        msg &= vbCrLf & gTR("You probably need to to install the Service Pack 1 for Dot Net Framework 2.0.")
        msg &= vbCrLf
        msg &= vbCrLf & gTR("For more information, see in folder doc 'DaltaNor device driver on XP (or Vista).htm'.")
        MyMsgBox(msg, MsgBoxStyle.Information, mnuCheckUsb.Text)
    End Sub
    Friend Sub FoundUSBdeviceMessage()
        ' The version shown is whatever usb.GetReleaseID returns for the connected device.
        Dim msg As String = gTR("Found DaltaNor device") & vbCrLf & _
            "DaltaNor.dll " & _
            gTR("version") & " " & _
            usb.GetReleaseID()
        MyMsgBox(msg, MsgBoxStyle.Information, mnuCheckUsb.Text)
    End Sub
    Friend Sub CouldNotFindDaltaNordeviceMessage()
        MyMsgBox(gTR("Could not find DaltaNor device!"), MsgBoxStyle.Critical, mnuCheckUsb.Text)
    End Sub
    Friend Function ResetMaintenanceMessage(ByVal n As TreeNode) As DialogResult
        Dim msg As String = _
            gTR("This action will reset the maintenance!") & vbCrLf & n.Text & vbCrLf & gTR("Are you sure?")
        Return MyMsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, n.Text)
    End Function
    Friend Function StartNewDatabaseMessage() As DialogResult
        Dim msg As String = _
            gTR("This will save the current database") & vbCrLf & gDB.Name & vbCrLf & vbCrLf & _
            gTR("A new empty working database will be created") & vbCrLf & vbCrLf & _
            gTR("Are you sure?")
        Return MyMsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, mnuStartNewDB.Text)
    End Function
    Friend Sub DatabaseSavedAsMessage(ByVal np As String)
        Dim msg As String = _
            gTR("The database was saved as") & ":" & vbCrLf & np & vbCrLf & vbCrLf & _
            gTR("A new empty working database has been created") & ": " & vbCrLf & gDB.Name
        MyMsgBox(msg, MsgBoxStyle.Information, mnuStartNewDB.Text)
    End Sub
    Friend Sub DatabaseCouldNotBeCreatedMessage()
        Dim msg As String = gTR("The new database could not be created")
        MyMsgBox(msg, MsgBoxStyle.Exclamation, mnuStartNewDB.Text)
    End Sub
    Friend Sub LicenceKeySavedAsMessage(ByVal key As String)
        ' The key file is named after the key itself and lives in the application folder; while
        ' help is being produced no file is written, but the message still shows that path.
        Dim LicName As String = gAppPath & "\" & key & ".txt"
        If ProducingHelp Then
        Else
            With fso.OpenTextFile(LicName, Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateFalse)
                .Write(key)
            End With
        End If
        Dim title As String = gTR("Logger Licence Key")
        Dim msg As String = title & vbCrLf & "Licence Key: " & key
        msg &= vbCrLf & gTR("Saved as") & ": " & vbCrLf & LicName
        MyMsgBox(msg, MsgBoxStyle.Information, title)
    End Sub
    Friend Sub LicenceKeyNotMadeMessage()
        Dim title As String = gTR("Logger Licence Key")
        ' MakerKeyFile is added so the user can see which key file was looked for.
        MyMsgBox(gTR("No licence key was made: Dralalia's private key is not on this PC") & vbCrLf & MakerKeyFile, MsgBoxStyle.Exclamation, title)
    End Sub
    Friend Sub FoundDralaliaLoggerLicenceMessage(ByVal Key As String)
        MyMsgBox(gTR("Found Dralalia Logger Licence.") & vbCrLf & Key, MsgBoxStyle.Information, mnuEnableLicence.Text)
    End Sub
    Friend Function LoggerLicenceNotFoundMessage() As DialogResult
        Dim LK As String = gTR("Licence was not found, please register your Licence")
        Return MyMsgBox(LK & vbCrLf & gTR("Retry?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, mnuEnableLicence.Text)
    End Function
    Friend Function DefineDimensionsMessage() As DialogResult
        Dim DD As String = gTR("Dimensions have not been defined.") & vbCrLf & gTR("Do you want to define them now?")
        Return MyMsgBox(DD, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, CoordinatesMenu.Text)
    End Function

    Private Sub cmdBarcodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBarcodes.Click
    End Sub
    Private Sub LatestBarcodeLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LatestBarcodeLabel.Click
        StopAllRobots()
    End Sub

    Private Sub cmdLogSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogSettings.Click, mnuLogSettings.Click
        frmLogSettings.ShowDialog(Me)
    End Sub

    Private Sub tmrBarcode_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrBarcode.Tick
        ' The barcode timer tick and a click on the label both hide the labels.
        hideLabels()
    End Sub

    Private Sub lblLatestBarcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLatestBarcode.Click
        hideLabels()
    End Sub

    Private Sub txttest_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txttest.MouseDoubleClick
        ' Takes comma-separated decimal values, converts each with Val then CByte, and sends them
        ' to bus address 160. Example "5,12,3" sends 5, then 12 passed through
        ' ConvertByteToBinaryHex, then 3. Non-numeric parts become 0, and values outside 0 to 255
        ' make CByte throw.
        Dim s() As String = Split(txttest.Text, ",")
        Dim b(s.Length - 1) As Byte
        For i As Integer = 0 To s.Length - 1
            b(i) = CByte(Val(s(i)))
            If i = 1 Then b(i) = ConvertByteToBinaryHex(b(i))
        Next
        ' The message is sent and echoed only after the device reports it is ready to send.
        If usb.waitForReadyToSend(True) Then
            usb.sendArray(160, b)
            MsgBox("Sent message = " & txttest.Text)
        End If
    End Sub
End Class
#End If
