' Runs a simulation of the line's robots and liftouts inside the logger, then writes a report on
' how it went. StartSimulation loads the version table, the cmex project and the robot speed data,
' and builds one IPU per Robot or Liftout element. When gExec is set it also loads the fsp and fsa
' files. A high-priority thread then repeats RunLoop: each pass steps every IPU, feeds fake
' instrument readings to simPoller every 60 simulated seconds and checks memory and basket limits.
' The thread keeps looping while mRunning is True. EmergencyStop, MakeSimulatonReport and
' ResetVariables clear that flag, and ResetVariables joins the thread before it drops the state
' the thread uses.
Imports System
Imports Microsoft.VisualBasic
Imports System.Threading
Imports System.Windows
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq
Friend Module basSimulator

    ''' <summary>
    ''' Holds the timing lines that the run thread writes; MakeSimulatonReport appends them after
    ''' the report body.
    ''' </summary>
    Friend SimulationLog As New Text.StringBuilder
    Friend RunSW As New Stopwatch
    ''' <summary>
    ''' Maps each Robot or Liftout element of docCmex to its IPU; the run thread iterates it on
    ''' every pass.
    ''' </summary>
    Friend IPUs As Dictionary(Of XElement, IPU) = New Dictionary(Of XElement, IPU)
    Friend SimForm As frmSimulation = Nothing
    Friend BasketsLoaded As List(Of Basket) = New List(Of Basket)
    ''' <summary>
    ''' The run thread loops only while this is True; StartRunLoop sets it, and StartSimulation
    ''' polls it before it enables timers.
    ''' </summary>
    Private mRunning As Boolean = False
    Private RunningThread As Thread = Nothing
    Private sWatch As Stopwatch = New Stopwatch
    Friend docCmex As XDocument
    Private docFsp As XDocument
    Private docFsa As XDocument
    Friend CurrentVersion As Version
    Private docVersions As XDocument
    Private Versions As Dictionary(Of String, Version) = New Dictionary(Of String, Version)
    Friend speedData As XDocument
    Private LockObject As New Object
    Friend simPoller As Poller
    ''' <summary>
    ''' Counts calls to SimulateInstruments, which is once per RunLoop pass; MegaLoopCounter logs at
    ''' every millionth.
    ''' </summary>
    Private lc As Long
    Private Instruments As List(Of clsNodeInfo) = New List(Of clsNodeInfo)
    Private Delays As List(Of Double) = New List(Of Double)
    Friend SaveCycles As Integer
    Friend IpuByXelement As Dictionary(Of XElement, IPU) = New Dictionary(Of XElement, IPU)
    Friend WaitExits As Integer
    Friend WaitExits3Seconds As Integer

    Friend previousMegaCycleElapsed As Double
    Private previousElapsedTicks As Long
    Friend previousElapsed As Double
    Friend lastInstrumentsSim As Double

    ''' <summary>
    ''' Any failed precondition exits early with the default False: no gDoc, an empty tree, or files
    ''' that could not be opened. Session, form and thread are created only after every IPU has been
    ''' positioned at the first "I" element of its ProgMem program.
    ''' </summary>
    Public Function StartSimulation() As Boolean
        ' Creates or overwrites Simulate.log beside the program, as an ASCII file.
        fso.CreateTextFile(gAppPath & "\Simulate.log", True, False)
        If gDoc Is Nothing Then Exit Function
        If frmLogger.tvwBox.Nodes.Count <= 0 Then Exit Function
        ResetVariables()
        If Not OpenNecessaryFiles() Then Exit Function
        For Each ipu As IPU In IPUs.Values
            ipu.ClearVariables()
            ipu.CallStack.Clear()
            ipu.CurrentProgram = dralaliaProgramNumbers.dralalia_P_ProgMem
            ipu.xCurrentInstruction = ipu.Prgs.Item(dralaliaProgramNumbers.dralalia_P_ProgMem).Elements("I").ElementAtOrDefault(0)
            If Not ReadCoordinatesFromCmgx() Then Exit Function
        Next
        ' Outside gExec, the first IPU gets input 1 set so that it has something to react to.
        If gExec = False Then IPUs.Values.ElementAtOrDefault(0).Inputs(1) = True
        ' The logger starts a fresh session for the simulated line as Start Logger does.
        basLogger.Initialize()
        SimForm = New frmSimulation
        SimForm.Show(frmLogger)
        SimulationOnGoing = True
        basData.StartStopSession(True, False)
        RunSW = Stopwatch.StartNew
        RunningThread = New Thread(AddressOf StartRunLoop)
        RunningThread.Priority = ThreadPriority.Highest
        RunningThread.Start()
        ' Waits in 100 ms steps until StartRunLoop has set mRunning, so timers and controls are
        ' enabled only once the run thread is live.
        Do While mRunning = False
            Thread.Sleep(100)
        Loop
        EnableTimers()
        frmLogger.EnableControls()
    End Function
    ''' <summary>
    ''' FromForm is True when the simulation form itself is closing, so the form is closed here only
    ''' when the stop comes from elsewhere.
    ''' </summary>
    Public Sub StopSimulation(ByVal FromForm As Boolean)
        EnableTimers()
        If Not FromForm Then SimForm.Close()
        basData.StartStopSession(False, False)
        ResetVariables()
        SetDefaultIcons(Nothing)
        frmLogger.lstLog.Items.Clear()
        frmLogger.EnableControls()
        SimulationOnGoing = False
    End Sub

    ''' <summary>
    ''' Called both before a run and after one. Instruments is reloaded first, so the instrument
    ''' simulation uses the current tree.
    ''' </summary>
    Public Sub ResetVariables()
        Instruments = GetNodeInfosOfXmlName("Instrument", Nothing, False, "")
        mRunning = False
        ' The run thread finishes its pass before the poller and the units it uses are dropped.
        If RunningThread IsNot Nothing Then RunningThread.Join()
        CurrentVersion = Nothing
        docCmex = Nothing
        docFsp = Nothing
        docFsa = Nothing
        SimulationOnGoing = False
        RunSW = New Stopwatch
        RunningThread = Nothing
        sWatch = New Stopwatch
        simPoller = Nothing
        lc = 0
        ' Every IPU is replaced, so the next StartSimulation rebuilds them from the cmex file
        ' through OpenNecessaryFiles.
        IPUs = New Dictionary(Of XElement, IPU)
        Delays = New List(Of Double)
        AccSimTime = 0
        AccFactor = 1
        SimulationLog = New System.Text.StringBuilder
        BasketsLoaded = New List(Of Basket)
        WaitExits = 0
        WaitExits3Seconds = 0
        previousMegaCycleElapsed = 0
        previousElapsed = 0
        previousElapsedTicks = 0
        lastInstrumentsSim = 0
        TimeCorrection = 0
        TimeCorrectionCounter = 0
        TimeCorrectionExecute = 0
        TimeCorrectionExecuteCount = 0
    End Sub

    ''' <summary>
    ''' IPUs that have a MoveTimer are mid-movement and only update their position. The others
    ''' execute one instruction per pass when running or single-stepping, unless isWaiting holds
    ''' them.
    ''' </summary>
    Private Sub RunLoop()
        Do While mRunning = True

            For Each ipu In IPUs.Values
                If ipu.MoveTimer Is Nothing Then
                    If (ipu.Status = dralaliaRobotOrLiftoutStatus.dralalia_1_Running OrElse ipu.DoOneStep = True) Then
                        ipu.CheckTimedOutputsAndFlags()
                        If Not ipu.isWaiting Then
                            ipu.ExecuteInstruction()
                        End If
                    End If
                Else
                    ipu.CalculateCurrentPosition()
                End If
            Next
            SimulateInstruments()

            MegaLoopCounter()
            ' Outside gExec, a run is halted once more than 300 baskets have been loaded.
            If BasketsLoaded.Count > 300 AndAlso Not gExec Then EmergencyStop()
        Loop
    End Sub

    ''' <summary>
    ''' Runs on the new thread. Setting mRunning first releases the wait loop in StartSimulation,
    ''' and the stopwatch, SimStarted and poller are set before the first pass.
    ''' </summary>
    Private Sub StartRunLoop()
        mRunning = True
        SimulationLog.AppendLine("Simulation Run thread Start Time = " & RunSW.Elapsed.TotalMilliseconds & " milliseconds" & " | Thread priority=" & Thread.CurrentThread.Priority.ToString)
        sWatch = Stopwatch.StartNew
        AccChanged = sWatch.Elapsed.Ticks
        SimStarted = gNow()
        AccSimTime = 0
        simPoller = New Poller
        RunLoop()
    End Sub
    ''' <summary>
    ''' Fires when elapsed run time multiplied by AccFactor passes 60 seconds. With AccFactor 10,
    ''' that happens after a little over 6 real seconds.
    ''' </summary>
    Private Sub SimulateInstruments()
        lc += 1
        Dim NowSeconds = RunSW.Elapsed.TotalSeconds
        If (NowSeconds - lastInstrumentsSim) * AccFactor > 60 Then
            For Each ni In Instruments
                ' A zero limit is replaced with 45 (min) or 55 (max) and written back into the
                ' node info, so later rounds keep these values.
                If ni.MaxValue = 0 Then
                    ni.MaxValue = 55
                End If
                If ni.MinValue = 0 Then
                    ni.MinValue = 45
                End If
                Dim approx As Single = (ni.MinValue + ni.MaxValue) / 2
                ' Rnd is in [0,1), so the reading lies in [mid-5, mid+5). With limits 45 and 55,
                ' the reading falls between 45 and 55.
                approx = approx + (Rnd() - 0.5) * 10
                Dim bb() As Byte = BitConverter.GetBytes(approx)
                Dim SenderBytes() As Byte = BitConverter.GetBytes(ni.DralaliaBusId)
                ' On a little-endian machine SenderBytes(1) is the high byte of the bus id, so the
                ' id goes high byte first. The four bytes of the Single follow in BitConverter
                ' order.
                Dim arr() As Byte = {33, 99, 0, SenderBytes(1), SenderBytes(0), 0, bb(0), bb(1), bb(2), bb(3)}
                Dim newPacket As New clsPacket(ni.DralaliaBusAddress, arr, gNow, 0, 0)
                simPoller.AddMessage(newPacket)
            Next
            lastInstrumentsSim = NowSeconds
            MakeTimeCorrection()
        End If
    End Sub

    ''' <summary>
    ''' Works only while the form's report box is checked. Every million passes it logs the real
    ''' time those passes took, the basket count and the free memory.
    ''' </summary>
    Private Sub MegaLoopCounter()
        If SimForm.SimReportCheck.Checked Then
            If lc Mod 1000000.0 = 0 Then
                Dim elapsed = RunSW.Elapsed()
                Dim dif As Double = elapsed.TotalMilliseconds - previousMegaCycleElapsed
                Dim AvailableMem As Int64 = Convert.ToInt64(My.Computer.Info.AvailablePhysicalMemory)
                SimulationLog.AppendLine("One megaloop = " & Math.Round(dif * 0.001, 2).ToString("0.00") & " seconds BasketsProduced.count=" & BasketsLoaded.Count & " Available Memory = " & Math.Round(AvailableMem / 1000000, 1) & " MB")
                ' Free memory below 100,000,000 bytes (about 100 MB as printed) ends the run with
                ' a report instead of letting the log keep growing.
                If AvailableMem < 100000000.0 Then
                    MakeSimulatonReport(gTR("Stopped simulation due to Low Memory") & vbCrLf & gTR("Consider not using Simulation Report"))
                    EmergencyStop()
                End If
                ' The stopwatch is read again after the logging, so the next interval does not
                ' include the time spent writing the log.
                elapsed = RunSW.Elapsed()
                previousMegaCycleElapsed = elapsed.TotalMilliseconds
            End If
        End If
    End Sub
    ''' <summary>
    ''' Values are TimeSpan ticks, 10,000 per millisecond. A gap of more than 1 ms since the
    ''' previous call is added to TimeCorrection; the report divides it by 10,000,000 to show
    ''' seconds.
    ''' </summary>
    Friend Sub MakeTimeCorrection()
        Dim elapsedTicks As Long = RunSW.Elapsed.Ticks
        Dim dif As Long
        If previousElapsedTicks > 0 Then
            dif = elapsedTicks - previousElapsedTicks 'according to the stopwatch
            If dif > 10000.0 Then
                TimeCorrection += dif
                TimeCorrectionCounter += 1
            End If
        End If
        TimeCorrectionExecuteCount += 1
        ' Adds the milliseconds that pass between the two stopwatch reads in this method: a later
        ' read of 120.5 ms against an earlier 1,204,000 ticks (120.4 ms) adds 0.1.
        TimeCorrectionExecute += RunSW.Elapsed.TotalMilliseconds - elapsedTicks / 10000
        previousElapsedTicks = elapsedTicks
    End Sub
    ''' <summary>
    ''' Stops every IPU and ends RunLoop after its current pass; the thread is not joined here.
    ''' </summary>
    Friend Sub EmergencyStop()
        For Each ipu In IPUs.Values
            ipu.Status = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped
        Next
        mRunning = False
    End Sub
    Friend Sub StartAll()
        For Each ipu In IPUs.Values
            ipu.Status = dralaliaRobotOrLiftoutStatus.dralalia_1_Running
        Next
    End Sub

    ''' <summary>
    ''' Clears mRunning and sleeps one second so the run loop can finish its pass before Movements
    ''' and BasketsLoaded are read and replaced.
    ''' </summary>
    Friend Sub MakeSimulatonReport(Optional ByVal Msg As String = "")

        If IPUs.Values.ElementAtOrDefault(0).Movements.Count = 0 Then Exit Sub

        mRunning = False
        Thread.Sleep(1000)
        Dim sb As New StringBuilder
        If Msg.Length > 0 Then
            sb.Append(Msg)
            sb.AppendLine()
            sb.AppendLine()
        End If
        sb.AppendLine("Simulation Report")
        Dim PercentWE3S As String = "0"
        If WaitExits > 0 Then
            ' For example, 15 late exits out of 200 gives 7.5.
            Dim d As Double = Math.Round(100 * WaitExits3Seconds / WaitExits, 1)
            PercentWE3S = d.ToString
        End If
        sb.AppendLine("Wait exits count = " & WaitExits & " whereof more than 3 seconds too late=" & WaitExits3Seconds & " percent=" & PercentWE3S)

        ' AccSimTime adds the wall-clock seconds since SimStarted, and this value is the divisor
        ' of the per-IPU delay ratio below.
        AccSimTime += gNow.Subtract(SimStarted).TotalSeconds
        sb.AppendLine("Total simulation time =  " & Math.Round(AccSimTime) & " seconds")
        sb.AppendLine()
        sb.AppendLine("Latest Time Correction=" & Math.Round(TimeCorrection / 10000000, 2) & " seconds, count=" & TimeCorrectionCounter)
        sb.AppendLine("TimeCorrectionExecute=" & Math.Round(TimeCorrectionExecute) & " count=" & TimeCorrectionExecuteCount)
        sb.AppendLine("Movements, latest AccFactor=" & SimForm.DropListFactor.Text)
        Dim totalDelay As Double
        Dim ipu As IPU
        For Each ipu In IPUs.Values
            Dim ipuStr As String = ipu.xElement.Attribute("N").Value & " " & GetAttribute(ipu.xElement, "T")
            Dim ltd As Integer = 0
            Dim nexceptions As Integer = 0
            Dim omd As New Dictionary(Of String, List(Of Moves))
            Dim md As New Dictionary(Of String, List(Of Moves))
            Dim mdm As New Dictionary(Of String, Double)
            Dim mde As New Dictionary(Of String, List(Of Moves))
            Dim listAxSpeed As New List(Of String)
            sb.AppendLine(vbCrLf & ipuStr)
            For Each mov In ipu.Movements
                ' The key is axis, then distance zero-padded to five digits, then speed factor.
                ' Sorting the keys as strings therefore orders groups by axis and then by numeric
                ' distance up to 99999.
                Dim axSpeed As String = mov.Ax & " " & Math.Abs(mov.Destination - mov.ArmStartLocation).ToString("00000") & " " & mov.SpeedFactor
                If Not listAxSpeed.Contains(axSpeed) Then listAxSpeed.Add(axSpeed)
            Next
            listAxSpeed.Sort()
            For Each foundAxSpeed In listAxSpeed
                md.Add(foundAxSpeed, New List(Of Moves))
                mde.Add(foundAxSpeed, New List(Of Moves))
                mdm.Add(foundAxSpeed, 0)
            Next
            For Each mov In ipu.Movements
                Dim axSpeed As String = mov.Ax & " " & Math.Abs(mov.Destination - mov.ArmStartLocation).ToString("00000") & " " & mov.SpeedFactor
                md(axSpeed).Add(mov)
            Next
            For Each key In md.Keys
                Dim d As Double = 0
                For Each mov In md(key)
                    If mov.Extreme Then
                        mde(key).Add(mov) 'not a good one
                        nexceptions += 1
                    Else
                        d += mov.Finished
                    End If
                Next
                ' Averages Finished over the non-Extreme moves of the group: values 2, 3 and 7
                ' give 4. If every move in the group is Extreme, this is 0/0 and gives NaN.
                mdm(key) = d / (md(key).Count - mde(key).Count)
            Next

            If nexceptions > 0 Then
                sb.AppendLine(ipuStr & " Exceptions count=" & nexceptions & " (of " & ipu.Movements.Count & ") in percent=" & Math.Round(100 * nexceptions / ipu.Movements.Count, 3))
            End If
            Dim FirstMove As Moves
            For Each key In md.Keys
                FirstMove = md(key)(0)
                sb.Append(Left(FirstMove.Instruction, 1) & " Distance=" & Math.Abs(FirstMove.Destination - FirstMove.ArmStartLocation) & " SpeedFactor=" & FirstMove.SpeedFactor & " Count=" & md(key).Count & " Median=" & Math.Round(mdm(key), 2))
                If mde(key).Count > 0 Then
                    FirstMove = Nothing
                    ' totalDelay is reset only for groups that have Extreme moves. After the key
                    ' loop it holds the Extreme total of the last such group, which is what the
                    ' "Total movements delay" line prints.
                    totalDelay = 0
                    For Each mov In mde(key)
                        totalDelay += mov.Finished
                    Next
                    FirstMove = md(key)(0)
                    Dim medianFinished As Double = Math.Round(totalDelay / mde(key).Count, 2)
                    If medianFinished < mdm(key) AndAlso Not gExec Then
                        ' Outside gExec, halts in the debugger when the Extreme moves of a group
                        ' finish faster on average than its normal moves.
                        Stop
                    End If

                    sb.AppendLine("   Exceptions: Count=" & mde(key).Count & " Median=" & medianFinished)
                Else
                    sb.AppendLine()
                End If
            Next
            sb.AppendLine("Total movements delay = " & Math.Round(totalDelay) & " seconds, as promille of total time=" & Math.Round(100 * totalDelay / AccSimTime, 3))
            ' Each IPU's movement list is emptied after reporting, so the next report covers only
            ' new movements.
            ipu.Movements = New List(Of Moves)
        Next


        Dim BasketsUnFinished As New List(Of Basket)
        Dim BasketsDone As New List(Of Basket)
        Dim bd As Double
        For Each bask In BasketsLoaded
            ' A basket counts as finished only if Exited was set to a year after 2009; an unset
            ' Date has year 1 and counts as unfinished.
            If bask.Exited.Year > 2009 Then
                BasketsDone.Add(bask)
                bd += bask.Exited.Subtract(bask.Entered).TotalSeconds
            Else
                BasketsUnFinished.Add(bask)
            End If
        Next

        sb.AppendLine("")
        ' The time in line is the total seconds of finished baskets divided by their count; with
        ' no finished baskets this is NaN.
        sb.AppendLine("Baskets loaded=" & BasketsLoaded.Count & " whereof unfinished count=" & BasketsUnFinished.Count & " median time in line of finished baskets=" & Math.Round(bd / BasketsDone.Count) & " seconds")
        BasketsLoaded = New List(Of Basket)
        Dim fName = gAppPath & "\SimulationReport.txt"
        ' The report file is overwritten as ASCII, and then opened with the program associated
        ' with .txt, where there is one (Mono has none: the file stays beside the program).
        Dim ts = fso.OpenTextFile(fName, Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateFalse)
        ts.Write(sb.ToString & vbCrLf & vbCrLf & SimulationLog.ToString)
        ts.Close()
        Try
            Process.Start(fName)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Outside gExec, halts in the debugger when the first byte of the message differs from Sender.
    ''' Then the message is queued on simPoller addressed to Sender.
    ''' </summary>
    Friend Sub SendMessageToLooger(ByVal BusID As Integer, ByVal Sender As Byte, ByVal bb() As Byte)
        If Not gExec AndAlso bb(0) <> Sender Then Stop
        Dim newPacket As New clsPacket(Sender, bb, gNow, 0, 0)
        simPoller.AddMessage(newPacket)
    End Sub
    ''' <summary>
    ''' Order matters. Versions must exist before GetVersion can resolve the cmex PUversion, and
    ''' PopulateIPUs needs both docCmex and the node tree. Any Exit Function returns False, and only
    ''' reaching the end returns True.
    ''' </summary>
    Private Function OpenNecessaryFiles() As Boolean
        ' Under gExec, errors are skipped line by line, so a failed Load is caught only by the
        ' Nothing checks that follow.
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim fn As String
        fn = gAppPath & "\PUversions2008.cmsx"
        docVersions = XDocument.Load(fn)
        If docVersions Is Nothing Then Exit Function
        PopulateVersions()
        fn = GetFileToOpen("cmex")
        If fn.Length <= 0 Then Exit Function
        docCmex = XDocument.Load(fn)
        If docCmex Is Nothing Then Exit Function
        ReadRobotMessagesAndCells()
        CurrentVersion = GetVersion()
        If CurrentVersion Is Nothing Then Exit Function
        fn = gAppPath & "\Robot Data.xml"
        If Not fso.FileExists(fn) Then Exit Function
        speedData = XDocument.Load(fn)
        If speedData Is Nothing Then Exit Function
        PopulateIPUs()
        ' The fsp and fsa files are loaded only under gExec; otherwise the IPUs run from the cmex
        ' programs alone.
        If gExec Then
            fn = GetFileToOpen("fsp")
            If fn.Length <= 0 Then Exit Function
            ' Rewrites the fsp file before loading, so its root tag is a bare <FSdbDataSet>.
            RemoveMissingSchema(fn)
            docFsp = XDocument.Load(fn)
            If docFsp Is Nothing Then Exit Function

            testFSP()

            fn = GetFileToOpen("fsa")
            If fn.Length <= 0 Then Exit Function
            docFsa = XDocument.Load(fn)
            If docFsa Is Nothing Then Exit Function
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds the path in the current file's folder from the base name plus " simulation.mdb":
    ''' D:\work\Line1.cmx gives D:\work\Line1 simulation.mdb.
    ''' </summary>
    Friend Function GetSimDataBasePath() As String
        Dim s = CurrentPath()
        s = fso.GetParentFolderName(s) & "\" & fso.GetBaseName(s) & " simulation.mdb"
        Return s
    End Function
    Private Function BlocksOfLb(ByVal bd As String) As IEnumerable(Of XElement)
        ' Selects the block elements whose lb child text equals bd, compared as text.
        Return From b In docFsp.Root.Elements("block") Where b.Element("lb").Value = bd Select b
    End Function
    ''' <summary>
    ''' Writes only to Debug output. It maps each "LW/n" wire to the input and output elements that
    ''' use it, then regroups those elements by their _lb module number. Duplicate elements halt in
    ''' the debugger.
    ''' </summary>
    Private Sub testFSP()
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim sb As New StringBuilder
        Dim sb2 As New StringBuilder
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim m As Integer
        Dim lw As New Dictionary(Of Integer, List(Of XElement))
        Dim lbi As New Dictionary(Of Integer, List(Of XElement))
        Dim lbo As New Dictionary(Of Integer, List(Of XElement))
        If docFsp Is Nothing = False Then
            For Each xel As XElement In docFsp.Root.Elements("input")
                Dim xv As XElement = xel.Element("value")
                If xv.Value.StartsWith("LW/") Then
                    ' Val of the text after "LW/" gives the wire number: "LW/12" gives 12.
                    m = Val(Mid(xv.Value.ToString, 4))
                    If Not lw.ContainsKey(m) Then lw.Add(m, New List(Of XElement))
                    If lw(m).Contains(xel) Then
                        Stop
                    Else
                        lw(m).Add(xel)
                    End If
                End If
            Next
            For Each xel As XElement In docFsp.Root.Elements("output")
                Dim xv As XElement = xel.Element("value")
                If xv.Value.StartsWith("LW/") Then
                    m = Val(Mid(xv.Value.ToString, 4))
                    If Not lw.ContainsKey(m) Then lw.Add(m, New List(Of XElement))
                    If lw(m).Contains(xel) Then
                        Stop
                    Else
                        lw(m).Add(xel)
                    End If
                End If
            Next
        End If

        sb.AppendLine("Total Logic Wires found = " & lw.Count)
        For Each Key As Integer In lw.Keys
            Dim s As String = ""
            For Each x As XElement In lw(Key)
                Dim nm As String = x.Name.ToString
                Dim xlb As XElement = x.Element("_lb")
                ' Elements without an _lb child are listed as "??" and are not assigned to any
                ' module.
                If xlb Is Nothing Then
                    s &= "??, "
                Else
                    Dim m2 As Integer = xlb.Value.ToString
                    If nm = "input" Then
                        If Not lbi.ContainsKey(m2) Then lbi.Add(m2, New List(Of XElement))
                        If lbi(m2).Contains(x) Then
                            Stop
                        Else
                            lbi(m2).Add(x)
                        End If
                    ElseIf nm = "output" Then
                        If Not lbo.ContainsKey(m2) Then lbo.Add(m2, New List(Of XElement))
                        If lbo(m2).Contains(x) Then
                            Stop
                        Else
                            lbo(m2).Add(x)
                        End If
                    End If
                    s &= nm & " " & m2 & ", "
                End If
            Next
            sb.AppendLine("LW/" & Key & " is for LBs = " & s)
        Next

        ' AllMods is the union of module numbers that have inputs or outputs, kept in order of
        ' first appearance.
        Dim AllMods As New List(Of Integer)
        For Each m In lbi.Keys
            If Not AllMods.Contains(m) Then AllMods.Add(m)
        Next
        For Each m In lbo.Keys
            If Not AllMods.Contains(m) Then AllMods.Add(m)
        Next
        sb2.AppendLine("Total modules found = " & AllMods.Count)
        For Each m In AllMods
            Dim bd As String
            Dim nlb As New List(Of XElement)
            bd = m.ToString
            Dim el = BlocksOfLb(bd)
            If Not el Is Nothing Then
                bd = el.<description_a>.Value.ToString
            End If
            sb2.AppendLine("")
            sb2.Append("LB " & m & " (" & bd & ") ")
            If lbo.ContainsKey(m) Then
                sb2.Append(" ouputs=")
                For Each xx As XElement In lbo(m)
                    Dim xv As XElement = xx.Element("value")
                    Dim n As Integer = Val(Mid(xv.Value.ToString, 4))
                    sb2.Append(n & ", ")
                Next
            End If
            If lbi.ContainsKey(m) Then
                sb2.Append(" inputs=")
                For Each xx As XElement In lbi(m)
                    Dim xv As XElement = xx.Element("value")
                    Dim n As Integer = Val(Mid(xv.Value.ToString, 4))
                    sb2.Append(n & ", ")
                Next
            End If
        Next
        Debug.Print(sb.ToString)
        Debug.Print(sb2.ToString)

        Debug.Print("Elapsed for fsp = " & Math.Round(sw.Elapsed.TotalMilliseconds))
    End Sub
