' Saves the live baskets to SavedSituation.xml in the program folder and rebuilds them from that
' file at startup. The saved data covers each basket's node, visits with their values, and alarms.
' SaveSituation writes one Basket element per entry in gBaskets, and RestoreSituation reads those
' elements back and adds each basket to the Baskets list of the tree node it was on. Both routines
' use gExec to choose between skipping errors with Resume Next and letting them raise, then log
' the outcome from Err. CheckBasketsCongruentWithCellContents compares the baskets on robots and
' their serviced positions with the robot cell values and writes any mismatches to a report.
' TestPowerSituation queries WMI and prints the results to the debug output.
#Region " Imports "

Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq
Imports System.Management
Imports System.Diagnostics
Imports System.Security.Principal
Imports System.Security.Permissions

Imports Logger2008.clsNodeInfo
Imports Logger2008.Utilities

#End Region ' Imports ===================================================================================================================

#Region " basSavedSituation"


Friend Module basSavedSituation

    '--------------------------------------------------------------------------------------------------------------------------------
    '   TestPowerSituation
    '
    '
    '--------------------------------------------------------------------------------------------------------------------------------
    Public Sub TestPowerSituation()

        ' The WMI query asks Win32_ComputerSystem for PowerSupplyState, and each returned object
        ' is written to the debug output through its ToString.
        Dim searcher As New ManagementObjectSearcher(New ObjectQuery("SELECT PowerSupplyState FROM Win32_ComputerSystem"))
        Dim collection As ManagementObjectCollection = searcher.Get()

        For Each item As ManagementBaseObject In collection
            Debug.Print(item.ToString())
        Next
        ' The collection and the searcher are disposed only after the loop has finished
        ' enumerating the results.
        collection.Dispose()
        searcher.Dispose()

    End Sub


