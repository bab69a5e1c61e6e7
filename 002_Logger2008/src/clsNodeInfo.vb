' Holds the per-node state behind each tree node of the logger: its bus addressing, live readings
' with a trend, baskets, cell contents and drawing geometry. Helpers convert position-list strings
' such as "1,3-5" to lists and back. They find which position nodes a robot serves or an accessory
' affects through the shared NodesByPosID, NodesByNodeID and SequencesByCode dictionaries and the
' global position string gASSP. Logic-wire keys are built in one four-part shape from either a
' packet or a node. Cell contents use a fixed 66-slot array, and oven cells are read from an
' Ovens.txt file beside the XML document.
Option Explicit On
Option Strict On

Imports System.Xml
Imports System.Xml.Linq
Public Class clsNodeInfo
  Friend Property Text As String = ""
  Friend Property Type As String = "" ' Hardware (Instrument class/Field) Sequence (Robot/Liftout,  Worktray, Position, Module/Instructions) Robot (Robot)
  Friend Property Node As TreeNode ' Pointer to the original node
  Friend XmlElement As XmlElement
  Friend Maintenance As clsMaintenance = Nothing
  ''' <summary>
  ''' The prewarn limits of this node's maintenance; Nothing when it has no maintenance.
  ''' </summary>
  Friend ReadOnly Property Prewarn As Double()
    Get
      If Maintenance Is Nothing Then Return Nothing
      Return Maintenance.Prewarn
    End Get
  End Property
  ''' <summary>
  ''' The last value passed to NextControlCharacter, or -1 when none has been stored since
  ''' construction or ClearCurrentCC.
  ''' </summary>
  Private mCurrentCC As Integer = -1
  Friend ID As UShort
  Friend DralaliaBusAddress As Byte
  Friend DralaliaBusId As UInt16
  Friend DralaliaBusLabel As String = ""
  Friend PositionsString As String = ""
  Friend Decimals As Integer = -1
  Friend Output As Integer
  Friend Format As String = ""
  Friend Digital As Boolean
  Friend LogicWire As Boolean
  Friend LogicWireKey As String = ""
  Friend LogicMax As String = ""
  Friend LogicMin As String = ""

  Friend Loading As Boolean = False
  Friend Unloading As Boolean = False
  Friend PosID As String = ""
  Friend RobotOrLiftoutNumber As Byte
  Friend Baskets As New List(Of Basket)

  Friend ManualReader As Integer = 0

  Friend ObligatoryLabel As Integer = 0

  Friend Unit As String = ""

  Friend MaxValue As Double
  Friend MinValue As Double

  Friend CurrentValue As Double
  Friend CurrentValueDate As Date
  Friend Trend As SByte = 0 ' -1, 0, +1 slope (sign of slope)
  ''' <summary>
  ''' Newest reading at index 0. Slots not yet filled stay 0 and still count in the trend fit.
  ''' </summary>
  Friend LastFiveValues(4) As Double

  Friend Status As basEnums.dralaliaRobotOrLiftoutStatus = basEnums.dralaliaRobotOrLiftoutStatus.dralalia_0_Idle
  Friend AlarmStatus As Byte
  Friend PositionType As String = "" ' Wash, Needle, ..

  Friend Transfer As Boolean
  Friend InstrumentChecked As Boolean
  Friend PreviousParameterMessage As String = ""

  Friend Description As String = ""

#Region "BasicWash"

#Region "Worktray"

  Friend Cells As New List(Of Byte) ' Cells [in a worktray] or solution containers
  Friend Flags As New Dictionary(Of Byte, Flag)

#End Region