#Region "CMEX tools"
    ''' <summary>
    ''' Reads the PUversion attribute of the Project element under the Machine root. It returns an
    ''' empty string when the document, either element or the attribute is missing.
    ''' </summary>
    Public Function GetPuVersion() As String
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim s As String = ""
        If docCmex Is Nothing = False Then
            Dim x = docCmex.Element("Machine")
            If x Is Nothing = False Then
                x = x.Element("Project")
                If x Is Nothing = False Then
                    s = GetAttribute(x, "PUversion")
                End If
            End If
        End If
        Return s
    End Function
    ''' <summary>
    ''' Also stores the result in CurrentVersion; an unknown or empty PU version gives Nothing.
    ''' </summary>
    Public Function GetVersion() As Version
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim ver As Version = Nothing
        Dim s As String = GetPuVersion()
        If s.Length > 0 Then
            If Versions.ContainsKey(s) Then
                ver = Versions(s)
            End If
        End If
        CurrentVersion = ver
        Return ver
    End Function
    ''' <summary>
    ''' Versions are read in document order, and each one is built from the version read just before
    ''' it. Its instruction table therefore starts as a copy of all earlier ones, and its own masks
    ''' override them. A repeated Ver value replaces the earlier entry.
    ''' </summary>
    Private Sub PopulateVersions()
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Versions = New Dictionary(Of String, Version)
        Dim prev As Version = Nothing
        For Each x As XElement In docVersions.Descendants("Version")
            Dim s As String = GetAttribute(x, "Ver")
            If s.Length > 0 Then
                If Versions.ContainsKey(s) Then Versions.Remove(s)
                Dim v As New Version(x, prev)
                Versions.Add(s, v)
                v.PopulateInstructions()
                prev = v
            End If
        Next
    End Sub
    ''' <summary>
    ''' The nth Robot element is paired with the nth Robot node info, and likewise for liftouts.
    ''' Routines are filled only after every IPU exists.
    ''' </summary>
    Private Sub PopulateIPUs()
        sWatch.Start()
        Dim previousTicks As Long = sWatch.ElapsedTicks
        IPUs = New Dictionary(Of XElement, IPU)
        Dim cc As Integer

        Dim nis As List(Of clsNodeInfo) = GetNodeInfosOfXmlName("Robot", Nothing, False, "")
        cc = 0
        ' Expected bus addresses begin at 160 for robots and 128 for liftouts and step by 2: the
        ' third robot should be at 164.
        Dim ResetAddress As Integer = 160
        Dim ipu As IPU
        For Each XeRobot As XElement In (From Xe In docCmex.Descendants("Robot") Select Xe)
            AddNewIpu(nis(cc), XeRobot, ResetAddress)
            cc += 1
        Next

        nis = GetNodeInfosOfXmlName("Liftout", Nothing, False, "")
        cc = 0
        ResetAddress = 128
        For Each XeLiftout As XElement In (From Xe In docCmex.Descendants("Liftout") Select Xe)
            AddNewIpu(nis(cc), XeLiftout, ResetAddress)
            cc += 1
        Next

        For Each ipu In IPUs.Values
            PopulateRoutines(ipu)
        Next

    End Sub
    ''' <summary>
    ''' rc is ByRef, so each call moves the caller's expected address on by 2. Outside gExec, a node
    ''' whose bus address differs halts in the debugger.
    ''' </summary>
    Private Sub AddNewIpu(ByVal ni As clsNodeInfo, ByVal x As XElement, ByRef rc As Integer)
        Dim ipu As New IPU(ni, x)
        If ni.DralaliaBusAddress <> rc AndAlso Not gExec Then Stop
        rc += 2
        IPUs.Add(x, ipu)
    End Sub
    ''' <summary>
    ''' Robots read up to five routine sections; other IPUs read only Programs. Each R element is
    ''' keyed by the Val of its X attribute, so a repeated X in one section throws on Add.
    ''' </summary>
    Private Sub PopulateRoutines(ByVal ipu As IPU)
        Dim xRobot As XElement = ipu.xElement
        Dim d As Dictionary(Of Integer, XElement) = Nothing
        Dim gi As Integer
        Dim lookIn As String = "Programs,Subroutines,Indirect_Call_Subroutines,Procedures,Reserved_Subroutines"
        If Not ipu.Robot Then lookIn = "Programs"
        For Each s As String In Split(lookIn, ",")
            Dim xRoutines As XElement = xRobot.Element(s)
            If Not xRoutines Is Nothing Then
                Select Case gi
                    Case 0 : d = ipu.Prgs
                    Case 1 : d = ipu.Subs
                    Case 2 : d = ipu.Sbxs
                    Case 3 : d = ipu.Prcs
                    Case 4 : d = ipu.Sbrs
                End Select
                ' gi advances only when a section is present, so it selects the dictionary in the
                ' order in which the sections are found.
                gi += 1
                For Each xRoutine In xRoutines.Elements("R")
                    d.Add(Val(xRoutine.Attribute("X").Value), xRoutine)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' If the file has no bare "&lt;FSdbDataSet&gt;" tag, the first "&lt;FSdbDataSet" tag is cut up
    ''' to the end of its line and replaced by "&lt;FSdbDataSet&gt;", which drops its attributes.
    ''' The CRLF is kept, and the whole file is written back as ASCII.
    ''' </summary>
    Private Sub RemoveMissingSchema(ByVal path As String)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If fso.FileExists(path) Then
            Dim ts = fso.OpenTextFile(path, Scripting.IOMode.ForReading, False, Scripting.Tristate.TristateFalse)
            Dim s = ts.ReadAll
            ts.Close()
            If InStr(s, "<FSdbDataSet>") = 0 Then
                Dim q As Integer = InStr(s, "<FSdbDataSet")
                If q > 0 Then
                    Dim qm As Integer = InStr(q, s, vbCrLf)
                    If qm > 0 Then
                        s = Left(s, q - 1) & "<FSdbDataSet>" & Mid(s, qm)
                    End If
                End If
                ts = fso.OpenTextFile(path, Scripting.IOMode.ForWriting, False, Scripting.Tristate.TristateFalse)
                ts.Write(s)
                ts.Close()
            End If
        End If
    End Sub
#End Region
#Region "gTools"
    ''' <summary>
    ''' Looks first for a file with the current file's folder and base name and the given extension.
    ''' Only if that file is missing does it ask the user, and a cancelled dialog gives "".
    ''' </summary>
    Public Function GetFileToOpen(ByVal extension As String) As String
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim s As String = CurrentPath()
        If s.Length > 0 Then
            Dim g1 = fso.GetParentFolderName(s)
            Dim g2 = fso.GetBaseName(s)
            s = g1 & "\" & g2 & "." & extension
            If Not fso.FileExists(s) Then
                Dim filter As String = "*." & extension
                ' For "fsp" the filter becomes "*.fsp|*.fsp|*.*|*.*": two pairs of label and
                ' pattern.
                filter &= "|" & filter
                filter &= "|*.*|*.*"
                With frmLogger.OpenFileDialog1
                    .Filter = filter
                    .InitialDirectory = g1
                    .FileName = g2
                    .Title = "For simulation open file of type '" & extension & "'"
                    Dim dr As DialogResult = .ShowDialog()
                    If dr = Windows.Forms.DialogResult.OK Then
                        s = .FileName
                    Else
                        s = ""
                    End If
                End With
            End If
        End If
        Return s
    End Function
    ''' <summary>
    ''' Used on both instruction masks and instruction text, so that digits and "#" collapse to the
    ''' same key: mask "GT ##" and text "GT 07" both give "GT ".
    ''' </summary>
    Friend Function MakeKeyFromASCII(ByVal ASCII As String) As String
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim s1 As String
        Dim s2 As String

        Dim c00 As String = ""
        ' When the text ends in "c00", only its first three characters are kept and "c00" is put
        ' back after digit masking, so those zeros survive. "J12c00" gives "J##c00" and then the
        ' key "Jc00".
        If Right(ASCII, 3) = "c00" Then
            c00 = "c00"
            ASCII = Left(ASCII, 3)
        End If

        For i = 0 To 9
            ASCII = Replace(ASCII, i.ToString, "#")
        Next

        ASCII &= c00
        ' The first character is kept as it is. From the rest, "#", quotes, commas and "-" are
        ' removed: "P-05,3" gives "P".
        s1 = Left(ASCII, 1)
        s2 = Mid(ASCII, 2)
        s2 = Replace(s2, "#", "")
        s2 = Replace(s2, "'", "")
        s2 = Replace(s2, """", "")
        s2 = Replace(s2, ",", "")
        If Right(s2, 3) <> "c00" Then s2 = Replace(s2, "0", "")
        s2 = Replace(s2, "-", "")
        s1 &= s2
        Return s1
    End Function

    ''' <summary>
    ''' Returns "" rather than Nothing when the attribute is missing, so callers can test Length.
    ''' </summary>
    Friend Function GetAttribute(ByVal x As XElement, ByVal attr As String) As String
        Dim r As String
        If x.Attribute(attr) Is Nothing Then
            r = ""
        Else
            r = x.Attribute(attr).Value
        End If
        Return r
    End Function