#Region " All Subs that Save the Situation"
    '--------------------------------------------------------------------------------------------------------------------------
    '   SaveSituation
    '
    '   Baskets are exported from their current NodeInfo to an Xml file, saved in the program folder. Having an Xml file in these 
    '      folders makes it possible to restart Logger2008 after a crash and after a hardware setting on which the crash may, or
    '      may not be due, but which  needs to be reset (turned off, and turned on), with interruption of the program.
    '   In that event upon restart the most recent Xml file is detected and used to restore the previous situation.
    '--------------------------------------------------------------------------------------------------------------------------
    Public Sub SaveSituation()

        ' Under gExec a failing step is skipped and execution continues, so the Err.Number test at
        ' the end reports the last error. Otherwise the first error propagates out of the sub
        ' before that test is reached.
        If gExec Then On Error Resume Next Else On Error GoTo 0
        ' When no transmission is ongoing nothing is written or deleted, and only the closing log
        ' line runs.
        If TransMissionOngoing Then

            Dim SaveFileName As String = gAppPath & "\SavedSituation.xml"
            ' With no baskets the old file is removed, so a later RestoreSituation finds no file
            ' and returns False.
            If gBaskets.Count = 0 Then
                If File.Exists(SaveFileName) Then File.Delete(SaveFileName)
                Exit Sub
            End If
            StopAllRobots()

            Dim SituationDocument As New XDocument(
                New XDeclaration("1.0", "utf-8", "yes"), Nothing)
            ' The Saved attribute is read back by RestoreSituation to work out how long the
            ' program was away. A value of 10 characters or fewer is ignored there.
            SituationDocument.Add(<SavedBaskets SessionID=<%= CurrentSession %> Saved=<%= Now %>/>)

            Dim ParamsElement As XElement
            ParamsElement = New XElement("Params")
            SituationDocument.Root.Add(ParamsElement)

            ' RestoreSituation reads Params and GhostCounter with Single(), so exactly one of each
            ' must exist in the file.
            ParamsElement.Add(New XElement("GhostCounter",
                New XAttribute("Value", gGhostCounter)))

            Dim BasketElement As XElement
            For Each b As Basket In gBaskets
                BasketElement = New XElement("Basket")
                SituationDocument.Root.Add(BasketElement)
                With BasketElement
                    ' AtNode and PreviousAtNode are written as empty strings first so that both
                    ' attributes always exist. RestoreSituation calls .Length on them, which needs
                    ' a non-Nothing string.
                    .SetAttributeValue("AtNode", "")
                    .SetAttributeValue("PreviousAtNode", "")
                    .SetAttributeValue("Origin", "")
                    .SetAttributeValue("Origin", b.Origin)
                    ' At most one of the two IDs is filled: AtNode when the basket is on a node,
                    ' otherwise PreviousAtNode if one is set. For example, a basket that has left
                    ' node 12 is written as AtNode="" PreviousAtNode="12".
                    If b.AtNode Is Nothing Then
                        If Not b.PreviousAtNode Is Nothing Then
                            .SetAttributeValue("PreviousAtNode", DirectCast(b.PreviousAtNode.Tag, clsNodeInfo).ID.ToString())
                        End If
                    Else
                        .SetAttributeValue("AtNode", DirectCast(b.AtNode.Tag, clsNodeInfo).ID.ToString())
                    End If
                    .SetAttributeValue("Number", b.Number.ToString())
                    .SetAttributeValue("BasketID", b.BasketID.ToString())
                    .SetAttributeValue("Code", b.Code.ToString())
                    .SetAttributeValue("BarcodeLabel", b.BarcodeLabel.ToString())
                    ' The Boolean is stored as 1 or 0, and the restore treats any nonzero value as
                    ' True.
                    .SetAttributeValue("Remark", IIf(b.Remark, 1, 0).ToString())
                    .SetAttributeValue("AlarmsString", b.AlarmsString)
                    .SetAttributeValue("Created", b.Created.ToString)
                    .SetAttributeValue("Entered", b.Entered.ToString)
                    .SetAttributeValue("Description", b.Description)
                    ' A year of 1 means Exited was never set, so it is written as an empty string.
                    ' The restore then leaves Exited unassigned.
                    .SetAttributeValue("Exited", IIf(b.Exited.Year > 1, b.Exited, "").ToString)
                    ' Decimal commas are turned into points because Val reads only '.' as a
                    ' decimal separator. For example, 2,5 becomes "2.5", which Val reads back as
                    ' 2.5.
                    .SetAttributeValue("OvenPositionIndex", Replace(b.OvenPositionIndex.ToString, ",", "."))
                    ' Obstructing is always written as 0, and RestoreSituation does not read it.
                    .SetAttributeValue("Obstructing", "0")
                End With

                Dim VisitElement As XElement
                Dim VisitValuesCollection As XElement
                Dim VisitValuesString As StringBuilder
                For Each v As Visit In b.Visits
                    VisitElement = New XElement("Visit")
                    BasketElement.Add(VisitElement)
                    With VisitElement
                        ' The visit position is stored as its node ID, which is what the restore
                        ' looks up. Name only copies the tree text and is not read back.
                        .SetAttributeValue("Position", DirectCast(v.Position.Tag, clsNodeInfo).ID.ToString())
                        .SetAttributeValue("Name", v.Position.Text)
                        .SetAttributeValue("Entered", v.Entered.ToString())
                        .SetAttributeValue("Exited", IIf(v.Exited.Year > 1, v.Exited, "").ToString())
                        ' Each key of VisitValues becomes its own VisitValues element. For
                        ' example, key 3 holding 1.5 and 2 is written as Index="3" Values="1.5 2".
                        For Each Key As Integer In v.VisitValues.Keys
                            VisitValuesCollection = New XElement("VisitValues")
                            VisitValuesCollection.Add(New XAttribute("Index", Key))
                            VisitElement.Add(VisitValuesCollection)
                            VisitValuesString = New System.Text.StringBuilder
                            For Each Value As Double In v.VisitValues(Key)
                                ' Each value is preceded by a space, and the leading space is
                                ' removed by Trim when the attribute is set.
                                VisitValuesString.Append(" " & Replace(Value.ToString(), ",", "."))
                            Next

                            VisitValuesCollection.SetAttributeValue("Values", VisitValuesString.ToString.Trim)
                        Next
                    End With
                Next

                Dim myAlarmElement As XElement
                For Each a As Alarm In b.Alarms
                    myAlarmElement = New XElement("Alarm")
                    BasketElement.Add(myAlarmElement)
                    With myAlarmElement
                        .SetAttributeValue("AlarmStatus", a.AlarmStatus.ToString())
                        .SetAttributeValue("Cause", a.Cause)
                        .SetAttributeValue("NodeID", a.NodeID.ToString())
                        .SetAttributeValue("Triggered", a.Triggered.ToString())
                    End With
                Next
            Next

            ' Oven elements are written only when gExec is False. RestoreSituation reads Basket
            ' elements only, so these records are not used to rebuild anything.
            If gExec = False Then
                For Each NodeID As String In PublicDictionariesListsObjects.NodeInfosByPosID.Keys
                    Dim myNodeInfo As clsNodeInfo = PublicDictionariesListsObjects.NodeInfosByPosID(NodeID)
                    If myNodeInfo.PositionType = "Oven" Then
                        Dim OvenElement As XElement = New XElement("Oven")
                        SituationDocument.Root.Add(OvenElement)

                        ' Each oven records how many baskets it holds and their IDs separated by
                        ' spaces.
                        OvenElement.SetAttributeValue("Baskets", myNodeInfo.Baskets.Count.ToString())
                        OvenElement.SetAttributeValue("PosID", NodeID)
                        Dim BasketsID As New System.Text.StringBuilder()
                        For Each myBasket As Basket In myNodeInfo.Baskets
                            BasketsID.Append(myBasket.BasketID & " ")
                        Next
                        OvenElement.SetAttributeValue("BasketsID", BasketsID.ToString.Trim())
                    End If
                Next
            End If

            ' Save overwrites any earlier SavedSituation.xml with the new snapshot.
            SituationDocument.Save(SaveFileName)
        End If
        If Err.Number = 0 Then LogEvent("Saved situation for start of next session") _
            Else LogEvent("Saving situation error: " & Err.Description)

    End Sub

    '--------------------------------------------------------------------------------------------------------------------------------
    '   RestoreSituation
    '
    ' When the program starts and if a situation has been saved in a previous session, IOW if the file SavedSituation.Xml exists, 
    '   Logger2008 will restore the baskets that were saved.
    '--------------------------------------------------------------------------------------------------------------------------------
    Public Function RestoreSituation() As Boolean
        Dim Response As String
        Dim donemsg As String
        Dim XmlSavedSituationPath As String
        Dim Restored As Boolean = False
        Dim TimeAway As TimeSpan
        Dim HoursAway As Double

        If gExec Then On Error Resume Next Else On Error GoTo 0

        ' gBaskets is replaced by an empty list before the file check. The previous list is
        ' therefore discarded even when there is no file or the user declines.
        gBaskets = New List(Of Basket)

        XmlSavedSituationPath = gAppPath & "\SavedSituation.xml"
        ' Returning here when the file is missing means the If below always finds the file.
        If Not File.Exists(XmlSavedSituationPath) Then Return False

        If File.Exists(XmlSavedSituationPath) Then
            Dim SavedSituationDocument = XDocument.Load(XmlSavedSituationPath)
            Dim VisitValuesString As String

            Dim SessionID As String = SavedSituationDocument.Root.@SessionID
            Dim TreeViewNodes As TreeNodeCollection = frmLogger.tvwBox.Nodes
            Dim CurrentNode As TreeNode = Nothing
            Dim CurrentBasket As Basket
            Dim BasketElement As XElement
            Dim AtNodeID As String
            Dim myPreviousAtNodeID As String
            Dim myNodeInfo As clsNodeInfo
            Dim VisitElements As IEnumerable(Of XElement)
            Dim myVisitElement As XElement
            Dim VisitValuesElements As IEnumerable(Of XElement)
            Dim myVisitValuesElement As XElement
            Dim myVisitIndex As Integer
            Dim ValuesArray() As String
            Dim myVisitValue As String
            Dim myAlarmElements As IEnumerable(Of XElement)
            Dim myAlarmElement As XElement

            Response = gTR("A file with saved situation from a previous session was found.") & vbCrLf & XmlSavedSituationPath & vbCrLf &
                gTR("If any robot is running, this can lead to unexpected results!") & vbCrLf & vbCrLf &
                gTR("Do you want to restore the previous situation?")
            ' The default button is No. Declining returns False and leaves gBaskets empty.
            If MsgBox(Response, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2,
                            gTR("Restore previous session?")) = MsgBoxResult.No Then

                Return False
            End If

            ' SavedDate starts as Now, so HoursAway is 0 unless a Saved value longer than 10
            ' characters is converted to a Date.
            Dim SavedDate As Date = Now
            If SavedSituationDocument.Root.@Saved.Length > 10 Then
                SavedDate = SavedSituationDocument.Root.@Saved
            End If

            TimeAway = Now.Subtract(SavedDate)
            HoursAway = TimeAway.TotalHours

            ' Under gExec no time shift is applied to open visits.
            If gExec Then HoursAway = 0

            Dim ParamsElement As XElement = SavedSituationDocument.Root.Elements("Params").Single()
            Dim GhostCounterElement As XElement = ParamsElement.Elements("GhostCounter").Single()
            gGhostCounter = Val(GhostCounterElement.@Value)

            ' Descendants finds Basket elements at any depth. Each one creates a new Basket marked
            ' Recovered, which is added to gBaskets before its fields are filled.
            For Each x As XElement In SavedSituationDocument.Descendants("Basket")
                BasketElement = x
                CurrentNode = Nothing

                CurrentBasket = New Basket(Now, False)
                gBaskets.Add(CurrentBasket)
                CurrentBasket.Recovered = True
                ' Val turns text that is not numeric into 0 rather than raising an error.
                CurrentBasket.BasketID = Val(BasketElement.@BasketID)
                CurrentBasket.Number = Val(BasketElement.@Number)
                CurrentBasket.Code = Val(BasketElement.@Code)

                CurrentBasket.Origin = BasketElement.@Origin

                ' When AtNode is empty, the PreviousAtNode ID is used to find the node instead.
                AtNodeID = BasketElement.@AtNode
                If AtNodeID.Length = 0 Then
                    AtNodeID = BasketElement.@PreviousAtNode
                End If
                If AtNodeID.Length > 0 Then
                    CurrentNode = PublicDictionariesListsObjects.NodesByNodeID(CUShort(Val(AtNodeID)))
                    ' A non-empty PreviousAtNode attribute means the node becomes PreviousAtNode,
                    ' otherwise it becomes AtNode. In both cases the basket joins that node's
                    ' Baskets list. For example, AtNode="" PreviousAtNode="12" makes node 12 the
                    ' PreviousAtNode and adds the basket to node 12's info.
                    If BasketElement.@PreviousAtNode.Length > 0 Then
                        CurrentBasket.PreviousAtNode = CurrentNode
                    Else
                        CurrentBasket.AtNode = CurrentNode
                    End If

                    myNodeInfo = CurrentNode.Tag
                    myNodeInfo.Baskets.Add(CurrentBasket)

                Else
                    ' A basket with neither ID stays in gBaskets without any node. The debugger
                    ' break happens only outside gExec.
                    If gExec = False Then System.Diagnostics.Debugger.Break()
                End If
                CurrentBasket.BarcodeLabel = BasketElement.@BarcodeLabel
                CurrentBasket.Remark = (Val(BasketElement.@Remark) <> 0)
                CurrentBasket.AlarmsString = BasketElement.@AlarmsString
                ' A missing AlarmsString attribute gives Nothing, which is replaced by an empty
                ' string.
                If CurrentBasket.AlarmsString Is Nothing Then
                    CurrentBasket.AlarmsString = ""
                End If
                CurrentBasket.Created = BasketElement.@Created
                CurrentBasket.Description = BasketElement.@Description

                CurrentBasket.Entered = BasketElement.@Entered
                Dim ExitedString As String = BasketElement.@Exited
                ' Exited is assigned only when text was saved, so an empty value leaves whatever
                ' the Basket constructor set.
                If ExitedString.Length > 0 Then
                    CurrentBasket.Exited = ExitedString
                End If
                CurrentBasket.OvenPositionIndex = Val(BasketElement.@OvenPositionIndex)

                VisitElements = BasketElement.Elements("Visit")
                For Each vx As XElement In VisitElements
                    myVisitElement = vx
                    Dim myVisit As New Visit
                    CurrentBasket.Visits.Add(myVisit)
                    myVisit.Position = PublicDictionariesListsObjects.NodesByNodeID(Val(myVisitElement.@Position))
                    myVisit.Entered = myVisitElement.@Entered
                    ExitedString = myVisitElement.@Exited
                    ' A visit still open has its Entered time moved forward by HoursAway, so the
                    ' time the program was down is not counted. For example, if the file was saved
                    ' at 10:00 and restored at 13:00, an open visit entered at 9:30 becomes 12:30.
                    If ExitedString.Length > 0 Then
                        myVisit.Exited = ExitedString
                    Else
                        myVisit.Entered = myVisit.Entered.AddHours(HoursAway)
                    End If
                    VisitValuesElements = vx.Elements("VisitValues")
                    For Each v As XElement In VisitValuesElements
                        myVisitValuesElement = v
                        myVisitIndex = Val(myVisitValuesElement.@Index)
                        ' The list for an Index is created only once, so repeated VisitValues
                        ' elements with the same Index add to the same list.
                        If myVisit.VisitValues.ContainsKey(myVisitIndex) = False Then myVisit.VisitValues.Add(myVisitIndex, New List(Of Double))
                        VisitValuesString = myVisitValuesElement.@Values
                        ' Split on single spaces yields empty pieces for double spaces or an empty
                        ' Values attribute, and those pieces are skipped.
                        ValuesArray = Split(VisitValuesString, " ")
                        For Each myVisitValue In ValuesArray
                            If myVisitValue.Length > 0 Then myVisit.VisitValues(myVisitIndex).Add(Val(myVisitValue))
                        Next
                    Next
                Next

                myAlarmElements = x.Elements("Alarm")
                For Each Elmnt As XElement In myAlarmElements
                    myAlarmElement = Elmnt
                    Dim a As New Alarm
                    CurrentBasket.Alarms.Add(a)
                    a.AlarmStatus = Val(myAlarmElement.@AlarmStatus)
                    a.Cause = myAlarmElement.@Cause
                    a.Triggered = myAlarmElement.@Triggered
                    a.NodeID = Val(myAlarmElement.@NodeID)
                Next

                ' Only the node the basket was attached to gets its icon refreshed.
                If Not CurrentNode Is Nothing Then SetNodeIcon(CurrentNode)

            Next

            If Err.Number = 0 Then donemsg = "Restored situation from a previous session without errors." _
                Else donemsg = "Restore situation error: " & Err.Description

            LogEvent(donemsg)

        End If

        ' True is returned whenever the file existed and the user agreed, even if errors were
        ' skipped under gExec. Those errors appear only in the log message.
        Restored = True
        Return Restored

    End Function

