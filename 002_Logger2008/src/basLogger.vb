' Turns packets from the device bus into the logger's model of the line. TreatInput routes each
' packet by its even bus address to the instrument, robot or alarm handlers. Robot text is mapped
' through RobotMessages into bracketed parameter messages, and InterpretParameterInstruction turns
' those into basket creation, takes, puts, oven and chain steps and unloads. AssignBaskets moves
' Basket objects between robot and position clsNodeInfo lists and records visits and maintenance
' counts, after first synthesizing any message it judges missed. Barcode and code readings wait in
' module fields until the next loading message claims them. Initialize must run before any packet
' is treated, because it builds the per-robot tables that the handlers index directly.
Option Explicit On
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Linq
Imports Logger2008.PublicDictionariesListsObjects
Imports Logger2008.basSerial_BCR_41245

Module basLogger

    ''' <summary>
    ''' The one Poller that every outgoing send in this module goes through, always after
    ''' waitForReadyToSend except in a few direct sends. GenerateAlarmMessage also queues synthetic
    ''' packets into it, unless SimulationOnGoing makes it pick the simulator's poller instead.
    ''' </summary>
    Friend usb As New Poller

    Friend Messages As New List(Of clsPacket)

    Friend SavedMessages As New clsSavedMessages

    ''' <summary>
    ''' Keyed by robot bus address; each inner map takes a key made of "*" plus the cmex X attribute
    ''' (for example "*07") to the message text. ReadRobotMessagesAndCells fills it once and returns
    ''' early while it is not Nothing. InterpretRobot indexes it by address for every "*NN" text, so
    ''' it must be loaded before robot packets are treated.
    ''' </summary>
    Friend RobotMessages As Dictionary(Of Byte, Dictionary(Of String, String))

    Friend FoundUSBdevice As Boolean
    Friend TransMissionOngoing As Boolean
    Friend SimulationOnGoing As Boolean

    Friend TimeOffset As New TimeSpan
    Friend TreatMessagesBusy As Boolean

    ''' <summary>
    ''' Throughput counters. treatedPackets and treatTime cover every packet given to TreatInput.
    ''' The instrument pair covers only addresses 16 to 100, and the parameter pair only the
    ''' messages that InterpretRobot passes on to InterpretParameterInstruction.
    ''' </summary>
    Friend treatedPackets As Long = 0

    Friend treatTime As Double
    Friend treatedParameters As Long
    Friend treatedParametersTime As Double
    Friend treatInstruments As Long
    Friend treatInstrumentsTime As Double

    Friend TakeAndPutDuration As New Dictionary(Of String, Double)
    Friend NextPositions As New Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' Has an effect only while a file named bypass.txt exists in gAppPath. The stored code then
    ''' stays pending until the next [C] or [c0] message applies it to a basket and resets it to 0.
    ''' </summary>
    Friend Sub setLatestReadCode(ByVal c As Byte)
        If IO.File.Exists(gAppPath & "\bypass.txt") Then
            latestReadCode = c
        End If
    End Sub

    Private catchStackOverflow As Long
    ''' <summary>
    ''' Entry point for every received packet. Only non-empty packets from even addresses are
    ''' dispatched: 16 to 100 go to control-module decoding, 128 to 158 to InterpretLiftout, 160 to
    ''' 190 to InterpretRobot, and 192 and 224 to alarmReceived. For example, address 162 reaches
    ''' InterpretRobot. An even address outside those ranges, such as 110, has no handler but still
    ''' updates its subscription activity. checkTimedAccessories runs after every packet, so timed
    ''' accessories expire only when some packet arrives.
    ''' </summary>
    Friend Sub TreatInput(ByVal m As clsPacket)
        ' sw is a module-level Stopwatch restarted here, so treatTime and treatInstrumentsTime
        ' both measure from the start of this packet.
        sw = Stopwatch.StartNew
        ' With gExec set, On Error Resume Next skips any failing statement and carries on.
        ' Otherwise errors propagate to the caller and the guarded Stop statements break into the
        ' debugger. The same line opens most handlers below.
        If gExec Then On Error Resume Next Else On Error GoTo 0
        treatedPackets += 1
        ' Odd addresses and empty packets are not interpreted at all; outside gExec they stop in
        ' the debugger.
        If m.PacketArray.Length > 0 AndAlso m.Address Mod 2 = 0 Then
            Select Case m.Address
                Case 16 To 100
                    InterpretControlModule(m)
                    treatInstruments += 1
                    treatInstrumentsTime += sw.Elapsed.TotalMilliseconds
                Case 128 To 158
                    InterpretLiftout(m)
                Case 160 To 190
                    InterpretRobot(m)
                Case 192
                    alarmReceived(m)
                Case 224
                    alarmReceived(m)
            End Select
            ' Runs for every dispatched packet, whether or not its address matched a case.
            UpdateLatestActivity(m)
        Else
            If Not gExec Then
                Stop
            End If
        End If
        checkTimedAccessories()
        treatTime += sw.Elapsed.TotalMilliseconds
    End Sub

    ''' <summary>
    ''' Both counters are read and reset to zero by GetLostInstructions and DuplicatedInstructions.
    ''' </summary>
    Public LostInstructions As Long
    Public Duplicated As Long


    ''' <summary>
    ''' Loaded from the Number and Flag attributes of FlagsToConfirmMessage.xml. InterpretRobot
    ''' looks it up with the robot's bus address, so a confirmation flag is sent only where Number
    ''' holds that address (for example 160) and Flag is above 0.
    ''' </summary>
    Private flagsToConfirmMessage As New Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' Set only when BarcodeReadings.xml passes every check in Initialize. When Nothing, each
    ''' scanned label is used on its own; otherwise several labels must match the Pattern elements
    ''' in order.
    ''' </summary>
    Private multipleReadings As XDocument = Nothing
    ''' <summary>
    ''' Labels accepted so far in the current multi-label sequence. Its count is the index of the
    ''' Pattern the next label must match.
    ''' </summary>
    Private readings As New List(Of String)
    ''' <summary>
    ''' Pending basket code from the barcode robot or from setLatestReadCode. It is consumed (reset
    ''' to 0) by the first basket handled in a [C] message or by a [c0] message.
    ''' </summary>
    Private latestReadCode As Byte = 0
    ''' <summary>
    ''' Set when the code delivered through InterpretRobotInstruction equals
    ''' data_41245.ProgramToSend; the next [C] basket then gets a remark and that program code.
    ''' </summary>
    Private badReadingOfBasket As Boolean = False
    ''' <summary>
    ''' Pending label for the next basket created by [C]. It is copied to that basket and cleared in
    ''' the same step, so later baskets do not inherit it.
    ''' </summary>
    Private BarcodeLabel As String = ""
    ''' <summary>
    ''' Filled only when the "Physical Basket Number" setting is 1; its numeric value then becomes
    ''' the Number of the next [C] basket.
    ''' </summary>
    Private PhysicalBasketNumber As String = ""

    ''' <summary>
    ''' Two-character message ids from the Generate_Missing_Messages setting. InterpretRobot drops
    ''' matching messages at random with skippedMessageProbability, so the recovery logic in
    ''' AssignBaskets gets exercised.
    ''' </summary>
    Private createMissedMessages As New List(Of String)

    Private sw As Stopwatch = Stopwatch.StartNew
    Private clock As Stopwatch

    ''' <summary>
    ''' passedMessages collects the first four characters (for example "[T5]") of each accepted
    ''' parameter message and skippedMessages the ids that were dropped. skippedMessageProbability
    ''' is a fraction from 0 to 1, taken from a percentage.
    ''' </summary>
    Private passedMessages As String = ""
    Private skippedMessages As String = ""
    Private skippedMessageProbability As Double = 0
    ''' <summary>
    ''' Resets per-session state and loads configuration, so it must run before packets are treated.
    ''' BarcodeReadings.xml is accepted only when it has at least ReadNumber Pattern elements, each
    ''' with a non-empty Value, and any non-zero CodeStart points at "##" inside that Value. A
    ''' failed check shows the prepared error text and leaves multipleReadings Nothing.
    ''' FlagsToConfirmMessage.xml and the current configuration are loaded without a Try, so a
    ''' missing file raises from here.
    ''' </summary>
    Friend Sub Initialize()
        Dim n As Integer
        Dim fn As String = gAppPath & "\BarcodeReadings.xml"
        multipleReadings = Nothing
        If IO.File.Exists(fn) Then
            ' s starts as the error text so the Catch can show it. After all checks pass it is
            ' reset at the assignment below.
            Dim s As String = gTR("Error reading file") & vbCrLf & fn
            Dim d As XDocument = XDocument.Load(fn)
            Try
                ' ReadNumber is how many labels make one complete reading; Val of a missing
                ' attribute gives 0.
                n = Val(d.Root.Elements("Labels").@ReadNumber)
                Dim LBAct As String = d.Root.Elements("Labels").@LBactivation
                Dim PlaySound As String = d.Root.Elements("Labels").@PlaySound.Trim
                ' Err.Raise(1) only serves to jump into the Catch. For example, ReadNumber 3 with
                ' two Pattern elements is rejected here.
                If d.Descendants("Pattern").Count < n Then
                    Err.Raise(1)
                End If
                For Each p As XElement In d.Descendants("Pattern")
                    If p.@Value.Length = 0 Then
                        Err.Raise(1)
                    End If
                    ' CodeStart is the 1-based position of a two-character program code in the
                    ' label; empty or "0" means that pattern carries no code. Example: Value
                    ' "AB##CD" with CodeStart 3 gives Mid "##", so it passes.
                    If p.@CodeStart.Length > 0 Then
                        If Not p.@CodeStart = "0" Then
                            If Not Mid(p.@Value, Val(p.@CodeStart), 2) = "##" Then
                                Err.Raise(1)
                            End If
                        End If
                    End If
                Next
                ' Assigned only after every pattern has passed, so a rejected file never enables
                ' multi-label mode.
                multipleReadings = d
                s = ""
                If PlaySound.Length > 0 Then
                    If Not IO.File.Exists(gAppPath & "\" & PlaySound) Then
                        s = gTR("File not found") & vbCrLf
                        s &= gTR("No sound will played to acknowledge correct readings.")
                        MsgBox(s, MsgBoxStyle.Information)
                    End If
                End If
            Catch ex As Exception
                MsgBox(s, MsgBoxStyle.Exclamation)
            End Try
        End If
        readings = New List(Of String)

        ' FlagsToConfirmMessage.xml is looked for next to the current configuration file, not in
        ' gAppPath.
        fn = Path.GetDirectoryName(basXML.CurrentPath) & "\FlagsToConfirmMessage.xml"
        Dim dc As XDocument = XDocument.Load(basXML.CurrentPath)
        flagsToConfirmMessage = New Dictionary(Of Integer, Integer)
        Dim d2 As XDocument = XDocument.Load(fn)
        ' Dictionary.Add throws on a repeated Number, which aborts the rest of Initialize.
        For Each r As XElement In d2.Descendants("Robot")
            flagsToConfirmMessage.Add(Val(r.@Number), Val(r.@Flag))
        Next

        clock = Stopwatch.StartNew

        ' gBaskets is emptied here and the loops below empty every robot, position and
        ' cleaning-line basket list, so nodes and the global list start out consistent.
        gBaskets = New List(Of Basket)
        latestReadCode = 0
        passedMessages = ""
        skippedMessages = ""
        timedAccessories = New List(Of clsNodeInfo)

        SavedMessages = New clsSavedMessages
        Messages = New List(Of clsPacket)
        LastValueByBusID = New Dictionary(Of UShort, Double)
        LastValueByKey = New Dictionary(Of String, Double)
        VisitsByInstrumentID = New Dictionary(Of Integer, List(Of Visit))
        frmInstruments.Close()
        ' Robots and liftouts also lose their cell contents, their take/put history and their
        ' current position.
        For Each tn As TreeNode In RobotAndLiftoutNodesByAddress.Values
            Dim ni As clsNodeInfo = tn.Tag
            ni.ClearCells()
            ni.ReceivedTakesAndPuts = New List(Of String)
            ni.Baskets = New List(Of Basket)
            ni.RobotAtPosition = Nothing
        Next
        For Each tn As TreeNode In NodesByPosID.Values
            Dim ni As clsNodeInfo = tn.Tag
            ni.Baskets = New List(Of Basket)
        Next
        For Each vi As clsNodeInfo In GetNodeInfosOfXmlName("Cleaning_Line", Nothing, False, "")
            vi.Baskets = New List(Of Basket)
        Next
        ' stepTimePerOvenID is emptied here and refilled only by PopulateMissedMessagesAndSteps,
        ' so that must be called after Initialize for time-based oven stepping.
        stepTimePerOvenID = New Dictionary(Of String, Integer)
        chainIDsPerStepMessage = New Dictionary(Of String, String)
        ' Each OvenOrChain maps its Step attribute (looked up later as "S" plus one character) to
        ' an ID made of single-character PosIDs. Single throws if more than one OvensOrChains
        ' element exists.
        If dc.Root.Elements("OvensOrChains").Count > 0 Then
            For Each oc As XElement In dc.Root.Elements("OvensOrChains").Single.Elements("OvenOrChain")
                chainIDsPerStepMessage.Add(oc.@<Step>, oc.@ID)
            Next
        End If
        ' One empty entry per Robot element, at addresses 160, 162, 164 and so on in document
        ' order. For example, three robots give keys 160, 162 and 164. InterpretRobot indexes this
        ' by the sender address, so robot addresses must run consecutively from 160.
        latestMessage = New Dictionary(Of Byte, String)
        n = 0
        For Each r As XElement In dc.Descendants("Robot")
            latestMessage.Add((&HA0 + n * 2), "")
            n += 1
        Next
    End Sub

    ''' <summary>
    ''' Stops every running accessory timer, clears the timed list and sets every accessory in
    ''' gAccessoriesPerOutputIndex off. The Try covers an accessory whose AccessoryTimer is already
    ''' Nothing, where Stop raises; the remaining accessories are still processed.
    ''' </summary>
    Friend Sub ShutDownAccessories()
        For Each ni As clsNodeInfo In timedAccessories
            Try
                ni.AccessoryTimer.Stop()
                ni.AccessoryTimedInterval = 0
            Catch ex As Exception

            End Try
        Next
        timedAccessories = New List(Of clsNodeInfo)
        For Each ad As Integer In gAccessoriesPerOutputIndex.Keys
            For Each ni As clsNodeInfo In gAccessoriesPerOutputIndex(ad)
                ni.AccessoryStatus = False
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the baskets present on the line at start-up, walking robots and their serviced
    ''' positions in reverse order. A robot is used only if its cells can be read within 5000 ms.
    ''' Ovens get basket counts from SavedSituation.xml (skipped when restored or under gExec).
    ''' Other empty positions whose robot cell holds a non-zero code get one ghost basket with that
    ''' code and an open visit.
    ''' </summary>
    Friend Sub populateGhostsInLine(ByVal restored As Boolean)
        For Each tn As TreeNode In RobotAndLiftoutNodesByAddress.Values.Reverse
            Dim ri As clsNodeInfo = tn.Tag
            If ri.Type = "Robot" Then
                ' getAllCells blocks and pumps frmLogger.TreatMessages until the robot's cell
                ' reply arrives or the timeout passes.
                If getAllCells(ri, 5000) Then
                    For Each tnPos As TreeNode In ri.ServicedPositions.Values.Reverse
                        Dim ni As clsNodeInfo = tnPos.Tag
                        If ni.PositionType = "Oven" Then
                            If Not restored Then
                                Dim nBaskets As Integer = 0
                                ' Under gExec the saved file is not read, so nBaskets stays 0 and
                                ' ovens start empty.
                                If Not gExec Then
                                    Dim fn As String = gAppPath & "\SavedSituation.xml"
                                    If IO.File.Exists(fn) Then
                                        Dim d As XDocument = XDocument.Load(fn)
                                        For Each n As XElement In d.Root.Elements("Oven")
                                            Dim s As String = n.@PosID
                                            If s = ni.PosID Then
                                                nBaskets = Val(n.@Baskets)
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                                ' Indices count down from the basket count. For example, 3 baskets
                                ' get OvenPositionIndex 3, 2 and 1 in the order they are added.
                                Dim BasketNumber As Integer = nBaskets
                                For j As Integer = 0 To nBaskets - 1
                                    Dim ba As New Basket(Now, True)
                                    gBaskets.Add(ba)
                                    ni.Baskets.Add(ba)
                                    ba.OvenPositionIndex = BasketNumber
                                    ba.Recovered = True
                                    SaveBasket(ba, False)
                                    BasketNumber -= 1
                                Next
                            End If
                        Else
                            ' The robot reports one byte per cell, and 0 means empty. An existing
                            ' basket on the position is kept rather than replaced.
                            Dim Code As Byte = ri.CellContents(ni.CellIndex)
                            If Code > 0 Then
                                If ni.Baskets.Count = 0 Then
                                    Dim ba As Basket = addGhostToTarget(ni, Now, Code)
                                    basXML.SetNodeIcon(tnPos)
                                    Call startVisits(ni, Now)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the Functions settings. With Generate_Missing_Messages set to "1", a Probability of 25
    ''' becomes 0.25 and the space-separated Missing list fills createMissedMessages. Each enabled
    ''' element whose name starts with "Oven", with a positive Interval and a known single-character
    ''' PosID, sets that oven's step time, which checkOvenPositionIndices treats as seconds.
    ''' </summary>
    Friend Sub PopulateMissedMessagesAndSteps()
        Dim functions As IEnumerable(Of XElement) = basLogSettings.LogSettings.Descendants("Functions")
        createMissedMessages = New List(Of String)
        Dim gmm As IEnumerable(Of XElement) = functions.Elements("Generate_Missing_Messages")
        ' @Value on a missing element yields Nothing, which compares unequal to "1", so an absent
        ' setting leaves the feature off.
        If gmm.@Value = "1" Then
            skippedMessageProbability = Val(gmm.Elements("Probability").@Value) / 100
            ' Single throws when Missing is absent or repeated, which ends this method before the
            ' oven settings are read.
            Dim missing As String = gmm.Elements("Missing").Single.@Value
            For Each cms As String In Split(missing, " ")
                createMissedMessages.Add(cms)
            Next
        End If
        For Each fe As XElement In functions.Elements
            Dim fName As String = fe.Name.LocalName
            If fName.StartsWith("Oven") Then
                If fe.@Value = "1" Then
                    If Not fe.Elements("Interval").@Value = "0" Then
                        Dim interval As Integer = Val(fe.Elements("Interval").@Value)
                        Dim posID As String = fe.Elements("PosID").@Value
                        ' Only single-character PosIDs can be used, because parameter messages
                        ' carry the position in one character.
                        If posID.Length = 1 Then
                            If NodesByPosID.ContainsKey(posID) Then
                                If interval > 0 Then
                                    If stepTimePerOvenID.ContainsKey(posID) Then
                                        stepTimePerOvenID(posID) = interval
                                    Else
                                        stepTimePerOvenID.Add(posID, interval)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Advances oven position indices from elapsed time for ovens with a configured step time:
    ''' every oven, or only the given one. The first basket's latest visit gives steps = duration /
    ''' step time, and every basket in that oven moves by steps minus the first basket's current
    ''' index, capped so the first basket does not pass MaxBaskets. Example: step 60 s, visit 180 s,
    ''' index 1, MaxBaskets 4 gives steps 3 and increase 2, so the first basket reaches 3. Each oven
    ''' checked needs an entry in stepTimePerOvenID, since the lookup throws otherwise.
    ''' </summary>
    Friend Sub checkOvenPositionIndices(Optional ByVal pos As clsNodeInfo = Nothing)
        If stepTimePerOvenID.Count = 0 Then Exit Sub
        Dim ovens As New List(Of clsNodeInfo)
        If pos Is Nothing Then
            For Each id As String In NodesByPosID.Keys
                pos = NodeInfosByPosID(id)
                If pos.PositionType = "Oven" Then ovens.Add(pos)
            Next
        Else
            ovens.Add(pos)
        End If
        For Each pos In ovens
            If pos.Baskets.Count > 0 Then
                Dim ba As Basket = pos.Baskets.First
                If ba.OvenPositionIndex < pos.MaxBaskets Then
                    Dim stepTime As Integer = stepTimePerOvenID(pos.PosID)
                    If ba.Visits.Count > 0 Then
                        Dim vi As Visit = ba.Visits.Last
                        Dim steps As Double = vi.Duration.TotalSeconds / stepTime
                        Dim increase As Double = steps - ba.OvenPositionIndex
                        If ba.OvenPositionIndex + increase > pos.MaxBaskets Then increase = pos.MaxBaskets - ba.OvenPositionIndex
                        For Each ba In pos.Baskets
                            ba.OvenPositionIndex += increase
                        Next
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub checkOvens()
        For Each c As String In chainIDsPerStepMessage.Keys
        Next
    End Sub

    ''' <summary>
    ''' Writes a text report of all baskets on the unloading position, saving each basket, then
    ''' empties the position. The report goes to gAppPath\UnloadedCarts\Cart_&lt;timestamp&gt;.txt
    ''' and, when Folder_address.txt names an existing folder, to an UnloadedCarts folder below it
    ''' as well. Month and day are not zero-padded, and time is to the second. Two reports written
    ''' in the same second share a file name, and WriteAllText overwrites the first.
    ''' </summary>
    Friend Sub RemoveBasketsFromUnloadingAndReport(ByVal Pos As clsNodeInfo)
        Dim s As String = vbCrLf
        Dim excepciones As String = ""
        Dim Txt As String = gTR("Report on unloaded cart") & ", " & gTR("created") & " " & Now & s & gTR("Cart had") & " " & Pos.Baskets.Count & gTR("items") & "." & s
        For Each Ba As Basket In Pos.Baskets
            SaveBasket(Ba, False)
            Txt &= s & gTR("Item") & " N°" & Ba.BasketID & " ID = " & Ba.Number & " " & gTR("Code") & " = " & Ba.Code
            Txt &= s & "Barcode = " & Ba.BarcodeLabel
            ' Only baskets with a remark list their alarm labels, one per line with a tab indent.
            ' excepciones is rebuilt for each basket.
            If Ba.Remark Then
                Txt &= " " & gTR("REMARK").ToUpper
                excepciones = ""
                For Each al As Alarm In Ba.Alarms
                    excepciones &= s & vbTab & al.Label
                Next
                Txt &= excepciones
            End If

            Ba = Nothing
        Next
        ' A fresh list replaces the position's list rather than clearing it, so any other holder
        ' of the old list keeps its contents.
        Pos.Baskets = New List(Of Basket)
        Dim fp As String = gAppPath & "\UnloadedCarts"
        If Not fso.FolderExists(fp) Then
            fso.CreateFolder(fp)
        End If
        Dim ts As String = Now.Year & "-" & Now.Month & "_" & Now.Day & "_" & Now.Hour.ToString("00") & "_" & Now.Minute.ToString("00") & "_" & Now.Second.ToString("00")
        fp &= "\Cart_" & ts & ".txt"
        LogEvent("Unloading cart " & s & fp & s & Txt)
        Try
            IO.File.WriteAllText(fp, Txt)
            LogEvent("Wrote file " & fp)
        Catch ex As Exception
            LogEvent(fp & s & ex.Message)
        End Try
        ' The mirror folder comes from the trimmed file text and must already exist; only its
        ' UnloadedCarts subfolder is created here.
        Dim fpl As String = gAppPath & "\UnloadedCarts\Folder_address.txt"
        If IO.File.Exists(fpl) Then
            Dim folder As String = IO.File.ReadAllText(fpl).Trim
            LogEvent("File found " & fpl & vbCrLf & folder)
            If System.IO.Directory.Exists(folder) Then
                folder &= "\UnloadedCarts"
                If Not IO.Directory.Exists(folder) Then
                    IO.Directory.CreateDirectory(folder)
                End If
                Try
                    folder &= "\Cart_" & ts & ".txt"
                    IO.File.WriteAllText(folder, Txt)
                    LogEvent("Wrote file " & folder)
                Catch ex As Exception
                    LogEvent("Could not write file " & vbCrLf & fp & "to" & vbCrLf & folder)
                End Try
            Else
                LogEvent("Could not find " & vbCrLf & folder)
            End If
        End If
    End Sub

    Friend Sub testAssigningLists()
        Dim clsNI As New clsNodeInfo
        Dim clsNI2 As New clsNodeInfo
        clsNI.Baskets.Add(New Basket(Now, False))
        clsNI.Baskets.Add(New Basket(Now, False))
        clsNI2.Baskets = clsNI.Baskets
        clsNI.Baskets = New List(Of Basket)

    End Sub

    ''' <summary>
    ''' Skipped under gExec. Each robot and liftout is marked Stopped locally before the command is
    ''' sent, so the status changes even when waitForReadyToSend fails and nothing is sent.
    ''' </summary>
    Friend Sub StopAllRobots()
        If gExec Then Exit Sub
        For Each addr In RobotAndLiftoutNodesByAddress.Keys
            CType(RobotAndLiftoutNodesByAddress(addr).Tag, clsNodeInfo).Status = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped
            Dim b() As Byte = {&H1, &H49, &HD} 'entspricht stop
            If usb.waitForReadyToSend(True) Then
                usb.sendArray(addr, b)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Skipped under gExec. Unlike StopAllRobots it changes no status; the node status changes
    ''' again only when the robot reports through UpdateIPUstatus.
    ''' </summary>
    Friend Sub StartAllRobots()
        If gExec Then Exit Sub
        For Each addr In RobotAndLiftoutNodesByAddress.Keys
            Dim b() As Byte = {&H1, &H48, &HD} 'entspricht start
            If usb.waitForReadyToSend(True) Then
                usb.sendArray(addr, b)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the label only when the "Show big label with latest good reading" setting is above 0.
    ''' The label goes on frmLogger and frmGraphics, and frmLogger.tmrBarcode is started; hideLabels
    ''' stops that timer and hides both labels. A failure on frmGraphics is ignored so the logger
    ''' label still appears.
    ''' </summary>
    Friend Sub showBarcodeLabel(ByVal s As String)
        If GetInixSetting("Barcode", "Show big label with latest good reading") > 0 Then
            frmLogger.lblLatestBarcode.Text = s
            frmGraphics.lblLatestBarcode.Text = s
            frmLogger.lblLatestBarcode.Visible = True
            frmLogger.tmrBarcode.Start()

            Try
                frmGraphics.lblLatestBarcode.Visible = True
            Catch ex As Exception
            End Try
        End If
    End Sub

    Friend Sub hideLabels()
        frmLogger.tmrBarcode.Stop()
        frmLogger.lblLatestBarcode.Visible = False
        Try
            frmGraphics.lblLatestBarcode.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds alarm a to every basket at the positions the node affects, only while its tree node is
    ''' checked. Accessories use AccessoryAffectsVisits and other nodes use AffectedPositions.
    ''' Maintenance prewarnings never mark baskets. Each affected basket gets a remark and is saved;
    ''' the position icon is refreshed.
    ''' </summary>
    Friend Sub AlarmAffectsBaskets(ByVal a As Alarm, ByVal pi As clsNodeInfo)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If a.AlarmStatus = dralaliaAlarmStatus.dralalia_06_MaintenancePrewarn Then Exit Sub
        Dim tn As TreeNode = Nothing
        If NodesByNodeID.ContainsKey(pi.ID) Then
            tn = NodesByNodeID(pi.ID)
        End If
        If tn IsNot Nothing Then
            If tn.Checked Then
                Dim cpl As List(Of TreeNode)
                If pi.Type = "Accessory" Then
                    cpl = pi.AccessoryAffectsVisits
                Else
                    cpl = pi.AffectedPositions
                End If
                For Each tnp As TreeNode In cpl
                    pi = tnp.Tag
                    Dim Bask As Basket = Nothing
                    For Each Bask In pi.Baskets
                        ' The space padding keeps ids from matching inside longer ids: with
                        ' AlarmsString " 123", id 12 searches " 123 " for " 12 ", finds nothing
                        ' and is appended.
                        If InStr(Bask.AlarmsString & " ", " " & a.ID.ToString & " ") = 0 Then
                            Bask.AlarmsString &= " " & a.ID.ToString
                        End If
                        If Not Bask.Alarms.Contains(a) Then
                            If Not a.AlarmStatus = dralaliaAlarmStatus.dralalia_06_MaintenancePrewarn Then
                                Bask.Alarms.Add(a)
                                Bask.Remark = True
                                SaveBasket(Bask, False)
                            End If
                        End If
                    Next
                    basXML.SetNodeIcon(tnp)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sends two six-byte frames to Address that differ only in the last byte (1, then 0). Each
    ''' carries LB as its high byte then its low byte; BitConverter returns the low byte first on
    ''' little-endian hosts, so LB 258 goes out as 1, 2. Each frame is sent only if
    ''' waitForReadyToSend succeeds.
    ''' </summary>
    Friend Sub SendOutputCommand(ByVal Address As Byte, ByVal LB As UInt16, ByVal value As Boolean)
        Dim command As Byte = &H6F 'Value 111, 3rd bit on = Lighten current: firing any physical device using its Lightening current.
        If value Then command = &H4F 'Value 79 , no light
        Dim b() As Byte
        Dim b2() As Byte = BitConverter.GetBytes(LB)
        b = {&H21, &H65, b2(1), b2(0), &H1, &H1}
        LogEvent("Sent to Machine Address = " & Address & " LB = " & LB & " command = " & command)
        If usb.waitForReadyToSend(True) Then
            usb.sendArray(Address, b)
        End If
        b = {&H21, &H65, b2(1), b2(0), &H1, &H0}
        If usb.waitForReadyToSend(True) Then
            usb.sendArray(Address, b)
        End If
    End Sub

    ''' <summary>
    ''' Sends a two-byte frame: &amp;H42 when value is True, otherwise &amp;H62, followed by index
    ''' as given, since bi ends up equal to index.
    ''' </summary>
    Friend Sub SendFlag(ByVal address As Byte, ByVal index As Byte, ByVal sender As Byte, ByVal value As Boolean)
        Dim c As Byte = &H62
        If value Then c = &H42
        Dim bi As Byte = basGlobal.ConvertByteToBinaryHex(index)
        bi = index
        Dim bb() As Byte = {c, bi}
        SendMessageToRobot(address, bb)
    End Sub

    Friend Sub SendMessageToRobots(ByVal Message() As Byte)
        ' Under gExec a failing send is skipped and the loop goes on, so the other robots still
        ' receive the message.
        If gExec Then On Error Resume Next Else On Error GoTo 0
        ' Does nothing unless gDralaliaMode is on.
        If Not gDralaliaMode Then Exit Sub
        For Each Address As Byte In GetRobotAdresses()
            SendMessageToRobot(Address, Message)
        Next
    End Sub

    ''' <summary>
    ''' Ignores gDralaliaMode. Force only selects this overload; its value is not read.
    ''' </summary>
    Friend Sub SendMessageToRobots(ByVal Message() As Byte, ByVal Force As Boolean)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        For Each Address As Byte In GetRobotAdresses()
            SendMessageToRobot(Address, Message)
        Next
    End Sub

    ''' <summary>
    ''' When waitForReadyToSend returns False the message is dropped without notice.
    ''' </summary>
    Friend Sub SendMessageToRobot(ByVal Address As Byte, ByVal Message() As Byte)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If usb.waitForReadyToSend(True) Then
            usb.sendArray(Address, Message)
        End If
    End Sub

    ''' <summary>
    ''' Collects robot addresses from 160 upward in steps of 2 and stops at the first address
    ''' missing from NodesByBusAddress or after 190. For example, robots at 160, 162 and 166 give
    ''' only 160 and 162. n reaches 192 at most, so the Byte does not overflow.
    ''' </summary>
    Friend Function GetRobotAdresses() As List(Of Byte)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        GetRobotAdresses = New List(Of Byte)
        Dim n As Byte = &HA0
        Do
            If NodesByBusAddress.ContainsKey(n) Then
                GetRobotAdresses.Add(n)
            Else
                Exit Do
            End If
            n += 2
        Loop Until n > 190
    End Function

    ''' <summary>
    ''' Handles one scanned label. A leading ChrW(&amp;H18) only shows "ERROR READING". Otherwise a
    ''' trailing Chr(0) and then a trailing CR are removed. Without multipleReadings the label
    ''' becomes the pending BarcodeLabel. With it, the label must match the next Pattern; once
    ''' ReadNumber labels are collected they are joined with "+", a program code may be sent, and
    ''' the sequence restarts. A mismatch discards the readings collected so far.
    ''' </summary>
    Friend Sub CheckBarcodeLabel(ByVal Label As String)
        'first treat label
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim s As String = ""
        If Left(Label, 1) = ChrW(&H18) Then
            s = "ERROR READING"
        Else
            If Label.EndsWith(Chr(0)) Then Label = Left(Label, Label.Length - 1)
            If Label.EndsWith(Chr(13)) Then Label = Left(Label, Label.Length - 1)
            If multipleReadings Is Nothing Then
                BarcodeLabel = Label
                If GetInixSetting("Barcode", "Physical Basket Number") = 1 Then
                    ' The physical number is taken from the whole label; Val later keeps only its
                    ' leading numeric part.
                    PhysicalBasketNumber = Label
                Else
                    PhysicalBasketNumber = ""
                End If
                If BarcodeLabel.Length > 0 Then
                    basBarcodeAssociations.CheckIncomingLabelForProgram(BarcodeLabel)
                End If
                s = BarcodeLabel
            Else
                Dim pat As String
                Dim n As Integer = readings.Count
                ' Patterns are used in document order, and the label must match the one at index
                ' readings.Count with the VB Like operator (# is a digit, ? any character, * any
                ' run).
                pat = multipleReadings.Descendants("Pattern").ToList()(n).@Value
                If Label Like pat Then
                    BarcodeLabel = ""
                    readings.Add(Label)
                    Dim nReadings As Integer = Val(multipleReadings.Root.Elements("Labels").@ReadNumber)
                    ' s shows the readings collected so far, each followed by "+".
                    For Each s2 As String In readings
                        s &= s2 & "+"
                    Next
                    Dim allp As List(Of XElement) = multipleReadings.Descendants("Pattern").ToList
                    If readings.Count = nReadings Then
                        For Each r As String In readings
                            BarcodeLabel &= r & "+"
                        Next
                        ' Drops the trailing "+": readings "A1" and "B2" become "A1+B2".
                        BarcodeLabel = Left(BarcodeLabel, BarcodeLabel.Length - 1)
                        ' nc keeps reading nc paired with Pattern nc. Only the first pattern with
                        ' a CodeStart other than "0" is used, and the loop exits after it whether
                        ' or not a code was sent. Example: reading "AB07CD" with CodeStart 3 gives
                        ' "07", which is 7, inside 1 to 63, so it is sent to all robots after
                        ' ConvertByteToBinaryHex.
                        Dim nc As Integer = 0
                        For Each pa As XElement In allp
                            Dim cs As String = pa.@CodeStart
                            If cs.Length > 0 Then
                                If Not cs = "0" Then
                                    cs = Mid(readings(nc), Val(cs), 2)
                                    Dim p As Byte = Val(cs)
                                    If p > 0 AndAlso p < 64 Then
                                        Dim bS As Byte = basGlobal.ConvertByteToBinaryHex(p)
                                        Dim b() As Byte = {&H6E, bS}
                                        ' The Force overload sends even when gDralaliaMode is off.
                                        SendMessageToRobots(b, True)
                                    End If
                                    Exit For
                                End If
                            End If
                            nc += 1
                            If nc = nReadings Then
                                Exit For
                            End If
                        Next
                        Dim pwav As String = multipleReadings.Root.Elements("Labels").@PlaySound.Trim
                        If pwav.Length > 0 Then
                            pwav = gAppPath & "\" & pwav
                            If IO.File.Exists(pwav) Then
                                My.Computer.Audio.Play(pwav)
                            End If
                        End If
                        ' Uses the LBactivation attribute and falls back to LBactivate when it is
                        ' absent. A non-zero length counts as True.
                        Dim s2 As String = If(multipleReadings.Root.Elements("Labels").@LBactivation, multipleReadings.Root.Elements("Labels").@LBactivate)
                        If s2.Length Then
                            Dim lci As String = multipleReadings.Root.Elements("Labels").@LCI
                            If lci.Length Then
                                Dim Robot As Byte = Val(lci)
                                ' Only LCI addresses above 15 are used. Under gExec the configured
                                ' LB value is sent high byte first to that address. Otherwise two
                                ' fixed frames with LB 6 go to address 16.
                                If Robot > 15 Then
                                    Dim b2() As Byte = BitConverter.GetBytes(CUShort(Val(s2)))
                                    If gExec Then
                                        Dim b3() As Byte = {&H4F, b2(1), b2(0)}
                                        usb.sendArray(Robot, b3)
                                    Else
                                        b2 = BitConverter.GetBytes(CUShort(&H6))
                                        usb.sendArray(16, {&H6F, b2(1), b2(0)})
                                        usb.sendArray(16, {&H4F, b2(1), b2(0)})
                                    End If
                                End If
                            End If
                        End If
                        ' Clears the collected readings so the next label starts a new sequence
                        ' with the first Pattern.
                        readings = New List(Of String)
                        s = BarcodeLabel
                    Else
                        ' For a partial sequence the display adds the patterns still expected.
                        ' With ReadNumber 3 and only "A1" read, s becomes "A1+P2+P3", where P2 and
                        ' P3 stand for the remaining Pattern values.
                        For n = readings.Count To nReadings - 1
                            s &= allp(n).@Value & "+"
                        Next
                        s = Left(s, s.Length - 1)
                    End If
                Else
                    ' n is the zero-based index of the failing reading, so one is added for
                    ' display. The restart hint is added from the third reading on.
                    Dim txt As String = gTR("Reading number") & " " & n + 1 & " " & gTR("does not match pattern") & vbCrLf & Label & " <> " & pat & vbCrLf
                    If n > 1 Then
                        txt &= gTR("Please restart readings from the beginning.")
                    End If
                    readings = New List(Of String)
                    MsgBox(txt, MsgBoxStyle.Exclamation)
                    s = ""
                End If
            End If
        End If
        LogEvent("BarcodeLabel = " & BarcodeLabel)
        frmLogger.LatestBarcodeLabel.Text = gTR("Latest Barcode") & " = " & s
        ' In single-label mode the big label shows the label itself; in multi-label mode it shows
        ' the progress string.
        If multipleReadings Is Nothing Then
            showBarcodeLabel(BarcodeLabel)
        Else
            showBarcodeLabel(s)
        End If
    End Sub
    ''' <summary>
    ''' Asks every instrument with a bus id for its set point, skipping addresses listed in
    ''' NotRespondingLCIs. The request carries the bus id high byte first after &amp;H3F &amp;H65.
    ''' Replies whose second byte is &amp;H65 are routed by InterpretControlModule to SetPointValue.
    ''' </summary>
    Friend Sub AskSetPoints()
        If gExec Then On Error Resume Next Else On Error GoTo 0

        For Each ni As clsNodeInfo In GetNodeInfosOfXmlName("Instrument", Nothing, False, "")
            If ni.DralaliaBusId > 0 Then
                If Not NotRespondingLCIs.ContainsKey(ni.DralaliaBusAddress) Then
                    Dim b() As Byte = BitConverter.GetBytes(ni.DralaliaBusId)
                    Dim b2() As Byte = {&H3F, &H65, b(1), b(0)}
                    If usb.waitForReadyToSend(True) Then
                        usb.sendArray(ni.DralaliaBusAddress, b2)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the newest .cmex file in the folder of the cmex path remembered for the current
    ''' configuration. Any file modified after the remembered date replaces the candidate, so the
    ''' newest one wins. If the remembered file no longer exists, the stored path is cleared and ""
    ''' is returned. The remembered date is not updated here; SaveMostRecentCMEX does that.
    ''' </summary>
    Friend Function GetMostRecentCMEX() As String
        If gExec Then On Error Resume Next Else On Error GoTo 0
        GetMostRecentCMEX = GetSetting("Dralalia Logger 2008", "Options", "cmex for " & basXML.CurrentPath, "")
        If GetMostRecentCMEX.Length > 0 Then
            ' This default is the earliest Date, so when no date has been saved any cmex file in
            ' the folder counts as newer.
            Dim sDate As String = "0001-01-01 00:00:00"
            If fso.FileExists(GetMostRecentCMEX) Then
                Dim dd As Date = GetSetting("Dralalia Logger 2008", "Options", "latest cmex for " & basXML.CurrentPath, sDate)
                For Each f As Scripting.File In fso.GetFolder(fso.GetParentFolderName(GetMostRecentCMEX)).Files
                    If fso.GetExtensionName(f.Path).ToLower = "cmex" Then
                        If dd < f.DateLastModified Then
                            dd = f.DateLastModified
                            GetMostRecentCMEX = f.Path
                        End If
                    End If
                Next
            Else
                GetMostRecentCMEX = ""
                SaveSetting("Dralalia Logger 2008", "Options", "cmex for " & basXML.CurrentPath, GetMostRecentCMEX)
            End If
        End If
    End Function

    Friend Sub SaveMostRecentCMEX(ByVal path As String)
        SaveSetting("Dralalia Logger 2008", "Options", "cmex for " & basXML.CurrentPath, path)
        ' The stored date uses the yyyy-MM-dd HH:mm:ss form so that the implicit Date conversion
        ' in GetMostRecentCMEX can read it back.
        Dim s As String = fso.GetFile(path).DateLastModified.ToString("yyyy-MM-dd HH:mm:ss")
        SaveSetting("Dralalia Logger 2008", "Options", "latest cmex for " & basXML.CurrentPath, s)
    End Sub
    ''' <summary>
    ''' Loads robot messages and cell descriptions once; while RobotMessages exists it returns True
    ''' at once. The cmex file is chosen from the remembered path, then a file with the
    ''' configuration's base name, then a file dialog, where Cancel returns False. The nth Robot
    ''' element in the cmex is paired with the nth Robot in gDoc by position, not by any id. Pairing
    ''' stops when gDoc has no robots left.
    ''' </summary>
    Friend Function ReadRobotMessagesAndCells() As Boolean
        If gDoc Is Nothing Then Return False
        If RobotMessages IsNot Nothing Then Return True
        Dim path As String = GetMostRecentCMEX()
        If path.Length = 0 Then
            path = CurrentPath()
            path = fso.GetParentFolderName(path) & "\" & fso.GetBaseName(path) & ".cmex"
            If fso.FileExists(path) Then
                SaveMostRecentCMEX(path)
                path = GetMostRecentCMEX()
            End If
        End If
        If Not fso.FileExists(path) Then
            With frmLogger.OpenFileDialog1
                .Filter = gTR("Dralalia TR2008 files") & " (*.cmex)|*.cmex"
                .FileName = path
                .InitialDirectory = fso.GetParentFolderName(path)
                .Title = gTR("Need to read cmex-file, Robot Programs, to get messages.")
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    path = .FileName
                Else
                    Return False
                End If
            End With
        End If
        Dim d As New XmlDocument

        d.Load(path)
        Dim RobotNodes As New List(Of XmlElement)
        Dim r As XmlElement
        Dim r2 As XmlElement = d.Item("Machine")
        If Not r2 Is Nothing Then
            r2 = r2.Item("Project")
            ' IPUAlarmFlag comes from the Project FlagBadBasket attribute. A missing attribute
            ' gives 0, which keeps SendFlagBadBasketToIPU from sending.
            IPUAlarmFlag = Val(r2.GetAttribute("FlagBadBasket"))
        End If
        For Each r In gDoc("Root").GetElementsByTagName("Robot")
            RobotNodes.Add(r)
        Next
        Dim mesg As String
        Dim cd As String
        Dim n As Integer = 0
        RobotMessages = New Dictionary(Of Byte, Dictionary(Of String, String))
        For Each r In d("Machine").GetElementsByTagName("Robot")
            Dim tn As TreeNode = Nothing
            Try
                ' RobotNodes(0) throws once the configuration robots are used up, which ends the
                ' loop.
                tn = NodesByXml(RobotNodes(0))
            Catch ex As Exception
                Exit For
            End Try
            RobotNodes.Remove(RobotNodes(0))
            Dim ni As clsNodeInfo = tn.Tag
            Dim add As Byte = ni.DralaliaBusAddress
            ' Robots whose bus address is 0 get no message table but still receive their cell
            ' descriptions below.
            If add > 0 Then
                Dim msgs As New Dictionary(Of String, String)
                RobotMessages.Add(add, msgs)

                If add > 0 Then
                    Dim e2 As XmlElement = r.Item("Messages")
                    For Each n2 As XmlNode In e2.GetElementsByTagName("D")
                        Dim e As XmlElement = CType(n2, XmlElement)
                        mesg = e.GetAttribute("D")
                        cd = e.GetAttribute("X")
                        ' Keys take the form "*" plus the X attribute, matching the "*##" texts
                        ' InterpretRobot receives. A repeated X throws from Add.
                        msgs.Add("*" & cd, mesg)
                    Next
                End If
            End If

            Dim Rob As clsNodeInfo = tn.Tag
            Dim e3 As XmlElement = r.Item("Descriptions")
            ' Non-element children such as comments are skipped. Each cell element sets the
            ' description at index Val(X).
            For Each n2 As XmlNode In e3.Item("Cells").ChildNodes
                If n2.NodeType = XmlNodeType.Element Then
                    e3 = CType(n2, XmlElement)
                    Rob.CellDescriptions(Val(e3.GetAttribute("X"))).Description = e3.GetAttribute("D")
                End If
            Next
        Next

        ' Remembering the path and its date lets the next GetMostRecentCMEX start from this file.
        SaveMostRecentCMEX(path)
        Return True
    End Function

    ''' <summary>
    ''' Requests the robot's cells and waits on the calling thread, pumping frmLogger.TreatMessages
    ''' every 50 ms so the reply can reach UpdateIPUcells. That method sets receivedCells only on
    ''' the second part of the reply (bb(2) = 49). The function returns False on timeout, and also
    ''' when waitForReadyToSend fails, because a Boolean function that reaches its end without
    ''' Return yields False.
    ''' </summary>
    Private Function getAllCells(ByVal rob As clsNodeInfo, Optional ByVal timeOut As Integer = 2000) As Boolean
        Dim s As String
        If usb.waitForReadyToSend(True) Then
            Dim sw As Stopwatch = Stopwatch.StartNew
            receivedCells = False
            usb.sendArray(rob.DralaliaBusAddress, {&H1B, &H42})
            Do
                Threading.Thread.Sleep(50)
                frmLogger.TreatMessages()
                If receivedCells Then Exit Do
                If sw.ElapsedMilliseconds > timeOut Then
                    If basLogSettings.LogSettings.Root.Elements("Include").Elements("Received_Cells").@Value = "1" Then
                        LogEvent("Could not get cells for robot " & rob.Node.Text)
                    End If
                    Return False
                End If
            Loop
            If basLogSettings.LogSettings.Root.Elements("Include").Elements("Received_Cells").@Value = "1" Then
                s = rob.Node.Text & " received cells after " & sw.ElapsedMilliseconds & " ms."
                LogEvent(s)
            End If
            Return True
        End If
    End Function
    ''' <summary>
    ''' Handles only single-basket positions. It replays an unload message [U&lt;PosID&gt;] with
    ''' missed set, so the robot's take/put history shows it in parentheses, and it returns the log
    ''' text. For other positions it returns "". The caller reaches it only when the position is
    ''' full, so Baskets(0) exists.
    ''' </summary>
    Private Function missedUnloadingMessage(ByVal Pos As clsNodeInfo, ByVal Rob As clsNodeInfo, ByVal m As String) As String
        Dim bi As Basket = Nothing
        Dim s As String = ""
        Dim t As String = ""
        Dim u As String = ""
        If Pos.MaxBaskets = 1 Then
            t = "[U" & Pos.PosID & "]"
            s = "Recovered message " & t & " for basket " & Pos.Baskets(0).Number
            InterpretParameterInstruction(Rob.Node, t, gNow, True)
        End If
        Return s
    End Function

    ''' <summary>
    ''' Replays a loading message [C&lt;PosID&gt;] so that a basket is created at the loading
    ''' position the robot is about to take from.
    ''' </summary>
    Private Function missedLoadingMessage(ByVal Rob As clsNodeInfo, ByVal Pos As clsNodeInfo, ByVal m As String) As String
        Dim t As String = "[C" & Pos.PosID & "]"
        InterpretParameterInstruction(Rob.Node, t, gNow, True)
        Return "Recovered missed message " & t & " when receiving " & m
    End Function

    ''' <summary>
    ''' Finds the oldest occupied position whose basket may go to pos and replays a take
    ''' [T&lt;src&gt;] from it; cleaning lines use the lowercase form, turning "[T5]" into "[t5]".
    ''' If no source qualifies, a code-0 ghost basket is put straight onto the robot so the coming
    ''' put has something to move.
    ''' </summary>
    Private Function missedTake(ByVal pos As clsNodeInfo, ByVal rob As clsNodeInfo, ByVal m As String) As String
        Dim bi As Basket = Nothing
        Dim s As String = ""
        Dim t As String = ""
        Dim u As String = ""
        Dim tn As TreeNode = getOldestSourcePosition(pos.PosID)
        If tn Is Nothing Then
            s = "Could not recover missed Take for robot " & rob.RobotOrLiftoutNumber & " " & m
            bi = addGhostToTarget(rob, Now, 0)
        Else
            Dim ni As clsNodeInfo = tn.Tag
            bi = ni.Baskets(0)
            t = "[T" & ni.PosID & "]"
            If rob.XmlElement.Name = "Cleaning_Line" Then
                Mid(t, 2) = "t"
            End If
            InterpretParameterInstruction(rob.Node, t, gNow, True)
            s = "Recovered missed Take " & t & " for basket " & bi.Number & " when receiving " & m
        End If
        Return s
    End Function

    ''' <summary>
    ''' Called only for robots holding baskets. A code-0 basket is left alone. Otherwise a put
    ''' [P&lt;dest&gt;] (lowercase for cleaning lines) is replayed to the first empty allowed
    ''' destination. If no destination can be found, the robot's excess baskets are saved and
    ''' removed instead.
    ''' </summary>
    Private Function missedPutMessage(ByVal Rob As clsNodeInfo, ByVal Pos As clsNodeInfo, ByVal m As String) As String
        Dim bi As Basket = Nothing
        Dim s As String = ""
        Dim t As String = ""
        Dim u As String = ""
        bi = Rob.Baskets(0)
        If bi.Code = 0 Then

        Else
            Dim tn As TreeNode = getUniqueOrFirstPossibleDestination(bi)
            If tn Is Nothing Then
                s = "Could not recover missed Put for basket " & bi.Number & ", removing exceeding baskets " & m
                saveAndRemoveExceedingBaskets(Rob, Now)
            Else
                Dim ni As clsNodeInfo = tn.Tag
                t = "[P" & ni.PosID & "]"
                If Rob.XmlElement.Name = "Cleaning_Line" Then
                    Mid(t, 2) = "p"
                End If
                Dim pi As clsNodeInfo = Rob
                InterpretParameterInstruction(Rob.Node, t, gNow, True)
                s = "Recovered missed Put " & t & " for basket " & bi.Number & " when receiving " & m
            End If
        End If
        Return s
    End Function


    ''' <summary>
    ''' Called before a robot takes from a position that is not an oven or chain. An empty loading
    ''' position gets a replayed [C]. An empty position taken by a plain Robot makes the previous
    ''' Robot sibling in the XML, if it still holds baskets, replay its missed put. A loading
    ''' position holding a code-0 basket replays [C] so the pending code is applied. After that, a
    ''' taking robot that still carries baskets replays its own missed put.
    ''' </summary>
    Private Sub tryToRepairMissedMessageOnTake(ByVal Rob As clsNodeInfo, ByVal Pos As clsNodeInfo, ByVal m As String)
        Dim s As String = ""
        If Pos.Baskets.Count = 0 Then
            If Pos.Loading Then
                s = missedLoadingMessage(Rob, Pos, m)
            ElseIf Rob.XmlElement.Name = "Robot" Then

                Dim cl As clsNodeInfo = CType(gCleaningLine.Tag, clsNodeInfo)
                Dim xe As XmlNode = Rob.XmlElement
                Dim xeprevRobot As XmlElement = Nothing
                ' Walks back over previous siblings, skipping non-element nodes, until an element
                ' named Robot is found.
                Do While xe.PreviousSibling IsNot Nothing
                    xe = xe.PreviousSibling
                    If xe.NodeType = XmlNodeType.Element Then
                        xeprevRobot = CType(xe, XmlElement)
                        If xeprevRobot.Name = "Robot" Then
                            Exit Do
                        End If
                    End If
                Loop
                If xeprevRobot IsNot Nothing Then
                    Dim prevRob As clsNodeInfo = NodesByXml(xeprevRobot).Tag
                    If prevRob.Baskets.Count > 0 Then
                        s = missedPutMessage(prevRob, Pos, m)
                    End If
                End If
            End If
        ElseIf Pos.Loading AndAlso Pos.Baskets(0).Code = 0 Then
            s = missedLoadingMessage(Rob, Pos, m)
        Else

        End If
        addDebugInfoForRecoveredMessages(s)
        s = ""
        If Rob.Baskets.Count > 0 Then
            s = missedPutMessage(Rob, Pos, m)
        End If
        addDebugInfoForRecoveredMessages(s)
    End Sub

    ''' <summary>
    ''' Called before a put onto a position that is not an oven or chain. If the position is full
    ''' and is an unloading position, its missed unload is replayed first. Then, if the robot
    ''' carries nothing, its missed take is replayed so the put has a basket.
    ''' </summary>
    Private Sub tryToRepairMissedMessageOnPut(ByVal Pos As clsNodeInfo, ByVal Rob As clsNodeInfo, ByVal m As String)
        Dim s As String = ""
        If Pos.Baskets.Count < Pos.MaxBaskets OrElse Pos.PositionType = "Oven" Then
        Else
            If Pos.Unloading Then
                s = missedUnloadingMessage(Pos, Rob, m)
            Else
            End If
            addDebugInfoForRecoveredMessages(s)
        End If
        s = ""
        If Rob.Baskets.Count = 0 Then
            s = missedTake(Pos, Rob, m)
        Else

        End If
        addDebugInfoForRecoveredMessages(s)

    End Sub

    ''' <summary>
    ''' Logs only non-empty texts, and only when the Recovered_Parameter_Messages setting is "1".
    ''' </summary>
    Private Sub addDebugInfoForRecoveredMessages(ByVal s As String)
        If basLogSettings.LogSettings.Descendants("Include").Elements("Recovered_Parameter_Messages").@Value = "1" Then
            If s.Length > 0 Then
                LogEvent(s)
            End If
        End If
    End Sub

    Private Sub checkPendingBasketCodes(ByVal rob As clsNodeInfo)
        If Not rob.Type = "Robot" Then Exit Sub
        Dim bil As New List(Of Basket)
        For Each ba As Basket In gBaskets
            If ba.Code = 0 Then
                If ba.AtNode IsNot Nothing Then
                    Dim ni As clsNodeInfo = ba.AtNode.Tag
                    If ni.PosID.Length > 0 Then
                        If rob.ServicedPositions.ContainsKey(ni.PosID) Then
                            bil.Add(ba)
                        End If
                    End If
                End If
            End If
        Next
        If bil.Count > 0 Then
            getAllCells(rob, 2000)
            For Each ba As Basket In bil
                If ba.AtNode IsNot Nothing Then
                    Dim ni As clsNodeInfo = ba.AtNode.Tag
                    If ni.CellIndex > 0 Then
                        Dim c As Byte = rob.CellContents(ni.CellIndex)
                        If c > 0 Then
                            ba.Code = c
                        End If
                    End If
                End If
            Next

        End If
    End Sub

    Private Function checkBasketDestination(ByVal ba As Basket, ByVal destinationID As String) As Boolean
        If ba.Code = 0 Then Return True
        If ba.Origin = "" Then Return True
        Return InStr(BasketDests(ba.Code)(ba.Origin), destinationID) > 0
    End Function

    ''' <summary>
    ''' Returns Nothing for baskets with code 0 or a negative Number. Otherwise it reads the
    ''' destinations allowed for the basket's code and origin. A bracketed list such as "(57)" loses
    ''' its brackets and each character is tried as a PosID in order. The first empty position is
    ''' returned, or the last one tried when all are occupied. Example: with 5 occupied and 7 empty,
    ''' "(57)" gives node 7.
    ''' </summary>
    Private Function getUniqueOrFirstPossibleDestination(ByVal ba As Basket) As TreeNode
        Dim s As String
        Dim t As TreeNode = Nothing
        Dim pos As clsNodeInfo = Nothing
        Dim destinations As String = ""
        If ba.Code = 0 OrElse ba.Number < 0 Then Return Nothing
        destinations = BasketDests(ba.Code)(ba.Origin)
        ' Other multi-character shapes stop in the debugger outside gExec; under gExec their
        ' characters are still tried one by one.
        If destinations Like "(*)" Then
            destinations = Replace(Replace(destinations, "(", ""), ")", "")
        ElseIf destinations Like "?(*)*" Or destinations Like "*(*)?" Then
            If Not gExec Then Stop
        ElseIf destinations.Length > 1 Then
            If Not gExec Then Stop
        ElseIf InStr(destinations, ")(") > 0 Then
            If destinations Like "(*)(*)" Then
                destinations = Replace(destinations, "(", "")
                destinations = Replace(destinations, ")", "")
            End If
        Else
            'we got one destination: It will be treated at the end of the Loop
        End If
        For i As Integer = 1 To destinations.Length
            s = Mid(destinations, i, 1)
            t = NodesByPosID(s)
            pos = t.Tag
            If pos.Baskets.Count = 0 Then Exit For
        Next
        Return t
    End Function

    ''' <summary>
    ''' Lists the origins, for position posID, of every basket code currently on the line. Each
    ''' origin string is parsed like a destination list. Among the candidate sources holding a coded
    ''' basket whose destinations from that source include posID, it returns the one whose latest
    ''' visit (or entry time if it has none) is earliest. Returns Nothing when no source qualifies.
    ''' </summary>
    Private Function getOldestSourcePosition(ByVal posID As String) As TreeNode
        Dim s As String = ""
        Dim ba As Basket = Nothing
        Dim bc As New List(Of Byte)
        Dim oPos As New List(Of String)
        For Each ba In gBaskets
            If ba.Code > 0 Then
                If Not bc.Contains(ba.Code) Then
                    bc.Add(ba.Code)
                End If
            End If
        Next
        For Each idc As Byte In bc
            If BasketOrigs(idc).ContainsKey(posID) Then
                s = BasketOrigs(idc)(posID)
                If Not oPos.Contains(s) Then
                    oPos.Add(s)
                End If
            End If
        Next
        Dim vi As Visit
        ' Starts two years ahead so that any real entry time is earlier and the first qualifying
        ' source is taken.
        Dim minTime As Date = Now.AddYears(2)
        Dim OldestBasket As Basket = Nothing
        Dim sourcePosID As String
        For Each s In oPos
            If s Like "(*)" Then
                s = Replace(Replace(s, "(", ""), ")", "")
            ElseIf s Like "?(*)*" Or s Like "*(*)?" Then
                If Not gExec Then Stop
            ElseIf s.Length > 1 Then
                If Not gExec Then Stop
            ElseIf InStr(s, ")(") > 0 Then
                If s Like "(*)(*)" Then
                    s = Replace(s, "(", "")
                    s = Replace(s, ")", "")
                End If
            End If
            For i As Integer = 1 To s.Length
                sourcePosID = Mid(s, i, 1)
                Dim t As TreeNode = NodesByPosID(sourcePosID)
                Dim ni As clsNodeInfo = t.Tag
                If ni.Baskets.Count > 0 Then
                    ba = ni.Baskets(0)
                    If ba.Code > 0 Then
                        If InStr(BasketDests(ba.Code)(sourcePosID), posID) > 0 Then
                            Dim dateEntered As Date = ba.Entered
                            If ba.Visits.Count > 0 Then
                                vi = ba.Visits(ba.Visits.Count - 1)
                                dateEntered = vi.Entered
                            End If
                            If getOldestSourcePosition Is Nothing Or dateEntered < minTime Then
                                getOldestSourcePosition = t
                                OldestBasket = ba
                                minTime = OldestBasket.Entered
                                If OldestBasket.Visits.Count > 0 Then
                                    vi = OldestBasket.Visits(OldestBasket.Visits.Count - 1)
                                    minTime = vi.Entered
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next

        Return getOldestSourcePosition
    End Function


    ''' <summary>
    ''' Routes a control-module packet by its leading bytes: &amp;H21 &amp;H63 to InstrumentValue,
    ''' any packet whose second byte is &amp;H65 to SetPointValue, and &amp;H24 &amp;H57 to
    ''' LogicWireValue. Anything else stops in the debugger outside gExec.
    ''' </summary>
    Private Sub InterpretControlModule(ByVal m As clsPacket)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If m.PacketArray(0) = &H21 AndAlso m.PacketArray(1) = &H63 Then
            InstrumentValue(m)
        ElseIf m.PacketArray(1) = &H65 Then
            SetPointValue(m)
        ElseIf m.PacketArray(0) = &H24 AndAlso m.PacketArray(1) = &H57 Then
            LogicWireValue(m)
        Else
            If Not gExec Then Stop
        End If
    End Sub
    Private Sub UpdateLatestActivity(ByVal m As clsPacket)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        ' Subscriptions is keyed by the decimal address text, for example "162".
        If Subscriptions.ContainsKey(m.Address.ToString) Then
            Subscriptions(m.Address.ToString).LatestActivity = m.TimeStamp
        End If
    End Sub

    ''' <summary>
    ''' Reads the bus id high byte first from bytes 3 and 4, so 1 and 2 give 258, and the value as a
    ''' Single from bytes 52 to 55 in host byte order. A shorter packet raises here, which gExec
    ''' skips. Values whose magnitude is not between 1E-37 and 1E35, zero included, are ignored. The
    ''' rest are rounded and saved together with the last stored value, or 1E-50 when there is none,
    ''' but only for checked instruments.
    ''' </summary>
    Private Sub SetPointValue(ByVal m As clsPacket)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim a() As Byte = m.PacketArray
        Dim BusId As UInt16

        Dim tn As TreeNode = Nothing
        BusId = 256 * a(3) + a(4)
        If NodesByBusId.ContainsKey(BusId) Then
            tn = NodesByBusId(BusId)
            If tn IsNot Nothing Then
                Dim ni As clsNodeInfo = tn.Tag
                'dralalia documentation
                Dim d As Double
                Dim b() As Byte = {a(52), a(53), a(54), a(55)}
                d = System.BitConverter.ToSingle(b, 0)
                If Math.Abs(d) < 1.0E+35 AndAlso Math.Abs(d) > 1.0E-37 Then
                    ' Decimals of -1 means four significant digits; any other value is the number
                    ' of decimal places.
                    If ni.Decimals = -1 Then
                        d = RoundDoubleToSignificantDigits(d, 4)
                    Else
                        d = Math.Round(d, ni.Decimals)
                    End If
                    Dim lastD As Double = 1.0E-50
                    If LastValueByBusID.ContainsKey(BusId) Then
                        lastD = LastValueByBusID(BusId)
                    End If
                    If ni.InstrumentChecked Then
                        SaveInstrumentValue(ni.ID, lastD, d)
                    End If

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles logic-wire values only for nodes that are known and checked in the tree. Digital
    ''' wires use byte 5 as the value. Analog wires read a Single from bytes 5 to 8 and drop values
    ''' of magnitude 1E-37 or less, including zero, as well as values of 1E35 or more. The value is
    ''' stored per key, tested for SMS and saved. The graph is redrawn only for digital wires.
    ''' </summary>
    Private Sub LogicWireValue(ByVal m As clsPacket)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim a() As Byte = m.PacketArray
        Dim tn As TreeNode = Nothing
        Dim key As String = clsNodeInfo.GetLogicWireKey(m)
        If LogicWireNodes.ContainsKey(key) Then
            tn = LogicWireNodes(key)
            If tn IsNot Nothing AndAlso tn.Checked Then
                Dim value As Double
                Dim ni As clsNodeInfo = tn.Tag
                If ni.Digital Then
                    value = a(5)
                Else
                    'dralalia documentation
                    Dim b() As Byte = {a(5), a(6), a(7), a(8)}
                    value = System.BitConverter.ToSingle(b, 0)
                    ' The value read from the copied bytes should equal BitConverter reading the
                    ' packet at offset 5 directly; outside gExec a difference stops in the
                    ' debugger.
                    If value <> BitConverter.ToSingle(a, 5) AndAlso Not gExec Then
                        Stop
                    End If
                    If Math.Abs(value) < 1.0E+35 AndAlso Math.Abs(value) > 1.0E-37 Then
                    Else
                        Exit Sub
                    End If
                End If
                ' The node text is updated only while AccFactor is below 50, which keeps tree
                ' redraws out of fast runs.
                If AccFactor < 50 Then
                    With tn
                        .TreeView.BeginUpdate()
                        tn.Text = ni.Text & " = " & value
                        .TreeView.EndUpdate()
                    End With
                End If
                If Not LastValueByKey.ContainsKey(key) Then
                    LastValueByKey.Add(key, value)
                End If
                LastValueByKey(key) = value

                Test_SMS_Required(ni, value, dralaliaAlarmStatus.dralalia_00_NoAlarm)
                SaveInstrumentValue(ni.ID, value)
                If ni.Digital Then
                    Call RefreshGraph(tn)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws the instrument graph only when frmInstruments is loaded and the selected list item
    ''' points at this very node.
    ''' </summary>
    Private Sub RefreshGraph(ByVal n As TreeNode)
        If frmInstruments.Loaded Then
            Dim li As ListViewItem
            For Each li In frmInstruments.lstBox.Items
                If li.Selected Then
                    If CType(li.Tag, TreeNode) Is n Then
                        frmInstruments.CreateGraph()
                        Exit For
                    End If
                End If
            Next
        End If
    End Sub


    Private Sub InterpretLiftout(ByVal m As clsPacket)

    End Sub

    ''' <summary>
    ''' Sends the bad-basket flag, as an ON flag to the robot, only when all of these hold:
    ''' IPUAlarmFlag is above 0, a Robot-type node is given, the position holds a basket,
    ''' pi.LastTake reports that basket, and the basket has a remark. It is called for [b] and for
    ''' [T]/[t] before AssignBaskets, so Baskets(0) is still the basket about to be taken.
    ''' </summary>
    Private Sub SendFlagBadBasketToIPU(ByVal Robot As TreeNode, ByVal pi As clsNodeInfo)
        If IPUAlarmFlag > 0 AndAlso Robot IsNot Nothing Then
            If pi.Baskets.Count > 0 Then
                Dim ri As clsNodeInfo = Robot.Tag
                If ri.Type = "Robot" Then
                    Dim ba As Basket = pi.Baskets(0)
                    If pi.LastTake(ba) Then
                        If ba.Remark Then
                            SendFlag(ri.DralaliaBusAddress, IPUAlarmFlag, &HE0, True)
                            If basLogSettings.LogSettings.Root.Elements("Include").Elements("Sent_Flag_For_Bad_Basket").@Value = "1" Then
                                LogEvent("Sent Flag " & IPUAlarmFlag & " ON for basket " & ba.BasketID & " code = " & ba.Code)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Takes only ten-byte packets. The bus id comes high byte first from bytes 3 and 4, and the
    ''' value is a Single from bytes 6 to 9. A "RdYellow" icon turns "RdYellowGreen" on the first
    ''' value. Values of 3.4028234663852886E+37 or more, negative infinity and NaN (whose
    ''' comparisons are False) become Single.MaxValue. That value shows as "----" and removes the
    ''' stored last value.
    ''' </summary>
    Private Sub InstrumentValue(ByVal m As clsPacket)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim a() As Byte = m.PacketArray
        Dim BusId As UInt16

        Dim tn As TreeNode = Nothing
        BusId = 256 * a(3) + a(4)
        If NodesByBusId.ContainsKey(BusId) Then
            tn = NodesByBusId(BusId)
            If tn IsNot Nothing Then
                If tn.ImageKey = "RdYellow" Then
                    With tn
                        .TreeView.BeginUpdate()
                        .ImageKey = "RdYellowGreen"
                        .SelectedImageKey = .ImageKey
                        .TreeView.EndUpdate()
                    End With
                End If
                Dim ni As clsNodeInfo = tn.Tag
                If a.Length = 10 Then
                    Dim s As String
                    Dim v As Double
                    Dim b() As Byte = {a(6), a(7), a(8), a(9)}
                    v = System.BitConverter.ToSingle(b, 0)
                    ni.CurrentValueDate = Now
                    'bug in GAUGE: sends values in sundry situations, if not connected
                    'also other programs add wrong value, so double check must be implemented
                    If v < 3.4028234663852886E+37 AndAlso v > Double.NegativeInfinity Then
                        If ni.Decimals = -1 Then
                            v = RoundDoubleToSignificantDigits(v, 4)
                        Else
                            v = Math.Round(v, ni.Decimals)
                        End If
                    Else
                        v = Single.MaxValue
                    End If
                    If Not gExec Then
                    End If
                    Test_SMS_Required(ni, v, dralaliaAlarmStatus.dralalia_00_NoAlarm)
                    s = "----"
                    ni.CurrentValue = v
                    If v < Single.MaxValue Then
                        Dim Format As String = "G"
                        ' Decimals 2 gives the format "0.00"; Decimals -1 keeps "G".
                        If ni.Decimals >= 0 Then Format = "0." & StrDup(ni.Decimals, "0")
                        s = v.ToString(Format)
                        If Not LastValueByBusID.ContainsKey(BusId) Then
                            LastValueByBusID.Add(BusId, 0)
                        End If
                        LastValueByBusID(BusId) = v
                    ElseIf LastValueByBusID.ContainsKey(BusId) Then
                        LastValueByBusID.Remove(BusId)
                    End If
                    s = ni.Text & " = " & s & " " & ni.Unit
                    ' The text is assigned only when it changes, which avoids needless tree
                    ' redraws.
                    If tn.Text <> s Then
                        tn.Text = s
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a ten-byte packet in the shape alarmReceived expects: byte 3 is &amp;H41, byte 4 is
    ''' &amp;H20 (so no failure bit), bytes 5 and 6 carry the bus id high byte first, and byte 7
    ''' carries Type. It is queued on the live or simulated poller, so it comes back through
    ''' TreatInput like a real alarm when Sender is 192 or 224. Example: BusID 258 gives bytes 1 and
    ''' 2, which alarmReceived reads back as 258.
    ''' </summary>
    Friend Sub GenerateAlarmMessage(ByVal Type As dralaliaAlarmStatus, ByVal node As TreeNode, ByVal BusID As Integer, ByVal Sender As Byte, Optional ByVal Cause As String = "")
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim b() As Byte = BitConverter.GetBytes(BusID)
        Dim m() As Byte = {Sender, &H20, &H20, &H41, &H20, b(1), b(0), Type, &H0, &H0}
        Dim pkt As New clsPacket(Sender, m, gNow, 0, 0)
        Dim s As String = "Maintenance Due"
        If Type = dralaliaAlarmStatus.dralalia_06_MaintenancePrewarn Then
            s = "Maintenance Prewarn"
        End If
        Dim usb2 As Poller = basLogger.usb
        If SimulationOnGoing Then usb2 = basSimulator.simPoller
        usb2.AddMessage(pkt)

    End Sub

    ''' <summary>
    ''' Decodes alarm packets that have at least nine bytes and &amp;H41 at byte 3. Byte 7 is the
    ''' status and byte 8 a qualifier; when the qualifier is above 1, statuses 1 and 4 become
    ''' MessageTriggered and 0, 2 and 3 become MessageResetted. Status 0 stamps the reset time, 8
    ''' adds a failure, 2 and 3 only run the SMS test, and 1, 4, 6 and 7 add an alarm unless the
    ''' same status is already active. Triggered messages on labels containing "[xx]" are parsed as
    ''' DPU messages. The node keeps the final status.
    ''' </summary>
    Private Sub alarmReceived(ByVal m As clsPacket)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim p() As Byte = m.PacketArray
        Dim fas As dralaliaAlarmStatus = dralaliaAlarmStatus.dralalia_10_MessageTriggered
        If p.Length < 9 Then Exit Sub
        If p(3) = &H41 Then
            ' Byte 4 equal to &HF turns an Exceeding alarm into a Failure below.
            Dim bf As Boolean = p(4) = &HF
            Dim a As Alarm
            Dim id As UInt16
            Dim tn As TreeNode
            fas = p(7)
            Dim bb As Byte = p(8)
            If bb > 1 Then
                Select Case CByte(fas)
                    Case 1, 4
                        fas = dralaliaAlarmStatus.dralalia_10_MessageTriggered
                    Case 0, 2, 3
                        fas = dralaliaAlarmStatus.dralalia_11_MessageResetted
                End Select
            End If
            ' Byte 6 is placed first because ToUInt16 reads the low byte first, so byte 5 becomes
            ' the high byte.
            Dim idBytes() As Byte = {p(6), p(5)}
            id = BitConverter.ToUInt16(idBytes, 0)
            a = Nothing
            tn = Nothing
            If NodesByBusId.ContainsKey(id) Then
                tn = NodesByBusId(id)
                If tn IsNot Nothing Then
                    Dim ni As clsNodeInfo = tn.Tag
                    Dim cause As String = ""
                    Dim param As String = tn.Text
                    Select Case CByte(fas)
                        Case 0
                            If gActiveAlarms.ContainsKey(ni.DralaliaBusId) Then
                                gActiveAlarms(ni.DralaliaBusId).ResettedTime = m.TimeStamp
                            End If
                        Case 8
                            a = AddAlarm(ni, fas, "Failure", param, m.TimeStamp, tn)
                        Case 2, 3
                            Test_SMS_Required(ni, Nothing, fas)
                        Case 1, 4, 6, 7
                            If gActiveAlarms.ContainsKey(ni.DralaliaBusId) AndAlso CByte(fas) = ni.AlarmStatus Then

                            Else
                                ' fas minus 1 picks the cause: fas 1 gives Insufficient, 4
                                ' Exceeding (or Failure with the byte-4 mark), 7 Maintenance Due
                                ' and 6 Maintenance Prewarn.
                                Select Case CByte(fas - 1)
                                    Case 0
                                        cause = "Insufficient"
                                    Case 3
                                        cause = "Exceeding"
                                        If bf Then
                                            cause = "Failure"
                                            fas = dralaliaAlarmStatus.dralalia_08_Failure
                                        End If
                                    Case 6
                                        cause = "Maintenance Due"
                                    Case 5
                                        cause = "Maintenance Prewarn"
                                End Select
                                a = AddAlarm(ni, fas, cause, param, m.TimeStamp, tn)
                            End If
                        Case 10, 11
                            If fas = dralaliaAlarmStatus.dralalia_10_MessageTriggered Then
                                Dim s As String = ni.DralaliaBusLabel
                                ' Only labels containing two characters in square brackets, such
                                ' as "Lift [C3]", carry messages to replay.
                                If s Like "*[[]??[]]*" Then
                                    InterpretMessagesFromDPU(s, m.TimeStamp)
                                End If
                            End If

                    End Select

                    ni.AlarmStatus = fas
                    ' The icon is refreshed only while AccFactor is below 150.
                    If AccFactor < 150 Then
                        basXML.SetNodeIcon(tn)
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Keeps the text between the first "[" and the last "]", removes spaces and splits on "][".
    ''' Every two-character token starting with Z, S, C, p or t is replayed as a parameter message
    ''' with no robot. Example: "Lift [C3][S1] end" gives "C3][S1", then "C3§S1", then tokens C3 and
    ''' S1.
    ''' </summary>
    Private Sub InterpretMessagesFromDPU(ByVal Message As String, ByVal Timestamp As DateTime)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim s As String = Message
        Dim n As Integer
        n = InStr(s, "[")
        If n > 0 Then
            s = Mid(s, n + 1)
        End If
        n = InStrRev(s, "]")
        If n > 0 Then
            s = Left(s, n - 1)
        End If
        s = Replace(s, " ", "")
        s = Replace(s, "][", "§")
        Dim ss() As String = Split(s, "§")
        For Each m As String In ss
            If m.Length = 2 Then
                If InStr("ZSCpt", Left(m, 1)) > 0 Then
                    catchStackOverflow = 0
                    InterpretParameterInstruction(Nothing, "[" & m & "]", Timestamp)
                    LogEvent("DPU Message = [" & m & "]")
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Last parameter message accepted from each robot address. InterpretRobot drops a message
    ''' identical to it, so repeated transmissions are treated once.
    ''' </summary>
    Private latestMessage As New Dictionary(Of Byte, String)
    ''' <summary>
    ''' Step interval per single-character oven PosID. Ovens listed here advance through
    ''' checkOvenPositionIndices by elapsed time rather than by step messages.
    ''' </summary>
    Private stepTimePerOvenID As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Maps a step message id, looked up as "S" plus one character, to the string of PosIDs that
    ''' form the chain or oven it moves.
    ''' </summary>
    Private chainIDsPerStepMessage As New Dictionary(Of String, String)
    ''' <summary>
    ''' Turns a robot packet into text and dispatches it. The first node for the address is the
    ''' robot, and an Idle robot is marked Running while AccFactor is below 50. Packets starting
    ''' with byte 27 go to InterpretEscapeSequence. Other text loses CR and STX, "*NN" codes are
    ''' translated through RobotMessages, and the tree node shows the message without its "[xx]"
    ''' head. Bracketed messages can be dropped at random, confirmed with a flag, filtered for
    ''' repeats and passed on; anything else goes to InterpretRobotInstruction.
    ''' </summary>
    Private Sub InterpretRobot(ByVal m As clsPacket)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim a() As Byte = m.PacketArray
        Dim r0 As TreeNode
        Dim s As String
        Dim ni As clsNodeInfo
        Dim add As Byte
        Dim icm As Integer = 0
        add = m.Address
        If NodesByBusAddress.ContainsKey(add) Then
            r0 = NodesByBusAddress(add).Item(0)
            If r0 Is Nothing Then Exit Sub Else ni = r0.Tag
        Else
            Exit Sub
        End If
        If AccFactor < 50 Then
            If ni.Status = dralaliaRobotOrLiftoutStatus.dralalia_0_Idle Then
                ni.Status = dralaliaRobotOrLiftoutStatus.dralalia_1_Running
                basXML.SetNodeIcon(r0)
            End If
        End If
        s = enc.GetString(a)
        If s.Length < 2 Then
            If Not gExec Then Stop
            Exit Sub
        End If
        ' When the second-to-last character is Chr(0), the last two characters are removed, for
        ' example a NUL followed by one terminator.
        If Mid(s, s.Length - 1, 1) = Chr(0) Then
            s = Left$(s, s.Length - 2)
        End If
        If a(0) = 27 Then
            InterpretEscapeSequence(r0, m)
        Else
            s = RemoveStxRet(s)
            Dim stc As String = s
            ' Matches a literal asterisk followed by two digits, such as "*07". "*00" shows no
            ' text. A translated code replaces s, so its "[xx]" text then goes down the parameter
            ' path below.
            If s Like "[*]##" Then
                If s = "*00" Then
                    stc = ""
                Else
                    If RobotMessages(add).ContainsKey(s) Then
                        s = RobotMessages(add).Item(s)
                        stc = s
                    End If
                End If
                If AccFactor < 50 Then
                    If stc Like "[[]??[]]*" Then
                        ' Drops the four-character head: "[T5]Take from 5" is shown as "Take from
                        ' 5".
                        stc = Mid(stc, 5)
                    End If
                    If stc.Length > 0 Then
                        stc = " (" & stc & ")"
                    End If
                    Dim t As String = ni.Text & stc
                    If r0.Text <> t Then
                        r0.Text = t
                    End If
                End If
            End If
            If s Like "[[]??[]]*" Then
                If s Like "[[]XX[]]50 messages*" AndAlso Not gExec Then
                    LogEvent(s)
                End If
                For Each cms As String In createMissedMessages
                    If s Like "[[]" & cms & "[]]*" Then
                        ' Rnd returns values from 0 up to but not including 1, so a probability of
                        ' 0 never drops a message and 1 always does.
                        If Rnd() < skippedMessageProbability Then
                            skippedMessages &= cms & ", "
                            LogEvent("Skipped Message " & cms)
                            Exit Sub
                        End If
                    End If
                Next

                ' [XX] messages get no confirmation. Others send the robot's configured flag with
                ' &H42, the ON byte that SendFlag also uses, without waiting for
                ' waitForReadyToSend.
                If s Like "[[]XX[]]*" Then
                Else
                    If flagsToConfirmMessage.ContainsKey(add) Then
                        Dim f As Integer = flagsToConfirmMessage.Item(add)
                        If f > 0 Then
                            usb.sendArray(add, {&H42, CByte(f)})
                            If Not gExec Then
                                LogEvent("Sent flag ON " & f & " to " & add & " for message = " & s)
                            End If
                        End If
                    End If
                End If
                ' Repeats are compared on the whole string from the same robot. The key must
                ' exist, which Initialize ensures for robots numbered from 160.
                If latestMessage(add) = s Then
                    Debug.Print("Duplicated Message = " & latestMessage(add))
                Else
                    latestMessage(add) = s
                    passedMessages &= Left(s, 4) & ", "
                    catchStackOverflow = 0
                    If Not s Like "[[]XX[]]*" Then
                        ' Only non-[XX] messages reach InterpretParameterInstruction; their
                        ' handling time is added to treatedParametersTime.
                        Dim fsw As Stopwatch = Stopwatch.StartNew
                        InterpretParameterInstruction(r0, s, m.TimeStamp)
                        treatedParameters += 1
                        treatedParametersTime += fsw.Elapsed.TotalMilliseconds
                    End If
                End If
            Else
                InterpretRobotInstruction(r0, s, m.TimeStamp)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Interprets a message shaped "[cX]...": c is the command letter and X a PosID or code
    ''' character, so "[T5]" gives c "T" and t0 "5". Commands other than G and S need X to be a
    ''' known PosID and are ignored otherwise. Lowercase t and p act for gCleaningLine. With missed
    ''' set, the arrival log is skipped and the entry recorded in the robot's take/put history is
    ''' wrapped in parentheses. The robot remembers the message as its previous one unless it is the
    ''' cleaning line.
    ''' </summary>
    Public Sub InterpretParameterInstruction(ByVal Robot As TreeNode, ByVal m As String, ByVal TimeStamp As Date, Optional ByVal missed As Boolean = False)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim b As Basket
        Dim s, t, Code As String
        Dim ri As clsNodeInfo = Nothing
        Dim ix As String = ""
        If Not Robot Is Nothing Then
            ri = CType(Robot.Tag, clsNodeInfo)
            ix = Robot.Text
        Else
            ix = "DPU"
        End If
        Dim c As String = Mid$(m, 2, 1)
        Dim t0 As String = Mid$(m, 3, 1)
        Dim S2 As String = "123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ¿ÀÁÂÃÄÅÆÇÈÉÊËÌÍÎÏÐÑÒÓÔÕÖ×ØÙÚÛ"

        If basLogSettings.LogSettings.Root.Elements("Include").Elements("Arrived_Parameter_Messages").@Value = "1" Then
            If Not missed Then
                If basLogSettings.LogSettings.Root.Elements("exclude").Elements("Parameter_Take_Put").@Value = "1" Then
                    LogEvent("Received message from " & ix & ": " & m)
                End If
            End If
        End If
        Select Case c
            Case "G"
                'Change Code
                Dim code1 As Byte = InStr(S2, t0)
                If code1 > 0 Then
                    For Each b In ri.Baskets
                        b.Code = code1
                    Next
                End If
            Case "S"
                If stepTimePerOvenID.ContainsKey("S" & t0) Then

                Else
                    If chainIDsPerStepMessage.ContainsKey("S" & t0) Then
                        Dim ChainID As String = chainIDsPerStepMessage("S" & t0)
                        ' The ID is reversed so that the last position is handled first. If that
                        ' position is empty, each position takes the basket list of the one before
                        ' it and the first position gets a new empty list. Example: "123" with 3
                        ' empty means 3 takes 2's list, 2 takes 1's, and 1 is emptied. If the last
                        ' position is occupied, nothing moves.
                        ChainID = StrReverse(ChainID)
                        If ChainID.Length > 1 Then
                            'this is a chain
                            If NodeInfosByPosID(Left(ChainID, 1)).Baskets.Count = 0 Then
                                For i As Integer = 1 To ChainID.Length - 1
                                    Dim nif As clsNodeInfo = NodeInfosByPosID(Mid(ChainID, i, 1))
                                    Dim nis As clsNodeInfo = NodeInfosByPosID(Mid(ChainID, i + 1, 1))
                                    nif.Baskets = nis.Baskets
                                Next
                                NodeInfosByPosID(Right(ChainID, 1)).Baskets = New List(Of Basket)
                            End If
                        Else
                            'this is an oven
                            If stepTimePerOvenID.ContainsKey(ChainID) Then

                            Else
                                ' Single-cell ovens without a step time move every basket up one
                                ' index while the first basket is still below MaxBaskets - 1.
                                Dim ni As clsNodeInfo = NodeInfosByPosID.Item(ChainID)
                                If ni.Cells.Count > 1 Then
                                    'in Preferences, a percentage is to be found
                                Else
                                    If ni.Baskets.Count > 0 Then
                                        If ni.Baskets.First.OvenPositionIndex < ni.MaxBaskets - 1 Then
                                            If basLogSettings.LogSettings.Root.Elements("Include").Elements("Increase_Of_Position_Index_In_Oven").@Value = "1" Then
                                                LogEvent("Increasing position index in " & ni.Text & " for " & ni.Baskets.Count & " baskets")
                                            End If
                                            For Each bai As Basket In ni.Baskets
                                                bai.OvenPositionIndex += 1
                                            Next
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If
                End If
            Case Else
                If NodesByPosID.ContainsKey(t0) Then
                    Dim p0 As TreeNode = NodesByPosID(t0)
                    Dim np As clsNodeInfo = p0.Tag
                    Select Case c
                        Case "C"
                            ' A basket is created only at a Loading position that is empty, with
                            ' an optional first visit. With data_41245 set, the pending code
                            ' becomes both Code and Number and the label is LeadIdentifier plus
                            ' the number formatted with "#" turned into "0". For example, Format
                            ' "####" and number 7 give "0007". A bad reading gets a remark and
                            ' ProgramToSend as its code; otherwise the pieces of the matching
                            ' loaded basket are copied onto it and that entry is removed.
                            If np.PositionType = "Loading" Then
                                If np.Baskets.Count = 0 Then
                                    b = New Basket(TimeStamp, False)
                                    gBaskets.Add(b)
                                    np.Baskets.Add(b)
                                    b.Entered = TimeStamp
                                    b.Origin = np.PosID
                                    If np.RegisterVisit Then
                                        Dim vi As New Visit
                                        vi.Position = p0
                                        vi.Entered = TimeStamp
                                        b.Visits.Add(vi)
                                    End If
                                    b.AtNode = p0
                                    'this is all about actualizing a newly created basket
                                    If data_41245 IsNot Nothing Then
                                        b.Code = latestReadCode
                                        b.Number = b.Code
                                        BarcodeLabel = data_41245.LeadIdentifier & b.Number.ToString(Replace(data_41245.Format, "#", "0"))
                                        If badReadingOfBasket Then
                                            b.Remark = True
                                            b.Code = CByte(data_41245.ProgramToSend)
                                            b.Description = "Basket has not been read correctly, please rescan and insert again."
                                        Else
                                            Dim cib As CodesInBasket = BarCodesForm.FindLoadedBasket(b.Number)
                                            If cib IsNot Nothing Then
                                                b.Pieces = New List(Of Piece)
                                                For Each pic As Piece In cib.Pieces
                                                    b.Pieces.Add(pic)
                                                Next
                                                BarCodesForm.LoadedBaskets.Remove(cib)
                                                BarCodesForm.refreshBasketList()
                                            Else
                                                If gSource Then
                                                    Stop
                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                            ' The [C] is recorded in the robot's history even when the position
                            ' already had a basket and none was created.
                            t = c & t0
                            If missed Then t = "(" & t & ")"
                            If ri IsNot Nothing Then ri.ReceivedTakesAndPuts.Add(t)
                            ' latestReadCode and BarcodeLabel are used by the first basket and
                            ' then cleared, so any further basket at this position keeps its own
                            ' code and label.
                            For Each b In np.Baskets
                                If latestReadCode <> 0 Then b.Code = latestReadCode
                                latestReadCode = 0
                                If Len(BarcodeLabel) > 0 Then
                                    b.BarcodeLabel = BarcodeLabel
                                    SaveBarcode(b)
                                End If
                                BarcodeLabel = ""
                                If PhysicalBasketNumber.Length > 0 Then
                                    b.Number = Val(PhysicalBasketNumber)
                                End If
                                ' Only baskets whose BasketID is still -1 are saved at this point.
                                If b.BasketID = -1 Then
                                    SaveBasket(b, False)
                                End If
                                If multipleReadings IsNot Nothing Then
                                    BarcodeLabel = ""
                                End If
                                ' With an obligatory label, the display is cleared as well, so
                                ' each new basket needs a fresh scan.
                                If GetInixSetting("Barcode", "Obligatory Label") = 1 Then
                                    BarcodeLabel = ""
                                    frmLogger.LatestBarcodeLabel.Text = gTR("Latest Barcode") & " = " & BarcodeLabel
                                End If

                            Next

                            ' First throws on an empty list, for example [C] on an empty
                            ' non-loading position; under gExec that line is skipped.
                            Code = "SqGreenGreen"
                            If np.Baskets.First.Code = 0 Then Code = "SqGreenYellow"
                            p0.ImageKey = Code
                            p0.SelectedImageKey = p0.ImageKey
                        Case "c"
                            ' Only "[c0]" applies the code, and only the first robot basket gets
                            ' it, because latestReadCode is cleared after the first assignment.
                            If t0 = "0" Then
                                For Each bb As Basket In ri.Baskets
                                    bb.Code = latestReadCode
                                    latestReadCode = 0
                                    SaveBasket(bb, False)
                                Next

                            End If
                            Code = "RobotRunBaskGreen"
                            If ri.Baskets.First.Code = 0 Then Code = "RobotRunBaskYellow"
                            Robot.ImageKey = Code
                            Robot.SelectedImageKey = Robot.ImageKey
                        ' Both forms set the exit time and save each basket, with an optional
                        ' printout. Only "U" removes the baskets from gBaskets and empties the
                        ' position; "u" leaves them where they are.
                        Case "U", "u"
                            For Each ba As Basket In np.Baskets
                                ba.Exited = TimeStamp
                                SaveBasket(ba, False)

                                If gPrintout Then Call Printout(ba.BasketID)
                                If c = "U" Then gBaskets.Remove(ba)
                            Next
                            If c = "U" Then
                                np.Baskets = New List(Of Basket)
                            End If
                            Code = "SqGreen"
                            p0.Text = np.Text
                            p0.ImageKey = Code
                            p0.SelectedImageKey = p0.ImageKey
                            t = c & t0
                            If missed Then t = "(" & t & ")"
                            If ri IsNot Nothing Then ri.ReceivedTakesAndPuts.Add(t)
                        ' Logs and renumbers against the last basket: every basket numbered above
                        ' it moves down by one (13 becomes 12 when 12 is removed). gBasketsCounter
                        ' drops by one, yet every basket at the position is removed.
                        Case "F"
                            If np.Baskets.Count > 0 Then
                                b = np.Baskets.Last
                                LogEvent("Removing false basket " & b.Number & ", code = " & b.Code & " on " & p0.Text)
                                For Each bas As Basket In gBaskets
                                    If bas.Number > b.Number Then
                                        bas.Number -= 1
                                    End If
                                Next
                                gBasketsCounter -= 1
                                For Each b In np.Baskets
                                    RemoveFalseBasket(b)
                                    gBaskets.Remove(b)
                                Next
                                np.Baskets = New List(Of Basket)
                            End If
                        Case "b"
                            SendFlagBadBasketToIPU(Robot, np)
                        ' The bad-basket flag is checked before AssignBaskets moves the basket.
                        ' For a take, the robot is the target and the position the source.
                        Case "T", "t"
                            SendFlagBadBasketToIPU(Robot, np)
                            If c = "t" Then Robot = gCleaningLine
                            AssignBaskets(Robot, p0, True, TimeStamp, m)
                            ' Whole seconds from the tick count. The first take at a position only
                            ' records its time; later ones store the gap, so takes at 100 s and
                            ' 160 s store 60.
                            Dim nowTicks As Long = CLng(gNow.Ticks * 0.0000001)
                            If PreviousTakeTime.ContainsKey(p0) = True Then
                                If TimeDiffBetweenTakes.ContainsKey(p0) = False Then
                                    TimeDiffBetweenTakes.Add(p0, 0)
                                End If
                                TimeDiffBetweenTakes.Item(p0) = nowTicks - PreviousTakeTime.Item(p0)
                            Else
                                PreviousTakeTime.Add(p0, 0)
                            End If
                            PreviousTakeTime.Item(p0) = nowTicks
                            t = c & t0
                            If missed Then t = "(" & t & ")"
                            If ri IsNot Nothing Then ri.ReceivedTakesAndPuts.Add(t)
                        ' For a put, the position is the target and the robot the source, the
                        ' reverse of a take.
                        Case "P", "p"
                            If c = "p" Then Robot = gCleaningLine
                            AssignBaskets(p0, Robot, False, TimeStamp, m)
                            t = c & t0
                            If missed Then t = "(" & t & ")"
                            If ri IsNot Nothing Then ri.ReceivedTakesAndPuts.Add(t)

                        ' Moves the baskets like a put but adds nothing to the robot's take/put
                        ' history.
                        Case "B"
                            AssignBaskets(p0, Robot, False, TimeStamp, m)
                        Case "a"
                            Dim p_az As TreeNode = NodesByPosID(t0)
                            Dim ni_az As clsNodeInfo = p_az.Tag
                            ' The alarm label is the text after the four-character message head.
                            Dim a As Alarm = AddAlarm(ni_az, dralaliaAlarmStatus.dralalia_10_MessageTriggered, "From Robot", Mid(m, 5).Trim, TimeStamp, p_az)
                        Case "A"
                        Case "D"
                        Case "E"
                        Case "e"
                        Case "L"
                        Case "V"
                        Case "H"
                            ' Closes the latest visit of each robot basket with the current time,
                            ' not the message timestamp.
                            For Each b In ri.Baskets
                                Dim n As Integer = b.Visits.Count
                                If n > 0 Then
                                    Dim v As Visit = b.Visits(n - 1)
                                    v.Exited = Now
                                End If
                            Next
                        Case "W"
                            gBasketsCounter = 0
                        Case "Z"
                            LogEvent("Message '" & m & "' arrived")
                            RemoveBasketsFromUnloadingAndReport(np)

                    End Select
                End If
        End Select
        If Not Robot Is gCleaningLine Then
            If Not ri Is Nothing Then
                ri.PreviousParameterMessage = m
            End If
        End If
    End Sub

    ''' <summary>
    ''' "l00-00" makes the robot wait for a code, and the next "|NN" delivers it; a "|NN" without
    ''' that preparation is ignored. For the first Robot under Installation, the code becomes
    ''' latestReadCode, or marks a bad reading when it equals data_41245.ProgramToSend. If no loaded
    ''' basket matches the code, ProgramToSend is sent to address 160. Cell 0 always stores the
    ''' code. Single-letter accessory commands switch the accessories mapped to their two-digit
    ''' output index.
    ''' </summary>
    Private Sub InterpretRobotInstruction(ByVal rob As TreeNode, ByVal m As String, ByVal TimeStamp As Date)
        Dim XmlInst As XmlElement = CType(rob.Tag, clsNodeInfo).XmlElement
        Dim XmlCL As XmlElement = gDoc.DocumentElement("Installation").GetElementsByTagName("Robot")(0)
        Dim s As String = Left$(m, 1)
        Dim cLiN As clsNodeInfo = CType(rob.Tag, clsNodeInfo)
        If m Like "|##" Then
            If cLiN.WaitForPipe Then
                cLiN.WaitForPipe = False
                Dim codeLCI As Integer = Val(Mid$(m, 2))
                If XmlInst Is XmlCL Then
                    badReadingOfBasket = False
                    If data_41245 Is Nothing Then
                        latestReadCode = CByte(codeLCI)
                        frmLogger.LatestCodeLabel.Text = gTR("Latest Code") & " = " & codeLCI
                    Else
                        If codeLCI = data_41245.ProgramToSend Then
                            badReadingOfBasket = True
                        Else
                            latestReadCode = CByte(codeLCI)
                        End If
                        Dim cib As CodesInBasket = BarCodesForm.FindLoadedBasket(codeLCI)
                        If cib Is Nothing Then
                            Dim pa As Integer = data_41245.ProgramToSend
                            SendMessageToRobot(160, {&H6E, ConvertByteToBinaryHex(CByte(pa))})
                        Else

                        End If
                    End If
                End If
                cLiN.CellContents(0) = CByte(codeLCI)
            End If
            Exit Sub
        ElseIf m = "l00-00" Then
            cLiN.WaitForPipe = True
            Exit Sub
        End If

        Select Case s
            Case "Z"
            Case "z", "v", "@", "D", "d" 'echo messages 
            Case "O", "o", "T", "t"
                Dim bi As SByte
                bi = Val(Mid$(m, 2, 2))
                If gAccessoriesPerOutputIndex.ContainsKey(bi) Then
                    For Each ni As clsNodeInfo In gAccessoriesPerOutputIndex.Item(bi)
                        ' Uppercase O and T switch accessories on and lowercase o and t switch
                        ' them off.
                        ni.AccessoryStatus = (s = s.ToUpper)
                        ' ToUpper makes both T and t timed: checkTimedAccessories reverses the
                        ' status once the interval passes. Example: "T03 01:30" sets index 3 on,
                        ' with minutes "01" and seconds "30", giving 90 seconds.
                        If s.ToUpper = "T" Then
                            Dim mi As SByte
                            Dim seci As SByte
                            mi = Val(Mid$(m, 5, 2))
                            seci = Val(Mid$(m, 8, 2))
                            ni.AccessoryTimedInterval = 60 * mi + seci
                            ni.AccessoryTimer = Stopwatch.StartNew()
                            timedAccessories.Add(ni)
                        Else
                            ni.AccessoryTimedInterval = 0
                            ni.AccessoryTimer = Nothing
                            If timedAccessories.Contains(ni) Then
                                timedAccessories.Remove(ni)
                            End If
                        End If
                        ' Single throws when the Generate_Accessory_Failure element is absent, and
                        ' this method has no error handler, so the setting must exist. When it is
                        ' enabled, a NoAlarm message is always queued and a Failure follows with
                        ' the configured percentage.
                        Dim xeAI As XElement = basLogSettings.LogSettings.Descendants("Functions").Elements("Generate_Accessory_Failure").Single
                        If xeAI.@Value = "1" Then
                            GenerateAlarmMessage(dralaliaAlarmStatus.dralalia_00_NoAlarm, ni.Node, ni.DralaliaBusId, &HC0, "test")
                            If Rnd() < Val(xeAI.Elements("Probability").@Value) / 100 Then
                                GenerateAlarmMessage(dralaliaAlarmStatus.dralalia_08_Failure, ni.Node, ni.DralaliaBusId, &HC0, "test")
                            End If
                        End If
                        basXML.SetNodeIcon(ni.Node)
                        ' Open visits at every position this accessory affects record the
                        ' activation.
                        For Each tnp As TreeNode In ni.AccessoryAffectsVisits
                            visitAccessoryActivation(tnp.Tag, ni)
                        Next
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Accessories whose T or t command started a timer; checkTimedAccessories reverses their
    ''' status when the interval ends.
    ''' </summary>
    Friend timedAccessories As New List(Of clsNodeInfo)
    ''' <summary>
    ''' Reverses each accessory whose timer has run longer than its interval, refreshes its icon and
    ''' the affected visits, and clears its timer. Removal happens in a second loop because removing
    ''' from timedAccessories inside its own For Each would invalidate the enumerator.
    ''' </summary>
    Friend Sub checkTimedAccessories()
        Dim ni2del As New List(Of clsNodeInfo)
        For Each ni As clsNodeInfo In timedAccessories
            If ni.AccessoryTimer IsNot Nothing Then
                If ni.AccessoryTimer.Elapsed.TotalSeconds > ni.AccessoryTimedInterval Then
                    ni.AccessoryStatus = Not ni.AccessoryStatus
                    basXML.SetNodeIcon(ni.Node)
                    For Each tnp As TreeNode In ni.AccessoryAffectsVisits
                        visitAccessoryActivation(tnp.Tag, ni)
                    Next
                    ni.AccessoryTimer = Nothing
                    ni.AccessoryTimedInterval = 0
                    ni2del.Add(ni)
                End If
            End If
        Next
        For Each ni As clsNodeInfo In ni2del
            timedAccessories.Remove(ni)
        Next
    End Sub

    ''' <summary>
    ''' Moves baskets from Source to Target; for a take the target is a robot, for a put the source
    ''' is. First, with Recover_Messages on, missed step, load, take or put messages are replayed.
    ''' Then an empty non-oven source gets a ghost basket and a full non-oven target sheds its
    ''' excess. Ovens give up or receive only their first basket, while other moves carry the whole
    ''' list with visits closed or opened. Finally the robot's position and the maintenance counters
    ''' are updated.
    ''' </summary>
    Private Sub AssignBaskets(ByVal Target As TreeNode, ByVal Source As TreeNode, ByVal Take As Boolean, ByVal TimeStamp As Date, ByVal m As String)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim ni_t As clsNodeInfo = Target.Tag
        Dim ni_s As clsNodeInfo = Source.Tag
        Dim v As Visit
        Dim Basket As Basket = Nothing
        Dim i As Integer

        Dim s, k As String

        Dim t1 As Double
        If basLogSettings.LogSettings.Descendants("Functions").Elements("Recover_Messages").@Value = "1" Then
            ' Only the four-character head, such as "[T5]", goes into recovery log texts.
            m = Left(m, 4)
            If Take Then
                If ni_s.PositionType = "Oven" Or ni_s.PositionType = "Chain" Then
                    If ni_s.PositionType = "Chain" Then
                        ' An empty chain replays its step message up to its length minus one times
                        ' until the source position holds a basket. A chain "123" is stepped at
                        ' most twice.
                        If ni_s.Baskets.Count = 0 Then
                            For Each cID As String In chainIDsPerStepMessage.Keys
                                k = chainIDsPerStepMessage(cID)
                                If InStr(k, ni_s.PosID) > 0 Then
                                    For i = 1 To k.Length - 1
                                        catchStackOverflow = 0
                                        InterpretParameterInstruction(Target, "[" & cID & "]", Now, True)
                                        LogEvent("Recovered lost step message for " & Target.Text)
                                        If ni_s.Baskets.Count > 0 Then
                                            Exit For
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                ElseIf ni_s.PositionType = "Oven" Then
                Else
                    tryToRepairMissedMessageOnTake(ni_t, ni_s, m)
                End If
            Else 'put
                'detecting missed instructions after or before, in this order

                If ni_t.PositionType = "Chain" Then
                    ' A put onto an occupied chain replays one step first, so the chain moves on
                    ' before the new basket arrives.
                    If ni_t.Baskets.Count > 0 Then

                        For Each cID As String In chainIDsPerStepMessage.Keys
                            k = chainIDsPerStepMessage(cID)
                            If InStr(k, ni_t.PosID) > 0 Then
                                catchStackOverflow = 0
                                InterpretParameterInstruction(Source, "[" & cID & "]", Now, True)
                                LogEvent("Recovered lost step message [" & cID & "] for " & Source.Text)
                                Exit For
                            End If
                        Next

                    End If
                ElseIf ni_t.PositionType = "Oven" Then
                    If ni_t.Baskets.Count > 0 Then
                        ' A put onto an oven whose last basket is still at index 0 replays one
                        ' step, so two baskets are not left on the same index.
                        If ni_t.Baskets.Last.OvenPositionIndex = 0 Then
                            For Each cID As String In chainIDsPerStepMessage.Keys
                                Dim ChainID As String = chainIDsPerStepMessage(cID)
                                If ni_t.PosID = ChainID Then
                                    catchStackOverflow = 0
                                    InterpretParameterInstruction(Source, "[" & cID & "]", Now, True)
                                    LogEvent("Recovered lost step message [" & cID & "] for " & Source.Text)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Else
                    tryToRepairMissedMessageOnPut(ni_t, ni_s, m)
                End If
            End If
        End If
        ' Ovens are excluded here because they get their ghost in the oven branch below.
        If ni_s.Baskets.Count = 0 AndAlso Not ni_s.PositionType = "Oven" Then
            addGhostToTarget(ni_s, TimeStamp)
        End If
        ' Only non-oven targets are trimmed; saveAndRemoveExceedingBaskets leaves one free place
        ' for the incoming basket.
        If ni_t.Baskets.Count >= ni_t.MaxBaskets Then
            If Not ni_t.PositionType = "Oven" Then
                saveAndRemoveExceedingBaskets(ni_t, TimeStamp)
            End If
        End If

        If ni_s.PositionType = "Oven" Then
            If ni_s.Baskets.Count = 0 Then
                Basket = addGhostToTarget(ni_s, TimeStamp)
            Else
                Basket = ni_s.Baskets.Item(0)
                ' Replays one step for each place the first oven basket is still short of the
                ' exit. Index 2 with MaxBaskets 5 loops over 2, 3 and 4, so three steps are
                ' replayed.
                If Basket.OvenPositionIndex < ni_s.MaxBaskets - 1 Then
                    For Each cID As String In chainIDsPerStepMessage.Keys
                        Dim ChainID As String = chainIDsPerStepMessage(cID)
                        If ni_s.PosID = ChainID Then
                            For t1 = Basket.OvenPositionIndex To ni_s.MaxBaskets - 1
                                catchStackOverflow = 0
                                InterpretParameterInstruction(Source, "[" & cID & "]", Now, True)
                                LogEvent("Recovered lost step message [" & cID & "] for " & Target.Text)
                            Next
                            Exit For
                        End If
                    Next
                End If
            End If
            ' Only the first oven basket leaves; the others stay in the oven.
            ni_t.Baskets.Add(Basket)
            ni_s.Baskets.Remove(Basket)
            If Basket.Entered = Date.MinValue Then
                Basket.Entered = TimeStamp
            End If
            If Basket.Visits.Count > 0 Then
                v = Basket.Visits(Basket.Visits.Count - 1)
                If v.Position Is Source Then
                    v.Exited = TimeStamp
                End If
                SaveVisit(v, Basket.BasketID, Basket)
                Basket.CheckAlarmState()
            End If
            ' Alarm state is rechecked even when the basket has no visits.
            Basket.CheckAlarmState()
            Basket.AtNode = Target
        Else
            If ni_s.PositionType = "Chain" Then
            Else
                ' Only the first source basket enters the oven, at index 0, with the oven as
                ' origin. The source then gets a new empty list, so any further baskets on it
                ' leave that list as well.
                If ni_t.PositionType = "Oven" Then
                    Basket = ni_s.Baskets.Item(0)
                    Basket.OvenPositionIndex = 0
                    Basket.Origin = ni_t.PosID
                    ni_t.Baskets.Add(Basket)
                    ni_s.Baskets = New List(Of Basket)
                    If ni_t.RegisterVisit Then
                        v = New Visit
                        v.Position = Target
                        v.Entered = TimeStamp
                        Basket.Visits.Add(v)
                        Basket.MadeVisits &= ni_t.PosID
                    End If
                    Basket.AtNode = Target
                    Basket.CheckAlarmState()
                    Basket.Origin = ni_t.PosID
                Else
                    ni_t.Baskets.AddRange(ni_s.Baskets)
                    If Take Then
                        endVisits(ni_s, Target, TimeStamp)
                    Else
                        ' startVisits works on the position's whole list, so the target briefly
                        ' holds only the moved baskets; this way visits open only for them, and
                        ' then the full list is restored.
                        Dim held As List(Of Basket) = ni_t.Baskets
                        ni_t.Baskets = ni_s.Baskets
                        startVisits(ni_t, TimeStamp)
                        ni_t.Baskets = held
                    End If
                    ni_s.Baskets = New List(Of Basket)
                    Basket = ni_t.Baskets.Item(0)
                End If
            End If
        End If
        If AccFactor < 50 Then
            basXML.SetNodeIcon(Target)
            basXML.SetNodeIcon(Source)
        End If

        ' Tracks where each robot stands. AtOvenEnd is set only when the robot has just taken from
        ' an oven.
        If Take Then
            If ni_t.Type = "Robot" Then
                ni_t.AtOvenEnd = False
                ni_t.RobotAtPosition = ni_s
                If ni_s.PositionType = "Oven" Then ni_t.AtOvenEnd = True
            End If
        Else
            If ni_s.Type = "Robot" Then
                ni_s.AtOvenEnd = False
                ni_s.RobotAtPosition = ni_t
            End If
        End If
        Dim cns As clsNodeInfo = Nothing
        Dim cns2 As TreeNode = Nothing
        Dim cm As clsMaintenance
        ' Maintenance nodes under the target count the target's current basket total, not only the
        ' baskets just moved.
        If ni_t.Baskets.Count > 0 Then 'has arrived
            For Each cns In GetNodeInfosOfXmlName("Maintenance", Target, False, "")
                cm = cns.Maintenance
                cm.Basketshandled += ni_t.Baskets.Count
            Next
        End If
        If Take Then
            If ni_s.XmlElement.Name = "Position" Then
                ' A take from a Loading position also counts for the installation's "Robot Module
                ' Position" maintenance.
                If ni_s.PositionType = "Loading" Then
                    'we have taken out a basket from loading
                    cns2 = NodeAncestorOrSelfOfXmlName("Installation", Source)
                    If cns2 IsNot Nothing Then
                        For Each cns In GetNodeInfosOfXmlName("Maintenance", cns2, False, "Robot Module Position")
                            cm = cns.Maintenance
                            cm.Basketshandled += ni_t.Baskets.Count
                        Next

                    End If
                End If
            End If
            If ni_t.XmlElement.Name = "Robot" Then
                For Each cns In GetNodeInfosOfXmlName("Maintenance", Target, False, "")
                    cm = cns.Maintenance
                    cm.Basketshandled += ni_t.Baskets.Count
                Next
            End If
        Else
            If ni_t.XmlElement.Name = "Position" Then
                cns2 = NodeAncestorOrSelfOfXmlName("Module", Source)
                If cns2 IsNot Nothing Then
                    ' A put counts for module maintenance only when the basket's previous visit
                    ' was in a different module, so a move inside one module is not counted again.
                    If PreviousVisitFromDifferentModule(Basket, cns2) Then
                        For Each cns In GetNodeInfosOfXmlName("Maintenance", cns2, False, "Position")
                            cm = cns.Maintenance
                            cm.Basketshandled += ni_t.Baskets.Count
                            cns.Maintenance.CheckStatus("")
                        Next

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs from MaxBaskets to Count inclusive, removing the oldest basket each time. That leaves
    ''' MaxBaskets - 1 baskets, room for exactly one arrival. Example: MaxBaskets 1 with one basket
    ''' removes it. Each removed basket is saved with a remark whose description depends on gExec.
    ''' </summary>
    Private Sub saveAndRemoveExceedingBaskets(ByVal target As clsNodeInfo, ByVal TimeStamp As Date)
        Dim Basket As Basket
        Dim Txt As String
        For i As Integer = target.MaxBaskets To target.Baskets.Count
            Basket = target.Baskets(0)
            Txt = "removed basket " & Basket.Number & " in " & target.Node.Text
            If basLogSettings.LogSettings.Descendants("Include").Elements("Removed_Basket").@Value = "1" Then
                LogEvent(Txt)
            End If
            Basket.Remark = True
            If gExec Then
                Basket.Description = gTR("Incomplete basket")
            Else
                Basket.Description = Txt
            End If
            SaveBasket(Basket, False)
            Basket.AtNode = Nothing
            target.Baskets.Remove(Basket)
            gBaskets.Remove(Basket)
        Next
    End Sub

    ''' <summary>
    ''' Creates a placeholder basket on target and in gBaskets and saves it at once. In an oven it
    ''' starts at MaxBaskets - 1, ready to leave. It takes a code only when one above 0 is given,
    ''' and an origin only when target is a Position element.
    ''' </summary>
    Private Function addGhostToTarget(ByVal target As clsNodeInfo, ByVal TimeStamp As Date, Optional ByVal code As Byte = 0) As Basket
        Dim ba As New Basket(TimeStamp, True)
        target.Baskets.Add(ba)
        gBaskets.Add(ba)
        ba.Entered = TimeStamp
        If target.PositionType = "Oven" Then
            ba.OvenPositionIndex = target.MaxBaskets - 1
        End If
        ba.AtNode = target.Node
        If code > 0 Then ba.Code = code
        If target.XmlElement.Name = "Position" Then ba.Origin = target.PosID
        SaveBasket(ba, False)
        If basLogSettings.LogSettings.Descendants("Include").Elements("Created_Ghost").@Value = "1" Then
            Dim s As String = "Created basket " & ba.Number & " on " & target.Node.Text
            If code > 0 Then s &= ", assigned code " & code
            LogEvent(s)
        End If
        Return ba
    End Function

    ''' <summary>
    ''' Puts every basket of the position on the robot. The latest visit is closed only if it
    ''' belongs to this position, but it is saved either way.
    ''' </summary>
    Private Sub endVisits(ByVal pos As clsNodeInfo, ByVal rob As TreeNode, ByVal TimeStamp As Date)
        For Each ba As Basket In pos.Baskets
            ba.AtNode = rob
            If ba.Entered.Year = 1 Then 'Entered was not set for some baskets. Very bad for the statistics
                ba.Entered = TimeStamp
            End If
            If ba.Visits.Count > 0 Then
                Dim v As Visit = ba.Visits(ba.Visits.Count - 1)
                If v.Position Is pos.Node Then
                    v.Exited = TimeStamp
                End If
                SaveVisit(v, ba.BasketID, ba)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens a visit at pos for each basket only when the position registers visits. MadeVisits
    ''' grows by the position's one-character PosID.
    ''' </summary>
    Private Sub startVisits(ByVal pos As clsNodeInfo, ByVal TimeStamp As Date)
        For Each ba As Basket In pos.Baskets
            ba.AtNode = pos.Node
            ba.Origin = pos.PosID
            ba.CheckAlarmState()
            If pos.RegisterVisit Then
                Dim v As New Visit
                v.Position = pos.Node
                v.Entered = TimeStamp
                ba.Visits.Add(v)
                ba.MadeVisits &= pos.PosID
            End If
        Next
    End Sub
    
    ''' <summary>
    ''' Compares the module of the second-to-last visit with PosModule, since the last visit is the
    ''' one just opened by the put. It returns True when there are fewer than two visits or the
    ''' earlier position has no module ancestor.
    ''' </summary>
    Private Function PreviousVisitFromDifferentModule(ByVal b As Basket, ByVal PosModule As TreeNode) As Boolean
        Dim v As Visit = Nothing
        Dim tnm As TreeNode
        If b.Visits.Count > 1 Then
            v = b.Visits(b.Visits.Count - 2)
            tnm = NodeAncestorOrSelfOfXmlName("Module", v.Position)
            If tnm Is Nothing Then
                Return True
            Else
                Return Not PosModule Is tnm
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Trims the text as InterpretRobot does and drops the leading escape byte, then dispatches on
    ''' byte 1: &amp;H47 updates the status, &amp;H42 stores cells and &amp;H53 logs the text. When
    ''' byte 2 of an &amp;H53 packet is 2, the text left after two more characters are dropped is
    ''' treated as a barcode label.
    ''' </summary>
    Private Sub InterpretEscapeSequence(ByVal n As TreeNode, ByVal m As clsPacket)
        If gExec Then On Error Resume Next Else On Error GoTo 0

        Dim a() As Byte
        Dim s As String
        Dim ni As clsNodeInfo = n.Tag
        a = m.PacketArray
        s = enc.GetString(a)
        If Mid(s, s.Length - 1, 1) = Chr(0) Then
            s = Left$(s, s.Length - 2)
        End If

        If a(0) = 27 Then
            s = Mid$(s, 2)

            If a(1) = &H47 Then
                UpdateIPUstatus(s, n, ni)
            ElseIf a(1) = &H42 Then
                UpdateIPUcells(a, n, ni)
            ElseIf a(1) = &H53 Then
                LogEvent("Escape sequence with 'S' arrived & " & Mid(s, 2))
                s = Mid(s, 2)
                If a(2) = 2 Then
                    s = Mid(s, 2)
                    CheckBarcodeLabel(s)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Cleared by getAllCells before each cell request and set by UpdateIPUcells when the second
    ''' part of the reply arrives.
    ''' </summary>
    Private receivedCells As Boolean
    ''' <summary>
    ''' Stores the robot's cell bytes in two parts. When byte 2 is 48, bytes from index 4 fill cells
    ''' 0 upward. When it is 49, bytes from index 3 fill cells 33 upward (3 + 30), and only this
    ''' part signals completion. A byte of 128 is stored as 0, the empty cell.
    ''' </summary>
    Private Sub UpdateIPUcells(ByVal bb() As Byte, ByVal Robot As TreeNode, ByVal ri As clsNodeInfo)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim sb As New Text.StringBuilder
        Dim n1 As Integer
        Dim n2 As Integer

        Dim maxCol As Integer
        Dim maxRow As Integer
        Dim en As Date = Now
        If bb(2) = 48 Then
            For n1 = 4 To bb.Length - 1
                If bb(n1) = 128 Then bb(n1) = 0

                ri.CellContents(n1 - 4) = bb(n1)
            Next
        ElseIf bb(2) = 49 Then
            For n2 = 3 To bb.Length - 1
                If bb(n2) = 128 Then bb(n2) = 0

                ri.CellContents(n2 + 30) = bb(n2)
            Next
            receivedCells = True
        End If
    End Sub
    ''' <summary>
    ''' The first character found, in the order R, s, !, B, sets Running, Stepping, Stopped or Idle;
    ''' "Rs" gives Running. With none of them present the status stays as it was, but the icon is
    ''' still refreshed.
    ''' </summary>
    Private Sub UpdateIPUstatus(ByVal Message As String, ByVal Robot As TreeNode, ByVal ri As clsNodeInfo)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim codi As String = "RobotIdle"
        If InStr(1, Message, "R") > 0 Then
            ri.Status = dralaliaRobotOrLiftoutStatus.dralalia_1_Running
        ElseIf InStr(1, Message, "s") > 0 Then
            ri.Status = dralaliaRobotOrLiftoutStatus.dralalia_3_Stepping
        ElseIf InStr(1, Message, "!") > 0 Then 'message sent by the LCI when pressing stop on LCI-keys
            ri.Status = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped
        ElseIf InStr(1, Message, "B") > 0 Then
            ri.Status = dralaliaRobotOrLiftoutStatus.dralalia_0_Idle
        End If
        basXML.SetNodeIcon(Robot)
    End Sub

    ''' <summary>
    ''' Only visits still open, whose Exited is Date.MinValue, record the accessory activation.
    ''' </summary>
    Private Sub visitAccessoryActivation(ByVal pos As clsNodeInfo, ByVal ai As clsNodeInfo)
        Dim v As Visit
        For Each Basket As Basket In pos.Baskets
            If Basket.Visits.Count > 0 Then
                v = Basket.Visits.Last
                If v.Exited = Date.MinValue Then
                    v.AccessoryActivation(ai)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes every CR and Chr(2) anywhere in the text, not only at its ends.
    ''' </summary>
    Private Function RemoveStxRet(ByVal s As String) As String
        RemoveStxRet = s
        RemoveStxRet = Replace(RemoveStxRet, vbCr, "")
        RemoveStxRet = Replace(RemoveStxRet, Chr(2), "")
    End Function

    Private Function AddAlarm(ByVal ni As clsNodeInfo, ByVal Type As dralaliaAlarmStatus, ByVal Cause As String, ByVal Label As String, ByVal Triggered As Date, ByVal n As TreeNode) As Alarm
        ' Avoid adding an alarm that is already active. This causes great trouble regarding the monitoring of the production line
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim al As New Alarm
        ' Returns the active alarm unchanged when the bus id already has one and the node's status
        ' equals Type.
        If gActiveAlarms.ContainsKey(ni.DralaliaBusId) AndAlso Type = ni.AlarmStatus Then
            Return gActiveAlarms(ni.DralaliaBusId)
        End If
        ' When receiving message multiple time this caused problem

        al.Cause = Cause
        al.Label = Label
        al.Triggered = Triggered
        al.AlarmStatus = Type
        al.BusID = ni.DralaliaBusId
        al.NodeID = ni.ID
        ' A bus id that already has an active alarm keeps it; the new alarm is still saved and
        ' returned but is not made active.
        If Not gActiveAlarms.ContainsKey(al.BusID) Then
            gActiveAlarms.Add(al.BusID, al)
            gSessionAlarms.Add(al)
        End If
        al.ID = SaveAlarm(al, 0)
        If Not Type = dralaliaAlarmStatus.dralalia_06_MaintenancePrewarn Then
            AlarmAffectsBaskets(al, ni)
        End If
        ni.AlarmStatus = Type
        ' Maintenance alarms add an overlay, yellow for a prewarning and red when due, built from
        ' the node's maintenance cause and message.
        If Type = dralaliaAlarmStatus.dralalia_07_MaintenanceDue Or Type = dralaliaAlarmStatus.dralalia_06_MaintenancePrewarn Then
            Dim cm As clsMaintenance = ni.Maintenance
            Dim s As String = gTR("Maintenance prewarn") & vbCrLf & cm.Cause
            Dim c As Color = Color.Yellow
            If Type = dralaliaAlarmStatus.dralalia_07_MaintenanceDue Then
                c = Color.Red
                s = gTR("Maintenance due") & vbCrLf & cm.Cause
            End If
            s = s & vbCrLf & cm.Node.Text & vbCrLf & cm.Message
            AddMessageOverlay(s, cm.Node.Text, c)
        End If
        n.EnsureVisible()
        AddAlarm = al
        Test_SMS_Required(ni, Nothing, Type)
        Return al
    End Function

    ''' <summary>
    ''' Puts the high byte first: 258 becomes ChrW(1) &amp; ChrW(2). StringToLong reverses this.
    ''' </summary>
    Friend Function LongToString(ByVal v As UInt16) As String
        Dim b(1) As Byte
        b = BitConverter.GetBytes(v)
        Return ChrW(b(1)) & ChrW(b(0))
    End Function

    ''' <summary>
    ''' Reads the first character as the high byte, so it reverses LongToString.
    ''' </summary>
    Friend Function StringToLong(ByVal s As String) As Long
        Dim b(1) As Byte
        b(1) = Asc(Left(s, 1))
        b(0) = Asc(Right$(s, 1))
        Dim u As UInt16
        u = BitConverter.ToUInt16(b, 0)
        Return u
    End Function
    ''' <summary>
    ''' Reads four characters as a Single in host byte order; any other length returns 0.
    ''' </summary>
    Friend Function StringToDouble(ByVal s As String) As Double
        Dim b(3) As Byte
        Dim v As Single
        If Len(s) = 4 Then
            b(0) = Asc(Mid(s, 1, 1))
            b(1) = Asc(Mid(s, 2, 1))
            b(2) = Asc(Mid(s, 3, 1))
            b(3) = Asc(Mid(s, 4, 1))
            v = BitConverter.ToSingle(b, 0)
        Else
        End If
        Return v
    End Function

    ''' <summary>
    ''' Keeps host byte order, unlike LongToString, so StringToDouble reverses it.
    ''' </summary>
    Friend Function DoubleToString(ByVal v As Single) As String
        Dim b(3) As Byte
        b = BitConverter.GetBytes(v)
        Return ChrW(b(0)) & ChrW(b(1)) & ChrW(b(2)) & ChrW(b(3))
    End Function

    ''' <summary>
    ''' Returns the count and resets it to zero, so each call reports only what happened since the
    ''' previous one.
    ''' </summary>
    Friend Function GetLostInstructions() As Long
        GetLostInstructions = LostInstructions
        LostInstructions = 0
    End Function

    Friend Function DuplicatedInstructions() As Long
        DuplicatedInstructions = Duplicated
        Duplicated = 0
    End Function

    ''' <summary>
    ''' Only the keys are read here: AskSetPoints skips instruments at these bus addresses.
    ''' </summary>
    Friend NotRespondingLCIs As New Dictionary(Of Byte, Integer)
    Friend BarcodesPerCell As New Dictionary(Of String, Integer)
End Module
