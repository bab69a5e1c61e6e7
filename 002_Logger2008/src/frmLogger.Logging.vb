' Runs a logging session of the main form: it starts the session, drains the incoming packets on a
' timer and stops it again. TryStartLogger checks the prerequisites, prepares the subscriptions,
' starts the USB polling loop and the timers, and creates a marker file on the desktop. Each
' tmrTreat tick pulls the queued packets one by one from the USB or simulation source and passes
' them to AddToListBox and TreatInput. StopLogger and Stop_Logger reverse these steps and delete
' the marker file. TransMissionOngoing and the Subscriptions dictionary are the shared state that
' the start, stop and timer handlers all read or reset.
Partial Public Class frmLogger
    Inherits System.Windows.Forms.Form

#Region "controls associated with form frmLogger"

    ''' <summary>
    ''' Used by the button and the menu item. After polling is flagged off and the robots are
    ''' stopped, the packets still buffered by the usb object are treated, so late messages reach
    ''' TreatInput before the situation is saved.
    ''' </summary>
    Private Sub Stop_Logger(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click, mnuStop.Click
        Dim LostInstructionsMessage As String = ""
        ' Confirmation is asked only while baskets are tracked; answering No leaves the logger
        ' running untouched.
        If gBaskets.Count > 0 Then
            If BasketStillInLineMessage() = DialogResult.No Then
                Exit Sub
            End If
        End If
        usb.RemovePollingFlag()
        StopAllRobots()
        Dim p As List(Of clsPacket)
        p = usb.GetAllPackets
        Debug.Print("usb.GetAllPackets = " & p.Count)
        ' Drains the list by always taking element 0 and removing it, so each packet is treated
        ' once and in list order.
        While p.Count <> 0
            Dim packet As clsPacket = p(0)
            TreatInput(packet)
            p.Remove(packet)
        End While

        ' SaveSituation runs before StopLogger because StopLogger clears every robot and liftout
        ' node's cells and sets it to Idle, which would be lost from the saved state.
        Call SaveSituation()
        Call StopLogger()
    End Sub

    ''' <summary>
    ''' Timer entry point. TreatMessagesBusy makes a tick that arrives while a previous drain is
    ''' still running log the event and skip, so packets are never treated by two overlapping
    ''' drains.
    ''' </summary>
    Private Sub TreatMessages(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrTreat.Tick
        Dim Busy As Boolean = TreatMessagesBusy
        If Busy Then
            LogEvent("Busy Exit from TreatMessages")
            Exit Sub
        End If
        TreatMessagesBusy = True
        Call TreatMessages()
        TreatMessagesBusy = False
        ' A cleared TransMissionOngoing after the drain means the device connection was lost.
        ' StopLogger returns False only when operator closing is required and refused, and then
        ' the logger is only paused by disabling this timer.
        If TransMissionOngoing = False Then
            If StopLogger() Then
                LogEvent("Logger was stoped due to disconnection from the DaltaNor Device")
                Call LoggerStoppedDueToDisconnection()
            Else
                Call PauseLogger()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pulls packets one at a time until the source returns Nothing, so one call empties whatever
    ''' is queued at that moment.
    ''' </summary>
    Friend Sub TreatMessages()
        Dim Filter As Boolean = False
        Dim Count As Integer
        Dim Message As String
        Dim p As clsPacket
        Message = "   "
        Do
            ' Uses simPoller while simulating and usb otherwise; the null-conditional call also
            ' yields Nothing when the chosen source is Nothing, which ends the loop.
            p = If(SimulationOnGoing, simPoller, usb)?.GetOnePackage()
            If p Is Nothing Then
                Exit Sub
            End If
            Count += 1
            ' Counter numbers packets within this call only: the third packet in one tick gets 3,
            ' and the numbering starts again at 1 on the next tick.
            p.Counter = Count

            AddToListBox(p, p.Check.ToString)
            TreatInput(p)
        Loop
    End Sub

    ''' <summary>
    ''' Builds a summary of the debug list: rows whose message starts with Chr(2) are counted as
    ''' instructions, together with the lost and duplicated instruction counts. A duplicate count
    ''' under 10 gets a leading space, so 5 gives " 5 duplicated" and lines stay aligned; the text
    ''' only goes to debug output.
    ''' </summary>
    Private Sub ClearListMessage()
        Dim Count As Integer
        Dim itm As ListViewItem
        Dim Message As String
        For Each itm In lstBox.Items
            ' SubItems(1) is the Message column laid out by RemakeDebugList.
            If Microsoft.VisualBasic.Left(itm.SubItems(1).Text, 1) = Chr(&H2) Then
                Count += 1
            End If
        Next

        Message = "Cleared " & lstBox.Items.Count & " packets, whereof instructions=" & Count & " " & Now() & " (" & GetLostInstructions()
        Count = DuplicatedInstructions()
        Dim space As String
        If Count < 10 Then
            space = " "
        Else
            space = ""
        End If
        Message = Message & " lost, " & space & Count & " duplicated instructions)"

        Debug.Print(Message)

    End Sub

    ''' <summary>
    ''' Adds a row only in gDralaliaMode, with the list visible and no simulation running. Nul bytes
    ''' are shown as Chr(141) so the text can be displayed. The five cells follow RemakeDebugList's
    ''' columns: Address, Message, Time Stamp, Control, Count.
    ''' </summary>
    Private Sub AddToListBox(ByVal m As clsPacket, ByVal Check As String)
        If Not gDralaliaMode Then
            Exit Sub
        End If
        If Not lstBox.Visible Then Exit Sub
        If SimulationOnGoing Then Exit Sub
        If m Is Nothing Then
            Exit Sub
        End If
        Dim s As String = Replace(enc.GetString(m.PacketArray), Chr(0), Chr(141))
        ' With the filter menu checked, messages beginning with "!c" are not listed; they are
        ' still treated by the caller.
        If FilterInstrumentsMenu.Checked Then
            If s.StartsWith("!c") Then
                Exit Sub
            End If
        End If

        Dim l As ListViewItem = Nothing
        l = lstBox.Items.Add(m.Address.ToString)

        l.SubItems.Add(s)
        l.SubItems.Add(gNow.ToString)
        l.SubItems.Add(m.Check.ToString)
        l.SubItems.Add(m.Counter.ToString)
        ' The list is emptied completely, not trimmed: with AutomaticClearAfter = 500 the 500th
        ' row triggers a clear. A value of zero or less disables this.
        If AutomaticClearAfter > 0 Then
            If lstBox.Items.Count >= AutomaticClearAfter Then
                lstBox.Items.Clear()
            End If
        End If
    End Sub

#End Region

#Region "Logger start-stop"

    ''' <summary>
    ''' Only the treat timer is disabled; the polling loop and subscriptions stay as they are, and
    ''' ResumeLogger re-enables the timer.
    ''' </summary>
    Public Sub PauseLogger()

        tmrTreat.Enabled = False
        EnableControls()
    End Sub

    Private Sub ResumeLogger()

        tmrTreat.Enabled = True
        EnableControls()
    End Sub


    ''' <summary>
    ''' Returns False only when Force is False, operator login is required and
    ''' RequireOperatorClosing fails; nothing is torn down in that case. Force skips the operator
    ''' check and is passed on to StartStopSession.
    ''' </summary>
    Private Function StopLogger(Optional ByVal Force As Boolean = False) As Boolean

        If Not Force Then
            If GetInixSetting("Logger", "Require Operator Login for Logger") = 1 Then
                If Not RequireOperatorClosing() Then
                    Return False
                End If
            End If
        End If
        frmInstruments.Close()
        clsSubscription.RefreshAllSubscriptions(True)
        usb.StartPollingLoop(False)
        ' Cleared before EnableTimers; the residence and presence timer handlers also test this
        ' flag and do nothing once it is False.
        TransMissionOngoing = False
        EnableTimers()

        StartStopSession(False, Force)

        ' BeginUpdate/EndUpdate suspend redrawing while every tree icon is reset.
        tvwBox.BeginUpdate()
        SetDefaultIcons(Nothing)
        tvwBox.EndUpdate()

        For Each n As TreeNode In RobotAndLiftoutNodesByAddress.Values
            CType(n.Tag, clsNodeInfo).ClearCells()
            CType(n.Tag, clsNodeInfo).Status = dralaliaRobotOrLiftoutStatus.dralalia_0_Idle
        Next
        Dim l As ListViewItem
        ' Blanks column 1 of every log row, the column tmrResidence_Tick fills with basket text.
        For Each l In lstLog.Items
            l.SubItems(1).Text = ""
        Next
        frmCells.Close()
        clsSubscription.RefreshAllSubscriptions(True)
        LogEvent("Logger was stopped.")
        Call SaveLog(True)
        ' The desktop marker file is created by TryStartLogger only after polling has started, so
        ' it exists only while a session runs.
        Dim MutexFileName As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\Logging.doNotRemove"

        If fso.FileExists(MutexFileName) Then
            fso.DeleteFile(MutexFileName, False)

        End If

        Return True
    End Function

    ''' <summary>
    ''' Does nothing but refresh the controls when gDoc is Nothing. A marker file left on the
    ''' desktop is deleted first, because a new one is created only on a successful start.
    ''' </summary>
    Private Sub TryStartLogger()
        If Not gDoc Is Nothing Then
            Dim FileName As String = ""
            Dim MutexFileName As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\Logging.doNotRemove"
            If fso.FileExists(MutexFileName) Then
                fso.DeleteFile(MutexFileName, True)
            End If

            If ReadRobotMessagesAndCells() Then
                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
                Dim RequireOperatorLoginDuringLogging As Integer = GetInixSetting("Logger", "Require Operator Login for Logger")
                ' A login prompt appears only when login is required and no operator is set. With
                ' the setting at 2 and gOperatorID = 0 there is no prompt, and the next test is
                ' False, so the operator message is shown.
                If RequireOperatorLoginDuringLogging = 1 AndAlso gOperatorID = 0 Then OperatorLogin()
                If RequireOperatorLoginDuringLogging = 0 Or gOperatorID > 0 Then

                    Dim r As Boolean = StartStopSession(True, False)
                    If r Then

                        basLogger.Initialize()

                        ' When bypass.txt exists, transmission is flagged on without
                        ' subscriptions, polling or timers. Exit Sub also skips the cursor reset
                        ' and EnableControls at the end.
                        Dim FoundFileName As String = gAppPath & "\bypass.txt"
                        If System.IO.File.Exists(FoundFileName) Then
                            TransMissionOngoing = True
                            Exit Sub
                        End If
                        ' The result is used further down: ghosts in line are populated only when
                        ' no saved situation was restored.
                        Dim UseSavedSituation As Boolean = RestoreSituation()
                        txtBox.Text = ""
                        RemakeDebugList()


                        If PrepareSubscriptions() Then

                            ' TransMissionOngoing takes the polling loop's start result, so the
                            ' timers, set-point request and marker file follow only a real start.
                            TransMissionOngoing = usb.StartPollingLoop(True)
                            If TransMissionOngoing Then
                                Call EnableTimers()
                                AskSetPoints()
                                LogEvent("Logger was started. " & Now.ToString(DateFormat))

                                Call PopulateMissedMessagesAndSteps()

                                fso.CreateTextFile(MutexFileName, True, False)
                                ShowGraphics(Me)
                                If Not UseSavedSituation Then
                                    ' Exceptions from populating ghosts are ignored so that a
                                    ' started session is not left half set up.
                                    Try
                                        populateGhostsInLine(UseSavedSituation)
                                    Catch ex As Exception

                                    End Try

                                End If

                            Else
                                LogEvent("The USB Polling Loop could not be started. Logger was not started.")
                                ' Polling is switched off explicitly after a failed start.
                                usb.StartPollingLoop(False)
                                CouldNotStartNewSessionMessage()

                            End If
                            LatestBarcodeLabel.Text = gTr("Latest Barcode")
                            LatestCodeLabel.Text = gTr("Latest Code")
                        Else
                            LogEvent("PrepareSubscriptions did not succeed. Logger was not started.")
                        End If
                    Else
                        LogEvent("Logger was not started.")
                    End If
                Else
                    OperatorMustBeLoggedInMessage()
                End If
                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            Else
                MustReadParametersMessage()
            End If
        End If

        EnableControls()
    End Sub

#End Region

#Region "listview"

    ''' <summary>
    ''' Rebuilds the debug list's five columns with translated headers; each column's Tag holds its
    ''' sort type by position (Address Numeric, Message String, Time Stamp Date, Control Numeric,
    ''' Count Numeric), so both split lists must have the same length.
    ''' </summary>
    Private Sub RemakeDebugList()
        With lstBox
            .Columns.Clear()
            .Items.Clear()
            Dim tags() As String = Split("Numeric String Date Numeric Numeric", " ")
            Dim i As Integer = 0
            For Each s As String In Split("Address,Message,Time Stamp,Control,Count", ",")
                .Columns.Add(gTR(s)).Tag = tags(i)
                i += 1
            Next
            Call ResizeListBox()
        End With
    End Sub


#End Region

#Region "Subscriptions"

    ''' <summary>
    ''' Walks the tree depth-first and adds subscriptions by bus address: &amp;H10–&amp;H64 gives
    ''' instruments (unless excluded by bus ID or excludeAll) or checked logic wires with a bus ID,
    ''' and &amp;HA0–&amp;HBE gives main units. &amp;H80–&amp;H9E, &amp;HE0, zero and other
    ''' addresses add nothing, but their child nodes are still visited.
    ''' </summary>
    Private Sub FillList(ByVal n As TreeNode)
        Dim d As clsNodeInfo = CType(n.Tag, clsNodeInfo)
        If d Is Nothing Then
            If Not gExec Then
                System.Diagnostics.Debugger.Break()
            End If
        End If
        Dim BusAddress As Byte = d.DralaliaBusAddress

        Dim sub1 As clsSubscription = New clsSubscription(d.Text)
        ' Lets the form process pending events during a long walk, so other handlers can run in
        ' the middle of it.
        Application.DoEvents()

        If BusAddress > 0 Then
            Select Case BusAddress
                Case &H10 To &H64
                    If d.Type = "Instrument" AndAlso d.DralaliaBusId > 0 Then
                        If Not excludeInstruments.Contains(d.DralaliaBusId) Then
                            If Not excludeAll Then
                                clsSubscription.AddInstrument(d)
                                ' Reset to Single.MaxValue, the same value checkInstruments
                                ' assigns after it refreshes a subscription.
                                d.CurrentValue = Single.MaxValue
                            End If
                        End If

                    Else
                        If d.LogicWire Then
                            If n.Checked Then
                                If d.DralaliaBusId > 0 Then clsSubscription.AddLogicWire(d)
                            End If
                        End If

                    End If

                Case &H80 To &H9E
                    Exit Select
                Case &HA0 To &HBE
                    Call clsSubscription.AddMainUnit(d)
                Case &HE0
            End Select
        End If
        Dim m As TreeNode
        For Each m In n.Nodes
            Call FillList(m)
        Next


    End Sub

    ''' <summary>
    ''' Runs only when usb.lookForLogger succeeds; the dictionary is rebuilt only when no
    ''' transmission is running. It starts with the main unit, adds the whole tree from the first
    ''' root node, then sends each subscription's start array and marks successes as Found. Unfound
    ''' entries are removed and reported at the end. The result is False only when the operator
    ''' chooses to abort.
    ''' </summary>
    Private Function PrepareSubscriptions() As Boolean
        Dim result As Boolean = True
        sw = Stopwatch.StartNew

        If usb.lookForLogger() Then
            If Not TransMissionOngoing Then
                Subscriptions = New Dictionary(Of String, clsSubscription)
                Call clsSubscription.AddMainUnit(Nothing)
                Call FillList(tvwBox.Nodes(0))
                Dim Starttime As DateTime = gNow()
                Dim Timeout As Integer = 10 ' seconds
                Dim Text As String = ""
                Dim Timeouts As Integer
                Dim Cycles As Integer
                For Each s As clsSubscription In Subscriptions.Values
                    Dim Address As Byte = s.Address
                    Dim StartArray() As Byte = s.StartArray
                    ' The Do loop runs once per subscription, because Exit Do ends it unless
                    ' Continue Do resends.
                    Do
                        If usb.SendArray(Address, StartArray) Then
                            s.Found = True
                        Else
                            Select Case Address
                                Case &H80 To &H9E, &HA0 To &HBE, &HC0
                                    Timeouts += 1
                                    ' Timeouts counts over all subscriptions, so only the very
                                    ' first failing unit-range send is retried; every later
                                    ' failure goes straight to the question.
                                    If Timeouts = 1 Then
                                        Continue Do
                                    End If
                                    ' Aborting empties Subscriptions, so nothing is reported as
                                    ' removed afterwards.
                                    If Not AskToContinueAnyway(Address) Then
                                        result = False
                                        Subscriptions = New Dictionary(Of String, clsSubscription)
                                        Exit For
                                    End If

                                Case Else
                                    Dim RunningTime As System.TimeSpan = gNow.Subtract(Starttime)

                                    ' Other addresses fail silently for the first 10 seconds since
                                    ' Starttime; after that the operator chooses. Each No restarts
                                    ' the window, and the third No (Cycles = 3) ends all sending
                                    ' with result still True.
                                    If RunningTime.TotalSeconds > Timeout Then

                                        If AskToStopLogger(Timeout) Then
                                            result = False
                                            Subscriptions = New Dictionary(Of String, clsSubscription)
                                            Exit For
                                        Else
                                            Starttime = gNow()
                                            Cycles += 1
                                            If Cycles > 2 Then Exit For
                                        End If
                                    End If
                            End Select
                        End If
                        Exit Do
                    Loop
                Next

            End If
            System.Windows.Forms.Cursor.Current = Cursors.Default
            InformOfRemovedSubscriptions()
        End If
        LogEvent("Prepare Subscriptions = " & sw.ElapsedMilliseconds & " ms")
        Return result
    End Function


    Private Function AskToStopLogger(ByVal Timeout As Integer) As Boolean
        Return AskToStopLoggerMessage(Timeout) = DialogResult.Yes
    End Function

    ''' <summary>
    ''' Names the first node found at that bus address in the question; if the lookup throws, the
    ''' question is asked without a name.
    ''' </summary>
    Private Function AskToContinueAnyway(ByVal k As Byte) As Boolean
        Dim s As String = ""
        Try
            s = NodesByBusAddress(k)(0).Text
        Catch ex As Exception

        End Try
        If s.Length > 0 Then s = " (" & s & ")"
        Return AskToContinueAnywayMessage(s) = DialogResult.Yes
    End Function

    ''' <summary>
    ''' Keys are collected first because removing entries while enumerating Subscriptions.Values
    ''' would throw. If a node lookup throws, the remaining keys stay in the dictionary, but the
    ''' text gathered so far is still shown.
    ''' </summary>
    Private Sub InformOfRemovedSubscriptions()
        Dim Removed As New List(Of String)
        Dim Text As String = ""
        For Each m As clsSubscription In Subscriptions.Values
            If Not m.Found Then
                Removed.Add(m.Key)
            End If
        Next
        Try
            For Each Key As String In Removed
                Dim m As clsSubscription = Subscriptions(Key)
                Subscriptions.Remove(Key)
                Text &= Key & " " & NodesByBusId(m.BusID).Text & vbCrLf
            Next
        Catch ex As Exception

        End Try
        If Text.Length > 0 Then Call RemovedSubscriptionsMessage(Text)
    End Sub

#End Region

    ''' <summary>
    ''' On each tick values are saved before instrument subscriptions are checked.
    ''' </summary>
    Private Sub tmrSaveValues_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrSaveValues.Tick
        Call SaveValues()
        checkInstruments()


    End Sub

    ''' <summary>
    ''' Refreshes the subscription of each instrument whose last value is older than twice
    ''' usb.FilterSeconds, unless the graphics already list it as not responding. With FilterSeconds
    ''' = 30 the limit is 60 s. Resetting CurrentValueDate to Now keeps it from being refreshed
    ''' again before another 60 s.
    ''' </summary>
    Private Sub checkInstruments()
        Dim done As New List(Of clsNodeInfo)
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim NodesInGraphics As New List(Of clsNodeInfo)
        If gGraphics IsNot Nothing Then
            NodesInGraphics = gGraphics.InstrumentsNotResponding
        End If
        For Each m As TreeNode In gInstruments

            Dim N As clsNodeInfo = CType(m.Tag, clsNodeInfo)
            If Not NodesInGraphics.Contains(N) Then
                If Now.Subtract(N.CurrentValueDate).TotalSeconds > usb.FilterSeconds * 2 Then
                    done.Add(N)
                    clsSubscription.RefreshInstrumentSubscription(N)
                    N.CurrentValue = Single.MaxValue
                    N.CurrentValueDate = Now

                    If Not gExec Then
                        LogEvent("Refreshed subscription for " & N.Node.Text & " = " & sw.ElapsedMilliseconds)
                    End If
                End If
            End If

        Next
    End Sub


    ''' <summary>
    ''' On Error Resume Next keeps the walk going past failing nodes.
    ''' </summary>
    Private Sub mnuRefreshTreeText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim m As TreeNode
        For Each m In tvwBox.Nodes
            mRefreshText(m)
        Next
    End Sub

    ''' <summary>
    ''' Assigning each node's text to itself, recursively, makes the tree redraw all labels.
    ''' </summary>
    Private Sub mRefreshText(ByVal n As TreeNode)
        n.Text = n.Text
        Dim n2 As TreeNode
        For Each n2 In n.Nodes
            mRefreshText(n2)
        Next
    End Sub

