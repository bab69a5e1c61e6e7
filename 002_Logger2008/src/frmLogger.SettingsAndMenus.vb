' Partial form code that applies stored settings to the main window, keeps its menus and toolbar
' in step with the logger state, and handles closing, language switching and the recent-files
' list. SetIniProperties restores the alarm check marks and timer intervals, and tmrRefresh then
' calls EnableControls on every tick to recompute which commands are available from globals such
' as TransMissionOngoing, SimulationOnGoing, gDoc and the tree contents. The recent list lives in
' a text file beside the application, one path per CRLF-terminated line, and the File menu is
' rebuilt from it after each change. Changing the language re-translates every open form and
' stores the choice.
Partial Public Class frmLogger
    Inherits System.Windows.Forms.Form

    Private Sub SetIniProperties()
        Dim xnd As TreeNode
        ' The recordset holds the IDs of the tree nodes that carry an alarm check mark; if it is
        ' Nothing, neither the check marks nor any timer interval below is applied.
        Dim rst As dao.Recordset = AlarmCheckmarksRecordset
        Dim Ms As Integer

        If Not rst Is Nothing Then
            ' An empty table means no marks were ever saved, so every node from the root down is
            ' checked and that state is written back at once.
            If rst.RecordCount = 0 Then
                CheckUncheckAll(tvwBox.Nodes.Item(0), True)
                SaveAlarmCheckMarks()
            Else
                rst.MoveFirst()
                Do Until rst.EOF
                    ' An ID with no matching node makes the lookup or the assignment throw; the
                    ' error is swallowed so the remaining rows are still applied.
                    Try
                        xnd = NodesByNodeID(CInt(Val(rst.Fields("ID").Value)))
                        xnd.Checked = True
                    Catch ex As Exception

                    End Try
                    rst.MoveNext()
                Loop
            End If
            ' This value is used as milliseconds directly, while the intervals below are stored in
            ' seconds or minutes and scaled; zero falls back to 100 ms.
            Ms = GetInixSetting("Logger", "Reading Interval")
            If Ms = 0 Then Ms = 100
            tmrTreat.Interval = Ms
            '_________________________________ COLORS
            tvwBox.BackColor = Color.FromArgb(GetInixSetting("Colors", "Tree background color"))
            Ms = 1000 * GetInixSetting("Main Form", "Main Form Refresh Interval")
            If Ms <= 0 Then Ms = 1000
            tmrRefresh.Interval = Ms
            ' Stored in minutes, so a setting of 2 gives 120000 ms; zero or a negative value falls
            ' back to 5000 ms.
            Ms = 60000 * GetInixSetting("Logger", "Check DaltaNor Device Interval")
            If Ms <= 0 Then Ms = 5000
            tmrCheck.Interval = Ms
            Ms = 1000 * GetInixSetting("Alarms", "Alarms Form Refresh Interval")
            ' For the other forms' timers a zero or negative value leaves their current interval
            ' unchanged, with no fallback.
            If Ms > 0 Then frmAlarms.tmrRefresh.Interval = Ms
            Ms = 1000 * GetInixSetting("Instruments", "Save Value Interval")
            If Ms <= 0 Then Ms = 10000
            tmrSaveValues.Interval = Ms
            Ms = 1000 * GetInixSetting("Instruments", "Instruments Form Refresh Interval")
            If Ms > 0 Then frmInstruments.tmrRefresh.Interval = Ms
            Ms = 1000 * GetInixSetting("Instruments", "Graph Refresh Interval")
            If Ms > 0 Then frmInstruments.tmrGraph.Interval = Ms
            Ms = 1000 * GetInixSetting("Instruments", "Request Setpoint every")
            ' A positive value here replaces the save-values interval set just above, so the later
            ' setting wins whenever it is present.
            If Ms > 0 Then tmrSaveValues.Interval = Ms
            Ms = 1000 * GetInixSetting("Alarms", "Maintenance Alarm Check Interval")
            If Ms > 0 Then tmrMaintenance.Interval = Ms
        End If
    End Sub

    Private Sub ToggleStrips(ByVal Enabled As Boolean)
        mnuStrip.Enabled = Enabled
        ToolStripMain.Enabled = Enabled
        StaStrip.Enabled = Enabled
    End Sub

    Public Sub LoadProgressUpdate(ByVal Progress As Integer)
        ' Clamping to 98 keeps Progress + 1 within 99: a call with 100 shows 98 and then 99.
        If Progress >= 100 Then Progress = 98
        StatusProgress.Value = Progress
        StatusProgress.Value = Progress + 1
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Returns False when the close is abandoned, so callers such as mnuExit can stop; it also
    ''' returns True when no file is open and nothing is done.
    ''' </summary>
    Public Function CloseFile(Optional ByVal Quitting As Boolean = False) As Boolean
        '______________________________________________________
        If CurrentPath.Length > 0 AndAlso gDoc IsNot Nothing Then
            ' While transmission runs, the user must confirm and the logger must stop successfully
            ' before anything is saved or released.
            If TransMissionOngoing Then
                If Not AreYouSureToCloseMessage() Then Return False
                If Not StopLogger(False) Then
                    Return False
                End If
            End If
            ' The supervisor check is skipped when the application is quitting.
            If Not Quitting Then
                If Not EnsureSupervisor(False) Then Return False
            End If
            '_____________________________________ Save maintenances
            For Each Nx As clsNodeInfo In GetNodeInfosOfXmlName("Maintenance", Nothing, False, "")
                Nx.Maintenance.SaveMaintenance()
            Next
            '________________________________________________ Save document before close
            Try
                Dim cp As String = CurrentPath()
                gDoc.Save(cp)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, gTR("Saving cmgx"))
            End Try
            '___________________________________________________________ Set internals to Nothing
            IniDoc = Nothing
            '___________________________________________________                collections
            gDB.Close()
            ' The graphics form is closed only when its global instance exists.
            If gGraphics IsNot Nothing Then
                frmGraphics.Close()
            End If
            tvwBox.Nodes.Clear()
            CloseXML()
            ' Runs after the tree is cleared and the XML is closed, so the menus are recomputed
            ' for the no-document state.
            EnableControls()

            Me.Refresh()
            If Err.Number > 0 AndAlso Not gExec Then
                Stop
            End If
        End If
        Return True
    End Function

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click, mnuClose.Click
        CloseFile()
        SetCaption()
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        ' End terminates the process only when CloseFile succeeded; passing True skips the
        ' supervisor check.
        If Not CloseFile(True) Then Exit Sub
        End
    End Sub

    Private Sub mnuGraphics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGraphics.Click, cmdGraphics.Click
        ShowGraphics(Me)
    End Sub

    Private Sub LoadLanguages()
        '________________________________ DropDown name is ""
        mnuLanguages.DropDownItems.Clear()
        Dim s As String
        Dim mnu As ToolStripMenuItem = Nothing
        Dim lngs As List(Of String) = GetLanguages()
        s = ""
        ' Each menu item takes the language name as its text and its image from imgBox under the
        ' same key; Language_Click relies on that text.
        For Each s In GetLanguages()
            mnu = New ToolStripMenuItem(s, imgBox.Images(s))
            AddHandler mnu.Click, AddressOf Language_Click
            mnuLanguages.DropDownItems.Add(mnu)
        Next
    End Sub

    Private Sub Language_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' A ToolStripItem's ToString returns its Text, so the menu caption is passed on as the
        ' language name.
        ChangeLanguage(sender.ToString)
    End Sub

    Private Sub MarkCurrentLanguage()
        '_____________________________________ Check the proper menu item
        For Each mnu As ToolStripMenuItem In mnuLanguages.DropDownItems
            ' Only the item whose text equals CurrentLanguage exactly is checked; all others are
            ' unchecked.
            mnu.Checked = mnu.Text = CurrentLanguage
        Next
    End Sub

    Public Sub ChangeLanguage(ByVal Language As String)
        CurrentLanguage = Language
        Dim help As String = ""
        ' Forms are matched by their Name, and the translation is called on the default instance
        ' or global for each one that is open.
        For Each frm As Form In My.Application.OpenForms
            Select Case frm.Name
                Case "frmLogger"
                    Translator()
                Case "frmAbout"
                    frmAbout.Translator()
                Case "frmAlarms"
                    frmAlarms.Translator()
                Case "frmBaskets"
                    frmBaskets.Translate()
                Case "frmSettings"
                    frmSettings.Translator()
                Case "frmPrintouts"
                    frmPrintout.Translate()
                Case "frmOperators"
                    frmOperators.Translate()
                Case "frmInstruments"
                    frmInstruments.Translator()
                Case "frmSimulation"
                    frmSimulation.Translator()
                Case "frmGraphics"
                    gGraphics.Translator()
                Case "frmHelp"
                    ' Only the selected help topic's path is recorded here; reloading waits until
                    ' after the loop, so OpenForms is not altered while it is enumerated.
                    If frmHelp.tvwBox.SelectedNode IsNot Nothing Then help = frmHelp.tvwBox.SelectedNode.Tag.ToString
            End Select
        Next
        ' The help form is closed and shown again, then reloaded with the file name of the
        ' remembered topic in the new language.
        If help.Length > 0 Then
            frmHelp.Close()
            frmHelp.Show()
            frmHelp.LoadHelp(fso.GetFileName(help))
        End If
        ' The choice is saved in the registry through the VB SaveSetting store, under the Options
        ' section, for the next start.
        SaveSetting(appname:="Dralalia Logger 2008", section:="Options", key:="Language", setting:=Language)
        If Not gLicence Then LicenceApplication()
        '________________________________________ Check Mark the proper language in the menu
        MarkCurrentLanguage()
    End Sub

    Private Sub Translator()
        TagTranslator(cc)
        ' The two arrays are paired by index: each toolbar button gets its tooltip from the menu
        ' item at the same position, so both lists must keep the same order and at least as many
        ' buttons as menu items.
        Dim mnuButtons() As ToolStripMenuItem = {mnuClose, mnuStart, mnuStop, mnuResume, mnuPause, mnuAlarms, mnuInstruments, mnuDatabase, mnuBaskets, mnuSettings, mnuContents, mnuPrintout, mnuMaintenances, StartSimulationMenu, mnuGraphics}
        Dim tbButton() As ToolStripButton = {cmdClose, cmdStart, cmdStop, cmdResume, cmdPause, cmdAlarms, cmdInstruments, cmdDatabase, cmdBaskets, cmdSettings, cmdHelp, cmdPrintout, cmdMaintenances, SimButton, cmdGraphics}
        For i As Integer = 0 To mnuButtons.Length - 1
            ' For example, a menu text of "Start" with a shortcut display string of "F5" gives the
            ' tooltip "Start (F5)".
            tbButton(i).ToolTipText = mnuButtons(i).Text & " (" & mnuButtons(i).ShortcutKeyDisplayString & ")"
        Next

        cmdBarcodes.ToolTipText = gTR("Barcode queue")

        ' The first child of the root is the master-baskets node; it is renamed only when a tree
        ' is loaded.
        If tvwBox.Nodes.Count > 0 Then
            tvwBox.Nodes(0).Nodes(0).Text = gTR("Master Baskets")
            LoadListBox()
        End If
    End Sub

    Private Sub LoadRecent()
        Dim LastRecent As Integer
        Dim recentFile As String = gAppPath & "\" & "Openedcmgx.txt"

        ' The file is created empty when it is missing, so the read below always finds a file.
        If Not fso.FileExists(recentFile) Then
            fso.OpenTextFile(recentFile, Scripting.IOMode.ForWriting, True).Close()
        End If

        ' Items from the previous load are removed first, so repeated calls do not duplicate
        ' entries.
        For Each m As ToolStripItem In Recent
            mnuFile.DropDownItems.Remove(m)
        Next

        Recent = New List(Of ToolStripItem)

        Dim RecentStream As Scripting.TextStream = fso.OpenTextFile(recentFile, Scripting.IOMode.ForReading, , Scripting.Tristate.TristateFalse)
        If RecentStream.AtEndOfStream Then
            ' The item just before the first recent entry is hidden when the file is empty and
            ' shown otherwise.
            mnuFile.DropDownItems(FirstRecentIndex - 1).Visible = False
        Else
            mnuFile.DropDownItems(FirstRecentIndex - 1).Visible = True
            Dim s As String = RecentStream.ReadAll
            Dim n As Integer = 0
            Dim Cp As String
            Do
                ' Only lines ending in CRLF are read, which matches how AddToRecent writes each
                ' entry; text after the last CRLF is ignored.
                n = InStr(s, vbNewLine)
                If n = 0 Then Exit Do
                Cp = Strings.Left(s, n - 1)
                s = Mid(s, n + 2)
                If Cp.Length > 0 Then
                    ' Paths whose files no longer exist are skipped, and the list stops after 30
                    ' existing files.
                    If fso.FileExists(Cp) Then
                        LastRecent += 1
                        Recent.Add(mnuFile.DropDownItems.Add(Cp, Nothing, AddressOf Recent_Click))
                        If LastRecent = 30 Then Exit Do
                    End If
                End If
            Loop
        End If
        RecentStream.Close()
        RenumberRecentMenus()
    End Sub

    Private Sub RenumberRecentMenus()
        ' Position in this string gives the accelerator character: the first recent item gets "1.
        ' ", and the tenth gets "a. ".
        Dim rst As String = "123456789abcdefghijklmnopqrstuvxyz"
        Dim s As String, mnu As ToolStripMenuItem
        ' Every item from FirstRecentIndex to the end of the File menu is numbered, so the recent
        ' entries are expected to be the last items.
        For i As Integer = FirstRecentIndex To mnuFile.DropDownItems.Count - 1
            mnu = DirectCast(mnuFile.DropDownItems(i), ToolStripMenuItem)
            s = mnu.Text
            ' An existing prefix such as "3. " is stripped first, so renumbering after a reload or
            ' reorder does not stack prefixes.
            If Strings.Left(s, 3) Like "?. " Then
                s = Mid(s, 4)
            End If
            mnu.Text = Mid(rst, i - FirstRecentIndex + 1, 1) & ". " & s
        Next
    End Sub

    Private Sub Recent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim s As String = sender.ToString()
        Dim Path As String
        ' The display prefix added by RenumberRecentMenus is removed to get back the real path.
        If Strings.Left(s, 3) Like "?. " Then
            Path = Mid(s, 4)
        Else
            Path = s
        End If
        ' The clicked item is removed and the path re-added only when the file opens; AddToRecent
        ' then rebuilds the menu with this path first.
        If OpenFile(Path) Then
            mnuFile.DropDownItems.Remove(CType(sender, ToolStripMenuItem))
            RemoveFromRecent(Path)
            AddToRecent(Path)
        End If
    End Sub

    Private Sub AddToRecent(ByVal Path As String)
        Dim recentFile As String = gAppPath & "\" & "Openedcmgx.txt"

        If Not fso.FileExists(recentFile) Then
            fso.OpenTextFile(recentFile, Scripting.IOMode.ForWriting, True).Close()
        End If
        ' Removing first means a reopened path moves to the top instead of appearing twice.
        RemoveFromRecent(Path)
        Dim s As String = ""
        Dim ts As Scripting.TextStream = fso.OpenTextFile(recentFile, Scripting.IOMode.ForReading, , Scripting.Tristate.TristateFalse)
        If Not ts.AtEndOfStream Then
            s = ts.ReadAll()
        End If
        ts.Close()
        ' Prepending keeps the newest path first, which is the order LoadRecent shows.
        s = Path & vbNewLine & s
        ts = fso.OpenTextFile(recentFile, Scripting.IOMode.ForWriting, False)
        ts.Write(s)
        ts.Close()
        LoadRecent()
    End Sub

    Private Sub RemoveFromRecent(ByVal Path As String)
        Dim recentFile As String = gAppPath & "\" & "Openedcmgx.txt"
        Dim s As String = ""
        Dim fi As Scripting.TextStream
        Dim n As Integer
        If Not fso.FileExists(recentFile) Then
            fso.OpenTextFile(recentFile, Scripting.IOMode.ForWriting, True).Close()
        End If
        fi = fso.OpenTextFile(recentFile, Scripting.IOMode.ForReading, , Scripting.Tristate.TristateFalse)
        If Not fi.AtEndOfStream Then
            s = fi.ReadAll()
            fi.Close()
            Do
                ' The match is case-insensitive and includes the CRLF, and the loop removes every
                ' occurrence. For a 10-character path found at position 1, the text resumes at
                ' character 13, after the path and its two line-break characters.
                n = InStr(s, Path & vbNewLine, CompareMethod.Text)
                If n = 0 Then Exit Do
                s = Strings.Left(s, n - 1) & Mid(s, n + Path.Length + 2)
            Loop
            fi = fso.GetFile(recentFile).OpenAsTextStream(Scripting.IOMode.ForWriting, Scripting.Tristate.TristateFalse)
            fi.Write(s)
            fi.Close()
        Else
            ' For an empty file the stream is only closed, with nothing to rewrite.
            fi.Close()
        End If
    End Sub

    Friend Sub EnableControls()
        ' ___________________________________ From Windows
        gDralaliaMode = IO.File.Exists(gAppPath & "\DralaliaMode.txt")
        cmdPause.Visible = gDralaliaMode
        cmdResume.Visible = gDralaliaMode
        cmdLogSettings.Visible = gDralaliaMode Or Not gExec
        mnuLogSettings.Visible = gDralaliaMode Or Not gExec
        mnuLicence.Visible = gDralaliaMode
        '_______________________________________ Objects variables
        Dim n As TreeNode = tvwBox.SelectedNode
        Dim xnd As clsNodeInfo = Nothing
        If n IsNot Nothing Then xnd = CType(n.Tag, clsNodeInfo)
        '________________________________________________________ Booleans
        Dim TreeLoaded As Boolean = tvwBox.Nodes.Count > 0
        ' Starting, stopping, pausing and closing are refused during a simulation, even when a
        ' tree is loaded.
        Dim CanBeManiRobots As Boolean = TreeLoaded And Not SimulationOnGoing
        '_____________________________________________ Enable / disable menus
        mnuLoginOperator.Enabled = TreeLoaded
        mnuPausePolling.Visible = TransMissionOngoing
        mnuResumePolling.Visible = TransMissionOngoing
        If mnuPausePolling.Visible Then
            ' Pause and resume polling are offered in turn, following the USB object's Paused
            ' flag.
            mnuPausePolling.Enabled = Not usb.Paused
            mnuResumePolling.Enabled = usb.Paused
        End If
        '_________________________________ __________________________ Start
        mnuStart.Enabled = CanBeManiRobots AndAlso FoundUSBdevice And Not TransMissionOngoing And gDoc IsNot Nothing AndAlso gLicence
        '__________________________ Stop
        mnuStop.Enabled = CanBeManiRobots AndAlso FoundUSBdevice AndAlso TransMissionOngoing
        '________________________    Pause
        mnuPause.Enabled = CanBeManiRobots AndAlso FoundUSBdevice AndAlso TransMissionOngoing AndAlso tmrTreat.Enabled
        '________________________    Resume
        mnuResume.Enabled = CanBeManiRobots AndAlso FoundUSBdevice AndAlso TransMissionOngoing AndAlso Not tmrTreat.Enabled
        '_______________________     Close
        mnuClose.Enabled = CanBeManiRobots AndAlso gDoc IsNot Nothing
        '_____________________________ Refresh
        mnuRefresh.Enabled = CanBeManiRobots AndAlso FoundUSBdevice AndAlso TransMissionOngoing
        '_______________________________________ Simulations
        SimulationMenu.Enabled = TreeLoaded
        SimButton.Enabled = TreeLoaded

        staLabel.Text = ""
        If TransMissionOngoing Then
            Dim Msg As String = gBasketsCounter & " " & gTR("Baskets")
            ' While processing is paused, the status text also shows how many messages are waiting
            ' in Messages.
            If Not tmrTreat.Enabled Then Msg = Msg & " - " & Messages.Count & " " & gTR("Messages")
            staLabel.Text = Msg
        End If
        '_________________________________________________________ Show all Nodes
        mnuExpand.Enabled = TreeLoaded
        mnuCollapse.Enabled = TreeLoaded
        mnuGraphics.Enabled = TreeLoaded
        cmdGraphics.Enabled = TreeLoaded
        mnuAlarms.Enabled = TreeLoaded
        mnuInstruments.Enabled = TreeLoaded AndAlso gInstruments.Count > 0
        mnuDatabase.Enabled = TreeLoaded
        mnuBaskets.Enabled = (TransMissionOngoing Or SimulationOnGoing) AndAlso TreeLoaded AndAlso gBaskets.Count > 0
        mnuPrintout.Enabled = TreeLoaded
        mnuMaintenances.Enabled = TreeLoaded AndAlso gMaintenances.Count > 0
        InterventionsMenu.Enabled = TreeLoaded
        ' The icon is reset to the normal one on every call and turns red only while GetAlarms
        ' returns records during transmission or simulation.
        cmdAlarms.Image = img32.Images.Item("Alarm32")
        If TransMissionOngoing Or SimulationOnGoing Then
            Dim rs As dao.Recordset = GetAlarms(False)
            Try
                If rs.RecordCount > 0 Then
                    cmdAlarms.Image = img32.Images.Item("Alarm32red")
                End If
            Catch ex As Exception
            End Try
        End If
        ' The instruments menu state is combined with excludeAll through the button and then
        ' copied back, so both end up the same.
        cmdInstruments.Enabled = mnuInstruments.Enabled AndAlso Not excludeAll
        mnuInstruments.Enabled = cmdInstruments.Enabled
        SMSmenu.Enabled = TreeLoaded
        NodePropertiesMenu.Enabled = TreeLoaded
        mnuDebugList.Visible = gDralaliaMode
        mnuFile.Enabled = True
        mnuSynchronizeWithFSAFile.Enabled = gDoc IsNot Nothing AndAlso Not TransMissionOngoing
        mnuStartNewDB.Enabled = gDoc IsNot Nothing AndAlso Not TransMissionOngoing
        mnuSettings.Enabled = TreeLoaded
        mnuCellContents.Enabled = Not (TransMissionOngoing Or SimulationOnGoing)
        RecreateHelpMenu.Enabled = Not TransMissionOngoing
        mnuCheckMaintenances.Enabled = gMaintenances.Count > 0
        ' The caption is replaced only when no maintenances exist; it is not restored here once
        ' some are defined.
        If Not mnuCheckMaintenances.Enabled Then mnuCheckMaintenances.Text = gTR("No Maintenances defined")
        mnuDralaliaMode.Visible = gDralaliaMode
        mnuDralaliaMode.Enabled = TransMissionOngoing Or SimulationOnGoing
        Dim s As String = "Start Simulation"
        If SimulationOnGoing Then s = "Stop Simulation"
        StartSimulationMenu.Text = gTR(s)
        If SimulationOnGoing Then
            SimButton.Image = img32.Images.Item("SimON")
        Else
            SimButton.Image = img32.Images.Item("SimOFF")
        End If
        ' The toolbar buttons copy the menu states, so these lines must stay after the menu items
        ' are computed.
        cmdClose.Enabled = mnuClose.Enabled
        cmdStart.Enabled = mnuStart.Enabled
        cmdStop.Enabled = mnuStop.Enabled
        LatestBarcodeLabel.Visible = TransMissionOngoing Or SimulationOnGoing
        LatestCodeLabel.Visible = TransMissionOngoing Or SimulationOnGoing
        cmdResume.Visible = gDralaliaMode
        cmdPause.Visible = gDralaliaMode
        cmdResume.Enabled = mnuResume.Enabled
        cmdPause.Enabled = mnuPause.Enabled
        cmdAlarms.Enabled = mnuAlarms.Enabled
        cmdInstruments.Enabled = mnuInstruments.Enabled
        cmdBaskets.Enabled = mnuBaskets.Enabled
        cmdPrintout.Enabled = mnuPrintout.Enabled
        cmdSettings.Enabled = mnuSettings.Enabled
        cmdDatabase.Enabled = mnuDatabase.Enabled
        cmdMaintenances.Enabled = mnuMaintenances.Enabled
        cmdSMS.Enabled = SMSmenu.Enabled
        cmdSettings.Enabled = mnuSettings.Enabled
        cmdInterventions.Enabled = InterventionsMenu.Enabled
    End Sub

    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        ' Runs at the tmrRefresh interval set in SetIniProperties, so the clock and command states
        ' refresh together.
        staDate.Text = gNow.ToString
        EnableControls()
    End Sub

    Private Sub tmrUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
    End Sub

    Private Sub mnuPausePolling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPausePolling.Click
        If Not TransMissionOngoing Then Exit Sub
        If usb Is Nothing Then Exit Sub
        Dim msg As String = gTR("Stop all robots before pausing the polling loop!")
        usb.PausePolling()
        EnableControls()
    End Sub

    Private Sub mnuResumePolling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResumePolling.Click
        If Not TransMissionOngoing Then Exit Sub
        If usb Is Nothing Then Exit Sub
        usb.ResumePolling()
        ' Waits one second on the UI thread after resuming, before checking that all robots are
        ' stopped.
        Threading.Thread.Sleep(1000)
        If EnsureAllRobotsStopped("", mnuPausePolling.Text, MsgBoxStyle.Information) Then
            MsgBox(gTR("Wait 5 seconds before restarting the robots!"), MsgBoxStyle.Information, mnuResumePolling.Text)
        End If
        EnableControls()
    End Sub

    ''' <summary>
    ''' The same handler serves the subscription timer, but it does nothing unless transmission is
    ''' running.
    ''' </summary>
    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click, tmrSubscriptions.Tick, mnuRefreshSubscriptions.Click
        If TransMissionOngoing Then
            clsSubscription.RefreshAllSubscriptions(False)
        End If
    End Sub

    Private Sub mnuRefreshLogicWireSubscriptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefreshLogicWireSubscriptions.Click
        clsSubscription.RefreshLogicWireSubscriptions(False)
    End Sub

    Private Sub cmdPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPause.Click, cmdPause.Click
        PauseLogger()
    End Sub

    Private Sub cmdResume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResume.Click, cmdResume.Click
        ResumeLogger()
    End Sub

    Private Sub Start_Logger(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStart.Click, cmdStart.Click
        TryStartLogger()
    End Sub

End Class
