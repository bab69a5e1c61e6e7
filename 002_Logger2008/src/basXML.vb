' Loads an XML installation description into a shared XmlDocument, mirrors its elements as a
' WinForms tree, and keeps the two in step as nodes are added or removed. OpenXML resets shared
' state and counts elements for the progress bar. LoadChildNodes then walks the document
' depth-first, builds each TreeNode with a clsNodeInfo tag and fills the shared lookup
' dictionaries (by node ID, bus ID, bus address, position ID and XML element). Later passes set
' output indexes, loading and unloading positions and icons from those dictionaries. AddNode and
' RemoveNode edit the tree, the XML and the dictionaries together and save through CurrentPath.
' Position IDs are single characters taken in order from gASSP, and ToUserFriendly and ToInternal
' translate them to and from a display alphabet.
Imports System.Xml
Imports System.Math
Imports System.Linq
Imports System.Xml.Linq
Imports System.Text

''' <summary>
''' State here is module-wide, so one document is open at a time and OpenXML replaces gDoc.
''' </summary>
Module basXML
    ''' <summary>Version of the simulation file.</summary>
    ''' <remarks>This is not a XML Schema version.</remarks>
    Public PUversion As basSimulator.Version
    ''' <summary>
    ''' Document loaded by OpenXML and used by the routines here; Nothing means no file is open.
    ''' </summary>
    Public WithEvents gDoc As XmlDocument
    ''' <summary>
    ''' Position-ID alphabet read from the Installation element's gASSP attribute; the nth Position
    ''' element loaded receives the nth character as its PosID.
    ''' </summary>
    Public gASSP As String
    ''' <summary>
    ''' Path passed to OpenXML. SaveXML writes here, while AddNode and RemoveNode save to
    ''' CurrentPath, which is derived from the document's BaseURI.
    ''' </summary>
    Public DocPath As String
    Private xDoc As XDocument
    ''' <summary>
    ''' Element count from DocumentNodeCount and the running count of loaded elements; their ratio
    ''' drives the load progress bar.
    ''' </summary>
    Private DocNodeCount As Long
    Private AccLoadedNodes As Long
    ''' <summary>
    ''' Counts Position elements in load order; it is both the index into gASSP and the key in
    ''' PositionInfosByPosIndex.
    ''' </summary>
    Private Positions As Integer
    ''' <summary>
    ''' Tree node labelled Master Baskets, created under the root; Master_Basket elements are hung
    ''' here rather than under their XML parent.
    ''' </summary>
    Private mb As TreeNode
    ''' <summary>
    ''' Per-kind counters giving each Robot and Liftout its 1-based number in document order, from
    ''' which its bus address is computed.
    ''' </summary>
    Private RobotCounter, LifoutCounter As Integer
    ''' <summary>
    ''' Display alphabet parallel to gASSP: the character at position p here shows the internal
    ''' character at position p of gASSP.
    ''' </summary>
    Public gASSPuserFriendly As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyzÁÉÍÓÚÀÈÌÒÙÄËÏÖÜÂÊÎÔÛáéíóúàèìòùäëïöüâêîôû"
    ''' <summary> List of informed items, to identify duplicate labels. </summary>
    Public LoadLogicWires As List(Of String) = New List(Of String)
    ''' <summary> Reflects a flag to set an alarm to the robot's status window.
    ''' </summary>
    ''' <remarks> Initialized to 'No alarm' = 0 </remarks>
    Public IPUAlarmFlag As Integer = 0
    ''' <summary>
    ''' Returns the named attribute of the first descendant of the document root with the given
    ''' element name. It returns "" when no document is open, no such element exists or the
    ''' attribute is absent. In this and the other routines with this pattern, a set gExec makes On
    ''' Error Resume Next skip a failing statement; otherwise errors propagate to the caller.
    ''' </summary>
    Public Function AttributeValue(ByVal nodeName As String, ByVal attribute As String) As String
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        AttributeValue = ""
        If Not gDoc Is Nothing Then
            Dim p As XmlNode
            p = gDoc.DocumentElement.SelectSingleNode("descendant::" & nodeName)
            If Not p Is Nothing Then
                Dim xp As XmlElement
                xp = CType(p, XmlElement)
                If Not xp Is Nothing Then AttributeValue = xp.GetAttribute(attribute)
            End If
        End If
    End Function
    ''' <summary>
    ''' Maps each character by its position in gASSP to the same position in gASSPuserFriendly, so a
    ''' character found third in gASSP becomes "2". A character missing from gASSP is dropped, and
    ''' because the output is then shorter than the input, the whole result becomes "".
    ''' </summary>
    Public Function ToUserFriendly(ByVal s As String) As String
        ToUserFriendly = ""
        Dim c As String
        Dim i, p As Integer
        For i = 1 To s.Length
            c = Mid(s, i, 1)
            p = InStr(basXML.gASSP, c) ' returns results of the comparison
            If p > 0 Then
                ToUserFriendly = ToUserFriendly & Mid(basXML.gASSPuserFriendly, p, 1)
            End If '++ ignore invalid characters, avoid 'stop code'
        Next
        If ToUserFriendly.Length < s.Length Then ToUserFriendly = "" '++ if one of the characters becomes invalid
    End Function
    ''' <summary>
    ''' Inverse of ToUserFriendly: positions are looked up in gASSPuserFriendly and read from gASSP.
    ''' A display character with no match, or whose position lies beyond the end of gASSP, shortens
    ''' the result and so yields "".
    ''' </summary>
    Public Function ToInternal(ByVal s As String) As String
        ToInternal = ""
        Dim c As String
        Dim i, p As Integer
        For i = 1 To s.Length
            c = Mid(s, i, 1)
            p = InStr(basXML.gASSPuserFriendly, c) ' returns results of the comparison
            If p > 0 Then
                ToInternal = ToInternal & Mid(basXML.gASSP, p, 1)
            End If '++ ignore invalid characters, avoid 'stop code'
        Next
        If ToInternal.Length < s.Length Then ToInternal = "" '++ if one of the characters becomes invalid
    End Function
    ''' <summary>
    ''' Creates a child under parent in both the tree and the XML, registers it in the shared
    ''' dictionaries and, unless save is False, writes the document to CurrentPath. It returns
    ''' Nothing and changes nothing when no document is open or parent has no clsNodeInfo with an
    ''' XML element. If niFsa is given, that object becomes the new node's tag and its bus fields
    ''' are written as attributes. Otherwise a fresh clsNodeInfo gets new IDs, and the element
    ''' receives only ID, Type and Text here.
    ''' </summary>
    Public Function AddNode(ByVal parent As TreeNode, ByVal xmlName As String, ByVal nodeText As String, Optional ByVal niFsa As clsNodeInfo = Nothing, Optional ByVal m As clsMaintenance = Nothing, Optional ByVal save As Boolean = True) As TreeNode

        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        AddNode = Nothing
        If gDoc Is Nothing Then Exit Function
        If parent Is Nothing Then Exit Function
        Dim parentNodeInfo As clsNodeInfo = parent.Tag
        If parentNodeInfo Is Nothing Then Exit Function
        Dim parentXmlElement As XmlElement = parentNodeInfo.XmlElement
        If parentXmlElement Is Nothing Then Exit Function

        AddNode = parent.Nodes.Add(nodeText)
        Dim niChild As New clsNodeInfo
        If Not niFsa Is Nothing Then niChild = niFsa

        AddNode.Tag = niChild
        Dim xe As XmlElement = gDoc.CreateElement(xmlName)
        parentXmlElement.AppendChild(xe)
        niChild.XmlElement = xe
        niChild.Maintenance = m
        niChild.Text = nodeText
        niChild.Type = xmlName ' Position, Robot, Liftout, Control_Panel, Maintenance...
        ' GetNewNodeID scans NodesByNodeID, so the ID differs only from nodes already registered
        ' there; this one is registered a few steps below.
        niChild.ID = GetNewNodeID(niChild)
        ' A caller-supplied clsNodeInfo keeps its own DralaliaBusId. Only new, empty infos get a
        ' generated one.
        If niFsa Is Nothing Then
            niChild.DralaliaBusId = GetNewDralaliaBusID(niChild)
        End If

        ' Dictionary.Add raises on a key already present; under gExec, On Error Resume Next skips
        ' past it.
        If niChild.LogicWire = False Then ' those would be duplicated
            Call PublicDictionariesListsObjects.NodesByBusId.Add(niChild.DralaliaBusId, AddNode)
        End If

        Call PublicDictionariesListsObjects.NodesByNodeID.Add(CInt(niChild.ID), AddNode)

        ' The two maps between XmlElement and TreeNode are kept as a pair; RemoveNode and
        ' LoadChildNodes update them together.
        Call PublicDictionariesListsObjects.NodesByXml.Add(xe, AddNode)
        Call PublicDictionariesListsObjects.XmlByNode.Add(AddNode, xe)

        SetNodeIcon(AddNode)

        xe.SetAttribute("ID", niChild.ID.ToString)
        xe.SetAttribute("Type", "")
        xe.SetAttribute("Text", nodeText)
        If Not niFsa Is Nothing Then
            xe.SetAttribute("DralaliaBusId", niChild.DralaliaBusId.ToString)
            xe.SetAttribute("DralaliaBusAddress", niChild.DralaliaBusAddress.ToString)
            xe.SetAttribute("DralaliaBusLabel", niChild.DralaliaBusLabel)

            xe.SetAttribute("LogicWire", ConvertBooleanToString(niChild.LogicWire))
            xe.SetAttribute("Digital", ConvertBooleanToString(niChild.Digital))
            ' Logic wires store their Output; other items store Decimals, Unit, Format and
            ' POSITIONS instead.
            If niChild.LogicWire Then
                xe.SetAttribute("Output", niChild.Output.ToString)
            Else
                xe.SetAttribute("Decimals", niChild.Decimals.ToString)
                xe.SetAttribute("Unit", niChild.Unit)
                xe.SetAttribute("Format", niChild.Format)
                xe.SetAttribute("POSITIONS", niChild.PositionsString)
            End If
        End If
        ' The maintenance learns its tree node before SaveMaintenance runs and is then listed in
        ' gMaintenances, which RemoveNode consults when the node is removed.
        If Not m Is Nothing Then
            m.Node = AddNode
            m.SaveMaintenance()
            Call PublicDictionariesListsObjects.gMaintenances.Add(AddNode)
        End If
        ' With save False the change stays in memory until a later save.
        If save Then gDoc.Save(CurrentPath)
    End Function
    ''' <summary> Returns "1" if the given value represents 'true' and "0" otherwise.
    ''' </summary>
    ''' <remarks> Used for saving boolean values by DRALALIA design decision, that 
    ''' sets "0", "1", and other values to mean false or true, depending on the issue.
    ''' </remarks>
    Public Function ConvertBooleanToString(ByVal v As Boolean) As String
        ' Math.Abs turns a negative numeric value into its positive form, so -1 is written as "1".
        Return Math.Abs(Val(v)).ToString
    End Function
    ''' <summary>
    ''' Removes a node from the tree, its element from the XML and its entries from the four shared
    ''' dictionaries, then saves unless save is False. A root node is taken from tvwBox.Nodes and
    ''' its element from the document root; other nodes come from their parent's collection and
    ''' element. A node with no clsNodeInfo or no XML element is left untouched.
    ''' </summary>
    Public Sub RemoveNode(ByVal node As TreeNode, Optional ByVal save As Boolean = True)
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        If gDoc Is Nothing Then Exit Sub
        Dim coll As TreeNodeCollection = frmLogger.tvwBox.Nodes
        Dim pn As TreeNode = node.Parent
        If Not pn Is Nothing Then coll = pn.Nodes
        Dim ni As clsNodeInfo
        ni = CType(node.Tag, clsNodeInfo)
        If ni Is Nothing Then Exit Sub
        Dim xe As XmlElement = ni.XmlElement
        If xe Is Nothing Then Exit Sub
        ' gMaintenances holds tree nodes, so the entry is removed by node while the link to the
        ' maintenance still exists.
        If ni.Maintenance IsNot Nothing Then Call gMaintenances.Remove(node)
        Dim ye As XmlElement = gDoc.DocumentElement
        If Not pn Is Nothing Then ye = CType(xe.ParentNode, XmlElement)
        ye.RemoveChild(xe)
        ' Dictionary.Remove returns False instead of raising when a key is absent, so a key that
        ' was never registered, such as a logic wire's bus ID, causes no error.
        Call PublicDictionariesListsObjects.NodesByBusId.Remove(ni.DralaliaBusId)
        Call PublicDictionariesListsObjects.NodesByNodeID.Remove(CInt(ni.ID))
        Call PublicDictionariesListsObjects.NodesByXml.Remove(xe)
        Call PublicDictionariesListsObjects.XmlByNode.Remove(node)

        ni.Maintenance = Nothing
        ni.XmlElement = Nothing ' prevent loop
        node.Tag = Nothing ' prevent loop
        coll.Remove(node)
        If save Then gDoc.Save(CurrentPath)
    End Sub
    ''' <summary>
    ''' Adds a Maintenance child under targetNode, returns it and hands the new clsMaintenance back
    ''' through m. After AddNode has saved once, it works out which positions the maintenance
    ''' covers, stores that list in both the node info and the maintenance, and saves again.
    ''' </summary>
    Friend Function AddMaintenance(ByVal targetNode As TreeNode, ByRef m As clsMaintenance) As TreeNode
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        Dim n As TreeNode = targetNode
        Dim ni As clsNodeInfo = n.Tag
        m = New clsMaintenance

        ' Criteria are reset and the entry at index 1 of Checked is set before AddNode, because
        ' AddNode calls SaveMaintenance with this state.
        m.ResetCriteria()
        ' The maintenance is added with save = True, and is saved again once PositionsString
        ' is filled in.
        m.Checked(1) = True

        AddMaintenance = AddNode(n, "Maintenance", gTR("Maintenance") & ", " & n.Text, Nothing, m, True)
        ' The tree check box shows whether the maintenance generates an alarm.
        AddMaintenance.Checked = m.GeneratesAlarm
        Dim niChild As clsNodeInfo = AddMaintenance.Tag
        If Not niChild Is Nothing Then
            Dim m0 As TreeNode = NodeAncestorOrSelfOfXmlName("Position", AddMaintenance)

            ' This would calculate the base for counting Positions if it did not start with "0".
            Dim firstPos As String = AttributeValue("AutomaticProgram", "FirstWorkingPosition")
            ' basePosIndex is the zero-based place of the first working position in gASSP. If
            ' FirstWorkingPosition is the 3rd character of gASSP, basePosIndex is 2, and a
            ' position whose PosID is the 5th character gets index 5 - 2 = 3.
            Dim basePosIndex As Integer = InStr(basXML.gASSP, firstPos) - 1

            Dim serviced As clsNodeInfo
            ' If parent is Position, then the maintenance is registered for that position...
            ' Otherwise, it applies globally, even though registered only at Panel level.
            Dim positionNodes As New List(Of TreeNode)
            ' m0 is the nearest Position at or above the new node; without one, Position nodes are
            ' collected through DescendantNodesOfXmlName.
            If m0 Is Nothing Then
                ' To add a maintenance to the Panel:
                positionNodes = DescendantNodesOfXmlName("Position", AddMaintenance)
            Else
                positionNodes.Add(m0)
            End If

            Dim positionIndexes As New List(Of Integer)
            For Each m0 In positionNodes
                serviced = m0.Tag
                ' Only positions flagged RegisterVisit in the file contribute an index.
                If serviced.RegisterVisit Then
                    positionIndexes.Add(InStr(basXML.gASSP, serviced.PosID) - basePosIndex)
                End If
            Next
            ' GetCompactEnumerationString is called on the target node's info, but the result is
            ' stored on the new child and on the maintenance.
            Dim posStr As String = ni.GetCompactEnumerationString(positionIndexes)
            niChild.PositionsString = posStr
            m.PositionsString = posStr
            m.SaveMaintenance()
            gDoc.Save(CurrentPath)
        End If
    End Function
    ''' <summary>
    ''' Removes a maintenance node through RemoveNode, which also drops it from gMaintenances and
    ''' saves the document.
    ''' </summary>
    Friend Sub RemoveMaintenance(ByVal n As TreeNode)
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        RemoveNode(n)
    End Sub
    ''' <summary> Returns the first unused Id.
    ''' </summary>
    ''' <param name="ni"> Node info whose type selects the range to search. </param>
    ''' <remarks> For maintenances, ids are reserved for DRALALIA, which leaves
    ''' the higher range (30000-64000) to the GUI.
    ''' </remarks>
    Private Function GetNewDralaliaBusID(ByVal ni As clsNodeInfo) As UInt16
        ' Maintenances search downward from 30000 and take the first free ID, so with 30000 and
        ' 29999 taken the next one gets 29998. Other kinds search upward from 30000 to 64000. The
        ' result is 0 when ni is Nothing or no ID in the range is free. Only IDs already in
        ' NodesByBusId count as taken, so a caller registers the result before asking again.
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        If Not ni Is Nothing Then
            Dim i As Integer
            Dim j As UInt16
            Dim start As UInt16 = 30000
            If ni.Type = "Maintenance" Then ' maintenances don't respect a direct sequence
                For i = start To 0 Step -1
                    If NodesByBusId.ContainsKey(CUShort(i)) = False Then
                        Return CUShort(i)
                    End If
                Next
                Exit Function
            End If
            For j = start To 64000
                If NodesByBusId.ContainsKey(j) = False Then
                    Return j
                End If
            Next
        End If
    End Function
    ''' <summary> Returns the first unused ID.
    ''' </summary>
    Private Function GetNewNodeID(ByVal ni As clsNodeInfo) As UInt16

        ' Returns the lowest ID from 1 to 64000 not yet in NodesByNodeID, for example 4 when 1 to
        ' 3 are taken; 0 means the range is full. The ni argument is not consulted.
        For i As UInt16 = CUInt(1) To CUInt(64000)
            If NodesByNodeID.ContainsKey(i) = False Then
                Return i
            End If
        Next

        ' no free ID found!
        Return 0

    End Function
    ''' <summary>
    ''' Derives the file-system path of the open document from its BaseURI, or "" when none is open;
    ''' AddNode, RemoveNode and AddMaintenance save there.
    ''' </summary>
    Public Function CurrentPath() As String
        CurrentPath = ""
        If Not gDoc Is Nothing Then
            CurrentPath = gDoc.BaseURI
            CurrentPath = Replace(CurrentPath, "/", "\")
            ' "file:///C:/x" keeps "C:\x"; "file:///x", a path with no drive letter, keeps its root "\x".
            If CurrentPath.StartsWith("file:\\\") Then
                CurrentPath = Mid(CurrentPath, If(Mid(CurrentPath, 10, 1) = ":", 9, 8))
            End If
            If CurrentPath.StartsWith("file:\\") Then
                CurrentPath = Mid(CurrentPath, 6)
            End If
        Else
            CurrentPath = ""
        End If
    End Function
    ''' <summary> Returns the number of elements in the given node's sub-tree that involve customization.
    ''' </summary>
    ''' <remarks> This is used to define the progress bar range. </remarks>
    Public Function DocumentNodeCount(ByVal xd As XmlElement) As Integer
        ' Counts the elements below xd, not xd itself, to size the progress bar; OpenXML passes
        ' the Installation element.
        Dim count As Integer = 0
        mDocumentNodeCount(xd, count)
        Return count
    End Function
    ''' <summary>
    ''' Recursive worker. Elements with the names in the first Case are neither counted nor
    ''' descended into, the same names LoadChildNodes skips, so a Robot holding two Control children
    ''' adds 1, not 3. Non-element children such as preserved whitespace are ignored.
    ''' </summary>
    Private Sub mDocumentNodeCount(ByVal xd As XmlElement, ByRef Count As Integer)
        Dim xn As XmlNode
        Dim xe As XmlElement
        Dim nn As String
        For Each xn In xd.ChildNodes
            If xn.NodeType = XmlNodeType.Element Then
                xe = CType(xn, XmlElement)
                nn = xe.Name
                Select Case nn
                    Case "Control", "CodeMin", "CodeMax", "CodeRespectMax", "CodeMinTime", "AlarmMinPerCode", "AlarmMaxPerCode"
                    Case Else
                        Count = Count + 1
                        mDocumentNodeCount(xe, Count)
                End Select
            End If
        Next
    End Sub
    ''' <summary> Fill the dictionary of accessories per local output index,
    ''' defining outputs belonging to each robot/lifo. </summary>
    Private Sub parseConnections()

        ' init Dictionary
        gAccessoriesPerOutputIndex = New Dictionary(Of Integer, List(Of clsNodeInfo))

        ' Builds gAccessoriesPerOutputIndex from each RobotOutput element below any LocalOutputs
        ' element. The output's Index attribute maps to the clsNodeInfo of the node its ObjectID
        ' names. It runs after LoadChildNodes because it looks nodes up in NodesByNodeID. Val
        ' reads leading digits, so an ObjectID of "12x" is treated as 12.
        Dim n As XmlElement, rn As Object
        For Each rn In gDoc.GetElementsByTagName("LocalOutputs")
            n = CType(rn, XmlElement)
            For Each rc As Object In n.GetElementsByTagName("RobotOutput")
                Dim rc_child As XmlElement = CType(rc, XmlElement)
                If rc_child.HasAttribute("Action") Then
                    Dim action As String = rc_child.GetAttribute("Action")
                    If action <> "Reserved" Then
                        If rc_child.HasAttribute("ObjectID") Then
                            Dim strID As String = rc_child.GetAttribute("ObjectID")
                            If strID.Length > 0 Then
                                Dim id As Integer = CInt(Val(strID))
                                If PublicDictionariesListsObjects.NodesByNodeID.ContainsKey(id) Then
                                    Dim n1 As TreeNode = PublicDictionariesListsObjects.NodesByNodeID(id)
                                    Dim ni As clsNodeInfo = n1.Tag
                                    If rc_child.HasAttribute("Index") Then ' this is the Dralalia index
                                        strID = rc_child.GetAttribute("Index")
                                        If strID.Length > 0 Then
                                            id = CInt(Val(strID))
                                            ' Several accessories can share one DRALALIA output index,
                                            ' so each index keeps a list. Reserved outputs and
                                            ' ObjectIDs that match no loaded node are skipped.
                                            If Not gAccessoriesPerOutputIndex.ContainsKey(id) Then
                                                gAccessoriesPerOutputIndex.Add(id, New List(Of clsNodeInfo))
                                            End If
                                            gAccessoriesPerOutputIndex(id).Add(ni)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Opens Path and rebuilds the tree and shared dictionaries from it, returning True. If loading
    ''' fails, it shows a message, sets gDoc to Nothing and returns False. The steps run in order:
    ''' counters and lists are reset, elements are counted and the tree is loaded. Then come the
    ''' passes that read the filled dictionaries: output connections, destinations, loading and
    ''' unloading types, icons and robot messages.
    ''' </summary>
    Public Function OpenXML(ByVal Path As String) As Boolean
        gDoc = New XmlDocument
        ' Whitespace is preserved, so saving keeps the file's text layout between elements.
        gDoc.PreserveWhitespace = True
        ' With no resolver, external resources such as DTDs and external entities are not fetched
        ' while loading.
        gDoc.XmlResolver = Nothing
        Dim e As XmlElement
        Dim n As XmlNode

        Try
            gDoc.Load(Path)
        Catch ex As Exception
            MsgBox(Err.Description & vbNewLine & gTR("Could not open the file"), MsgBoxStyle.Exclamation)
            gDoc = Nothing
            Return False
        End Try

        e = gDoc.DocumentElement
        ' The tree is built from the Installation child of the root element, not from the root.
        e = e("Installation")

        Dim i As Integer = e.SelectNodes("descendant::Position").Count
        gASSP = e.GetAttribute("gASSP")
        ' Each Position takes the next character of gASSP as its ID. With 40 positions and a
        ' 36-character gASSP, the last four get an empty PosID; the warning reports this, but
        ' loading continues.
        If (e.GetAttribute("gASSP").Length < i) Then MsgBox("Could not assign IDs to all positions!", MsgBoxStyle.Exclamation)

        DocPath = Path
        ClearPublicVariables()

        ' Resetting the counters here makes robot, liftout and position numbering in
        ' LoadChildNodes start at 1 for this file.
        Positions = 0
        RobotCounter = 0
        LifoutCounter = 0
        AccLoadedNodes = 0
        DocNodeCount = DocumentNodeCount(e)
        LogicWireNodes = New Dictionary(Of String, TreeNode)
        LCIs = New List(Of Byte)
        LoadLogicWires = New List(Of String)
        ' Loading with no parent makes the Installation element the tree's root node.
        LoadChildNodes(e, Nothing)
        parseConnections()

        Try
            ' A failure while preparing destinations is logged, and loading goes on.
            prepareTableOfDestinations()
        Catch ex As Exception
            LogEvent("Problem preparing table of destinations")
        End Try
        AssignLoadingUnloadingTransferProperties()
        SetDefaultIcons()
        ReadRobotMessagesAndCells()
        gCleaningLine.Expand()
        gPanel.Expand()
        Dim c As TreeNode
        ' Module children of the cleaning line are expanded so they are visible after opening.
        For Each c In PublicDictionariesListsObjects.gCleaningLine.Nodes
            If CType(c.Tag, clsNodeInfo).XmlElement.Name = "Module" Then c.Expand()
        Next

        n = gDoc.DocumentElement.SelectSingleNode("descendant::AutomaticProgram")
        If Not n Is Nothing Then
            If Not n.Attributes.ItemOf("mnuFlagBadFlagToIPU") Is Nothing Then
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Recursively resets each node's alarm status, its status (left alone during a simulation) and
    ''' its instrument check, then refreshes its text and icon. With n omitted, it starts at the
    ''' first root node. The node whose text is the translated "Master baskets" keeps its text and
    ''' icon. An exception is shown only when gExec is set and ends that branch; EndUpdate runs in
    ''' Finally at every level of the recursion.
    ''' </summary>
    Public Sub SetDefaultIcons(Optional ByVal n As TreeNode = Nothing)
        Try
            If n Is Nothing Then n = frmLogger.tvwBox.Nodes(0)
            If n Is Nothing Then Exit Sub
            Dim ni As clsNodeInfo = n.Tag
            ni.AlarmStatus = 0
            If SimulationOnGoing = False Then ni.Status = dralaliaRobotOrLiftoutStatus.dralalia_0_Idle
            ni.InstrumentChecked = False
            If n.Text <> gTR("Master baskets") Then            ' Cannot rename this node
                n.Text = ni.Text()
                SetNodeIcon(n)
            End If
            For Each m As TreeNode In n.Nodes
                Call SetDefaultIcons(m)
            Next
        Catch ex As Exception
            If gExec Then MsgBox(ex.Message)
        Finally
            frmLogger.tvwBox.EndUpdate()
        End Try
    End Sub
    ''' <summary> Sets the node's icon and fore color based on the node type, attributes and content. </summary>
    Public Sub SetNodeIcon(ByVal n As TreeNode)

        ' Builds an image key from a base caption (the element name or a status-specific name)
        ' plus a colour suffix, and picks a fore colour from the alarm state. For a running Robot
        ' carrying baskets whose first basket has Number -1, the key is "RobotRunBask" & "Yellow"
        ' = "RobotRunBaskYellow". Types with no specific case keep their element name as the
        ' caption.
        If n Is Nothing Then Exit Sub
        Dim ni As clsNodeInfo = n.Tag
        Dim xe As XmlElement = ni.XmlElement
        Dim cap As String = xe.Name
        Dim k As String = ""
        Dim f As String = ""
        Dim b As Basket = Nothing

        Select Case cap

            Case "Master Baskets"
            ' no icon

            Case "Maintenance"

                Select Case ni.Maintenance.AlarmStatus
                    Case dralaliaAlarmStatus.dralalia_00_NoAlarm
                        cap = "MaintenanceGreen"
                    Case dralaliaAlarmStatus.dralalia_06_MaintenancePrewarn
                        cap = "MaintenanceYellow"
                    Case dralaliaAlarmStatus.dralalia_07_MaintenanceDue
                        cap = "MaintenanceRed"
                End Select

            Case "Position"
                cap = "SqGreen"

            Case "Robot"

                cap = "RobotIdle"

                Select Case ni.Status
                    Case dralaliaRobotOrLiftoutStatus.dralalia_0_Idle
                        cap = "RobotIdle"
                    Case dralaliaRobotOrLiftoutStatus.dralalia_1_Running                'has a job or a position
                        cap = "RobotRun"
                    Case dralaliaRobotOrLiftoutStatus.dralalia_2_Service
                        cap = "RobotService"
                    Case dralaliaRobotOrLiftoutStatus.dralalia_3_Stepping
                        cap = "RobotStep"
                    Case dralaliaRobotOrLiftoutStatus.dralalia_4_Stopped                 'robot is in the intermediate stop code "AE"
                        cap = "RobotStop"
                End Select

                ' "Bask" marks a robot carrying baskets; the colour suffix is chosen below from
                ' the first basket.
                If ni.Baskets.Count > 0 Then
                    cap = cap & "Bask" ' driving with baskets
                End If

            Case "Liftout"

            Case "User_Object"

            Case "Instrument"
                Select Case ni.AlarmStatus
                    Case 0                                  'No Alarm
                        cap = "RdYellowGreen"
                    Case 2, 3                                ' 2 or 3
                        cap = "RdYellowYellow"
                    Case 4, 1                                ' 4 or 1
                        cap = "RdYellowRed"
                End Select

            Case "Logic_Wires"
                cap = "LogicWires"

            Case "Digital_Alarm"
                If ni.LogicWire Then
                    cap = "LW"
                    If ni.Digital Then
                        cap = cap & "_Dig"
                    End If
                Else
                    Select Case ni.AlarmStatus
                        Case dralaliaAlarmStatus.dralalia_10_MessageTriggered, 11
                            cap = "AlarmGreen"
                        Case dralaliaAlarmStatus.dralalia_00_NoAlarm
                            cap = "AlarmGreen"
                        Case dralaliaAlarmStatus.dralalia_04_Exceeding, _
                                dralaliaAlarmStatus.dralalia_01_Insufficient            '->Red
                            cap = "AlarmRed"
                    End Select
                End If
            Case "Accessory"
                cap = "SqCyan"
                If (ni.AccessoryStatus) Then k = "Green"
                If ni.AlarmStatus = 8 Then k = "Red"
            Case "Liquid"
                cap = xe.GetAttribute("Type")
            Case "Optical_Basket_Code_Reader"
                cap = xe.GetAttribute("Type")
            Case Else
        End Select

        ' The basket colour replaces any suffix set above, such as an Accessory's. It is green by
        ' default, red when the first basket has a remark and yellow when its Number is negative;
        ' the last test wins.
        If ni.Baskets.Count > 0 Then
            b = ni.Baskets(0)
            k = "Green"
            If b.Remark Then k = "Red"                        'If there is no code in a rack or sample tube you can not place a sample tube/code in this position
            If b.Number < 0 Then k = "Yellow"
        End If

        ' The keys are assigned only when they change, which avoids re-setting unchanged
        ' properties.
        If n.ImageKey <> cap & k Then
            n.ImageKey = cap & k
            n.SelectedImageKey = n.ImageKey
        End If

        ' A node without a maintenance is black only for alarm status 0 or 11. A node with a
        ' maintenance is black only when that maintenance reports no alarm. All other nodes are
        ' red.
        Dim o As Color = Color.Red
        If ni.Maintenance Is Nothing Then
            If ni.AlarmStatus = 0 OrElse ni.AlarmStatus = 11 Then o = Color.Black
        ElseIf ni.Maintenance.AlarmStatus = dralaliaAlarmStatus.dralalia_00_NoAlarm Then
            o = Color.Black
        End If
        If n.ForeColor <> o Then n.ForeColor = o

    End Sub
    ' A node caption represents the XML element name
    Public Function GetNodeCaption(ByVal xp As XmlElement) As String
        GetNodeCaption = ""
        GetNodeCaption = xp.Name
    End Function
    ''' <summary>
    ''' Drops the document reference and path without saving.
    ''' </summary>
    Public Sub CloseXML()

        gDoc = Nothing
        DocPath = ""

    End Sub
    ''' <summary>
    ''' Writes the document to DocPath only when the path is non-empty and the file still exists
    ''' there, so a deleted or moved file is not recreated.
    ''' </summary>
    Public Sub SaveXML()

        If Not gDoc Is Nothing Then
            If DocPath.Length > 0 Then
                If fso.FileExists(DocPath) Then
                    gDoc.Save(DocPath)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Packs a bus address and the low 16 bits of ID into a 3-byte key: address, high byte, low
    ''' byte. On a little-endian platform, address 5 with ID 300 (0x012C) gives {5, 1, 44}; higher
    ''' bytes of ID are dropped.
    ''' </summary>
    Public Function GetAddressAndID_ByteArrayKey(ByVal Address As Byte, ByVal ID As Integer) As Byte()
        Dim idBytes As Byte() = BitConverter.GetBytes(ID)
        Dim s(2) As Byte
        s(0) = Address
        s(1) = idBytes(1)
        s(2) = idBytes(0)
        GetAddressAndID_ByteArrayKey = s
    End Function

    ''' <summary>
    ''' Collects the message of each schema validation event, one per line.
    ''' </summary>
    Private ValidationMessages As New System.Text.StringBuilder()
    Private Sub ValidationEventHandler(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        ValidationMessages.AppendLine(e.Message)
    End Sub
    ''' <summary>
    ''' Creates the TreeNode for xe under p and links it both ways to a new clsNodeInfo and, through
    ''' NodesByXml and XmlByNode, to xe; node IDs are registered by the caller. With no parent, it
    ''' creates the tree root plus a Master Baskets child that shares the root's clsNodeInfo.
    ''' Master_Basket elements go under that child whatever their parent, so the root is loaded
    ''' first.
    ''' </summary>
    Private Function loadNodeInTree(ByVal xe As XmlElement, ByVal p As TreeNode) As TreeNode
        Dim t As String = xe.GetAttribute("Text")
        loadNodeInTree = Nothing
        Dim ni As clsNodeInfo = Nothing
        If p Is Nothing Then
            loadNodeInTree = frmLogger.tvwBox.Nodes.Add(t)
            ni = New clsNodeInfo(loadNodeInTree)
            mb = loadNodeInTree.Nodes.Add(gTR("Master Baskets"))
            mb.Tag = ni
            ni.XmlElement = xe
            mb.ImageKey = "Master Baskets"
            mb.SelectedImageKey = mb.ImageKey
        ElseIf xe.Name = "Master_Basket" Then
            loadNodeInTree = mb.Nodes.Add(t)
            ni = New clsNodeInfo(loadNodeInTree)
        Else
            loadNodeInTree = p.Nodes.Add(t)
            ni = New clsNodeInfo(loadNodeInTree)
        End If
        ni.Text = t
        ni.Type = xe.Name
        loadNodeInTree.Tag = ni
        ni.XmlElement = xe
        Call PublicDictionariesListsObjects.NodesByXml.Add(xe, loadNodeInTree)
        Call PublicDictionariesListsObjects.XmlByNode.Add(loadNodeInTree, xe)
    End Function
    ''' <summary>
    ''' Loads xn and its subtree depth-first in document order, so the Robot, Liftout and Position
    ''' counters number items in that order. Each element gets its tree node, kind-specific fields
    ''' from its attributes and entries in the shared dictionaries before its children are visited.
    ''' Text and other non-element nodes are ignored.
    ''' </summary>
    Private Sub LoadChildNodes(ByVal xn As XmlNode, ByVal p As TreeNode)
        Dim ni As clsNodeInfo = Nothing
        Dim xe As XmlElement
        Dim busId As String
        Dim n As TreeNode
        If xn.NodeType = XmlNodeType.Element Then
            xe = CType(xn, XmlElement)

            Select Case xe.Name
                Case "Control", "CodeMin", "CodeMax", "CodeRespectMax", "CodeMinTime", "AlarmMinPerCode", "AlarmMaxPerCode"
                    ' not to be visualized, as this is for DRALALIA only!
                    Exit Sub
                Case Else
                    ' The label list is filled when the Logic_Wires parent itself is loaded, which
                    ' happens before its children are visited.
                    If xe.ParentNode.Name = "Logic_Wires" Then
                        busId = xe.GetAttribute("DralaliaBusLabel")
                        If LoadLogicWires.Contains(busId) = False Then
                            ' only logic wires listed in the log settings are loaded
                            Exit Sub
                        End If
                    End If
            End Select

            n = loadNodeInTree(xe, p)
            ni = n.Tag

            Select Case xe.Name
                Case "Installation"
                    ' gASSP is re-read here, so the position IDs assigned below come from this
                    ' element's attribute.
                    gASSP = xe.GetAttribute("gASSP")
                Case "Control_Panel"
                    gPanel = n

                Case "Logic_Wires"
                    Dim x As XElement
                    ' Single raises unless LogSettings holds exactly one Logic_Wires element. When
                    ' its Value is "1", each Number child adds a label; a Value of "3" gives
                    ' "LW/3".
                    x = LogSettings.Descendants("Logic_Wires").Single()
                    If x.@Value = "1" Then
                        Dim lw_label As String
                        For Each lwn As XElement In x.Elements("Number")
                            lw_label = "LW/" & lwn.@Value
                            If Not LoadLogicWires.Contains(lw_label) Then LoadLogicWires.Add(lw_label)
                        Next
                    End If
                    ' With no labels, the Logic_Wires node and its map entries are removed, its
                    ' children are not visited, and it never reaches NodesByNodeID.
                    If LoadLogicWires.Count = 0 Then ' not to be shown
                        Call PublicDictionariesListsObjects.NodesByXml.Remove(xe)
                        Call PublicDictionariesListsObjects.XmlByNode.Remove(n)
                        n.Remove()
                        Exit Sub
                    End If

                Case "Module"
                    n.Expand()

                Case "Bar_Code_Reader"
                    ni.ManualReader = CInt(Val(xe.GetAttribute("Manual")))
                    ni.ObligatoryLabel = CInt(Val(xe.GetAttribute("Obligatory")))

                Case "Robot", "Liftout"

                    If xe.Name = "Robot" Then
                        RobotCounter += 1
                        ni.RobotOrLiftoutNumber = RobotCounter
                        ' Robots get even bus addresses from 160 (robot 1 gets 160, robot 2 gets
                        ' 162); liftouts below get them from 128 (liftout 1 gets 128).
                        ni.DralaliaBusAddress = 158 + ni.RobotOrLiftoutNumber * 2
                        Call PublicDictionariesListsObjects.RobotAndLiftoutNodesByAddress.Add(ni.DralaliaBusAddress, n)
                        ' create and add flags
                        For fl As Byte = 1 To 64
                            Dim f As New Flag(fl)
                            ni.Flags.Add(fl, f)
                        Next
                        If Not PublicDictionariesListsObjects.NodesByRobotID.ContainsKey(ni.RobotOrLiftoutNumber.ToString) Then
                            PublicDictionariesListsObjects.NodesByRobotID.Add(ni.RobotOrLiftoutNumber.ToString, n)
                        End If
                        If xe.HasAttribute("Cell") Then
                            ni.CellIndex = CInt(Val(xe.GetAttribute("Cell")))
                        End If
                    Else
                        LifoutCounter += 1
                        ni.RobotOrLiftoutNumber = LifoutCounter
                        ni.DralaliaBusAddress = 126 + (ni.RobotOrLiftoutNumber * 2)
                    End If

                    ni.AddCells()

                Case "Position"
                    Positions += 1
                    ' The third Position element gets the third character of gASSP. For a repeated
                    ' PosID, the first node loaded stays in the PosID maps.
                    ni.PosID = Mid(gASSP, Positions, 1)
                    If Not PublicDictionariesListsObjects.NodesByPosID.ContainsKey(ni.PosID) Then
                        PublicDictionariesListsObjects.NodesByPosID.Add(ni.PosID, n)
                    End If
                    If Not PublicDictionariesListsObjects.NodeInfosByPosID.ContainsKey(ni.PosID) Then
                        PublicDictionariesListsObjects.NodeInfosByPosID.Add(ni.PosID, ni)
                    End If
                    ni.PositionType = xe.GetAttribute("Type")
                    ni.RegisterVisit = (xe.GetAttribute("RegisterVisit") = "1")

                    If xe.HasAttribute("Cell") Then
                        ni.CellIndex = CInt(Val(xe.GetAttribute("Cell")))
                        If Not PublicDictionariesListsObjects.PosIsByCellIndex.ContainsKey(ni.CellIndex) Then
                            PublicDictionariesListsObjects.PosIsByCellIndex.Add(ni.CellIndex, ni.PosID)
                        End If
                    End If

                    If xe.HasAttribute("MaxBaskets") Then
                        ni.MaxBaskets = CByte(Val(xe.GetAttribute("MaxBaskets")))
                    End If

                    If ni.PositionType = "Oven" Then
                        ni.DefineOvenCells()
                    End If

                    ' PositionInfosByPosIndex is keyed by 1-based load order, not by PosID.
                    Call PublicDictionariesListsObjects.PositionInfosByPosIndex.Add(Positions, ni)

                Case "Maintenance"
                    Dim m As New clsMaintenance(n)
                    m.ReadDataXML(xe)
                    ' A maintenance's bus ID is generated on each load rather than read from the
                    ' file. Each is registered in NodesByBusId below before the next element is
                    ' met, so successive maintenances take descending free IDs from 30000.
                    ni.DralaliaBusId = GetNewDralaliaBusID(ni)
                    ni.PositionsString = m.PositionsString
                    Call PublicDictionariesListsObjects.gMaintenances.Add(n)

                Case "Instrument"
                    Call PublicDictionariesListsObjects.gInstruments.Add(n)
                    ni.DralaliaBusLabel = xe.GetAttribute("DralaliaBusLabel")
                    If xe.HasAttribute("DralaliaBusAddress") Then ni.DralaliaBusAddress = CByte(Val(xe.GetAttribute("DralaliaBusAddress")))
                    ' An absent or zero address defaults to 16. LCIs gathers each distinct address
                    ' used by instruments and logic wires.
                    If ni.DralaliaBusAddress = 0 Then ni.DralaliaBusAddress = 16
                    If xe.HasAttribute("DralaliaBusId") Then ni.DralaliaBusId = CUShort(Val(xe.GetAttribute("DralaliaBusId")))
                    If xe.HasAttribute("POSITIONS") Then ni.PositionsString = xe.GetAttribute("POSITIONS")
                    If xe.HasAttribute("Decimals") Then ni.Decimals = CInt(Val(xe.GetAttribute("Decimals")))
                    If xe.HasAttribute("Format") Then ni.Format = xe.GetAttribute("Format").Trim()
                    If xe.HasAttribute("Unit") Then ni.Unit = xe.GetAttribute("Unit").Trim()
                    ' An empty unit is replaced, because DRALALIA needs a non-empty value.
                    If ni.Unit.Length = 0 Then ni.Unit = "No Unit" ' necessary for DRALALIA

                    ' A zero bus ID is replaced by a generated one, which is registered below in
                    ' NodesByBusId.
                    If ni.DralaliaBusId = 0 Then ni.DralaliaBusId = GetNewDralaliaBusID(ni)
                    If Not LCIs.Contains(ni.DralaliaBusAddress) Then LCIs.Add(ni.DralaliaBusAddress)

                Case "Accessory"
                    ni.DralaliaBusLabel = xe.GetAttribute("DralaliaBusLabel")
                    If xe.HasAttribute("DralaliaBusAddress") Then ni.DralaliaBusAddress = CByte(Val(xe.GetAttribute("DralaliaBusAddress")))
                    If ni.DralaliaBusAddress = 0 Then ni.DralaliaBusAddress = 16
                    If xe.HasAttribute("DralaliaBusId") Then ni.DralaliaBusId = CUShort(Val(xe.GetAttribute("DralaliaBusId")))
                    If xe.HasAttribute("POSITIONS") Then ni.PositionsString = xe.GetAttribute("POSITIONS")

                Case "Digital_Alarm"
                    ni.DralaliaBusLabel = xe.GetAttribute("DralaliaBusLabel")
                    If xe.HasAttribute("DralaliaBusAddress") Then ni.DralaliaBusAddress = CByte(Val(xe.GetAttribute("DralaliaBusAddress")))
                    If xe.HasAttribute("DralaliaBusId") Then ni.DralaliaBusId = CUShort(Val(xe.GetAttribute("DralaliaBusId")))
                    If xe.HasAttribute("POSITIONS") Then ni.PositionsString = xe.GetAttribute("POSITIONS")

                    ' Val converts to a number that becomes a Boolean, so "1" means True, and "0"
                    ' or a missing attribute means False.
                    ni.Digital = Val(xe.GetAttribute("Digital"))
                    ni.LogicWire = Val(xe.GetAttribute("LogicWire"))
                    ni.Output = CInt(Val(xe.GetAttribute("Output")))

                    If ni.LogicWire Then
                        ' Logic wires are indexed by GetLogicWireKey, where the first node with a
                        ' key wins, and they start checked in the tree.
                        Dim key As String = clsNodeInfo.GetLogicWireKey(ni)
                        If ni.Digital Then
                            ni.Unit = "On/Off"
                        Else
                            ni.Unit = "Raw"
                        End If
                        If Not LogicWireNodes.ContainsKey(key) Then Call LogicWireNodes.Add(key, n)
                        If Not LCIs.Contains(ni.DralaliaBusAddress) Then LCIs.Add(ni.DralaliaBusAddress)
                        n.Checked = True
                    End If

                Case "Cleaning_Line"
                    gCleaningLine = n
                    If xe.HasAttribute("Cell") Then
                        ni.CellIndex = CInt(Val(xe.GetAttribute("Cell")))
                    End If
                Case "Master_Basket"
                    ' Codes holds the first and last code as two-digit numbers, so "0512" maps
                    ' codes 5 to 12 to this element's Sequence. The "Template" entry is skipped.
                    ' SequencesByCode.Add raises if a code falls in two ranges.
                    If xe.GetAttribute("Codes") <> "Template" Then
                        Dim node_codes As String = xe.GetAttribute("Codes")
                        Dim seq As String = xe.GetAttribute("Sequence")
                        Dim c1, c2 As Byte
                        c1 = CByte(Left(node_codes, 2))
                        c2 = CByte(Right(node_codes, 2))
                        For c As Byte = c1 To c2
                            SequencesByCode.Add(c, seq)
                        Next
                    End If
            End Select

            ' Bus IDs are registered only for nodes that are not logic wires and have a nonzero
            ' ID; an ID already present keeps its first node.
            Dim i As UInt16 = ni.DralaliaBusId
            If Not ni.LogicWire AndAlso i > 0 Then
                If Not NodesByBusId.ContainsKey(i) Then
                    NodesByBusId.Add(i, n)
                End If
            End If
            ' The ID attribute is converted with CUShort and added with Add, so a missing or
            ' repeated ID raises here.
            ni.ID = CUShort(xe.GetAttribute("ID"))
            NodesByNodeID.Add(ni.ID, n)

            ' Add an identifier associating the node with its address
            Dim ba As Byte = ni.DralaliaBusAddress
            ' Several nodes can share a bus address, so each address keeps a list.
            If ba > 0 Then
                Dim nba As List(Of TreeNode)
                If PublicDictionariesListsObjects.NodesByBusAddress.ContainsKey(ba) Then
                    nba = PublicDictionariesListsObjects.NodesByBusAddress(ba)
                Else
                    nba = New List(Of TreeNode)
                    PublicDictionariesListsObjects.NodesByBusAddress.Add(ba, nba)
                End If
                nba.Add(n)
            End If
            Call SetNodeIcon(n)
            If frmLogger.StatusProgress.Visible Then
                AccLoadedNodes += 1
                ' Progress is reported every 100 loaded elements as a percentage of DocNodeCount;
                ' 300 of 1200 gives 25.
                If AccLoadedNodes Mod 100 = 0 Then
                    Call frmLogger.LoadProgressUpdate(CInt(AccLoadedNodes * 100 / DocNodeCount))
                End If
            End If
            ' Children include whitespace text nodes kept by PreserveWhitespace; the element check
            ' at the top skips them.
            For Each xnc As XmlNode In xn.ChildNodes
                Call LoadChildNodes(xnc, n)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes a map from PosID to cell for positions with a positive cell into the AutomaticProgram
    ''' attribute DefaultCellAssociations, in the form AssignCellsToPositions reads. Cells 3 and 5
    ''' for positions "A" and "B" give "A:3-B:5-". The attribute changes in memory only, and errors
    ''' are ignored.
    ''' </summary>
    Public Sub SaveCellAssociations()
        Dim cellAssociations As String = ""
        Dim n As clsNodeInfo
        For Each n In PositionInfosByPosIndex.Values
            If n.CellIndex > 0 Then
                cellAssociations &= n.PosID & ":" & n.CellIndex & "-"
            End If
        Next
        Try
            Dim x As XmlElement = gDoc.SelectSingleNode("descendant::AutomaticProgram")
            If Not x Is Nothing Then x.SetAttribute("DefaultCellAssociations", cellAssociations)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Applies DefaultCellAssociations to positions, registers chain positions by cell and records
    ''' each robot's serviced positions in its cell descriptions. It returns False when the
    ''' attribute is empty or when a position other than Loading or Unloading still has a negative
    ''' cell index, and True otherwise.
    ''' </summary>
    Public Function AssignCellsToPositions() As Boolean
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        AssignCellsToPositions = True

        Dim n As TreeNode = Nothing
        Dim s As String = ""
        Dim ni As clsNodeInfo = Nothing

        s = AttributeValue("AutomaticProgram", "DefaultCellAssociations")

        If s.Length > 0 Then
            Dim v As String()
            Dim sv As String
            Dim cid As Integer
            ' Splitting on "-" and then ":" reverses SaveCellAssociations' format. Entries whose
            ' ID is not a loaded position, or whose cell part is empty, are skipped.
            For Each sv In Split(s, "-")
                v = Split(sv, ":")
                If PublicDictionariesListsObjects.NodesByPosID.ContainsKey(v(0)) Then
                    If v(1).Length > 0 Then
                        n = NodesByPosID(v(0))
                        ni = n.Tag

                        cid = CInt(Val(v(1)))
                        ni.CellIndex = CInt(Val(v(1)))
                        If ni.PositionType = "Chain" Then
                            If ni.CellIndex > -1 Then ChainPositionsByCell.Add(CByte(ni.CellIndex), n)
                        End If
                    End If
                End If
            Next
            Dim rns As clsNodeInfo
            Dim prbID As Byte
            ' Only cells above 0 are written into the owner's CellDescriptions, indexed by cell
            ' number.
            For Each prbID In RobotAndLiftoutNodesByAddress.Keys
                rns = CType(PublicDictionariesListsObjects.RobotAndLiftoutNodesByAddress(prbID).Tag, clsNodeInfo)
                For Each n In rns.ServicedPositions().Values
                    ni = CType(n.Tag, clsNodeInfo)
                    If ni.CellIndex > 0 Then
                        rns.CellDescriptions(CByte(ni.CellIndex)).PosId = ni.PosID
                    End If
                Next
            Next
            Dim posError As String = ""
            Dim p As String
            For Each p In PublicDictionariesListsObjects.NodesByPosID.Keys
                n = PublicDictionariesListsObjects.NodesByPosID(p)
                ni = CType(n.Tag, clsNodeInfo)
                If ni.PositionType <> "Loading" And ni.PositionType <> "Unloading" Then
                    If ni.CellIndex < 0 Then posError &= p & ", "
                End If
            Next
            ' posError collects entries like "C, ", so any offending position makes its length
            ' exceed 2.
            If posError.Length > 2 Then AssignCellsToPositions = False
        Else
            AssignCellsToPositions = False
        End If
    End Function
    ''' <summary>
    ''' Works out which positions are loading and unloading stations from the distinct sequences in
    ''' SequencesByCode. A sequence's first character, or the group in a leading "(...)", is a
    ''' loading position; its last character, or the group in a trailing "(...)", is an unloading
    ''' one. For "(AB)CDE", A and B become Loading and E becomes Unloading; for "CD(EF)", C becomes
    ''' Loading and E and F become Unloading.
    ''' </summary>
    Private Sub AssignLoadingUnloadingTransferProperties()
        Try
            Dim list1 As New Dictionary(Of String, String)
            Dim list2 As New Dictionary(Of String, String)
            Dim list3 As New Dictionary(Of String, String)

            Dim n As TreeNode = Nothing
            For Each s1 As String In SequencesByCode.Values
                If list1.ContainsKey(s1) = False Then
                    list1.Add(s1, s1)
                End If
            Next
            Dim c As String
            For Each s1 As String In list1.Keys
                ' A leading group must close before the last character. "(AB)" alone yields no
                ' loading position, and since its "(" is at position 1, the trailing-group test
                ' yields no unloading position either.
                If s1.StartsWith("(") Then
                    Dim p As Integer = InStr(s1, ")")
                    If p > 0 AndAlso p < s1.Length Then
                        For i As Integer = 2 To p - 1
                            c = Mid(s1, i, 1)
                            If list2.ContainsKey(c) = False Then
                                list2.Add(c, c)
                            End If
                        Next
                    End If
                Else
                    c = Left(s1, 1)
                    If list2.ContainsKey(c) = False Then
                        list2.Add(c, c)
                    End If
                End If

                If s1.EndsWith(")") Then
                    Dim p As Integer = InStrRev(s1, "(")
                    If p > 0 AndAlso p > 1 Then
                        For i As Integer = p + 1 To s1.Length - 1
                            c = Mid(s1, i, 1)
                            If list3.ContainsKey(c) = False Then
                                list3.Add(c, c)
                            End If
                        Next
                    End If
                Else
                    c = Right(s1, 1)
                    If list3.ContainsKey(c) = False Then
                        list3.Add(c, c)
                    End If
                End If
            Next

            ' Unloading is applied after Loading, so a position found in both lists ends up as
            ' Unloading.
            list1 = list2
            Dim positionType As String = "Loading"

            For i As Integer = 1 To 2
                If i = 2 Then
                    list1 = list3
                    positionType = "Unloading"
                End If
                For Each s As String In list1.Keys
                    If PublicDictionariesListsObjects.NodesByPosID.ContainsKey(s) Then
                        CType(NodesByPosID(s).Tag(), clsNodeInfo).PositionType = positionType
                    Else
                        ' A sequence character with no loaded position halts in the debugger
                        ' through Stop when gExec is off, and is ignored otherwise.
                        If gExec = False Then Stop
                    End If
                Next
            Next
        Catch ex As Exception
            ' Any other error is shown only when gExec is off; the types already assigned stay.
            If gExec = False Then MsgBox(ex.Message)
        End Try

    End Sub
End Module