#Region "CellContents"

  Friend OvenPositions As Integer
  Friend OvenPositionIndex As Integer

  Friend OvenRobot As Byte
  Friend CellIndex As Integer = -1
  ''' <summary>
  ''' Indices 0 to 65, the same range AddCells gives to CellDescriptions.
  ''' </summary>
  Private mCellContents(65) As Byte
  Friend CellDescriptions As New Dictionary(Of Byte, Cell)

#End Region

#End Region

#Region "ReceiveMoveInfo"

  Friend ReceivedTakesAndPuts As New List(Of String) ' messages sent to a robot when the robot
  ' is at this position as robot moves

#End Region

  Friend LatestValue As Double

  Friend RegisterVisit As Boolean
  Friend WaitForPipe As Boolean
  Friend LatestInstructionNumber As Byte
  Friend FirstInstructionArrived As Boolean

  Friend ListItem As ListViewItem

  Friend MaxBaskets As Byte = 1 ' maximum number of baskets at this position

  Friend PreviousTakePutMessage As New List(Of String)

#Region "Accessory Status"

  Friend AccessoryStatus As Boolean 'T or F
  Friend AccessoryTimedInterval As Double '-1 indicates a toggled status message
  Friend AccessoryTimer As New Diagnostics.Stopwatch
  Friend RobotAtPosition As clsNodeInfo = Nothing
#End Region

#Region "Oven Code"

  Friend AtOvenEnd As Boolean = False

#End Region

#Region "Time Out"

  Friend LastValue As Double = Double.MinValue
  Friend ResponseTimer As New Diagnostics.Stopwatch

#End Region

#Region "Picture - Pane"
  Friend Rectangle As Rectangle
  Friend Depth As Integer
  Friend SlowDown As Integer
  Friend SpaceRight As Integer
  Friend SpaceLeft As Integer
  Friend TankClearance As Integer
  Friend Unhook As Integer


#End Region

  ''' <summary>
  ''' Returned as it stands by ServicedPositions whenever it holds any entries.
  ''' </summary>
  Private mServicedPositions As New Dictionary(Of String, TreeNode)

  ''' <summary>
  ''' Returns one more than the stored value, with 255 wrapping to 0, or b itself when nothing is
  ''' stored. Either way b becomes the stored value. Example: after ClearCurrentCC, b=7 returns 7,
  ''' and a following b=9 returns 8.
  ''' </summary>
  Friend Function NextControlCharacter(ByVal b As Byte) As Byte
    Dim n As Byte = b
    If Me.mCurrentCC > -1 Then
      If (Me.mCurrentCC + 1) > 255 Then
        n = 0
      Else
        n = CByte(Me.mCurrentCC + 1)
      End If
    End If
    Me.mCurrentCC = b
    Return n
  End Function

  ''' <summary>
  ''' Makes the next NextControlCharacter call return its argument unchanged.
  ''' </summary>
  Friend Sub ClearCurrentCC()
    Me.mCurrentCC = -1
  End Sub

  Public Sub New(ByVal n As TreeNode)
    Me.Node = n
  End Sub

  ''' <summary>
  ''' The getter builds "Test" plus the index, so index 3 gives "Test3".
  ''' </summary>
  Default Public Property Test(ByVal ix As Integer) As String
    Get
      Return "Test" & CStr(ix)
    End Get
    Set(ByVal Value As String)
      Dim s As String = Value & CStr(ix)
    End Set
  End Property

  Friend Sub New()

  End Sub

  ''' <summary>
  ''' Keys 0 to 65 are added with Dictionary.Add, so a second call throws ArgumentException for the
  ''' existing keys.
  ''' </summary>
  Friend Sub AddCells()
    For i As Byte = 0 To 65
      Me.CellDescriptions.Add(i, New Cell(i))
    Next
  End Sub

  ''' <summary>
  ''' The index must be 0 to 65. Every write refreshes the frmCells list.
  ''' </summary>
  Public Property CellContents(ByVal index As Int32) As Byte
    Get
      Return Me.mCellContents(index)
    End Get
    Set(ByVal Value As Byte)
      Me.mCellContents(index) = Value
      frmCells.UpdateList()
    End Set
  End Property

  ''' <summary>
  ''' Scans Ovens.txt for lines prefixed CellsOven, IdOven and IdRobot and keeps the latest value of
  ''' each across lines. When the IdOven value equals PosID and both robot and cells are known, it
  ''' sets OvenRobot and Cells and stops reading. Any exception ends the read without a message.
  ''' </summary>
  Friend Sub DefineOvenCells()
    Dim ts As Scripting.TextStream = Nothing

    Try
      Dim sPath As String = fso.GetParentFolderName(basXML.DocPath) & "\Ovens.txt"
      If fso.FileExists(sPath) Then
        ts = fso.OpenTextFile(sPath)
        Dim sLine As String = ""
        Dim sWord As String = ""
        Dim sCells As String = ""
        Dim sOven As String = ""
        Dim sRobot As String = ""
        While Not ts.AtEndOfStream
          sLine = ts.ReadLine.Trim
          If sLine.Length > 0 Then
            sWord = "CellsOven"
            If sLine.StartsWith(sWord) Then sCells = Mid(sLine, Len(sWord) + 1).Trim
            sWord = "IdOven"
            If sLine.StartsWith(sWord) Then sOven = Mid(sLine, Len(sWord) + 1).Trim
            sWord = "IdRobot"
            If sLine.StartsWith(sWord) Then sRobot = Mid(sLine, Len(sWord) + 1).Trim
          End If
          ' Tested after every line, blank ones included, using the values gathered so far. The
          ' three keywords can therefore come in any order before the match completes.
          If Me.PosID = sOven Then
            Me.Cells = New List(Of Byte)
            If sRobot.Length > 0 Then
              If sCells.Length > 0 Then
                Me.OvenRobot = CByte(Val(sRobot))
                ' Splits on single spaces. Empty or non-numeric tokens, such as those from doubled
                ' spaces, are skipped.
                For Each sC As String In Split(sCells, " ")
                  If IsNumeric(sC) Then
                    Me.Cells.Add(CByte(Val(sC)))
                  End If
                Next
                sLine = "Error reading file for:" & vbCrLf & Me.Text & vbCrLf & sPath
                ' A count that differs from MaxBaskets only raises a message box; the cells read
                ' are kept.
                If Me.Cells.Count <> Me.MaxBaskets Then
                  MsgBox(sLine, MsgBoxStyle.Critical)
                End If
                ts.Close()
                Exit While
              End If
            End If
          End If
        End While
        ts.Close()
      End If
    Catch ex As Exception
      If ts IsNot Nothing Then ts.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Each sequence in SequencesByCode loses its *, [, ], ( and ) marks and is split on "-" into one
  ''' segment per robot or liftout. Sequences whose segment count differs from
  ''' RobotAndLiftoutNodesByAddress.Count are ignored. Each character of this robot's segment is a
  ''' position ID looked up in NodesByPosID. Example: "AB-CD" with two robots gives C and D for
  ''' robot 2.
  ''' </summary>
  Friend Function ServicedPositions() As Dictionary(Of String, TreeNode)
    If Me.mServicedPositions.Count > 0 Then Return Me.mServicedPositions

    Dim dSPs As New Dictionary(Of String, TreeNode)
    Dim s As String
    Dim nPosition As TreeNode = Nothing

    For Each sSerPos As String In SequencesByCode.Values
      sSerPos = Replace(sSerPos, "*", "")
      sSerPos = Replace(sSerPos, "[", "")
      sSerPos = Replace(sSerPos, "]", "")
      sSerPos = Replace(sSerPos, "(", "")
      sSerPos = Replace(sSerPos, ")", "")
      Dim oSP() As String = Split(sSerPos, "-")
      Dim iStart As Integer
      Dim iEnd As Integer
      If oSP.Length = RobotAndLiftoutNodesByAddress.Count Then
        ' RobotOrLiftoutNumber is 1-based; 0 would index -1 and throw.
        sSerPos = oSP(Me.RobotOrLiftoutNumber - 1)
        iStart = 1
        iEnd = sSerPos.Length
        For i As Integer = iStart To iEnd
          s = Mid(sSerPos, i, 1)
          ' Item throws KeyNotFoundException for a character with no node.
          nPosition = NodesByPosID(s)
          Dim nI As clsNodeInfo = CType(nPosition.Tag, clsNodeInfo)
          If Not dSPs.ContainsKey(s) Then dSPs.Add(s, nPosition)
        Next
      End If
      ' Reorders the collected positions into gASSP order and drops IDs absent from gASSP. The
      ' reordered set carries on to the next sequence.
      Dim dSPsAll As Dictionary(Of String, TreeNode) = dSPs
      dSPs = New Dictionary(Of String, TreeNode)
      For i1 As Integer = 1 To gASSP.Length
        Dim sKey As String = Mid(gASSP, i1, 1)
        If dSPsAll.ContainsKey(sKey) Then dSPs.Add(sKey, dSPsAll.Item(sKey))
      Next
    Next
    Return dSPs
  End Function

  Friend Sub ClearCells()
    ReDim Me.mCellContents(65)
  End Sub


  ''' <summary>
  ''' Looks up this node's tree node by ID. Only when that node is checked does it return the
  ''' nearest Position ancestor, or, failing that, the Position-type children of the nearest Module
  ''' ancestor, or, failing both, every node in NodesByPosID. An unknown or unchecked node gives an
  ''' empty list.
  ''' </summary>
  Friend Function AccessoryAffectsVisits() As List(Of TreeNode)
    ' When gExec is True, runtime errors in this function are skipped line by line instead of
    ' thrown.
    If gExec Then
      On Error Resume Next
    Else
      On Error GoTo 0
    End If
    Dim N As TreeNode = Nothing
    Dim affectedPs As New List(Of TreeNode)
    If NodesByNodeID.ContainsKey(CInt(Me.ID)) Then
      N = NodesByNodeID.Item(CInt(Me.ID))
    End If

    If N IsNot Nothing Then

      If N.Checked Then

        Dim affectedRobots As New List(Of clsNodeInfo)
        Dim nParent As TreeNode = GetAncestor(N, "Position")
        Dim niR As clsNodeInfo = Nothing
        If nParent Is Nothing Then
          nParent = GetAncestor(N, "Module")
          If nParent Is Nothing Then
            Dim nR As TreeNode
            For Each nR In NodesByPosID.Values
              affectedRobots.Add(CType(nR.Tag, clsNodeInfo))
              affectedPs.Add(nR)
            Next
          Else
            For Each nD As TreeNode In nParent.Nodes
              niR = CType(nD.Tag, clsNodeInfo)
              If niR.Type = "Position" Then
                affectedRobots.Add(niR)
                affectedPs.Add(nD)
              End If
            Next
          End If
        Else
          affectedRobots.Add(CType(nParent.Tag, clsNodeInfo))
          affectedPs.Add(nParent)
        End If
      End If
    End If
    Return affectedPs
  End Function

  ''' <summary>
  ''' Entries in PositionsString are 1-based numbers or "a-b" ranges counted from the
  ''' FirstWorkingPosition character in gASSP. Example: gASSP "ABCDEF" and first working position
  ''' "C" give an offset of 2, so "2-3" maps to D and E. Characters without a node in NodesByPosID
  ''' are skipped.
  ''' </summary>
  Friend Function AffectedPositions() As List(Of TreeNode)

    Dim N As TreeNode
    Dim affectedPs As New List(Of TreeNode)
    Dim s As String
    Dim iFirstWorkingPosition As Integer
    Dim sFirstWorkingPosition As String = basXML.AttributeValue("AutomaticProgram", "FirstWorkingPosition")
    iFirstWorkingPosition = InStr(gASSP, sFirstWorkingPosition) - 1
    For Each s1 As String In Split(Me.PositionsString, ",")
      If s1.Length > 0 Then
        Dim lInt As New List(Of Integer)
        Dim oS1() As String
        If InStr(s1, "-") > 0 Then
          oS1 = Split(s1, "-")

          For i2 As Integer = CInt(Val(oS1(0))) To CInt(Val(oS1(1)))
            lInt.Add(i2)
          Next
        Else
          lInt.Add(CInt(Val(s1)))
        End If
        For Each iI As Integer In lInt
          s = Mid(gASSP, iI + iFirstWorkingPosition, 1)
          If NodesByPosID.ContainsKey(s) Then
            N = NodesByPosID.Item(s)
            If NodesByPosID.ContainsKey(s) Then affectedPs.Add(N)
          End If
        Next
      End If
    Next
    Return affectedPs

  End Function

  ''' <summary>
  ''' Only for single-character position IDs. It drops a trailing "(...)" group but keeps the "(",
  ''' then drops the last character, and compares the new last character with PosID. Example:
  ''' "ABC(D)" becomes "ABC(" and then "ABC", and "ABCD" also becomes "ABC"; both return True at C.
  ''' </summary>
  Friend Function LastTake(ByVal b As Basket) As Boolean
    Dim sSerPos As String = ""
    Dim iOpenBracketPosition As Integer

    If Me.PosID.Length = 1 Then
      If SequencesByCode.ContainsKey(b.Code) Then
        sSerPos = SequencesByCode.Item(b.Code)

        If sSerPos.EndsWith(")") Then
          iOpenBracketPosition = InStrRev(sSerPos, "(")
          If iOpenBracketPosition > 0 Then
            sSerPos = Left(sSerPos, iOpenBracketPosition)
          End If
        End If
        sSerPos = Left(sSerPos, sSerPos.Length - 1)
        If Right(sSerPos, 1) = Me.PosID Then Return True
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' Expands the current list into unique number strings, removes the Removed entries, appends the
  ''' Added ones and compacts the result. With Test True the inputs are replaced by samples.
  ''' "1,3-4,8,12-18,23" minus 15 plus 5 and 24 gives "1,3-5,8,12-14,16-18,23-24".
  ''' </summary>
  Public Function RemakePositionsString(ByVal Removed As String, ByVal Added As String, Optional ByVal Test As Boolean = False) As String
    Dim lInt As New List(Of String)
    Dim [iS] As String
    Dim oPsRemoved() As String
    Dim PsAsIS As String = Me.PositionsString
    If Test Then
      PsAsIS = "1,3- 4,8,12-18, 23"
      Added = "5 , 24"
      Removed = " 15"
    End If

    ' Spaces are stripped so that " 15" matches the "15" produced by range expansion.
    If PsAsIS <> "" Then PsAsIS = Replace(PsAsIS, " ", "")
    If Added <> "" Then Added = Replace(Added, " ", "")
    If Removed <> "" Then Removed = Replace(Removed, " ", "")
    ' When both the current list and Added are empty, the empty string is returned unchanged.
    If PsAsIS.Length > 0 Or Added.Length > 0 Then
      For Each sIn As String In Split(PsAsIS, ",")
        If sIn.Length > 0 Then
          If InStr(sIn, "-") > 0 Then
            oPsRemoved = Split(sIn, "-")
            For i As Integer = CInt(Val(oPsRemoved(0))) To CInt(Val(oPsRemoved(1)))
              [iS] = i.ToString
              If Not lInt.Contains([iS]) Then
                lInt.Add([iS])
              End If
            Next
          Else
            If Not lInt.Contains(sIn) Then
              lInt.Add(sIn)
            End If
          End If
        End If
      Next
      For Each sOut As String In Split(Removed, ",")
        If lInt.Contains(sOut) Then lInt.Remove(sOut)
      Next
      For Each sIn As String In Split(Added, ",")
        If Not lInt.Contains(sIn) Then
          lInt.Add(sIn)
        End If


      Next
      PsAsIS = GetCompactEnumerationString(lInt)
    End If
    Return PsAsIS
  End Function

  ''' <summary>
  ''' Non-numeric entries are dropped before compacting.
  ''' </summary>
  Public Function GetCompactEnumerationString(ByVal LL As List(Of String)) As String
    Dim lI As New List(Of Integer)
    For Each s As String In LL
      If IsNumeric(s) Then lI.Add(CInt(Val(s)))
    Next
    Return GetCompactEnumerationString(lI)
  End Function

  ''' <summary>
  ''' Sorts and removes duplicates by scanning 0 to the largest value, then writes runs of
  ''' consecutive numbers as "first-last" and lone numbers on their own, joined by commas. iI2 holds
  ''' the previous number, and iI1 equals it while a run is open. Example: 1,3,4,5,8 gives
  ''' "1,3-5,8".
  ''' </summary>
  Public Function GetCompactEnumerationString(ByVal LL As List(Of Integer)) As String
    Dim p As String
    Dim iI1 As Integer
    Dim iI2 As Integer
    Dim dI As New Dictionary(Of Integer, Integer)
    Dim ll2 As New List(Of Integer)
    Dim iEnd As Integer
    For Each i As Integer In LL
      If Not dI.ContainsKey(i) Then dI.Add(i, i)
      If i > iEnd Then iEnd = i
    Next

    ' Negative values never appear in the result, and the scan length grows with the largest
    ' value.
    For i As Integer = 0 To iEnd
      If dI.ContainsKey(i) Then
        If Not ll2.Contains(i) Then ll2.Add(i)
      End If
    Next
    p = ""
    Dim iCount As Integer = 0
    For Each i As Integer In ll2
      iCount = iCount + 1
      If Len(p) = 0 Then
        p = i.ToString
        iI1 = -1
      Else
        If i = iI2 + 1 Then
          iI1 = i
        Else
          ' A run that has just ended is closed with its last number before the new number is
          ' appended.
          If iI1 = iI2 Then
            p = p & "-" & iI2.ToString
          End If
          p = p & "," & (i.ToString)
          iI1 = 0
        End If
      End If
      ' A run still open at the last number is closed here.
      If iCount = ll2.Count And iCount > 0 Then
        If i = (iI2 + 1) Then
          p = p & "-" & i.ToString
        End If
      End If
      iI2 = i
    Next
    Return p
  End Function

  ''' <summary>
  ''' Shifts the history, stores v at index 0, and fits a least-squares line with x running from 5
  ''' for the newest value down to 1 for the oldest. Trend takes the sign of the slope. Example: a
  ''' history of 5,4,3,2,1, newest first, gives slope +1 and Trend +1.
  ''' </summary>
  Public Sub NewValue(ByVal v As Double)
    Dim N As Integer
    For i As Integer = 4 To 1 Step -1
      Me.LastFiveValues(i) = Me.LastFiveValues(i - 1)
    Next
    Me.LastFiveValues(0) = v
    N = Me.LastFiveValues.Count

    Dim one, two, three, four, five As Double

    one = 0
    two = 0
    three = 0
    four = 0
    five = 0
    Dim ix As Double = N
    For Each real As Double In Me.LastFiveValues
      one += ix
      two += real
      three += (ix * real)
      four += ix ^ 2
      five += real ^ 2
      ix -= 1
    Next

    Dim denominator As Double = N * four - one ^ 2
    Dim slope As Double
    Dim Intercept As Double

    If (denominator <> 0) AndAlso (N <> 0) Then
      ' Slope of the regression line.
      slope = (N * three - one * two) / denominator

      ' Intercept of the regression line.
      Intercept = (two - slope * one) / N

      Dim R_Squared As Double = (N * three - one * two) / _
          Math.Pow((N * four - one ^ 2), 0.5) / Math.Pow((N * five - two ^ 2), 0.5)
      ' Math.Sign throws when the slope is NaN, for example after a NaN reading. Stop then breaks
      ' only when gExec is False.
      Try
        Me.Trend = CSByte(Math.Sign(slope))
      Catch ex As Exception
        If Not gExec Then Stop
      End Try
    Else
      If denominator = 0 Then
        Me.Trend = 0
      End If
    End If
  End Sub

  ''' <summary>
  ''' Key parts are the bus address, bytes 2 and 3 as a UInt16, byte 4, and 1 for 6-byte packets, 0
  ''' for 9-byte packets, or -1 otherwise. On a little-endian machine byte 2 is the high byte, so
  ''' bytes 1 and 2 give 258.
  ''' </summary>
  Public Shared Function GetLogicWireKey(ByVal m As clsPacket) As String
    Dim i As Integer
    Dim b() As Byte = {m.PacketArray(3), m.PacketArray(2)}
    Dim u As UInt16 = BitConverter.ToUInt16(b, 0)
    i = -1
    If m.PacketArray.Length = 6 Then
      i = 1
    ElseIf m.PacketArray.Length = 9 Then
      i = 0
    End If
    Return CStr(m.Address.ToString & "-" & CStr(u) & "-" & CStr(m.PacketArray(4)) & "-" & CStr(i))
  End Function

  ''' <summary>
  ''' Same shape as the packet key. CInt(True) is -1, so Abs gives 1 for digital nodes, matching a
  ''' 6-byte packet. The key is also stored on the node.
  ''' </summary>
  Public Shared Function GetLogicWireKey(ByVal ni As clsNodeInfo) As String
    Dim s As String = "" & ni.DralaliaBusAddress & "-" & CStr(ni.DralaliaBusId) & "-" & ni.Output & "-" & Math.Abs(CInt(ni.Digital))
    ni.LogicWireKey = s
    Return s
  End Function

  ''' <summary>
  ''' Spaces become underscores before the lookup under the single Liquid element of xTyp. Single
  ''' throws unless there is exactly one such element. Missing colour attributes read as 0, and an
  ''' unknown type yields White.
  ''' </summary>
  Public Shared Function LiquidColor(ByVal type As String) As Color

    type = Replace(type, " ", "_")

    Dim x As XElement = xTyp.Root.Elements("Liquid").Single.Element(type)
    If x Is Nothing AndAlso Not gExec Then Stop

    Dim c As System.Drawing.Color = Color.White
    If Not x Is Nothing Then
      c = Color.FromArgb(CInt(Val(x.@alpha)), CInt(Val(x.@red)), CInt(Val(x.@green)), CInt(Val(x.@blue)))
    End If
    Return c
  End Function

End Class
