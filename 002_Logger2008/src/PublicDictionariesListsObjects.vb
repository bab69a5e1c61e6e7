' Holds the logger's shared run-time state as module-level dictionaries and lists that index tree
' nodes, node infos, alarms, baskets, visits and instrument values, with a routine that resets
' most of them between sessions. A Visit registers itself in VisitsByInstrumentID when its
' Position is set, collects instrument values while open, and unregisters when Exited is set. A
' Basket compares gActiveAlarms, resolved through NodesByBusId, with its current node to record
' the alarms it met. Received packets are kept in a capped list and rendered as text. Overlay
' message forms are tracked in MessageBoxes so they can be stacked and closed together, and robot
' coordinates are read per robot from the loaded XML document.
Option Explicit On
Option Strict Off
Imports IntelliSMSDotNet.SMSDotNet
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports System.Text

Module PublicDictionariesListsObjects

    Public SimStarted As DateTime
    Public AccChanged As Long
    Public AccSimTime As Double
    Public TimeCorrection As Long
    Public TimeCorrectionCounter As Integer
    Public TimeCorrectionExecute As Double
    Public TimeCorrectionExecuteCount As Long
    Public AccFactor As Integer = 1

    ''' <summary>
    ''' Outer key is a robot's node info; the inner dictionary is keyed by each coordinate's Name
    ''' attribute. ReadCoordinatesFromCmgx rebuilds it.
    ''' </summary>
    Public Coordinates As New Dictionary(Of clsNodeInfo, Dictionary(Of String, Coordinate))
    Public enc As Text.Encoding = Encoding.GetEncoding(1252) ' <-- Codepage(1252) is needed to express special characters as raw byte data

    Public SequencesByCode As New Dictionary(Of Byte, String)
    Public ChainsOrOvens As New Dictionary(Of Integer, String)
    Public ChainPositionsByCell As New Dictionary(Of Byte, TreeNode)
    Public NodesByBusId As New Dictionary(Of UInt16, TreeNode)
    Public LogicWireNodes As New Dictionary(Of String, TreeNode)
    ''' <summary>
    ''' Each bus address holds a list, so more than one node can be stored under the same address.
    ''' </summary>
    Public NodesByBusAddress As New Dictionary(Of Byte, List(Of TreeNode))
    Public NodesByPosID As New Dictionary(Of String, TreeNode)
    Public NodeInfosByPosID As New Dictionary(Of String, clsNodeInfo)
    Public NodesByRobotID As New Dictionary(Of String, TreeNode)
    Public NodesByNodeID As New Dictionary(Of Integer, TreeNode)
    Public PosIsByCellIndex As New Dictionary(Of Integer, String)
    Public PositionInfosByPosIndex As New Dictionary(Of Integer, clsNodeInfo)
    Public NodesByXml As New Dictionary(Of System.Xml.XmlElement, TreeNode)
    ''' <summary>
    ''' Filled by Visit.SubscribeToInstruments, which adds a visit at most once per instrument.
    ''' Visit.Exited removes the visit from every list it subscribed to.
    ''' </summary>
    Public VisitsByInstrumentID As New Dictionary(Of Integer, List(Of Visit))
    Public gSessionAlarms As New List(Of Alarm)
    ''' <summary>
    ''' Basket.CheckAlarmState walks these values and resolves each alarm's BusID through
    ''' NodesByBusId.
    ''' </summary>
    Public gActiveAlarms As New Dictionary(Of UInt16, Alarm)
    Public gBaskets As New List(Of Basket)
    Public LastValueByBusID As New Dictionary(Of UInt16, Double)
    Public LastValueByKey As New Dictionary(Of String, Double)
    Public LCIs As New List(Of Byte)
    Public RobotAndLiftoutNodesByAddress As New Dictionary(Of Byte, TreeNode)
    Public PreviousTakeTime As New Dictionary(Of TreeNode, Long)
    Public TimeDiffBetweenTakes As New Dictionary(Of TreeNode, Long)
    Public XmlByNode As New Dictionary(Of TreeNode, Xml.XmlElement)
    Public gInstruments As New List(Of TreeNode)
    Public gAccessoriesPerOutputIndex As New Dictionary(Of Integer, List(Of clsNodeInfo))
    Public gMaintenances As New List(Of TreeNode)
    Public Subscriptions As New Dictionary(Of String, clsSubscription)
    Public gCleaningLine As TreeNode = Nothing
    Public gPanel As TreeNode = Nothing
    Public gOperator As String = ""
    Public gOperatorID As Long = 0
    Public Enum DefaultValuesEnum As Integer
        UndefinedDefaultValue = 0
        DefaultResidenceTimeSeconds
        DefaultSprayRampTimeSeconds
        DefaultSkimRampTimeSeconds
        DefaultLidOpenCloseTimeSeconds
        DefaultSkimRampAnticipatedStartSeconds
        DefaultSprayStartFromTopLocation
        DefaultSprayEndFromTopLocation
        DefaultSpeedIndexAtSpray
        DefaultSlowDownSpeedIndex
        DefaultRunningSpeedIndex
        DefaultLowFromBottomLocation
    End Enum
    ''' <summary>
    ''' Declared without New, so it is Nothing until something assigns it. ClearPublicVariables
    ''' leaves it untouched.
    ''' </summary>
    Public DefaultValues As Dictionary(Of DefaultValuesEnum, Integer)

    ''' <summary>
    ''' Key and value are the same form, so this works as a set of open overlays. Its count sets the
    ''' offset of the next overlay.
    ''' </summary>
    Public MessageBoxes As New Dictionary(Of frmMessage, frmMessage)
    Public HelpDocuments As New clsHelpDocuments

    Public gGraphics As frmGraphics = Nothing

    Public excludeInstruments As New List(Of UInt16)
    Public excludeAll As Boolean = False

    ''' <summary>
    ''' Each collection is replaced by a new empty instance rather than cleared, so code still
    ''' holding an old reference keeps the old contents. Coordinates, ChainsOrOvens, LogicWireNodes,
    ''' PreviousTakeTime, TimeDiffBetweenTakes, DefaultValues and the timing fields are left as they
    ''' are.
    ''' </summary>
    Sub ClearPublicVariables()

        ' When gExec is true, a failing statement is skipped and the reset goes on. Otherwise the
        ' error reaches the caller and the later resets don't run.
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        ' Closes every overlay and also replaces MessageBoxes.
        ClearOverlayMessages()

        gCleaningLine = Nothing
        ChainPositionsByCell = New Dictionary(Of Byte, TreeNode)
        gPanel = Nothing
        SequencesByCode = New System.Collections.Generic.Dictionary(Of Byte, String)
        NodesByBusId = New System.Collections.Generic.Dictionary(Of UInt16, TreeNode)
        NodesByBusAddress = New System.Collections.Generic.Dictionary(Of Byte, System.Collections.Generic.List(Of TreeNode))
        NodesByPosID = New System.Collections.Generic.Dictionary(Of String, TreeNode)
        NodeInfosByPosID = New Dictionary(Of String, clsNodeInfo)
        NodesByRobotID = New System.Collections.Generic.Dictionary(Of String, TreeNode)
        NodesByNodeID = New System.Collections.Generic.Dictionary(Of Integer, TreeNode)
        PosIsByCellIndex = New System.Collections.Generic.Dictionary(Of Integer, String)
        NodesByXml = New System.Collections.Generic.Dictionary(Of Xml.XmlElement, TreeNode)
        PositionInfosByPosIndex = New Dictionary(Of Integer, clsNodeInfo)
        VisitsByInstrumentID = New Dictionary(Of Integer, List(Of Visit))
        gActiveAlarms = New Dictionary(Of UInt16, Alarm)
        gSessionAlarms = New List(Of Alarm)
        gBaskets = New List(Of Basket)
        LastValueByBusID = New System.Collections.Generic.Dictionary(Of UInt16, Double)
        LastValueByKey = New Dictionary(Of String, Double)
        LCIs = New List(Of Byte)
        RobotAndLiftoutNodesByAddress = New System.Collections.Generic.Dictionary(Of Byte, TreeNode)
        XmlByNode = New System.Collections.Generic.Dictionary(Of TreeNode, Xml.XmlElement)
        gInstruments = New System.Collections.Generic.List(Of TreeNode)
        gAccessoriesPerOutputIndex = New System.Collections.Generic.Dictionary(Of System.Int32, System.Collections.Generic.List(Of clsNodeInfo))
        gMaintenances = New System.Collections.Generic.List(Of TreeNode)
        Subscriptions = New System.Collections.Generic.Dictionary(Of String, clsSubscription)
        ' Flags and objects kept in other modules are reset here as well.
        basSettings.SettingsChecked = False
        basLogger.RobotMessages = Nothing
        excludeInstruments = New List(Of UInt16)
        excludeAll = False

    End Sub

    ''' <summary>
    ''' Shows a new form owned by frmLogger, then offsets it from frmLogger's location by 20 pixels
    ''' in X and Y for every overlay already tracked. The count is taken before the Add, so the
    ''' first overlay sits exactly on frmLogger's location, and with three open the new one lands at
    ''' +60,+60.
    ''' </summary>
    Function AddMessageOverlay(ByVal text As String, ByVal title As String, ByVal backColor As Drawing.Color) As frmMessage

        Dim msg As New frmMessage
        msg.Show(frmLogger)
        msg.TextBox.Text = text
        msg.BackColor = backColor
        msg.Text = title
        Dim aPoint As Point = frmLogger.Location
        For Each m As frmMessage In MessageBoxes.Keys
            aPoint.X += 20
            aPoint.Y += 20
        Next
        MessageBoxes.Add(msg, msg)
        msg.Location = aPoint
        Return msg

    End Function

    ''' <summary>
    ''' Entries are not removed inside the loop. The dictionary is replaced afterwards, so the
    ''' collection is never changed while it is being enumerated.
    ''' </summary>
    Sub ClearOverlayMessages()

        For Each m As frmMessage In MessageBoxes.Keys
            m.Close()
        Next
        MessageBoxes = New Dictionary(Of frmMessage, frmMessage)

    End Sub

    ''' <summary>
    ''' Opens one stacked overlay per color for a visual check. The loop starts at index 1, so the
    ''' 16 colors from PaleGoldenrod onward are used.
    ''' </summary>
    Sub TestOverlayMessages()

        Dim theColors As New List(Of System.Drawing.Color)
        theColors.Add(System.Drawing.Color.Red)
        theColors.Add(System.Drawing.Color.PaleGoldenrod)
        theColors.Add(System.Drawing.Color.Wheat)
        theColors.Add(System.Drawing.Color.Yellow)
        theColors.Add(System.Drawing.Color.Peru)
        theColors.Add(System.Drawing.Color.SeaGreen)
        theColors.Add(System.Drawing.Color.Orange)
        theColors.Add(System.Drawing.Color.SteelBlue)
        theColors.Add(System.Drawing.Color.Tomato)
        theColors.Add(System.Drawing.Color.Turquoise)
        theColors.Add(System.Drawing.Color.MediumTurquoise)
        theColors.Add(System.Drawing.Color.Black)
        theColors.Add(System.Drawing.Color.CadetBlue)
        theColors.Add(System.Drawing.Color.Chocolate)
        theColors.Add(System.Drawing.Color.Coral)
        theColors.Add(System.Drawing.Color.Crimson)
        theColors.Add(System.Drawing.Color.Cyan)

        For i As Integer = 1 To theColors.Count - 1
            AddMessageOverlay(("Now we started " & i & vbCrLf & Now & vbCrLf & theColors.Item(i).ToString), "TEST", theColors.Item(i))
        Next

    End Sub

    Function ReadCoordinatesFromCmgx() As Boolean

        If Not gDoc Is Nothing Then
            Coordinates = New Dictionary(Of clsNodeInfo, Dictionary(Of String, Coordinate))
            Try
                Dim Counter As Integer = 0
                For Each ni As clsNodeInfo In GetNodeInfosOfXmlName("Robot", Nothing, False, "")
                    Counter += 1
                    Dim ListOfCoordinatesForThisRobot As New Dictionary(Of String, Coordinate)
                    ' The robot's dictionary is added before it is filled, so after a failure the
                    ' robots read so far stay in Coordinates.
                    Coordinates.Add(ni, ListOfCoordinatesForThisRobot)
                    Dim CoordinatesElement As Xml.XmlNode = gDoc.DocumentElement.SelectSingleNode("Coordinates")
                    Dim sPath As String = "child::RobotCoordinates[@Index='" & Counter & "']"
                    Dim RobotCoordinatesElement As Xml.XmlElement = CoordinatesElement.SelectSingleNode(sPath)
                    ' GetElementsByTagName matches Coordinate elements at any depth below
                    ' RobotCoordinates, not only direct children.
                    For Each theCoordinate As Xml.XmlElement In RobotCoordinatesElement.GetElementsByTagName("Coordinate")
                        Dim theName As String = theCoordinate.GetAttribute("Name")
                        Dim theLocation As String = theCoordinate.GetAttribute("Location")
                        Dim theType As String = theCoordinate.GetAttribute("Type")
                        Dim thePositionIndex As String = theCoordinate.GetAttribute("PositionIndex")
                        ' Dictionary.Add throws on a repeated Name for the same robot, which ends
                        ' the whole read with False.
                        ListOfCoordinatesForThisRobot.Add(theName, New Coordinate(theName, theType, thePositionIndex, "", theLocation))
                    Next
                Next
                Return True
            Catch ex As Exception
                Return False
            End Try

        End If

    End Function

End Module

''' <summary>
''' Add trims only once the count exceeds 10000, removing the 1000 oldest entries from the front.
''' For example, 10001 entries drop to 9001, and the new packet makes 9002.
''' </summary>
<Serializable()> Public Class clsSavedMessages

    Private MaxMessages As Long = 10000

    Public Messages As New List(Of clsPacket)

    Sub Add(ByVal m As clsPacket)
        If Messages.Count > 10000 Then
            For i As Integer = 1 To 1000
                Messages.Remove(Messages.Item(0))
            Next
        End If
        Messages.Add(m)
    End Sub

End Class

''' <summary>
''' One received packet: sender address, raw bytes, timestamp, check byte and counter, plus a
''' decoded string.
''' </summary>
<Serializable()> Public Class clsPacket

    Public Address As Byte
    Public PacketString As String
    Public PacketArray As Byte()
    Public TimeStamp As DateTime
    Public Check As Byte
    Public Counter As Integer
    Public Duplicate As Boolean = False 'TEMPORARY, HERE TO INDICATE THAT A DUPLICATE MESSAGE ARRIVED

    Sub New(ByVal a As Byte, ByVal bb As Byte(), ByVal t As DateTime, ByVal Checker As Byte, ByVal C As Integer)
        Me.Address = a
        Me.PacketArray = bb
        ' PacketArray refers to the caller's array. PacketString is decoded once here with enc, so
        ' it won't follow later changes to that array.
        PacketString = enc.GetString(bb)
        Me.TimeStamp = t
        Check = Checker
        Counter = C
    End Sub

    ''' <summary>
    ''' In gExec mode the result has a header, then each byte as three digits. Bytes 1 and 65 from
    ''' address 5 give "Sender=005 ArrayLength=02: 001 065". Otherwise each byte becomes the
    ''' character with the same code through ChrW, not through enc. With an empty array no header is
    ''' written, so the result is "" or " Duplicated".
    ''' </summary>
    Function MakeString() As String

        Dim ss As String = ""
        Dim pp As String = ""
        Dim b As Byte
        For Each b In PacketArray
            If gExec Then
                If pp = "" Then
                    pp = ("Sender=" & Address.ToString("000") & " " & "ArrayLength=" & PacketArray.Length.ToString("00") & ":")
                End If
                pp += " " & b.ToString("000")
            Else
                pp += ChrW(b)
            End If
        Next
        If Duplicate Then
            pp += " Duplicated"
        End If
        MakeString = pp
    End Function

End Class

''' <summary>
''' Records a basket's stay at one position. Setting Position subscribes the visit to the
''' instruments affecting that position, AddInstrumentValue collects readings only for those
''' instruments, and setting Exited unsubscribes the visit and stops the accessory stopwatches.
''' </summary>
Class Visit

    Public Entered As DateTime
    Public mExited As DateTime
    Public VisitValues As New Dictionary(Of Int32, List(Of Double))
    Private mPosition As TreeNode
    Private DebugCounter As Integer = 0
    ''' <summary>
    ''' One stopwatch per accessory, accumulating the time that accessory was active during this
    ''' visit.
    ''' </summary>
    Public VisitExposures As New Dictionary(Of clsNodeInfo, Stopwatch)

    ''' <summary>
    ''' Changing Position adds subscriptions for the new position without removing those from
    ''' earlier positions.
    ''' </summary>
    Property Position() As TreeNode
        Get
            Return mPosition
        End Get
        Set(ByVal value As TreeNode)
            mPosition = value
            SubscribeToInstruments()
            If SimulationOnGoing Then
                SaveValues()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Values are saved before unsubscribing. VisitValues itself is kept, so CalculateMinMaxAverage
    ''' still works after exit.
    ''' </summary>
    Property Exited() As DateTime
        Get
            Return mExited
        End Get
        Set(ByVal value As DateTime)
            If SimulationOnGoing Then
                SaveValues()
            End If
            For Each InstrumentID As Integer In VisitValues.Keys
                If PublicDictionariesListsObjects.VisitsByInstrumentID.ContainsKey(InstrumentID) Then
                    PublicDictionariesListsObjects.VisitsByInstrumentID(InstrumentID).Remove(Me)
                End If
            Next
            For Each sw As Stopwatch In VisitExposures.Values()
                sw.Stop()
            Next
            mExited = value
        End Set
    End Property

    ''' <summary>
    ''' Results come back through the ByRef arguments. Max is zeroed first. For an instrument this
    ''' visit didn't subscribe to, All, Min and Ave keep the caller's values. Before rounding,
    ''' values 2, 5 and 3.5 give Min 2, Max 5 and Ave 3.5. All gets a leading space per value and is
    ''' trimmed at the end.
    ''' </summary>
    Sub CalculateMinMaxAverage(ByVal InstrumentID As Integer,
                               ByRef All As String, ByRef Min As Double, ByRef Max As Double, ByRef Ave As Double)
        Dim AllValues As String = ""
        Max = 0
        If VisitValues.ContainsKey(InstrumentID) Then
            Dim Sum As Double = 0
            Dim First As Boolean = True
            For Each d As Double In VisitValues(InstrumentID)
                Sum += d
                AllValues += " " & RoundDoubleToSignificantDigits(d, 4).ToString
                If First Then
                    First = False
                    Max = d
                    Min = d
                Else
                    If d > Max Then Max = d
                    If d < Min Then Min = d
                End If
            Next
            Max = RoundDoubleToSignificantDigits(Max, 4)
            Min = RoundDoubleToSignificantDigits(Min, 4)
            Ave = RoundDoubleToSignificantDigits(Sum / VisitValues(InstrumentID).Count, 4)
            All = AllValues.Trim
        End If
    End Sub

    ''' <summary>
    ''' Readings for instruments not subscribed in SubscribeToInstruments are ignored. Each list
    ''' stops at 1000 values, so later readings are dropped and the statistics cover the first 1000
    ''' only.
    ''' </summary>
    Sub AddInstrumentValue(ByVal InstrumentID As Integer, ByVal Value As Double)
        If VisitValues.ContainsKey(InstrumentID) Then
            Dim a As List(Of Double) = VisitValues(InstrumentID)
            If a.Count < 1000 Then
                a.Add(Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Registers this visit for every checked instrument whose AffectedPositions contain the
    ''' current position, and creates its value list. The Contains and ContainsKey guards make
    ''' repeated calls add nothing twice.
    ''' </summary>
    Private Sub SubscribeToInstruments()
        Dim sw As Stopwatch = Stopwatch.StartNew()
        For Each Instr As TreeNode In gInstruments
            If Instr.Checked Then
                Dim i As clsNodeInfo = Instr.Tag
                ' Instruments with a bus address or bus id at or below zero are not subscribed.
                If CBool(i.DralaliaBusAddress <= 0 OrElse i.DralaliaBusId <= 0) Then Continue For
                If i.AffectedPositions.Contains(mPosition) Then
                    If Not PublicDictionariesListsObjects.VisitsByInstrumentID.ContainsKey(i.ID) Then
                        PublicDictionariesListsObjects.VisitsByInstrumentID.Add(i.ID, New List(Of Visit))
                    End If
                    If Not PublicDictionariesListsObjects.VisitsByInstrumentID(i.ID).Contains(Me) Then
                        PublicDictionariesListsObjects.VisitsByInstrumentID(i.ID).Add(Me)
                    End If
                    If Not VisitValues.ContainsKey(i.ID) Then
                        VisitValues.Add(i.ID, New List(Of Double))
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Acts only when the "Register activation of Accessories" setting is 1 and the accessory node
    ''' is checked. A Stopwatch keeps its elapsed time across Stop and Start, so the total covers
    ''' every active interval in this visit. Calling Start on a running stopwatch changes nothing.
    ''' </summary>
    Sub AccessoryActivation(ByVal ai As clsNodeInfo)

        If GetInixSetting("Logger", "Register activation of Accessories") = 1 Then
            If ai.Node.Checked Then
                If Not VisitExposures.ContainsKey(ai) Then
                    VisitExposures.Add(ai, New Stopwatch)
                End If
                If ai.AccessoryStatus Then
                    VisitExposures(ai).Start()
                Else
                    VisitExposures(ai).Stop()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The position node's Tag must hold a clsNodeInfo. The result is its Text followed by
    ''' DurationString.
    ''' </summary>
    Function GetVisitString() As String

        GetVisitString = CType(mPosition.Tag, clsNodeInfo).Text & " " & DurationString()

    End Function

    ''' <summary>
    ''' Zero until Entered is set. While the visit is open it is measured to gNow, so Entered
    ''' 10:00:00 with gNow 10:04:07 gives 4 min 7 s.
    ''' </summary>
    Function Duration() As TimeSpan

        Duration = New TimeSpan(0)
        If Entered > Date.MinValue Then
            If mExited > Date.MinValue Then
                Duration = mExited.Subtract(Entered)
            Else
                Duration = gNow.Subtract(Entered)
            End If
        End If

    End Function

    Function DurationString() As String

        ' For example, 1 h 5 min 3 s gives "1:05:03", 25 h 5 min gives "25:05:00" and 4 min 7 s
        ' gives "04:07".
        With Duration()
            Dim s1 As String = .Minutes.ToString("00") & ":" & .Seconds.ToString("00")
            DurationString = s1
            ' Hours come from TotalHours rather than Hours, so full days are folded into the hour
            ' count instead of dropped.
            If .TotalHours >= 1 Then
                DurationString = Math.Floor(.TotalHours).ToString & ":" & DurationString
            End If
        End With

    End Function

End Class

''' <summary>
''' Tracks one basket, its position, the alarms and visits it met, and text summaries of them.
''' </summary>
<Serializable()> Friend Class Basket

    Friend OvenPositionIndex As Double
    Friend MovementTime As Double = 0
    Friend PixelsToMake As Integer = 0
    Friend PixelsStartY As Integer = 0
    Friend MovingDown As Boolean = False
    Friend Number As Integer
    Friend Created As DateTime
    Friend Entered As DateTime
    Friend Exited As DateTime
    Friend BarcodeLabel As String = ""
    Friend Pieces As New List(Of basSerial_BCR_41245.Piece)
    Friend Description As String = ""
    Friend BasketID As Integer = -1
    Friend PreviousAtNode As TreeNode = Nothing
    Friend AtNode As TreeNode = Nothing
    Friend Alarms As New List(Of Alarm)
    Friend Visits As New List(Of Visit)
    Friend AlarmsString As String
    Friend Origin As String = ""
    Friend Destinations As String
    Friend MadeVisits As String = ""
    Friend Recovered As Boolean = False
    Private mCode As Byte
    Private mRemark As Boolean

    ''' <summary>
    ''' Ghost baskets take numbers by decrementing gGhostCounter, and all others by incrementing
    ''' gBasketsCounter. Only this constructor adds the basket to BasketsLoaded during a simulation.
    ''' </summary>
    Sub New(ByVal Timestamp As DateTime, Optional ByVal ghost As Boolean = False)

        MyBase.New()
        Created = Timestamp
        If ghost Then
            gGhostCounter -= 1
            Number = gGhostCounter
        Else
            gBasketsCounter += 1
            Number = gBasketsCounter
        End If
        If SimulationOnGoing Then
            BasketsLoaded.Add(Me)
        End If

    End Sub

    ''' <summary>
    ''' Always takes a regular number and never registers in BasketsLoaded.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
        gBasketsCounter += 1
        Number = gBasketsCounter
    End Sub

    Friend Property Code() As Byte
        Get
            Return mCode
        End Get
        Set(ByVal value As Byte)
            mCode = value
        End Set
    End Property

    ''' <summary>
    ''' A "Mark baskets with Alarms" setting of 0 forces False. Any other setting stores the given
    ''' value.
    ''' </summary>
    Friend Property Remark() As Boolean
        Get
            Return mRemark
        End Get
        Set(ByVal value As Boolean)
            If GetInixSetting("Alarms", "Mark baskets with Alarms") = 0 Then
                value = False
            End If
            mRemark = value
        End Set
    End Property

    ''' <summary>
    ''' For each active alarm on a checked node that affects AtNode, it records an "ID-Status" token
    ''' once per status, skipping status 6. Accessory nodes use AccessoryAffectsVisits, all others
    ''' AffectedPositions. If alarm 12 at status 3 adds " 12-3" and later reaches status 4, " 12-4"
    ''' is appended too, but the Alarm object enters Alarms only once. Each new token sets Remark
    ''' and saves the basket.
    ''' </summary>
    Friend Sub CheckAlarmState()
        For Each alarm As Alarm In PublicDictionariesListsObjects.gActiveAlarms.Values
            Dim AlarmNode As TreeNode = Nothing
            If PublicDictionariesListsObjects.NodesByBusId.ContainsKey(alarm.BusID) Then AlarmNode = PublicDictionariesListsObjects.NodesByBusId(alarm.BusID)
            If Not AlarmNode Is Nothing Then
                ' Stops in an attached debugger for the node with this text. Without a debugger it
                ' has no effect.
                If AlarmNode.Text = "01 Vasca" AndAlso System.Diagnostics.Debugger.IsAttached Then
                    System.Diagnostics.Debugger.Break()
                End If
                If AlarmNode.Checked Then
                    Dim nodeinfo As clsNodeInfo = AlarmNode.Tag
                    Dim Nodes As List(Of TreeNode)
                    If nodeinfo.Type = "Accessory" Then Nodes = nodeinfo.AccessoryAffectsVisits() Else Nodes = nodeinfo.AffectedPositions
                    If Nodes.Contains(AtNode) Then

                        ' Here we know that the node is checked
                        ' and the node affects the current position of this basket

                        'Check that this alarm's status is not 6
                        If Not alarm.AlarmStatus = 6 Then
                            ' Padding with spaces matches whole tokens, so " 12-3 " won't match
                            ' inside "112-3" or "12-30". AlarmsString starts as Nothing, which &
                            ' treats as an empty string.
                            If InStr(AlarmsString & " ", " " & alarm.ID & "-" & alarm.AlarmStatus & " ") = 0 Then
                                AlarmsString &= " " & alarm.ID.ToString & "-" & alarm.AlarmStatus
                                If Not Me.Alarms.Contains(alarm) Then
                                    Me.Alarms.Add(alarm)
                                End If
                                Me.Remark = True
                                SaveBasket(Me, False)
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

End Class
