''' <summary>
''' Keeps one registration per bus node in the shared Subscriptions dictionary, keyed by MakeKey,
''' together with the byte commands sent to that node as its start and stop arrays. The Add methods
''' build an entry from node info and fill in those arrays according to the kind of node. The
''' constructor registers the entry unless its key is already taken, in which case the earlier entry
''' stays. The refresh methods walk the dictionary and send the arrays to each entry's address
''' through usb.sendArray. They split entries into logic wires and everything else by the Type
''' string, and they handle logic wires first and only while TransMissionOngoing is set.
''' </summary>
Public Class clsSubscription

    Friend Name As String
    Friend Address As Byte
    Friend BusID As UInt16
    Friend LatestActivity As Date
    Friend Found As Boolean
    Friend StartArray() As Byte
    Friend StopArray() As Byte
    Friend Type As String = ""
    Friend Key As String = ""
    Friend NodeInfo As clsNodeInfo = Nothing
    Shared sw As Stopwatch
    Public Sub New(ByVal Nome As String)
        Name = Nome
    End Sub
    ''' <summary>
    ''' With no node info this registers a fixed entry with address 192 and key "192"; otherwise it
    ''' copies the name, type, address and bus id from the node. In both cases the object is added
    ''' to Subscriptions only if its key is new, so a duplicate key leaves the first entry
    ''' registered and this instance outside the dictionary.
    ''' </summary>
    Public Sub New(ByVal ni As clsNodeInfo)
        If ni Is Nothing Then
            Name = "DPU"
            Address = 192
            Key = "192"
        Else
            NodeInfo = ni
            Name = ni.Text
            Type = ni.Type
            Address = ni.DralaliaBusAddress
            BusID = ni.DralaliaBusId
            Key = MakeKey(ni)
        End If
        If Not Subscriptions.ContainsKey(Key) Then
            Subscriptions.Add(Key, Me)
        End If
    End Sub
    ''' <summary>
    ''' Example: address 5, bus id 300 gives "5 - 300". As a logic wire with output 2 and Digital
    ''' True it gives "5 - 300-2-1", because CInt(True) is -1. Robot, Liftout, LCI and PC use the
    ''' address alone. No node gives "".
    ''' </summary>
    Friend Shared Function MakeKey(ByVal ni As clsNodeInfo) As String
        Dim n As String = ""
        If ni IsNot Nothing Then
            n = ni.DralaliaBusAddress.ToString
            Select Case ni.Type
                Case "Robot", "Liftout", "LCI", "PC"
                Case Else
                    n = n & " - " & CStr(ni.DralaliaBusId)
                    If ni.LogicWire Then
                        ' Math.Abs turns CInt(True), which is -1, into 1, so this last key segment
                        ' is 1 for True and 0 for False.
                        n = n & "-" & CStr(ni.Output) & "-" & CStr(Math.Abs(CInt(ni.Digital)))
                    End If
            End Select
        End If
        Return n
    End Function
    Friend Shared Sub AddMainUnit(ByVal ni As clsNodeInfo)
        Dim s As New clsSubscription(ni)
        Dim b As Byte
        Const Inact As Byte = &H50 '"P"
        Const Act As Byte = &H41 '"A"

        ' The second start byte stays inactive unless the setting is on and a real node was given,
        ' so a Nothing node always gets the inactive byte.
        b = Inact

        If GetInixSetting("Logger", "Register activation of accessories") Then
            If ni IsNot Nothing Then
                b = Act
            End If
        End If

        With s
            .StartArray = {27, b}
            .StopArray = {27, &H70}
        End With
    End Sub
    Friend Shared Sub AddInstrument(ByVal ni As clsNodeInfo)
        Dim s As New clsSubscription(ni)
        ' BitConverter gives the UInt16 low byte first on little-endian machines, so bpb(1) is the
        ' high byte; bus id 300 (&H012C) is sent as &H01 then &H2C.
        Dim bpb() As Byte = BitConverter.GetBytes(ni.DralaliaBusId)

        With s
            .StartArray = {&H3F, &H63, bpb(1), bpb(0)}
            .StopArray = {&H23, &H63, bpb(1), bpb(0)}
            .Type = "Instrument"
        End With
    End Sub
    ''' <summary>
    ''' This only registers the node, so StartArray and StopArray stay Nothing and Type is whatever
    ''' the node info carries.
    ''' </summary>
    Friend Shared Sub AddAccessory(ByVal ni As clsNodeInfo)
        Dim s As New clsSubscription(ni)
    End Sub
    Friend Shared Sub AddLogicWire(ByVal ni As clsNodeInfo)
        Dim s As New clsSubscription(ni)
        Dim bpb() As Byte = BitConverter.GetBytes(ni.DralaliaBusId)
        ' The last start byte is the inverse of the flag: Digital True sends 0 and False sends 1,
        ' the reverse of the digit used in the key.
        Dim Digital As Byte = 1
        If ni.Digital Then
            Digital = 0
        End If
        With s
            .StartArray = {&H24, &H57, bpb(1), bpb(0), CByte(ni.Output), Digital}
            .StopArray = {&H24, &H77}
            .Type = "Logic_Wire"
        End With
    End Sub
    ''' <summary>
    ''' With True this returns entries whose Type is "Logic_Wire"; with False it returns every other
    ''' entry, including instruments, accessories and the main unit.
    ''' </summary>
    Friend Shared Function GetAllLogicWires(Optional ByVal LogicWires As Boolean = True) As List(Of clsSubscription)
        Dim l As New List(Of clsSubscription)
        For Each s As clsSubscription In Subscriptions.Values
            If s.Type = "Logic_Wire" AndAlso LogicWires Then
                l.Add(s)
            ElseIf s.Type <> "Logic_Wire" AndAlso Not LogicWires Then
                l.Add(s)
            End If
        Next
        Return l
    End Function
    Friend Shared Sub RefreshInstrumentSubscription(ByVal ni As clsNodeInfo)
        ' Only the start array is sent, for the first non-logic-wire entry holding this same node
        ' object by reference; if none matches, nothing is sent.
        For Each s As clsSubscription In GetAllLogicWires(False)
            If s.NodeInfo Is ni Then
                Dim bt() As Byte = s.StartArray
                usb.sendArray(s.Address, bt)
                Return
            End If
        Next
    End Sub
    Friend Shared Sub RefreshAllSubscriptions(Optional ByVal Stopper As Boolean = False)
        ' When a send fails, it is skipped and the loop carries on with the next entry.
        On Error Resume Next
        RefreshLogicWireSubscriptions(Stopper)
        Dim tg As Stopwatch = Stopwatch.StartNew
        For Each s As clsSubscription In GetAllLogicWires(False)
            Dim bt() As Byte = s.StartArray
            If Stopper Then
                bt = s.StopArray
            End If
            usb.sendArray(s.Address, bt)
        Next
        StopDebugTimerAndLogDuration("Refresh Subscriptions Except Logic Wires", tg)
    End Sub

    Friend Shared Sub RefreshLogicWireSubscriptions(Optional ByVal Stopper As Boolean = False)
        ' Errors are swallowed when gExec is set and raised otherwise.
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        If Not TransMissionOngoing Then Exit Sub
        Dim tg As Stopwatch = Stopwatch.StartNew
        ' Every LCI gets these two commands on each call, including when stopping; in that case
        ' the method returns right after them without logging a duration.
        For Each LCIAddress As Byte In LCIs
            usb.sendArray(LCIAddress, {&H24, &H64})
            usb.sendArray(LCIAddress, {&H24, &H77})
        Next

        If Stopper Then
            Exit Sub
        End If

        ' Each distinct address is collected so the closing command goes out once per address
        ' after all start arrays, even when several wires share one address.
        Dim used As New Dictionary(Of Byte, Byte)
        For Each s As clsSubscription In GetAllLogicWires(True)
            usb.sendArray(s.Address, s.StartArray)
            If Not used.ContainsKey(s.Address) Then
                used.Add(s.Address, s.Address)
            End If
        Next
        For Each b As Byte In used.Keys
            usb.sendArray(b, {&H24, &H44})
        Next
        StopDebugTimerAndLogDuration("Refresh Logic Wire Subscriptions", tg)
    End Sub
End Class
