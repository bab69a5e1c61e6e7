' Runs a background thread that keeps reading packets from the logger device through mc and wraps
' each one with its source address and arrival time as a clsPacket. It appends each clsPacket to a
' shared buffer, which consumers empty with GetAllPackets or take one at a time with
' GetOnePackage. Adding to and taking from Packets happens under LockObject, mostly with short
' TryEnter timeouts, so a busy lock drops a packet rather than stalling the poller.
' IncludeInstrumentValue can throttle instrument values per bus id, and addDebugInfo keeps
' counters and writes the log lines selected in LogSettings. StartPollingLoop must run before
' polling, and a device exception inside the loop triggers a reconnect attempt.
Imports DaltaNor.I2C_dralalia
Imports System.Threading

Friend Class Poller
    ''' <summary>
    ''' Minimum seconds between two accepted instrument values from the same bus id; 0 or less turns
    ''' the filter off. StartPollingLoop reloads it from the ini settings.
    ''' </summary>
    Friend FilterSeconds As Integer = 10
    Friend PacketsCounter As Long
    Friend SkipCount As Long = 0
    ''' <summary>
    ''' Bus id mapped to the time of the last accepted value, which the filter compares against.
    ''' </summary>
    Private FilterValues As New Dictionary(Of ushort, DateTime)
    Private ArrivedValues As Long = 0
    Private mc As New DaltaNor.Logger

    Private Polling As Boolean
    Private Started As Date
    ''' <summary>
    ''' Shared buffer filled by the polling thread and drained by consumers; guard it with
    ''' LockObject.
    ''' </summary>
    Private Packets As New List(Of clsPacket)
    Private instructionsCounter As Long
    Private missedInstructions As Long
    Private LockObject As New Object
    Private sw As Stopwatch = Nothing

    Private LoopStarted As Boolean
    Private pollThread As Thread = Nothing
    Private pausingPoll As Boolean
    ''' <summary>
    ''' Holds one StringBuilder per robot/liftout address; PollingLoop rebuilds it on every start.
    ''' </summary>
    Dim Checks As New Dictionary(Of Byte, System.Text.StringBuilder)

    Dim timer As Stopwatch
    Dim accPollTime As Double
    Private loopCounter As Integer

    ''' <summary>
    ''' If the lock is not obtained within 5 ms, the packet is dropped without notice; on success
    ''' PacketsCounter is also incremented.
    ''' </summary>
    Friend Sub AddMessage(ByVal m As clsPacket)
        If Threading.Monitor.TryEnter(LockObject, 5) = True Then
            Try
                Packets.Add(m)
                PacketsCounter += 1
            Catch ex As Exception
                If gExec = False Then
                    Stop
                End If
            Finally
                Threading.Monitor.Exit(LockObject)
            End Try
        End If
    End Sub

    ' Get a reference to all Packets received since the last times used and resets the list
    Friend Function GetAllPackets() As List(Of clsPacket)
        Dim TotalPackets As List(Of clsPacket)

        ' Hands the current list to the caller and swaps in a fresh one under the lock, so the
        ' returned list is no longer touched by the poller.
        SyncLock LockObject
            TotalPackets = Packets

            Packets = New List(Of clsPacket)
        End SyncLock
        Return TotalPackets
    End Function

    ' Returns the number of Packets waiting for import into the database
    Public Function GetPackesCount() As Integer
        Return Packets.Count
    End Function

    ' Stop the polling loop so that parameters can be changed safely
    Public Sub PausePolling()
        ' Subscriptions are refreshed before the flag is set; the one second sleep gives the loop
        ' time to reach its 5 second pause branch.
        If Polling = True Then
            clsSubscription.RefreshAllSubscriptions(True)
            pausingPoll = True
            Thread.Sleep(1000)
        End If
    End Sub

    ' Remove polling pause flag
    Public Sub RemovePollingFlag()
        ' Clears the pause without refreshing subscriptions or waiting, unlike ResumePolling.
        pausingPoll = False
    End Sub

    ' Resumes polling after it has been paused
    Public Sub ResumePolling()
        ' Reverses PausePolling's order: subscriptions are refreshed and given a second before the
        ' loop resumes reading.
        If Polling = True Then
            clsSubscription.RefreshAllSubscriptions(False)
            Thread.Sleep(1000)
            pausingPoll = False
        End If
    End Sub

    ' Check if the polling loop is paused
    Public Function Paused() As Boolean
        Return pausingPoll
    End Function
    Friend Function lookForLogger() As Boolean
        Return mc.lookForLogger
    End Function

    Friend Function sendArray(ByVal I2Caddress As Byte, ByVal file() As Byte) As Boolean
        Dim bok As Boolean

        bok = mc.sendFile(I2Caddress, file, True, True)

        Return bok
    End Function

    Friend Function getArray(ByRef lastPacketType As DaltaNor.I2C_dralalia.I2C_TIPI_PACCHETTI) As Byte()
        Return mc.getFile(lastPacketType)
    End Function

    Friend Function waitForReadyToSend(ByVal Fast As Boolean) As Boolean
        Return mc.waitForReadyToSend(Fast)
    End Function

    Friend Function GetReleaseID() As String
        Return mc.getVersion
    End Function

    Friend Function getArrayNoWait(ByRef lastPacketType As DaltaNor.I2C_dralalia.I2C_TIPI_PACCHETTI) As Byte()
        Return mc.getFileNoWait(lastPacketType)
    End Function

    Friend Function getArrayNoWaitAddr(ByRef lastPacketType As DaltaNor.I2C_dralalia.I2C_TIPI_PACCHETTI, ByRef Addr As Byte) As Byte()
        Return mc.getFileNoWait(lastPacketType, Addr)
    End Function

    ''' <summary>
    ''' Returns Nothing when the buffer is empty or the lock is not obtained within 10 ms; otherwise
    ''' removes and returns the oldest packet.
    ''' </summary>
    Friend Function GetOnePackage() As clsPacket
        Dim m As clsPacket = Nothing

        If Packets.Count > 0 Then
            If Threading.Monitor.TryEnter(LockObject, 10) = True Then
                m = Packets(0)
                Try
                    Packets.Remove(m)

                Catch ex As Exception
                    LogEvent("GetOneMessage" & vbCrLf & ex.Message)
                Finally
                    Threading.Monitor.Exit(LockObject)
                End Try
            Else
                LogEvent("could not enter lock to get message")
            End If
        End If

        Return m
    End Function

    ''' <summary>
    ''' Unlike AddMessage, this does not increment PacketsCounter.
    ''' </summary>
    Friend Sub AddOneMessage(ByVal m As clsPacket)
        If Threading.Monitor.TryEnter(LockObject, 5) = True Then
            Try
                Packets.Add(m)
            Catch ex As Exception
                LogEvent("Failed adding a message to poll buffer" & vbCrLf & ex.Message)
            Finally
                Threading.Monitor.Exit(LockObject)
            End Try
        Else
            If gExec = False Then
                Stop
            End If
        End If

        ' When more than 400 packets are buffered outside production mode, a copy taken under the
        ' lock is printed to the debug output, numbered from 0001.
        If Packets.Count > 400 AndAlso gExec = False Then
            Dim ctr As Integer = 0
            Dim snapshot() As clsPacket

            SyncLock LockObject
                snapshot = Packets.ToArray()
            End SyncLock

            For Each m In snapshot
                ctr += 1

                Debug.Print(ctr.ToString("0000") & " = " & m.PacketString)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Keeps only packets whose first two bytes are &amp;H21 and &amp;H63 and discards everything
    ''' else; it replaces Packets without taking LockObject.
    ''' </summary>
    Private Sub RemoveInstrumentMessages()
        Dim NewPackets As New List(Of clsPacket)

        For Each m As clsPacket In Packets
            If m.PacketArray(0) = &H21 Then
                If m.PacketArray(1) = &H63 Then
                    NewPackets.Add(m)
                End If
            End If
        Next

        Packets = NewPackets
    End Sub

    ''' <summary>
    ''' Calls lookForLogger every 50 ms until it succeeds or 10 seconds pass, so at most about 200
    ''' tries are made. If an exception is caught, the function falls through and returns the
    ''' default False.
    ''' </summary>
    Private Function TryReconnect() As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim Tries As Integer
        Dim msTimeout As Integer = 10000

        Try
            While True

                If sw.ElapsedMilliseconds > msTimeout Then
                    LogEvent("USB DEVICE DISCONNECTED! - could not reconnect in " & msTimeout / 1000 & " seconds timeout! (" & Tries & " tries)")

                    Return False
                End If

                Tries += 1
                If Me.lookForLogger Then Exit While

                Thread.Sleep(50)
            End While

            LogEvent("USB DEVICE DISCONNECTED! - reconnected after milliseconds " & sw.ElapsedMilliseconds & " (" & Tries & " tries)")

            Return True
        Catch ex As Exception
            If gExec = False Then
                MsgBox(ex.Message)
            End If


        End Try
    End Function

    ''' <summary>
    ''' Body of the poll thread; it runs until Polling becomes False, either from
    ''' StartPollingLoop(False) or from a failed reconnect.
    ''' </summary>
    Private Sub PollingLoop()
        Dim bb() As Byte = Nothing
        Dim Address As Byte = 0

        Dim ctr As Integer = 0

        ' StartPollingLoop spins on this flag before it sets Polling to True.
        LoopStarted = True

        Checks = New Dictionary(Of Byte, System.Text.StringBuilder)
        For Each add As Byte In PublicDictionariesListsObjects.RobotAndLiftoutNodesByAddress.Keys
            Checks.Add(add, New System.Text.StringBuilder)
        Next

        ' Gives StartPollingLoop time to set Polling before the Do While condition is first
        ' tested; if Polling is still False then, the loop body never runs.
        Thread.Sleep(100)

        Dim swLoop = Stopwatch.StartNew

        timer = Stopwatch.StartNew

        Do While Polling = True
            bb = Nothing
            Address = 0
            loopCounter += 1

            ' While paused, nothing is read from the device and the thread only sleeps in 5 second
            ' steps.
            If pausingPoll = True Then
                Thread.Sleep(5000)
            Else
                Try
                    swLoop = Stopwatch.StartNew

                    bb = getArrayNoWaitAddr(I2C_TIPI_PACCHETTI.NULLO, Address)

                    ' A reply counts as a packet only when it carries a nonzero address and more
                    ' than one byte; otherwise the thread waits 10 ms before the next read.
                    If Address > 0 AndAlso bb.Length > 1 Then
                        ctr = 0
                        Dim s As String = PublicDictionariesListsObjects.enc.GetString(bb)

                        ' Up to three attempts to get the lock: failures set ctr to 1 and 2 and
                        ' retry, and the third failure exits, dropping this packet.
                        While True
                            If Threading.Monitor.TryEnter(LockObject, 5) = True Then
                                Try
                                    Dim d As Date = Now
                                    If IncludeInstrumentValue(d, bb) Then
                                        Dim bcc As Byte = bb(bb.Length - 1)

                                        ' The last byte of the reply is passed to clsPacket as its
                                        ' bcc.
                                        Dim m As New clsPacket(Address, bb, d, bcc, 0)

                                        Packets.Add(m)
                                    End If
                                Catch ex As Exception
                                    If gExec = False Then
                                        Beep()
                                        LogEvent("Polling loop error = " & ex.Message)
                                    End If
                                Finally
                                    Threading.Monitor.Exit(LockObject)
                                End Try

                                ' Runs after the lock is released, so debug logging does not hold
                                ' up consumers; its time is still counted in accPollTime.
                                addDebugInfo(swLoop, Address, bb)
                                accPollTime += swLoop.Elapsed.TotalMilliseconds
                            Else
                                ctr += 1
                                ' The last two characters of the decoded reply are trimmed from
                                ' the logged text.
                                LogEvent(ctr & " Could not enter in lock to write message: " & Left(s, s.Length - 2))

                                If ctr < 3 Then
                                    Continue While
                                End If
                            End If

                            Exit While
                        End While
                    Else
                        Thread.Sleep(10)
                    End If
                Catch ex As Exception
                    ' Any exception from reading or building the packet is handled as a lost
                    ' device; if reconnecting fails, polling and the transmission flag are turned
                    ' off and the loop ends.
                    If TryReconnect() = False Then
                        Polling = False
                        basLogger.TransMissionOngoing = False
                    End If
                End Try
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Also resets the treatment counters used in the averages that addDebugInfo logs.
    ''' </summary>
    Private Sub clearDebugInfos()
        SkipCount = 0
        PacketsCounter = 0
        instructionsCounter = 0
        loopCounter = 0
        missedInstructions = 0
        ArrivedValues = 0
        accPollTime = 0
        treatedPackets = 0
        treatTime = 0
        treatedParameters = 0
        treatedParametersTime = 0
        treatInstruments = 0
        treatInstrumentsTime = 0
    End Sub

    ''' <summary>
    ''' Counts every packet, writes the periodic statistics line, checks instruction sequencing and
    ''' reports slow polls, each as enabled in LogSettings.
    ''' </summary>
    Private Sub addDebugInfo(ByVal sw As Stopwatch, ByVal Address As Byte, ByVal bb() As Byte)
        Dim msg As String

        PacketsCounter += 1

        ' Polling debug info 
        Dim xis As IEnumerable(Of XElement) = basLogSettings.LogSettings.Descendants("Include").Elements("Polling_Debug_Info")
        Dim frq As Integer
        Dim avg As Double
        If xis.@Value = "1" Then
            ' Frequency sets how many packets pass between statistics lines. For example, with
            ' 500, a line is written at counts 500, 1000 and so on.
            frq = Val(xis.Elements("Frequency").@Value)

            ' ex: print polling loop treatment time every 500 packets = 10 seconds
            If PacketsCounter Mod frq = 0 Then
                avg = treatTime / treatedPackets  ' ms
                Dim str As String = Math.Round(avg, 1).ToString & " ms"

                If avg < 1 Then
                    str = 1000 * avg & " " & Chr(181) & "s"
                End If

                ' Divides accPollTime by frq and multiplies by 1000 to get the average loop time
                ' in microseconds; the timer and accPollTime restart after each line.
                LogEvent("Packets=" & PacketsCounter & " SkippedValues=" & SkipCount & " Instructions=" & instructionsCounter & _
                         " MissedInstrs=" & missedInstructions & " PacksBuffer=" & Packets.Count & _
                         " Treat=Pack-Skip-Packsbuffer: " & treatedPackets & " = " & PacketsCounter - SkipCount - Packets.Count & _
                         " LoopAvg=" & Math.Round(accPollTime / frq * 1000) & " " & Chr(181) & "s" & _
                         " TreatAvg=" & Math.Round(treatTime / treatedPackets, 1) & " ms" & _
                         " TreatInstrAvg=" & Math.Round(treatInstrumentsTime / treatInstruments, 1) & " ms" & _
                         " TreatParamAvg=" & Math.Round(treatedParametersTime / treatedParameters, 1) & " ms" & _
                         " PacketsFreq=" & Math.Round(frq / timer.Elapsed.TotalSeconds, 1) & " Hz" & _
                          " LoopsPerPacket=" & loopCounter \ PacketsCounter)

                timer = Stopwatch.StartNew
                accPollTime = 0
            End If
        Else
            ' With statistics logging off, all counters are reset every 1000 packets, so
            ' PacketsCounter restarts from 0.
            If PacketsCounter Mod 1000 = 0 Then
                timer = Stopwatch.StartNew
                clearDebugInfos()
            End If
        End If

        ' Check for missed instructions
        If Address >= 158 AndAlso Address <= 191 Then
            ' Addresses from 158 to 191 count as instruction sources; among them, packets starting
            ' with &H19 have their last byte checked against the control character the node
            ' expects next.
            instructionsCounter += 1

            If bb(0) = &H19 Then

                Dim ni As clsNodeInfo = PublicDictionariesListsObjects.RobotAndLiftoutNodesByAddress(Address).Tag

                Dim arrived As Byte = bb(bb.Length - 1)
                Dim expected As Byte = ni.NextControlCharacter(arrived)

                If arrived <> expected Then
                    missedInstructions += 1

                    xis = basLogSettings.LogSettings.Descendants("Include").Elements("Missed_Instruction")
                    If xis.@Value = "1" Then
                        msg = PublicDictionariesListsObjects.enc.GetString(bb)
                        ' Drops the last two characters before logging the decoded string.
                        msg = Left(msg, msg.Length - 2)
                        msg = "Missed instruction from " & Address & " Arrived=" & arrived & " Expected=" & expected & " String=" & msg
                        LogEvent(msg)
                    End If
                End If
            End If
        End If

        ' One poll exceeding filter
        xis = basLogSettings.LogSettings.Descendants("Include").Elements("One_Poll_Exceeding")
        ' Logs any single poll whose elapsed time, measured from the start of the iteration,
        ' exceeds the configured Milliseconds.
        If xis.@Value = "1" Then
            Dim ms As Double = sw.Elapsed.TotalMilliseconds
            Dim FilterValue As Integer = Val(xis.Elements("Milliseconds").@Value)

            If ms > FilterValue Then
                LogEvent("One poll loop exceeding " & FilterValue & " ms = " & Math.Round(ms, 1) & " Instructions = " & Packets.Count & " Packets = " & PacketsCounter)
            End If
        End If
    End Sub

    ' Returns true if the instrument value shall be treated and saved, false if not
    Private Function IncludeInstrumentValue(ByVal d As DateTime, ByVal bb() As Byte) As Boolean
        ' Values are always included when the filter is off or the packet does not start with &H21
        ' &H63.
        Dim Include As Boolean = True

        ' Check for instrument values filter
        If FilterSeconds > 0 Then
            If bb(0) = &H21 AndAlso bb(1) = &H63 Then
                ArrivedValues += 1
                ' The bus id is read big-endian from bytes 3 and 4. For example, bytes 2 and 5
                ' give 2*256+5 = 517.
                Dim BusID As UInt16 = bb(3) * 256 + bb(4)

                ' For debug purpose only
                Try
                    ' Marks the node's current value time even when the value is later skipped by
                    ' the filter.
                    Dim iin As clsNodeInfo = PublicDictionariesListsObjects.NodesByBusId(BusID).Tag
                    iin.CurrentValueDate = Now
                Catch ex As Exception
                    If gExec = False Then
                        Stop
                    End If
                End Try

                If FilterValues.ContainsKey(BusID) Then
                    Dim dd As Date = FilterValues(BusID)

                    ' The stored time advances only when a value is accepted. With FilterSeconds
                    ' 10, values at 0 s, 7 s and 10 s give accepted, skipped, then accepted,
                    ' because at 10 s the stored time plus 10 s is not later than d.
                    If dd.AddSeconds(FilterSeconds) > d Then ' skip value
                        SkipCount += 1
                        Include = False
                    Else
                        FilterValues(BusID) = d
                    End If
                Else
                    FilterValues.Add(BusID, d)
                End If

                Dim xi As IEnumerable(Of XElement) = basLogSettings.LogSettings.Descendants("Include").Elements("Instrument_Values_Count")

                If xi.@Value = "1" Then
                    ' Logs the arrived and skipped totals every Frequency instrument values.
                    If ArrivedValues > 0 AndAlso ArrivedValues Mod Val(xi.Elements("Frequency").@Value) = 0 Then
                        Dim str As String = "ArrivedValues " & ArrivedValues & " Skipped = " & SkipCount
                        LogEvent(str)
                    End If
                End If
            End If
        End If

        Return Include
    End Function

    ''' <summary>
    ''' True starts a new poll thread with fresh counters, filter state and buffer. False only
    ''' clears Polling, so the loop ends after its current iteration, and the function returns the
    ''' default False. An exception also returns False.
    ''' </summary>
    Friend Function StartPollingLoop(ByVal Starter As Boolean) As Boolean
        Try
            LoopStarted = False
            If Starter Then
                clearDebugInfos()

                FilterValues = New Dictionary(Of UInt16, Date)
                FilterSeconds = basSettings.GetInixSetting("Instruments", "Filter instrument values")

                For Each b As TreeNode In PublicDictionariesListsObjects.RobotAndLiftoutNodesByAddress.Values
                    ' Resets each robot/liftout node's current control character before
                    ' instruction checks start again.
                    CType(b.Tag, clsNodeInfo).ClearCurrentCC()
                Next

                Packets = New List(Of clsPacket)
                pollThread = New Threading.Thread(AddressOf PollingLoop)
                pollThread.Priority = ThreadPriority.Highest
                pollThread.Start()
                ' Waits until the new thread has run its first line before Polling is set; the
                ' thread's own 100 ms sleep covers the rest of the handover.
                While LoopStarted = False
                    Thread.Sleep(10)
                End While

                Polling = True
                Started = Now

                StartPollingLoop = True
                GetLostInstructions()
            Else
                Polling = False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