#End Region ' All Subs that Save the Situation ========================================================================================

    ''' <summary>
    ''' For each robot, its cell values are checked against the baskets on the robot and on each
    ''' position it services. Only the first basket on a node is examined, and a CellIndex of 0
    ''' means the node has no cell. A node with a basket must have a cell equal to the basket's
    ''' Code, and an empty node must have a cell of 0. For example, a serviced position with no
    ''' basket whose cell 5 holds 17 adds one line to the report.
    ''' </summary>
    Public Function CheckBasketsCongruentWithCellContents() As Boolean
        Dim ProblemCount As New Text.StringBuilder()

        Dim CellContents As Integer = 0
        For Each code As Byte In PublicDictionariesListsObjects.RobotAndLiftoutNodesByAddress.Keys
            Dim myLiftOpuRobNode As TreeNode = PublicDictionariesListsObjects.RobotAndLiftoutNodesByAddress(code)
            Dim myLiftOupRobInfo As clsNodeInfo = myLiftOpuRobNode.Tag
            ' Entries in the address dictionary are checked only when their XmlElement is named
            ' Robot.
            If myLiftOupRobInfo.XmlElement.Name = "Robot" Then
                If myLiftOupRobInfo.CellIndex > 0 Then
                    CellContents = myLiftOupRobInfo.CellContents(myLiftOupRobInfo.CellIndex)
                    If myLiftOupRobInfo.Baskets.Count > 0 Then
                        Dim myBasket As Basket = myLiftOupRobInfo.Baskets(0)
                        If myBasket.Code <> CellContents Then
                            ProblemCount.AppendLine(myLiftOpuRobNode.Text & " has basket with code " & myBasket.Code & " but its cell, " & myLiftOupRobInfo.CellIndex & " has value " & CellContents)
                        End If
                    Else
                        If CellContents <> 0 Then
                            ProblemCount.AppendLine(myLiftOpuRobNode.Text & " has no basket but its cell, " & myLiftOupRobInfo.CellIndex & " has value " & CellContents)
                        End If
                    End If
                End If

                Dim myDictionary As Dictionary(Of String, TreeNode) = myLiftOupRobInfo.ServicedPositions()
                For Each PosID As String In myDictionary.Keys
                    Dim myServicedNode As TreeNode = myDictionary(PosID)
                    Dim myServicedInfo As clsNodeInfo = myServicedNode.Tag
                    If myServicedInfo.CellIndex > 0 Then
                        ' The serviced position's cell value is read from the robot's
                        ' CellContents, using the index of the serviced position.
                        CellContents = myLiftOupRobInfo.CellContents(myServicedInfo.CellIndex)
                        If myServicedInfo.Baskets.Count = 0 Then
                            If CellContents <> 0 Then
                                ProblemCount.AppendLine(myServicedNode.Text & " has no basket but its cell, " & myServicedInfo.CellIndex & " has value " & CellContents)
                            End If
                        Else
                            Dim myBasket As Basket = myServicedInfo.Baskets(0)
                            If myBasket.Code <> CellContents Then
                                ProblemCount.AppendLine(myServicedNode.Text & " has basket with code " & myBasket.Code & " but its cell, " & myServicedInfo.CellIndex & " has value " & CellContents)
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' Mismatches overwrite the report in the Reports subfolder, and the folder is created if
        ' needed. The report is opened only when gExec is False.
        If ProblemCount.Length > 0 Then
            Dim ReportFile As String = gAppPath & "\Reports"
            If Directory.Exists(ReportFile) = False Then Directory.CreateDirectory(ReportFile)
            ReportFile &= "\CellBasketIncongruencies.txt"
            File.WriteAllText(ReportFile, ProblemCount.ToString)
            If gExec = False Then Process.Start(ReportFile)
        End If
        ' The result is True only when no mismatch line was written.
        Return (ProblemCount.Length = 0)
    End Function
End Module 'basSavedSituation =========================================================================================================

#End Region ' basSavedSituation