#End Region
#Region "Class Version"
    ''' <summary>
    ''' Holds one entry of the version file. Its Instructions table maps a MakeKeyFromASCII key to
    ''' the Instruction element whose Mask produced it, and includes everything inherited from
    ''' earlier versions.
    ''' </summary>
    Friend Class Version
        Friend Instructions As Dictionary(Of String, XElement) = New Dictionary(Of String, XElement)
        Friend xVer As XElement
        Private prevVer As Version
        ''' <summary>
        ''' The widest Display text seen in this version or any earlier one.
        ''' </summary>
        Friend LongestInstruction As Integer
        Friend Sub New(ByVal x As XElement, ByVal prevVersion As Version)
            If gExec Then On Error Resume Next Else On Error GoTo 0
            xVer = x
            prevVer = prevVersion
            If Not prevVer Is Nothing Then
                LongestInstruction = prevVer.LongestInstruction
                CopyInstructionsFromPreviousVersion()
            End If
        End Sub
        Private Sub CopyInstructionsFromPreviousVersion()
            If gExec Then On Error Resume Next Else On Error GoTo 0
            For Each k In prevVer.Instructions.Keys
                Instructions.Add(k, prevVer.Instructions(k))
            Next
        End Sub
        ''' <summary>
        ''' Must run after the constructor has copied the previous version, so that a mask defined
        ''' here overrides an inherited one with the same key.
        ''' </summary>
        Friend Sub PopulateInstructions()
            If gExec Then On Error Resume Next Else On Error GoTo 0
            For Each x As XElement In xVer.Descendants("Instruction")
                Dim ts As String = GetAttribute(x, "Mask")
                If ts.Length > 0 Then
                    ts = MakeKeyFromASCII(ts)
                    If Instructions.ContainsKey(ts) Then Instructions.Remove(ts)
                    Instructions.Add(ts, x)
                    If GetAttribute(x, "Display").Length > LongestInstruction Then
                        LongestInstruction = GetAttribute(x, "Display").Length
                    End If
                End If
            Next
        End Sub
        Friend Function DecodeInstruction(ByVal x As XElement) As String
            If gExec Then On Error Resume Next Else On Error GoTo 0
            Dim s As String = GetAttribute(x, "A")
            Dim ds As String = ""
            ' Only "I" elements with an A attribute are mapped. An unknown key halts in the
            ' debugger outside gExec, and in every other case the raw A text is returned.
            If x.Name = "I" Then
                If s.Length > 0 Then
                    Dim mu As String = MakeKeyFromASCII(s)
                    If Instructions.ContainsKey(mu) Then
                        Dim dx As XElement = Instructions(mu)
                        s = MapArguemnts(s, dx)
                    Else
                        If Not gExec Then Stop
                    End If
                End If
            End If
            Return s
        End Function
        ''' <summary>
        ''' Works only when the instruction text has the mask's length. Each run of "#" in the mask
        ''' takes the same positions from the text and writes them into the next run of equal length
        ''' in Display. Mask "GT ##", Display "Goto ##" and text "GT 07" give "Goto 07".
        ''' </summary>
        Private Function MapArguemnts(ByVal ASCII As String, ByVal xTemplate As XElement) As String
            If gExec Then On Error Resume Next Else On Error GoTo 0
            Dim disp As String = GetAttribute(xTemplate, "Display")
            Dim mask As String = GetAttribute(xTemplate, "Mask")
            If disp.Length > 0 AndAlso mask.Length > 0 Then
                If ASCII.Length = mask.Length Then
                    Dim isd As Integer = 1
                    Dim idd As Integer = 1
                    Do
                        ' The search starts after isd, so a "#" in the first position of the mask
                        ' is never found; the same holds for idd in Display.
                        isd = InStr(isd + 1, mask, "#")
                        If isd = 0 Then Exit Do
                        Dim s As String = "#"
                        Dim eim As Integer = isd
                        Do
                            eim += 1
                            If Mid(mask, eim, 1) <> "#" Then Exit Do
                            s &= "#"
                        Loop
                        Dim varValue As String = Mid(ASCII, isd, s.Length)
                        ' isd moves to the end of the run, so the next search starts after it.
                        isd += (s.Length - 1)
                        If IsNumeric(varValue) Then
                            idd = InStr(idd + 1, disp, s)
                            If idd = 0 Then Exit Do
                            If Mid(disp, idd, s.Length) = StrDup(s.Length, "#") Then
                                Mid(disp, idd, s.Length) = varValue
                            Else
                                Exit Do
                            End If
                        Else
                            If Not gExec Then Stop
                        End If
                    Loop
                    ' Outside gExec, a "#" left in the display text halts in the debugger; the
                    ' partly filled text is still returned.
                    If InStr(disp, "#") > 0 AndAlso Not gExec Then Stop
                End If
            End If
            Return disp
        End Function
    End Class
#End Region

End Module
