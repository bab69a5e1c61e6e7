' Simulates one robot or liftout unit that executes a program made of XML instruction elements;
' each element's "A" attribute starts with a code character that selects a handler, and holds
' two-digit arguments at positions 2, 5, 8 and 11. ExecuteInstruction finds the next runnable
' element, parses its arguments into v1..v4 and offers it to the handlers in a fixed order, and
' the first handler that accepts it decides whether the pointer advances. A handler that starts a
' wait records it in WaitingInput/Output/Flag/Aux, WaitTimer or MoveTimer, and the pointer moves
' on only when isWaiting or CalculateCurrentPosition finds that wait over. Cells, Flags, Inputs,
' Outputs and Timers are keyed 1..64, with Cells also holding cell 0, which receives test results;
' a flag change can be copied to other units through FlagsConfig. Some instructions and results go
' to the logger as packets through simPoller, and executed instructions build a history tree that
' History hands over.
Partial Class IPU
    ''' <summary>
    ''' Each X/Y move that actually starts is appended here; this class never removes entries.
    ''' </summary>
    Friend Movements As New List(Of Moves)
    ''' <summary>
    ''' The move in progress; CalculateCurrentPosition adds samples to it and sets it to Nothing
    ''' when the axis arrives.
    ''' </summary>
    Dim CurrMove As Moves
    ''' <summary>
    ''' Breakpoints: ExecuteInstruction stops before any element listed here unless a single step
    ''' was requested.
    ''' </summary>
    Friend StopLines As New List(Of XElement)
    Friend ni As clsNodeInfo
    ''' <summary>
    ''' Robot is True when the unit's element is named "Robot"; other units count as liftouts when
    ''' z/Z, "." and D pick units by position.
    ''' </summary>
    Friend xElement As XElement = Nothing, Robot As Boolean
    ''' <summary>
    ''' xCurrentInstruction is the program pointer; CallStack holds the calling elements with the
    ''' most recent at index 0, so R resumes after CallStack(0).
    ''' </summary>
    Friend xCurrentInstruction As XElement = Nothing, CallStack As New List(Of XElement)
    ''' <summary>
    ''' Program that the next J instruction starts; ":", "@", z and Z change it.
    ''' </summary>
    Friend NextProgram As Integer = 1
    Friend CurrentProgram As Integer = 65
    ''' <summary>
    ''' Set by d/D; when it is nonzero, "l00-00" reports it in place of NextProgram.
    ''' </summary>
    Friend CodeCell As Integer = 0
    ''' <summary>
    ''' WaitTimer is the single pending timed wait, MoveTimer is non-null while an axis moves, and
    ''' AuxTimer times the wait started by f/F.
    ''' </summary>
    Friend WaitTimer As SimTimer = Nothing, MoveTimer As SimTimer = Nothing, AuxTimer As SimTimer = Nothing
    ''' <summary>
    ''' At most one pending timer per output or flag index; when it runs out the value is inverted
    ''' and the entry is removed.
    ''' </summary>
    Friend TimedOutputs As New Dictionary(Of Integer, SimTimer), TimedFlags As New Dictionary(Of Integer, SimTimer)
    ''' <summary>
    ''' Zero means no wait of that kind; a nonzero value is the index being waited on, and WaitingOn
    ''' holds the state that ends the wait.
    ''' </summary>
    Friend WaitingFlag As Integer = 0, WaitingInput As Integer = 0, WaitingOutput As Integer = 0, WaitingAux As Integer = 0
    Friend WaitingOn As Boolean
    ''' <summary>
    ''' Program and subroutine tables keyed by number; the "I" children of each element are its
    ''' instructions, and the first of them is the entry point.
    ''' </summary>
    Friend Prgs As New Dictionary(Of Integer, XElement), Subs As New Dictionary(Of Integer, XElement), Sbxs As New Dictionary(Of Integer, XElement)
    Friend Prcs As New Dictionary(Of Integer, XElement), Sbrs As New Dictionary(Of Integer, XElement)
    ''' <summary>
    ''' Cells holds keys 0..64 after construction; handlers that test something write 65 for true
    ''' and 0 for false into cell 0.
    ''' </summary>
    Friend Cells As New Dictionary(Of Integer, Integer), Outputs As New Dictionary(Of Integer, Boolean), Inputs As New Dictionary(Of Integer, Boolean)
    ''' <summary>
    ''' Maps a flag index to the units that receive a copy of this unit's flag whenever it changes
    ''' here.
    ''' </summary>
    Friend Flags As New Dictionary(Of Integer, Boolean), FlagsConfig As New Dictionary(Of Integer, List(Of IPU))
    Friend Timers As New Dictionary(Of Integer, SimTimer)
    Friend DoOneStep As Boolean
    ''' <summary>
    ''' currentExecute is the history node that new records are added under; previousExecutes is the
    ''' stack of its ancestors.
    ''' </summary>
    Friend currentExecute As ExecutedInstruction = Nothing, previousExecutes As New List(Of ExecutedInstruction), PreviousExecuteTime As Double
    ''' <summary>
    ''' Case number chosen by E; the "&gt;" and "_" instructions use it to pick or skip case blocks.
    ''' </summary>
    Friend CaseToExecute As Integer

    ''' <summary>
    ''' Two-element arrays indexed by axis, 0 for X and 1 for Y.
    ''' </summary>
    Friend ArmLocation(1) As Double, StartingArmLocation(1) As Double, Destination(1) As Double, CurrentSpeed As Double
    Friend PreviousAskTime As Double
    ''' <summary>
    ''' -1 until the first X/Y instruction picks an axis.
    ''' </summary>
    Friend MovingAx As Integer = -1
    ''' <summary>
    ''' When this is set, the next J stops the unit and reports "Ready to Edit".
    ''' </summary>
    Friend editRequest As Boolean
    Private mStatus As dralaliaRobotOrLiftoutStatus = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped
    Private mSpeedFactor As Integer = 4
    Private mHistory As New List(Of ExecutedInstruction)
    Private LockObject As Object = New Object()

    ''' <summary>
    ''' Registers the unit in basSimulator.IpuByXelement under its element, so a second unit for the
    ''' same element makes Add throw; it then creates cells, flags, inputs, outputs and
    ''' zero-interval timers for indices 1..64, plus cell 0.
    ''' </summary>
    Sub New(ByVal nodeInfo As clsNodeInfo, x As XElement)
        ni = nodeInfo
        basSimulator.IpuByXelement.Add(x, Me)
        xElement = x
        Robot = x.Name = "Robot"
        Cells.Add(0, 0)
        For i As Integer = 1 To 64
            Cells.Add(i, 0)
            Flags.Add(i, False)
            Inputs.Add(i, False)
            Outputs.Add(i, False)
            Timers.Add(i, New SimTimer(0))
        Next
        ' Speed data must be loaded first because the SpeedFactor setter derives the limits from
        ' mMaxSpeed.
        PopulateRobotSpeedData()
        ' Factor 1 makes the setter halve each axis' maximum speed three times, to one eighth.
        SpeedFactor = 1
    End Sub

    Sub ClearVariables()

    End Sub

    ''' <summary>
    ''' Runs the instruction at xCurrentInstruction once, then moves the pointer or leaves it where
    ''' a handler or a pending wait needs it.
    ''' </summary>
    Friend Sub ExecuteInstruction()
        Dim x As XElement
        x = xCurrentInstruction
        If x Is Nothing Then
            ' With gExec off, a missing instruction breaks into the debugger.
            If Not gExec Then Stop
            Exit Sub
        End If
        ' Under gExec, run-time errors in this routine skip to the next statement instead of being
        ' raised.
        If gExec Then On Error Resume Next Else On Error GoTo 0

        ' The breakpoint test comes before commented lines are skipped, so a breakpoint set on a
        ' commented element still halts.
        If StopLines.Contains(x) AndAlso Not DoOneStep Then
            mStatus = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped
            SendCurrentStatusToSimForm()
            MakeTimeCorrection()
            Exit Sub
        End If
        ' Skips "§" and commented elements, so the pointer lands on a runnable element.
        x = GetFirstExecutableInstruction(x)
        xCurrentInstruction = x

        Dim A As String, ins As String
        Dim MoveToNext As Boolean = True

        ' Example: for "M05-12", ins is "M", and GetArgumentValues sets v1=5 and v2=12.
        A = x.Attribute("A").Value.ToString 'instruction
        ins = Left(A, 1) 'instruction
        GetArgumentValues(A)
        MakeTimeCorrection()
        ' The loop runs once; Exit Do ends the chain at the first handler that returns True. Where
        ' two handlers list the same code, as "'", "(" and ")" are listed by both
        ' WaitingInstruction and TimersSettingAndReadingInstruction, the one earlier in this order
        ' handles it.
        Do
            If MessageInstruction(x, A, ins) Then Exit Do
            MakeTimeCorrection()
            ' Branching, movement and waiting handlers set xCurrentInstruction themselves, so the
            ' automatic advance is turned off for them, as for a timer or aux start that begins a
            ' wait: the wait check steps on when it ends.
            If BranchingInstruction(x, A, ins) Then MoveToNext = False : Exit Do
            MakeTimeCorrection()
            If CellsInstruction(x, A, ins) Then Exit Do
            MakeTimeCorrection()
            If ConfigInstruction(x, A, ins) Then Exit Do
            MakeTimeCorrection()
            If MovementInstruction(x, A, ins) Then MoveToNext = False : Exit Do
            MakeTimeCorrection()
            If ReadingFlagOutputInstruction(x, A, ins) Then Exit Do
            MakeTimeCorrection()
            If ReadingInputsInstruction(x, A, ins) Then Exit Do
            MakeTimeCorrection()
            If WaitingInstruction(x, A, ins) Then MoveToNext = False : Exit Do
            MakeTimeCorrection()
            ' The pointer advances only if no timed wait is pending, so a "," that chose to wait
            ' on its timer keeps the pointer here until CheckWaitingTimer releases it.
            If TimersSettingAndReadingInstruction(x, A, ins) Then MoveToNext = WaitTimer Is Nothing : Exit Do
            MakeTimeCorrection()
            ' f/F sets WaitingAux to v1, so a nonzero v1 holds the pointer; the other activation
            ' codes leave WaitingAux at 0 and the pointer advances.
            If ActivationInstruction(x, A, ins) Then MoveToNext = WaitingAux = 0 : Exit Do
            MakeTimeCorrection()
            If OtherInstruction(x, A, ins) Then Exit Do
            MakeTimeCorrection()
        Loop While False
        ' First throws if x is the last sibling; under gExec that error is skipped.
        If MoveToNext Then xCurrentInstruction = x.ElementsAfterSelf.First
        AddToHistory(x, ins)
        MakeTimeCorrection()
        ' A single step clears its request after one instruction and reports the status to the
        ' form.
        If DoOneStep Then
            DoOneStep = False
            SendCurrentStatusToSimForm()
            MakeTimeCorrection()
        End If
    End Sub

    ''' <summary>
    ''' Walks forward over siblings until the element is not "§" and its Commented attribute is
    ''' missing or "0"; if no such sibling follows, First throws.
    ''' </summary>
    Friend Function GetFirstExecutableInstruction(ByVal x As XElement) As XElement
        Do Until x.Attribute("A").Value <> "§" And (x.Attribute("Commented") Is Nothing OrElse x.Attribute("Commented").Value = "0")
            x = x.ElementsAfterSelf.First
        Loop
        Return x
    End Function

    ''' <summary>
    ''' Argument fields shared by all handlers; v is also used as scratch by several of them.
    ''' </summary>
    Dim v1 As Integer, v2 As Integer, v3 As Integer, v4 As Integer, v As Integer
    ''' <summary>
    ''' Parses arguments only when the length is a multiple of 3. For example, "T03-01-30-05" has
    ''' length 12 and gives v1=3, v2=1, v3=30 and v4=5, while a two-character instruction leaves all
    ''' of them 0. Val returns 0 for text that is not a number.
    ''' </summary>
    Private Sub GetArgumentValues(ByVal A As String)
        v1 = 0 : v2 = 0 : v3 = 0 : v4 = 0 : v = 0
        If A.Length Mod 3 = 0 Then
            v1 = Val(Mid(A, 2, 2))
            If A.Length > 5 Then v2 = Val(Mid(A, 5, 2))
            If A.Length > 8 Then v3 = Val(Mid(A, 8, 2))
            If A.Length > 11 Then v4 = Val(Mid(A, 11, 2))
        End If
    End Sub

    Private Function BranchingInstruction(ByVal x As XElement, ByVal A As String, ByVal ins As String) As Boolean
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If InStr("JRHKCPsE>_", ins) = 0 Then Return False
        Dim v As Integer
        Dim sv As String
        Dim xx As XElement = Nothing
        Dim dic As Dictionary(Of Integer, XElement) = Nothing
        Select Case ins
            ' Conditional call on cell v1. H is taken when the cell is nonzero and K when it is
            ' zero. For "H05c07" with Cells(5)=3, character 4 is "c", so Subs(7) is entered and x
            ' is pushed on CallStack. An instruction ending in "c00" jumps to the last sibling
            ' without a push. If the branch is not taken, execution falls through to the next
            ' sibling.
            Case "H", "K"
                v = Mid(A, 2, 2)
                Dim yy As Boolean = (Cells(v) = 0)
                If (ins = "H" And Not yy) Or (ins = "K" And yy) Then
                    If Right(A, 3) = "c00" Then
                        xx = x.ElementsAfterSelf.Last
                    Else
                        Select Case Mid(A, 4, 1)
                            Case "c" : dic = Subs
                            Case "P" : dic = Prcs
                            Case "S" : dic = Sbrs
                        End Select
                        xx = dic(v2).Elements("I")(0)
                        CallStack.Insert(0, x)
                    End If
                Else
                    xx = x.ElementsAfterSelf.First
                End If
            ' A case marker: when it matches CaseToExecute, the body after it runs; otherwise
            ' execution skips to the marker's last sibling.
            Case "_"
                If CaseToExecute = v1 Then
                    xx = x.ElementsAfterSelf.First
                Else
                    xx = x.ElementsAfterSelf.Last
                End If
            ' Restarts at the first instruction of program NextProgram and drops all pending
            ' returns; the two-digit number in that instruction's text becomes CurrentProgram.
            Case "J"
                xx = Prgs(NextProgram).Elements("I")(0)
                CallStack.Clear()
                CurrentProgram = Val(Mid(xx.Attribute("A").Value, 2, 2))
                If editRequest Then
                    editRequest = False
                    Status = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped
                    sendMessageToSimForm("Ready to Edit", Me)
                End If
            ' Returns to the element after the most recent call and pops it; with an empty stack,
            ' indexing CallStack(0) throws.
            Case "R"
                xx = CallStack(0).ElementsAfterSelf.First
                CallStack.Remove(CallStack(0))
            ' Unconditional calls into Subs, Prcs or Sbrs by number v1, remembering the caller.
            Case "C", "P", "s"
                Select Case ins
                    Case "C" : dic = Subs
                    Case "P" : dic = Prcs
                    Case "s" : dic = Sbrs
                End Select
                xx = dic(v1).Elements("I")(0)
                CallStack.Insert(0, x)
            ' Enters the Sbxs block numbered by the value of cell v1; a nonzero v2 sets the case
            ' to run, and 0 keeps the previous one.
            Case "E"
                v = Cells(v1)
                xx = Sbxs(v).Elements("I")(0)
                If v2 > 0 Then CaseToExecute = v2
                CallStack.Insert(0, x)
            ' Looks for the marker of the current case inside Sbxs(v1); for example, CaseToExecute
            ' 3 searches for "_03".
            Case ">"
                If CaseToExecute > 0 Then
                    sv = "_" & CaseToExecute.ToString("00")
                    For Each xx In Sbxs(v1).Elements("I")
                        If xx.Attribute("A").Value.ToString = sv Then Exit For
                    Next
                Else
                    xx = x.ElementsAfterSelf.First
                End If
        End Select
        ' Every branching code sets the pointer itself, so ExecuteInstruction does not advance it.
        Me.xCurrentInstruction = xx
        Return True
    End Function

    ''' <summary>
    ''' A "*" instruction looks up the message entry whose X attribute equals v1 as two digits and
    ''' sends the first three characters of the instruction to the logger; a unit without a Messages
    ''' element sends nothing.
    ''' </summary>
    Private Function MessageInstruction(ByVal x As XElement, ByVal A As String, ByVal ins As String) As Boolean
        If ins <> "*" Then Return False
        If gExec Then On Error Resume Next Else On Error GoTo 0
        MessageInstruction = True
        Dim xMessage As XElement, dirElement As XElement = Nothing
        Dim message As String
        xMessage = xElement.Element("Messages")
        If xMessage Is Nothing Then Return True
        For Each dirElement In xMessage.Elements("D")
            If dirElement.Attribute("X").Value = v1.ToString("00") Then Exit For
        Next
        If dirElement IsNot Nothing Then
            message = dirElement.Attribute("D").Value.ToString
            SendInstructionForLogger(Left(A, 3))
        End If
        Return True
    End Function

    Private Function ConfigInstruction(ByVal x As XElement, ByVal A As String, ByVal ins As String) As Boolean
        If gExec Then On Error Resume Next Else On Error GoTo 0
        ' G and "." link flags to units: both arguments 0 clears every link, v2=0 clears the links
        ' of flag v1, and both nonzero link flag v1 to unit v2, counting only liftouts for ".".
        If InStr("{.G", ins) = 0 Then Return False
        Dim Tliftout As Boolean = (ins = ".")
        Select Case ins
            Case "G", "."
                If v1 = 0 And v2 = 0 Then
                    FlagsConfig.Clear()
                ElseIf v1 > 0 Then
                    If v2 = 0 Then
                        If FlagsConfig.ContainsKey(v1) Then FlagsConfig(v1).Clear()
                    Else
                        TryAddingConfig(v1, v2, Tliftout)
                    End If
                ElseIf v1 = 0 And v2 > 0 Then
                    If Not gExec Then Stop
                End If
            Case "{"
                ' "{" only reloads v2 from the last character of the instruction.
                v2 = Val(Right(A, 1))
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Text of the last reported result, such as "|05" or "|L"; ReadingInputsInstruction sends it
    ''' to the logger when it has the form "|##".
    ''' </summary>
    Dim Pipe As String = ""
    Private Function CellsInstruction(ByVal x As XElement, ByVal A As String, ByVal ins As String) As Boolean
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If InStr("M~a:-Dd", ins) = 0 Then Return False
        Dim i As Integer, j As Integer, k As Integer
        Dim de As KeyValuePair(Of XElement, IPU)
        Select Case ins
            ' Moves cell v1 into v2 and clears the source unless either index is 0, so transfers
            ' through cell 0 keep the source. For example, M03-07 sets Cells(7)=Cells(3) and
            ' Cells(3)=0.
            Case "M"
                If v2 <> v1 Then
                    Cells(v2) = Cells(v1)
                    If v1 <> 0 And v2 <> 0 Then Cells(v1) = 0
                End If
            Case "-"
                ' Decrements, but not below 0.
                If Cells(v1) > 0 Then Cells(v1) -= 1
            Case "a"
                ' Stores the literal value v1 into cell v2.
                If v1 <> Cells(v2) Then Cells(v2) = v1
            ' Picks the next program from cell v1: 0 repeats the current program, 65 leaves
            ' NextProgram unchanged, and any other value becomes the next program.
            Case ":"
                v = Cells(v1)
                If v = 0 Then
                    NextProgram = CurrentProgram
                ElseIf v = 65 Then
                    'nop
                Else
                    NextProgram = v
                End If
            ' Shifts the block between v1 and v2 one place toward v2 and empties v1. With v1=2 and
            ' v2=5, cells 5, 4 and 3 take the values of 4, 3 and 2, and then cell 2 becomes 0.
            ' With v1=5 and v2=2, cells 2, 3 and 4 take the values of 3, 4 and 5, and then cell 5
            ' becomes 0.
            Case "~"
                If v1 <> v2 Then
                    If v1 < v2 Then
                        For i = v2 To v1 + 1 Step -1
                            Cells(i) = Cells(i - 1)
                        Next
                    Else
                        For j = v2 To v1 - 1
                            Cells(j) = Cells(j + 1)
                        Next
                    End If
                    Cells(v1) = 0
                End If
            ' d stores the literal v1 into this unit's CodeCell. D stores the value of cell v1:
            ' with v2=0, only a Robot sets its own CodeCell, and with v2>0, the v2-th unit in IPUs
            ' order gets it.
            Case "D", "d"
                If ins = "d" Then
                    CodeCell = v1
                Else
                    v1 = Cells(v1)
                    k = 0
                    If v2 = 0 Then 'then v2 is set to the only IPU
                        For Each de In IPUs
                            If Not Robot Then Exit For
                            k = k + 1
                            CodeCell = v1
                            If v2 <> 0 Then Exit For
                        Next
                    Else
                        IPUs.Values(v2 - 1).CodeCell = v1
                    End If
                End If
                ' Pipe is updated here but not sent; the next matching read in
                ' ReadingInputsInstruction can send it.
                Pipe = "|" & CodeCell.ToString("00")
        End Select
        ' Only ~, M, a and - are forwarded to the logger as full instruction text.
        If InStr("~Ma-", ins) > 0 Then
            SendInstructionForLogger(A)
        End If
        Return True
    End Function

    ''' <summary>
    ''' V reads flag i and g reads output i, and the result goes to cell 0 as 65 or 0. Pipe here is
    ''' a local variable, so the class-level Pipe keeps its earlier value.
    ''' </summary>
    Private Function ReadingFlagOutputInstruction(ByVal x As XElement, ByVal A As String, ByVal ins As String) As Boolean
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If InStr("Vg", ins) = 0 Then Return False
        Dim Pipe As String = "", b As Boolean
        Dim i As Integer = Val(Mid(A, 2, 2))
        Select Case Left(A, 1)
            Case "V" : b = Flags(i)
            Case "g" : b = Outputs(i)
        End Select
        Cells(0) = If(b, 65, 0)
        Pipe = If(b, "|L", "|H")
        Return True
    End Function

    Private Function OtherInstruction(ByVal x As XElement, ByVal A As String, ByVal ins As String) As Boolean
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If InStr("N!§Zz\", ins) = 0 Then Return False
        Dim i As Integer
        Dim ukv As KeyValuePair(Of XElement, IPU)
        Select Case ins
            Case "\"
                Return True
            Case "!"
                ' "!" halts the unit and tells the form.
                Status = dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped
                SendCurrentStatusToSimForm()
            ' Sets NextProgram of the v2-th liftout in IPUs order to v1; z takes the program
            ' number from cell v1. For example, Z05-02 gives the second liftout program 5. Either
            ' value 0 does nothing.
            Case "z", "Z"
                If Left(A, 1) = "z" Then v1 = Cells(v1)
                If v2 > 0 And v1 > 0 Then
                    i = 0
                    For Each ukv In IPUs
                        If Not ukv.Value.Robot Then
                            i += 1
                            If i = v2 Then
                                ukv.Value.NextProgram = v1
                                Exit For
                            End If
                        End If
                    Next
                End If
            Case "N"
                Return True
            Case "§"
                Return True
            Case Else
                Stop
        End Select
        Return True
    End Function

    Private Function ActivationInstruction(ByVal x As XElement, ByVal A As String, ByVal ins As String) As Boolean
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If InStr("QqmFfTtOoBb", ins) = 0 Then Return False
        Select Case ins
            Case "m"
                Return True
            Case "f", "F"
                ' Starts a 10-unit aux timer; the nonzero WaitingAux makes ExecuteInstruction hold
                ' the pointer until CheckWaitingAux finds the timer expired.
                AuxTimer = New SimTimer(10)
                WaitingAux = v1
            Case "T", "t"
                ' The interval is minutes, seconds and tenths, rounded to whole seconds because v
                ' is an Integer. For T03-01-30-05, 60+30+0.5 = 90.5, which rounds to even as 90.
                ' Output 3 is switched on now, and CheckTimedOutputsAndFlags inverts it when the
                ' timer runs out.
                v = 60 * v2 + v3 + v4 / 10.0
                Outputs(v1) = (ins = "T")
                If TimedOutputs.ContainsKey(v1) Then TimedOutputs.Remove(v1)
                TimedOutputs.Add(v1, New SimTimer(v))
            Case "o", "O"
                ' A direct switch also cancels any pending timed inversion of that output.
                Outputs(v1) = (ins = "O")
                If TimedOutputs.ContainsKey(v1) Then TimedOutputs.Remove(v1)
            Case "Q", "q"
                v = 60 * v2 + v3 + v4 / 10.0
                ' Same scheme as T/t for flags, and the new value is copied to the linked units.
                Flags(v1) = (ins = "Q")
                If TimedFlags.ContainsKey(v1) Then TimedFlags.Remove(v1)
                TimedFlags.Add(v1, New SimTimer(v))
                UpdateConfigFlag(v1)
            Case "B", "b"
                ' Direct flag set, copied to the linked units; a pending timed inversion of this
                ' flag is left in place.
                Flags(v1) = (ins = "B")
                UpdateConfigFlag(v1)
        End Select
        Return True
    End Function

    Private Function MovementInstruction(ByVal x As XElement, ByVal A As String, ByVal ins As String) As Boolean
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If InStr("XYSv]", ins) = 0 Then Return False
        Dim c As Coordinate, WaitExit As Boolean = False
        Select Case ins
            Case "]"
                ' Dwell scaled by speed factor: factor 4 gives 5 and factor 1 gives CInt(1.25),
                ' which is 1.
                WaitTimer = New SimTimer(CInt(5 * SpeedFactor / 4))
            Case "X", "Y"
                ' Looks up this node's coordinate by the full instruction text. If the node has no
                ' coordinates, nothing starts and the pointer stays, so the same instruction runs
                ' again on the next call.
                If Coordinates.ContainsKey(ni) Then
                    c = Coordinates(ni)(A)
                    MovingAx = If(ins = "X", 0, 1)
                    ' A move to where the axis is already headed completes at once; otherwise the
                    ' move is recorded, and the large MoveTimer only serves as a clock for
                    ' CalculateCurrentPosition.
                    If Destination(MovingAx) = c.Location Then
                        WaitExit = True
                    Else
                        Destination(MovingAx) = c.Location
                        MoveTimer = New SimTimer(100000)
                        PreviousAskTime = 0
                        CurrMove = New Moves
                        CurrMove.Instruction = A
                        CurrMove.Ax = MovingAx
                        CurrMove.Destination = c.Location
                        CurrMove.SpeedFactor = mSpeedFactor
                        CurrMove.ArmStartLocation = ArmLocation(MovingAx)
                        Movements.Add(CurrMove)
                    End If
                End If
            Case "S"
                ' A robot changes speed factor and continues at once; a liftout reads three-digit
                ' fields and waits 5.
                If Robot Then
                    SpeedFactor = v1
                Else
                    v1 = Val(Mid(A, 2, 3))
                    v2 = Val(Right(A, 3))
                    WaitTimer = New SimTimer(5)
                End If
                WaitExit = Robot
            Case "v"
                v1 = Val(Mid(A, 2, 3))
                v2 = Val(Right(A, 2))
                ' A fixed wait of 60.
                WaitTimer = New SimTimer(60)
        End Select
        ' Steps from xCurrentInstruction because ExecuteInstruction does not advance after a
        ' movement instruction.
        If WaitExit Then xCurrentInstruction = xCurrentInstruction.ElementsAfterSelf.First
        Return True
    End Function

    Private Function WaitingInstruction(ByVal x As XElement, ByVal A As String, ByVal ins As String) As Boolean
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If InStr("WwAIiUu'()", ins) = 0 Then Return False
        Dim WaitExit As Boolean = False
        Select Case ins
            Case "'"
                ' Minutes and seconds: '02-30 waits 150.
                WaitTimer = New SimTimer(60 * v1 + v2)
            Case "(", ")"
                ' Waits for output v1 to reach the state given by the code; if it is already in
                ' that state, execution steps on at once. I/i and U/u do the same for inputs and
                ' flags.
                WaitingOn = (ins = "(")
                If Outputs(v1) <> WaitingOn Then
                    WaitingOutput = v1
                Else
                    WaitExit = True
                End If
            Case "I", "i"
                WaitingOn = (ins = "I")
                If Inputs(v1) <> WaitingOn Then
                    WaitingInput = v1
                Else
                    WaitExit = True
                End If
            Case "U", "u"
                WaitingOn = (ins = "U")
                If Flags(v1) <> WaitingOn Then
                    WaitingFlag = v1
                Else
                    WaitExit = True
                End If
            Case "W", "w"
                ' Waits on user timer v1; a timer removed by "," is Nothing, so execution steps on
                ' at once.
                WaitTimer = Timers(v1)
                WaitExit = WaitTimer Is Nothing
            Case "A"
                ' Steps on unless an aux wait is still running.
                WaitExit = Not CheckWaitingAux()

        End Select
        If WaitExit Then xCurrentInstruction = xCurrentInstruction.ElementsAfterSelf.First
        Return True
    End Function

    ''' <summary>
    ''' Result of the last "e" test.
    ''' </summary>
    Dim r As Boolean
    Private Function TimersSettingAndReadingInstruction(ByVal x As XElement, ByVal A As String, ByVal ins As String) As Boolean
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If InStr("ec,'()", ins) = 0 Then Return False
        Dim t As SimTimer
        Select Case ins
            Case ","
                ' Threshold 60*v2+v3: a timer with less time left than this is dropped (set to
                ' Nothing), otherwise the unit waits on it.
                If Timers(v1).Remains < 60 * v2 + v3 Then
                    Timers(v1) = Nothing
                Else
                    WaitTimer = Timers(v1)
                End If
            Case "c"
                ' Starts user timer v1 with 60*v2+v3.
                Timers(v1) = New SimTimer(60 * v2 + v3)
            Case "e"
                ' Tests whether timer v1 has at most the threshold left, counting a dropped timer
                ' as reached, and stores 65 or 0 in cell 0 and "|L" or "|H" in Pipe.
                t = Timers(v1)
                v = 0
                If t Is Nothing Then
                    r = True
                Else
                    r = (t.Remains <= 60 * v2 + v3)
                End If
                Pipe = If(r, "|L", "|H")
                If r Then v = 65
                Cells(0) = v
        End Select
        Return True
    End Function

    Private Function ReadingInputsInstruction(ByVal x As XElement, ByVal A As String, ByVal ins As String) As Boolean
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If InStr("lL@", ins) = 0 Then Return False
        Dim i As Integer, j As Integer
        Select Case ins
            Case "l", "L", "@"
                v = 0
                ' A single input reads as CInt(True) = -1 when on; L and l below turn -1 into 65.
                If v1 = v2 And v1 <> 0 Then
                    v = CInt(Inputs(v1))
                Else
                    If v1 <> 0 And v2 <> 0 Then
                        ' Inputs 1..6 form a binary number with input i as bit i-1. For example,
                        ' l01-03 with inputs 1 and 3 on gives 1+4 = 5 and Pipe "|05". A zero
                        ' result reports "|64" for "@" and "|00" otherwise.
                        If v1 < 7 And v2 < 7 Then
                            v = 0
                            For i = v1 To v2
                                v += Math.Abs(CInt(Inputs(i))) * 2 ^ (i - 1)
                            Next
                            If v1 = v2 Then
                                Pipe = If(v > 0, "|Lo", "|Hi")
                            Else
                                If v > 0 Then
                                    Pipe = "|" & v.ToString("00")
                                Else
                                    Pipe = If(ins = "@", "|64", "|00")
                                End If
                            End If
                        Else
                            ' If either index is 7 or more, only input v1 is read, as 0 or 1.
                            v = Math.Abs(CInt(Inputs(v1)))
                            Pipe = If(v > 0, "|L", "|H")
                        End If
                    Else
                        If v1 = 0 And v2 = 0 Then
                            If ins = "l" Then
                                ' With no arguments, l reports CodeCell when it is set, otherwise
                                ' NextProgram, and "@" reads CurrentProgram.
                                v = If(CodeCell = 0, NextProgram, CodeCell)
                                Pipe = "|" & v.ToString("00")
                            ElseIf ins = "@" Then
                                v = CurrentProgram
                            ElseIf ins = "L" Then
                            End If
                        End If
                    End If
                End If

                If ins = "L" Then
                    If v = -1 Then v = 65
                    ' L puts its value in cell 0 only when both arguments are nonzero, then shifts
                    ' cells 0..64 up by one; cell 65 is added to the dictionary on first use, and
                    ' cell 0 keeps its value.
                    If v1 <> 0 And v2 <> 0 Then Cells(0) = v
                    For j = 65 To 1 Step -1
                        Cells(j) = Cells(j - 1)
                    Next
                ElseIf ins = "l" Then
                    If v = -1 Then v = 65
                    Cells(0) = v
                ElseIf ins = "@" Then

                    If v1 = 0 And v2 = 0 Then
                        ' "@" sets the next program: with no arguments it repeats the current one,
                        ' otherwise it uses the value read, with 0 mapped to 64.
                        NextProgram = CurrentProgram
                    Else
                        If v = 0 Then NextProgram = 64 Else NextProgram = v
                    End If
                    Cells(0) = v
                End If

                ' Sets the report for L and "@"; on l paths that do not assign Pipe, the value
                ' left by an earlier instruction is what gets tested and sent.
                If ins <> "l" Then Pipe = "|" & v.ToString("00")
            Case "§"
            Case Else
                If Not gExec Then Stop
        End Select
        ' "l00-00" is forwarded as full text, and Pipe goes out only when it is "|" plus two
        ' digits.
        If A = "l00-00" Then SendInstructionForLogger(A)
        If Pipe Like "|##" Then SendInstructionForLogger(Pipe)
        Return True
    End Function

    Private Sub SendInstructionForLogger(ByVal x As XElement)
        SendInstructionForLogger(x.Attribute("A").Value.ToString)
    End Sub

    ''' <summary>
    ''' Frames the text between a leading character code 2 and a carriage return, encodes it with
    ''' enc, and queues a packet for this node's bus address stamped with gNow.
    ''' </summary>
    Private Sub SendInstructionForLogger(ByVal A As String)
        Dim bb As Byte()
        A = ChrW(2) & A & vbCr
        bb = enc.GetBytes(A)
        Dim p As New clsPacket(ni.DralaliaBusAddress, bb, gNow, 0, 0)
        simPoller.AddMessage(p)
    End Sub

    ''' <summary>
    ''' Raw bytes are queued with no framing added.
    ''' </summary>
    Private Sub SendEscapeMessageForLogger(ByVal bb() As Byte)
        Dim p As New clsPacket(ni.DralaliaBusAddress, bb, gNow, 0, 0)
        simPoller.AddMessage(p)
    End Sub

    Friend Property Status As dralaliaRobotOrLiftoutStatus
        Get
            Return mStatus
        End Get
        Set(ByVal value As dralaliaRobotOrLiftoutStatus)
            Try
                mStatus = value
                Select Case mStatus
                    Case dralaliaRobotOrLiftoutStatus.dralalia_1_Running
                        SendEscapeMessageForLogger(New Byte() {CByte(27), &H47, CByte(82), CByte(&HD)})
                    Case dralaliaRobotOrLiftoutStatus.dralalia_3_Stepping
                        SendEscapeMessageForLogger(New Byte() {CByte(27), &H47, CByte(115), CByte(&HD)})
                        Me.DoOneStep = True
                    Case dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped
                        SendEscapeMessageForLogger(New Byte() {CByte(27), &H47, CByte(&H21), CByte(&HD)})
                End Select
            Catch ex As Exception
            End Try
            MakeTimeCorrection()
        End Set
    End Property

    ''' <summary>
    ''' Writes the flag directly, without copying it to the linked units as B/b do.
    ''' </summary>
    Friend Function SetFlag(ByVal index As Integer, ByVal v As Boolean) As Boolean
        Try
            Flags(index) = v
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Picks the target unit by position in IPUs; for a liftout link, only non-robot units are
    ''' counted. The flag key is the field v1, which ConfigInstruction also passes as flagIndex. A
    ''' new link immediately copies the current flag value to the target, and a duplicate link is
    ''' ignored.
    ''' </summary>
    Private Sub TryAddingConfig(ByVal flagIndex As Integer, ByVal ipuIndex As Integer, ByVal tLiftout As Boolean)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim IPUU As IPU = IPUs.Values(ipuIndex - 1)
        If tLiftout Then
            Dim i As Integer = 0
            IPUU = Nothing
            For Each IPUU In IPUs.Values
                If Not IPUU.Robot Then
                    i += 1
                    If i = ipuIndex Then Exit For
                End If
            Next
        End If
        If IPUU IsNot Nothing Then
            If Not FlagsConfig.ContainsKey(v1) Then FlagsConfig.Add(v1, New List(Of IPU))
            If Not FlagsConfig(v1).Contains(IPUU) Then
                FlagsConfig(v1).Add(IPUU)
                IPUU.UpdateFlagValueAtNewConfig(v1, Flags(v1))
            End If
        End If
    End Sub

    Public Sub UpdateFlagValueAtNewConfig(ByVal flagIndex As Integer, ByVal value As Boolean)
        Flags(flagIndex) = value
    End Sub

    ''' <summary>
    ''' Copies this unit's flag into each linked unit's Flags directly, so the copy does not spread
    ''' further from those units.
    ''' </summary>
    Public Sub UpdateConfigFlag(ByVal flagIndex As Integer)
        If FlagsConfig.ContainsKey(flagIndex) Then
            For Each u As IPU In FlagsConfig(flagIndex)
                u.Flags(flagIndex) = Flags(flagIndex)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Collects expired keys first and removes them after the loop, because removing from a
    ''' Dictionary while enumerating its Keys throws. Values are inverted, not set, so an output
    ''' switched on by T turns off when its time runs out.
    ''' </summary>
    Friend Sub CheckTimedOutputsAndFlags()
        Dim ListOfKeys As New List(Of Integer)
        For Each k As Integer In TimedOutputs.Keys
            If TimedOutputs(k).Remains <= 0 Then
                Outputs(k) = Not Outputs(k)
                ListOfKeys.Add(k)
            End If
        Next
        For Each k As Integer In ListOfKeys
            TimedOutputs.Remove(k)
        Next
        ListOfKeys.Clear()
        For Each k As Integer In TimedFlags.Keys
            If TimedFlags(k).Remains <= 0 Then
                Flags(k) = Not Flags(k)
                UpdateConfigFlag(k)
                ListOfKeys.Add(k)
            End If
        Next
        For Each k As Integer In ListOfKeys
            TimedFlags.Remove(k)
        Next
        MakeTimeCorrection()
    End Sub

    ''' <summary>
    ''' Each step below 4 halves both axes' maximum speed: 3 gives one half, 2 one quarter, 1 one
    ''' eighth, and 4 or more gives full speed.
    ''' </summary>
    Friend Property SpeedFactor As Integer
        Get
            Return mSpeedFactor
        End Get
        Set(ByVal value As Integer)
            mSpeedFactor = value
            For x As Integer = 0 To 1
                mMaxSpeedByFactor(x) = mMaxSpeed(x)
                If mSpeedFactor < 4 Then
                    For i As Integer = 3 To mSpeedFactor Step -1
                        mMaxSpeedByFactor(x) /= 2
                    Next
                End If
            Next
        End Set
    End Property
    Dim mMaxSpeedByFactor(1) As Double
    Dim mCurSpeed(1) As Double, mMaxSpeed(1) As Double, mAccConst(1) As Double, mBraking(1) As Double, mRoundOff(1) As Double, mAccMoveTime(1) As Double
    Dim mMovementStarted As Double
    ''' <summary>
    ''' Reads the entry in speedData whose Type matches this unit's "T" attribute and converts
    ''' speeds from per-minute to per-second with a factor of 1000: 60 m/min becomes 1000 per
    ''' second. Without a match every value stays 0, and an exception shows a message box.
    ''' </summary>
    Private Sub PopulateRobotSpeedData()
        Dim xy As XElement
        Try
            Dim RobotType As String = GetAttribute(xElement, "T")
            For Each xy In speedData.Descendants("Robot")
                Dim xType As XElement = xy.Element("Type")
                If xType.Value = RobotType Then
                    mMaxSpeed(0) = Val(xy.Element("SpeedX_m_min").Value) * 1000.0 / 60.0
                    mAccConst(0) = Val(xy.Element("AccX_s").Value)
                    mBraking(0) = Val(xy.Element("BrakingX_mm").Value)
                    mRoundOff(0) = Val(xy.Element("RoundoffX_mm").Value)
                    mMaxSpeed(1) = Val(xy.Element("SpeedY_m_min").Value) * 1000.0 / 60.0
                    mAccConst(1) = Val(xy.Element("AccY_s").Value)
                    mBraking(1) = Val(xy.Element("BrakingY_mm").Value)
                    mRoundOff(1) = Val(xy.Element("RoundoffY_mm").Value)
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox("Could not populate speed data" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Advances the moving axis using the time since the previous call. Speed ramps from its last
    ''' value toward the maximum with time constant mAccConst and is capped by a braking speed
    ''' proportional to the remaining distance. With max 1000, mBraking 200 and 50 left, the cap is
    ''' 1000*50/200 = 250.
    ''' </summary>
    Friend Sub CalculateCurrentPosition()
        If MoveTimer Is Nothing Then Exit Sub
        Dim timeSinceMovementBegan As Double = MoveTimer.ElapsedSeconds
        Dim x As Integer = MovingAx 'X=0, Y=1
        Dim mSign As Integer = Math.Sign(Destination(x) - StartingArmLocation(x))
        Dim maxSpeed As Double = mMaxSpeedByFactor(x)
        Dim rampSpeed As Double = Math.Abs(mCurSpeed(x))
        rampSpeed += (maxSpeed - rampSpeed) * (1 - (Math.Exp(-timeSinceMovementBegan / mAccConst(x))))
        Dim diff As Double = Destination(x) - ArmLocation(x)
        Dim brakingSpeed As Double = (maxSpeed * Math.Abs(diff)) / mBraking(x)
        If brakingSpeed < rampSpeed Then rampSpeed = brakingSpeed
        mCurSpeed(x) = rampSpeed * mSign
        ArmLocation(x) += mCurSpeed(x) * (timeSinceMovementBegan - PreviousAskTime)

        diff = Destination(x) - ArmLocation(x)
        ' Samples are kept only when AccFactor exceeds 1000; Extreme marks a gap of more than 5
        ' between calls.
        If AccFactor > 1000 Then CurrMove.Iterations.Add(New MoveDebug(timeSinceMovementBegan, diff, mCurSpeed(x)))
        CurrMove.Extreme = (timeSinceMovementBegan - PreviousAskTime > 5)

        ' Arrival is within mRoundOff of the target, or a sign change of the remaining distance
        ' after an overshoot; the axis then snaps to its destination, stops, and the pointer steps
        ' on.
        If (Math.Abs(diff) <= mRoundOff(x)) OrElse (mSign <> Math.Sign(diff)) Then
            CurrMove.Finished = timeSinceMovementBegan
            CurrMove = Nothing
            ArmLocation(x) = Destination(x)
            StartingArmLocation(x) = Destination(x)
            PreviousAskTime = 0
            mCurSpeed(x) = 0
            MoveTimer = Nothing
            xCurrentInstruction = xCurrentInstruction.ElementsAfterSelf.First
        End If
        ' Runs after the arrival reset as well; the next X/Y move sets PreviousAskTime back to 0.
        PreviousAskTime = timeSinceMovementBegan
        MakeTimeCorrection()
    End Sub

    ''' <summary>
    ''' Calls Reinitialize on the move, timed-output, timed-flag, user and wait timers that are in
    ''' use.
    ''' </summary>
    Friend Sub ReinitializeTimers()
        If MoveTimer IsNot Nothing Then MoveTimer.Reinitialize()
        For Each t As SimTimer In TimedFlags.Values
            t.Reinitialize()
        Next
        For Each t As SimTimer In TimedOutputs.Values
            t.Reinitialize()
        Next
        For Each t As SimTimer In Timers.Values
            ' Timers with interval 0 are the unset ones created in the constructor, and they are
            ' left alone, as are the ones a threshold dropped.
            If t IsNot Nothing AndAlso t.Interval > 0 Then t.Reinitialize()
        Next
        If WaitTimer IsNot Nothing Then WaitTimer.Reinitialize()
    End Sub

    ''' <summary>
    ''' A unit that is neither running nor single-stepping counts as waiting. Otherwise each check
    ''' runs in turn, and a check whose condition is met clears its wait and advances the pointer
    ''' before the next check runs; False means no wait holds.
    ''' </summary>
    Friend Function isWaiting() As Boolean
        isWaiting = True
        If Not (Status = dralaliaRobotOrLiftoutStatus.dralalia_1_Running OrElse DoOneStep) Then Exit Function
        If CheckWaitingInput() Then Exit Function
        If CheckWaitingOutput() Then Exit Function
        If CheckWaitingFlag() Then Exit Function
        If CheckWaitingTimer() Then Exit Function
        If CheckWaitingAux() Then Exit Function
        isWaiting = False
        Exit Function
    End Function

    ''' <summary>
    ''' When the wait ends, it counts the exit, logs exits more than 3 seconds late, clears
    ''' WaitTimer and steps on, ignoring an error when no sibling follows.
    ''' </summary>
    Private Function CheckWaitingTimer() As Boolean
        Dim c As Double
        Dim t1 As SimTimer = WaitTimer
        CheckWaitingTimer = False
        If t1 IsNot Nothing Then
            If t1.Remains > 0 Then
                CheckWaitingTimer = True
            Else
                c = -t1.Remains
                WaitExits += 1
                If c > 3 Then
                    SimulationLog.AppendLine(vbTab & ni.Node.Text & " Wait exit was " & Math.Round(Math.Abs(c)) & " seconds too late! (interval=" & t1.Interval & ") at seconds=" & Math.Round(AccFactor * RunSW.Elapsed.TotalSeconds))

                    WaitExits3Seconds += 1
                End If
                WaitTimer = Nothing
                Try
                    xCurrentInstruction = xCurrentInstruction.ElementsAfterSelf.First
                Catch ex As Exception
                End Try
            End If
        End If
        MakeTimeCorrection()
    End Function

    Private Function CheckWaitingInput() As Boolean
        CheckWaitingInput = False
        If WaitingInput > 0 Then
            ' The wait holds while the input differs from WaitingOn.
            If (Inputs(WaitingInput) And Not WaitingOn) OrElse (Not Inputs(WaitingInput) And WaitingOn) Then
                CheckWaitingInput = True
            Else
                WaitingInput = 0
                xCurrentInstruction = xCurrentInstruction.ElementsAfterSelf.First
            End If
        End If
        MakeTimeCorrection()
    End Function
    Private Function CheckWaitingFlag() As Boolean
        CheckWaitingFlag = False
        Dim index As Integer
        index = WaitingFlag
        If index <= 0 Then Exit Function
        ' Applies an expired timed inversion of this flag here, copied to the linked units, so the
        ' wait sees it before the next CheckTimedOutputsAndFlags sweep.
        If TimedFlags.ContainsKey(index) Then
            Dim flagTimer As SimTimer = TimedFlags(index)
            Dim c As Double = flagTimer.Remains
            If c <= 0 Then
                Flags(index) = Not Flags(index)
                TimedFlags.Remove(index)
                UpdateConfigFlag(index)
                If c > 3 Then
                    SimulationLog.AppendLine(vbTab & ni.Node.Text & " Timed flag was changed " & Math.Round(Math.Abs(c)) & " seconds too late! (interval=" & flagTimer.Interval & ") at seconds=" & Math.Round(AccFactor * RunSW.Elapsed.TotalSeconds))
                End If
            End If
        End If
        If (Flags(index) And Not WaitingOn) OrElse (Not Flags(index) And WaitingOn) Then
            CheckWaitingFlag = True
        Else
            WaitingFlag = 0
            xCurrentInstruction = xCurrentInstruction.ElementsAfterSelf.First
        End If
        MakeTimeCorrection()
    End Function

    Private Function CheckWaitingOutput() As Boolean
        CheckWaitingOutput = False
        Dim i As Integer
        i = WaitingOutput
        If i <= 0 Then Exit Function
        ' Applies an expired timed inversion of the output before testing it, as the flag check
        ' does.
        If TimedOutputs.ContainsKey(i) AndAlso TimedOutputs(i).Remains <= 0 Then
            Outputs(i) = Not Outputs(i)
            TimedOutputs.Remove(i)
        End If
        If (Outputs(i) And Not WaitingOn) OrElse (Not Outputs(i) And WaitingOn) Then
            CheckWaitingOutput = True
        Else
            WaitingOutput = 0
            xCurrentInstruction = xCurrentInstruction.ElementsAfterSelf.First
        End If
        MakeTimeCorrection()
    End Function
    Private Function CheckWaitingAux() As Boolean
        Dim re As Integer
        CheckWaitingAux = False
        re = WaitingAux
        ' The wait holds while AuxTimer has time left; when it expires, the aux wait is cleared
        ' and the pointer steps on.
        If re <= 0 Then Exit Function
        Dim t As SimTimer = AuxTimer
        If t IsNot Nothing Then
            If t.Remains > 0 Then
                CheckWaitingAux = True
            Else
                AuxTimer = Nothing
                WaitingAux = 0
                xCurrentInstruction = xCurrentInstruction.ElementsAfterSelf.First
            End If
        End If
        MakeTimeCorrection()
    End Function

    ''' <summary>
    ''' Hands the collected history to the caller and starts a new, empty tree.
    ''' </summary>
    Friend Function History() As List(Of ExecutedInstruction)
        Dim h As List(Of ExecutedInstruction) = mHistory
        mHistory = New List(Of ExecutedInstruction)
        currentExecute = Nothing
        previousExecutes = New List(Of ExecutedInstruction)
        Return h
    End Function

    ''' <summary>
    ''' Recording starts at a "#" instruction, and before one everything is ignored. Each record
    ''' carries the time since the previous record, scaled by AccFactor. "#" starts a new root,
    ''' keeping at most SaveCycles roots. The codes "&lt;=&gt;?" descend into the last child of the
    ''' current node, so they and later records nest under it. R climbs back one level, and J ends
    ''' the tree.
    ''' </summary>
    Friend Sub AddToHistory(ByVal x As XElement, ByVal ins As String)
        If ins <> "#" And currentExecute Is Nothing Then Exit Sub
        Dim previousRunTime As Double = RunSW.Elapsed.TotalSeconds - PreviousExecuteTime
        PreviousExecuteTime = RunSW.Elapsed.TotalSeconds
        Dim ee As New ExecutedInstruction(x, previousRunTime * AccFactor)

        If InStr("#<=>?", ins) > 0 Then
            If ins = "#" Then
                currentExecute = ee
            Else
                previousExecutes.Add(currentExecute)
                currentExecute = currentExecute.Children(currentExecute.Children.Count - 1)
            End If
        End If
        If ins = "#" Then
            mHistory.Add(ee)
            While mHistory.Count > SaveCycles
                mHistory.Remove(mHistory(0))
            End While
        Else
            currentExecute.Children.Add(ee)
        End If
        If ins = "R" Then
            If previousExecutes.Count > 0 Then
                currentExecute = previousExecutes(previousExecutes.Count - 1)
                previousExecutes.Remove(currentExecute)
            Else
                If Not gExec Then Stop
            End If
        ElseIf ins = "J" Then
            currentExecute = Nothing
            previousExecutes.Clear()
        End If
    End Sub

    Friend Function FindFirstXelement(ByVal Name As String, ByVal AttName As String, ByVal Attribute As String) As XElement
        Return FindFirstXelement(xElement, Name, AttName, Attribute)
    End Function

    ''' <summary>
    ''' Returns the first descendant named Name whose AttName attribute equals the given text; a
    ''' descendant without that attribute makes .Value throw.
    ''' </summary>
    Friend Function FindFirstXelement(ByVal xp As XElement, ByVal Name As String, ByVal AttName As String, ByVal Attribute As String) As XElement
        Dim q As IEnumerable(Of XElement) = From xe In xp.Descendants(Name) Where xe.Attribute(AttName).Value = Attribute Select xe
        Return q(0)
    End Function

    Friend Delegate Sub RaiseMessageOnMainThread(ByVal Type As String, ByVal Value As Object)
    Friend raiseMessage As RaiseMessageOnMainThread
End Class