#Region "Timers"
    ''' <summary>
    ''' While transmitting or simulating, fills column 1 of each position's list row with its
    ''' baskets and column 2 with the time between takes. A multi-basket position groups by code,
    ''' for example "2 x Code 05, Code 07". A single-basket position shows number, code, entry time
    ''' and last visit duration.
    ''' </summary>
    Private Sub tmrResidence_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrResidence.Tick
        If Not (TransMissionOngoing Or SimulationOnGoing) Then
            Exit Sub
        End If


        Dim dummy As clsNodeInfo = Nothing
        Dim B As Basket = Nothing
        Dim Text As String = ""
        For Each target As String In NodesByPosID.Keys
            If NodesByPosID.ContainsKey(target) Then
                Dim n As TreeNode = NodesByPosID(target)
                dummy = Nothing
                Try
                    dummy = CType(n.Tag, clsNodeInfo)
                    ' Text is reset for each position, so a position without baskets shows an
                    ' empty cell.
                    Text = ""

                Catch ex As Exception
                    LogEvent("frmLogger.tmrResidence_Tick = " & ex.Message)
                End Try

                If Not dummy Is Nothing Then
                    If Not dummy.ListItem Is Nothing Then
                        Dim l As ListViewItem = dummy.ListItem
                        If dummy.Baskets.Count > 0 Then
                            If dummy.MaxBaskets > 1 Then
                                Dim baskets As New Dictionary(Of Byte, List(Of Basket))
                                Dim separator As String = ""
                                Dim c As List(Of Basket) = dummy.Baskets
                                ' c is the same list object as dummy.Baskets; it is reversed for
                                ' the grouping and reversed back afterwards, so the basket list
                                ' keeps its original order.
                                c.Reverse()
                                For Each B In dummy.Baskets
                                    If Not baskets.ContainsKey(B.Code) Then
                                        baskets.Add(B.Code, New List(Of Basket))
                                    End If


                                    baskets(B.Code).Add(B)
                                Next
                                c.Reverse()
                                For Each i As Byte In baskets.Keys
                                    If baskets(i).Count > 1 Then
                                        Text &= separator & baskets(i).Count & " x " & gTR("Code") & " " & i.ToString("00")
                                        separator = ", "
                                    Else
                                        Text &= separator & gTR("Code") & " " & i.ToString("00")
                                        separator = ", "
                                    End If
                                Next

                            Else
                                B = dummy.Baskets(0)
                                If B.Visits.Count > 0 Then
                                    Dim v As Visit = B.Visits(B.Visits.Count - 1)
                                    Text = " (" & v.DurationString & ") "
                                End If
                                ' For basket 12 with code 5 entered at 08:15:00 and one visit, the
                                ' text is "12 Code=05 Entered: 08:15:00" followed by the visit
                                ' duration in parentheses.
                                Text = B.Number & " " & gTR("Code") & "=" & B.Code.ToString("00") & " " & gTR("Entered") & ": " & B.Entered.ToString("HH:mm:ss") & Text
                            End If
                        End If
                        l.SubItems(1).Text = Text
                        If TimeDiffBetweenTakes.ContainsKey(n) Then
                            Text = "" & TimeDiffBetweenTakes(n) & " sec"
                            l.SubItems(2).Text = Text
                        End If
                    End If
                End If
            Else
                LogEvent("frmLogger.tmrResidence_Tick, pos ID not found = " & target)
            End If
        Next target
        If lstBaskets.Visible Then refreshBasketsList()
        checkOvenPositionIndices(Nothing)

    End Sub

    ''' <summary>
    ''' While transmitting, each tick sends to address &amp;HA0 the byte 66 followed by the flag
    ''' number from the settings; CByte requires that setting to be within 0–255.
    ''' </summary>
    Private Sub tmrLoggerPresent_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrLoggerPresent.Tick
        If TransMissionOngoing Then
            Dim PresenceFlag As Integer = GetInixSetting("Logger", "Flag number for Logger presence")
            usb.SendArray(&HA0, New Byte() {66, CByte(PresenceFlag)})
        End If
    End Sub

    Private Sub tmrSetpoint_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSetpoint.Tick
        AskSetPoints()
    End Sub

#End Region

#Region "Menu"


    Private Sub SupervisorPasswordMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupervisorPasswordMenu.Click
        frmNewPassword.ShowDialog()
    End Sub


    Private Sub SynchronizeSystemClockMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Times the automatic USB check and disables this timer when the Seconds part of the elapsed
    ''' time is above 5, so a slow check is not repeated on every tick.
    ''' </summary>
    Private Sub tmrCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrCheck.Tick
        Dim t As DateTime = gNow()
        CheckUSB(True)
        Dim p As System.TimeSpan = gNow() - t
        If p.Seconds > 5 Then tmrCheck.Enabled = False
    End Sub

    ''' <summary>
    ''' The manual checks from the menu and the button pass False, unlike the timer's automatic
    ''' check.
    ''' </summary>
    Private Sub mnuCheckUsb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCheckUsb.Click
        CheckUSB(False)
    End Sub

    Private Sub cmdUSBstatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUSBstatus.Click
        CheckUSB(False)
    End Sub
#End Region
End Class
