' Synchronizes the configuration tree with an external .fsa XML file of alarms, instruments and
' logic wires. Open_FSA gets the file, then Analyze runs a fixed sequence: Initialize finds the
' installation, panel and logic-wire nodes, ParseFSA and ParseMachine fill keyed dictionaries from
' the file and from the tree, and Compare sorts the keys into added, removed and modified sets.
' AddItems and RemoveItems then change the tree, a text report is written, and InformUser shows a
' summary or the errors before saving or reloading. Every step shares the module-level
' dictionaries and error list, so the steps must run in that order.
Imports Logger2008.basXML
Imports System.Xml.Linq
Imports System.Text
Imports Logger2008.basGlobal
Imports Scripting
Imports Logger2008.basMessages

Module FSA

    ''' <summary>
    ''' Entries read from the .fsa file: alarms and instruments keyed by DralaliaBusId, logic wires
    ''' by the key from clsNodeInfo.GetLogicWireKey. ParseFSA replaces these on each run.
    ''' </summary>
    Private Alarms As New Dictionary(Of UInt16, clsNodeInfo)
    Private Instruments As New Dictionary(Of UInt16, clsNodeInfo)
    Private LogicWires As New Dictionary(Of String, clsNodeInfo)

    ''' <summary>
    ''' Matching entries from the current configuration tree, filled by ParseMachine with the same
    ''' kinds of key so that Compare can pair them one to one.
    ''' </summary>
    Private mAlarms As New Dictionary(Of UInt16, clsNodeInfo)
    Private mInstruments As New Dictionary(Of UInt16, clsNodeInfo)
    Private mLogicWires As New Dictionary(Of String, clsNodeInfo)

    ''' <summary>
    ''' Machine entries that differed from the file. By the time they are stored here,
    ''' ModifyNodeInfo has already copied the file values into them and into their XML elements.
    ''' </summary>
    Private mAlarmsMod As New Dictionary(Of UInt16, clsNodeInfo)
    Private mInstrumentsMod As New Dictionary(Of UInt16, clsNodeInfo)
    Private mLogicWiresMod As New Dictionary(Of String, clsNodeInfo)

    ''' <summary>
    ''' File entries with no machine counterpart, which AddItems inserts into the tree.
    ''' </summary>
    Private AlarmsAdd As New Dictionary(Of UInt16, clsNodeInfo)
    Private InstrumentsAdd As New Dictionary(Of UInt16, clsNodeInfo)
    Private LogicWiresAdd As New Dictionary(Of String, clsNodeInfo)

    ''' <summary>
    ''' Machine entries with no file counterpart, whose tree nodes RemoveItems deletes.
    ''' </summary>
    Private mAlarmsRem As New Dictionary(Of UInt16, clsNodeInfo)
    Private mInstrumentsRem As New Dictionary(Of UInt16, clsNodeInfo)
    Private mLogicWiresRem As New Dictionary(Of String, clsNodeInfo)

    ''' <summary>
    ''' Filled by AddItem and RemoveItem and cleared by Initialize. InformUser shows this list and
    ''' chooses between the error dialog and the summary by whether it is empty.
    ''' </summary>
    Private ee As New List(Of String) 'for errors

    ''' <summary>
    ''' Keyed by a one-character position ID. FindTarget and FindCommonAncestor look up keys cut
    ''' from gASSP, and CheckPositions uses its Count as the upper bound for position numbers.
    ''' </summary>
    Private Positions As New Dictionary(Of String, TreeNode) 'Lista cu pozitiile depinzand de masina din configuratie
    'se fixeaza dupa ce ne asiguram ca avem acces la config
    Private Installation As TreeNode = Nothing
    ''' <summary>
    ''' Fallback parent for new items when FindTarget finds no better node.
    ''' </summary>
    Private Panel As TreeNode = Nothing
    ''' <summary>
    ''' Parent for new logic wires. GetLogicWiresNode may leave it Nothing.
    ''' </summary>
    Private LogicWiresNode As TreeNode = Nothing

    ''' <summary>
    ''' Title of the result dialogs, translated once when the module is initialized.
    ''' </summary>
    Private Tit As String = gTR("Result from synchronization with FSA")

    ''' <summary>
    ''' Does nothing while a transmission is running or when EnsureSupervisor(False) refuses.
    ''' Otherwise it passes the loaded document, or Nothing if none was loaded, to Analyze.
    ''' </summary>
    Public Sub Open_FSA()
        If TransMissionOngoing Then Exit Sub
        If EnsureSupervisor(False) = False Then Exit Sub
        Analyze(OpenFsa())
    End Sub

    ''' <summary>
    ''' Must run before ParseFSA, because CheckPositions bounds position numbers by Positions.Count.
    ''' Returns False when the configuration has no Installation element or when any of the lookups
    ''' throws.
    ''' </summary>
    Private Function Initialize() As Boolean
        Dim xi As Xml.XmlElement = Nothing
        xi = gDoc.DocumentElement.SelectSingleNode("child::Installation")
        If xi Is Nothing Then Return False
        Try
            Installation = PublicDictionariesListsObjects.NodesByXml(xi)
            Dim xp As Xml.XmlElement = xi.SelectSingleNode("Control_Panel")
            Panel = NodesByXml(xp)
            LogicWiresNode = GetLogicWiresNode(Panel, xp)
            Positions = PublicDictionariesListsObjects.NodesByPosID
            ' A fresh list on each run, so errors from an earlier synchronization are not reported
            ' again.
            ee = New List(Of String) 'Lista cu erorile
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Makes sure Control_Panel has a Logic_Wires child that is also registered in NodesByXml. It
    ''' calls AddNode when the child is absent, and replaces the child when the XML element exists
    ''' without a tree node. The element is looked up again after each AddNode call rather than
    ''' taken from a return value. Returns the registered tree node, or Nothing if none is found
    ''' after these steps.
    ''' </summary>
    Private Function GetLogicWiresNode(parentPanel As TreeNode, xp As Xml.XmlElement) As TreeNode
        Dim result As TreeNode = Nothing
        Dim xlw As Xml.XmlElement = xp.SelectSingleNode("Logic_Wires")
        Dim lwnode As TreeNode = Nothing
        If xlw Is Nothing Then
            lwnode = AddNode(parentPanel, "Logic_Wires", gTR("Logic Wires"), Nothing, Nothing, False)
            xlw = xp.SelectSingleNode("Logic_Wires")
        End If
        If NodesByXml.ContainsKey(xlw) = False Then
            ' The orphan element is detached before AddNode is called, so the later
            ' SelectSingleNode cannot return it.
            xlw.ParentNode.RemoveChild(xlw)
            lwnode = AddNode(parentPanel, "Logic_Wires", gTR("Logic Wires"), Nothing, Nothing, False)
        End If
        xlw = xp.SelectSingleNode("Logic_Wires")
        If NodesByXml.ContainsKey(xlw) Then
            result = NodesByXml(xlw)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Stops silently on a missing document or a failed Initialize. Compare needs both parsed sets,
    ''' AddItems, RemoveItems and the report act on Compare's results, and InformUser saves or
    ''' reloads last. Tree redrawing is suspended around the edits, so the many node changes repaint
    ''' once.
    ''' </summary>
    Private Sub Analyze(ByVal dx As XDocument)
        If dx Is Nothing Then Return
        If Initialize() = False Then Return
        ParseFSA(dx)
        ParseMachine()
        Compare()
        frmLogger.tvwBox.BeginUpdate()
        AddItems()
        DetailedSynchronizationReport()
        RemoveItems()
        frmLogger.tvwBox.EndUpdate()
        InformUser()
    End Sub

    ''' <summary>
    ''' Returns Nothing when no configuration is open (CurrentPath is empty), when the dialog is
    ''' cancelled, or when XDocument.Load fails, in which case the message and path are shown. With
    ''' an empty path, the dialog proposes the configuration's base name with the .fsa extension in
    ''' the same folder, so line1.xml proposes line1.fsa.
    ''' </summary>
    Private Function OpenFsa(Optional path As String = "") As XDocument
        Dim doc As XDocument = Nothing
        Dim curdiag As String = CurrentPath()
        If curdiag.Length > 0 Then
            If path.Length = 0 Then
                With frmLogger.OpenFileDialog1
                    .InitialDirectory = fso.GetParentFolderName(curdiag)
                    .FileName = fso.GetBaseName(curdiag) & ".fsa"
                    .AddExtension = True
                    .Filter = "Dralalia System Alarms files (*.fsa)|*.fsa"
                    .FilterIndex = 1
                    .Multiselect = False
                    If .ShowDialog = DialogResult.OK Then
                        path = .FileName
                    End If
                End With
            End If
            If path.Length > 0 Then
                Try
                    doc = XDocument.Load(path)
                Catch ex As Exception
                    MsgBox(ex.Message & vbCrLf & path)
                End Try
            End If
        End If
        Return doc
    End Function

    ''' <summary>
    ''' Each AlarmsQuery child of the root becomes one alarm or instrument, each LogicWiresQuery
    ''' child becomes one logic wire, and other elements are ignored. Fields are matched by local
    ''' name, and unknown fields are skipped. When two entries share a key, only the first is kept.
    ''' </summary>
    Private Sub ParseFSA(ByVal d As XDocument)
        Alarms = New Dictionary(Of UInt16, clsNodeInfo)
        Instruments = New Dictionary(Of UInt16, clsNodeInfo)
        LogicWires = New Dictionary(Of String, clsNodeInfo)
        For Each n As XNode In d.Root.Nodes
            If n.NodeType <> Xml.XmlNodeType.Element Then Continue For
            Dim e As XElement = CType(n, XElement)
            Dim ns As String = e.Name.LocalName
            Select Case ns
                Case "AlarmsQuery"
                    Dim ni As New clsNodeInfo
                    For Each na As XNode In e.Nodes
                        Dim a As XElement = CType(na, XElement)
                        Dim v As String = a.Value
                        Dim vn As String = a.Name.LocalName
                        If vn = "lb" Then
                            ' Val reads the leading number and gives 0 when there is none, so an
                            ' entry without a numeric lb gets id 0.
                            ni.DralaliaBusId = Val(v)
                        ElseIf vn = "description_a" Then
                            ' Carriage returns and line feeds are stripped so the label is a
                            ' single line.
                            If v.Length > 0 Then
                                v = Replace(v, vbCr, "")
                                v = Replace(v, vbLf, "")
                                ni.DralaliaBusLabel = v
                            End If
                        ElseIf vn = "_cod" Then
                            ' Only the codes 15 and 53 mark a digital alarm. Every other code
                            ' makes the entry an instrument.
                            ni.Digital = (v = "15" Or v = "53")
                        ElseIf vn = "POSITION" Then 'PositionsString
                            If v.Length > 0 Then
                                ' Spaces are removed here, and CheckPositions filters the rest.
                                ni.PositionsString = Replace(v, " ", "")
                            End If
                        ElseIf vn = "format" Then  'v= ##0.0
                            ni.Format = v
                            ' Decimals counts the characters after the first dot, so "##0.00" gives
                            ' 2 and a format without a dot, such as "##0", gives 0.
                            Dim s As String() = Split(v & ".", ".")
                            ni.Decimals = Len(s(1))
                        ElseIf vn = "UM" Then
                            ni.Unit = v
                        ElseIf vn = "target" Then
                            ' The bus address is derived as 14 + 2 × target: target 3 gives 20,
                            ' and target 0 gives 14.
                            ni.DralaliaBusAddress = 14 + 2 * Val(v)
                        End If
                    Next
                    ' Runs before the entry is stored and relies on Positions already being set by
                    ' Initialize.
                    CheckPositions(ni)
                    Dim u As UInt16 = ni.DralaliaBusId
                    Dim d1 As Dictionary(Of UInt16, clsNodeInfo) = Instruments
                    ' Digital entries go to Alarms, and all others go to Instruments.
                    If ni.Digital Then d1 = Alarms
                    If d1.ContainsKey(u) = False Then
                        d1.Add(u, ni)
                    End If
                Case "LogicWiresQuery"
                    Dim ni As New clsNodeInfo
                    ni.LogicWire = True
                    For Each na As XElement In e.Elements()
                        Dim v As String = na.Value
                        Dim vn As String = na.Name.LocalName
                        If vn = "_lb" Then
                            ni.DralaliaBusId = Val(v)
                        ElseIf vn = "target" Then
                            ni.DralaliaBusAddress = 14 + 2 * Val(v)
                        ElseIf vn = "value" Then
                            ni.DralaliaBusLabel = v
                        ElseIf vn = "dpu_n" Then
                            ni.Output = Val(v)
                        ElseIf vn = "isAnalog" Then
                            ' Digital is the inverse of isAnalog. Only the exact lowercase text
                            ' false sets it True, and any other text, such as False, sets it
                            ' False.
                            ni.Digital = (v = "false")
                        End If
                    Next
                    ' ParseMachine builds machine keys with the same GetLogicWireKey call, so
                    ' Compare can match logic wires by this string.
                    Dim s As String = clsNodeInfo.GetLogicWireKey(ni)
                    If LogicWires.ContainsKey(s) = False Then
                        LogicWires.Add(s, ni)
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Collects the Digital_Alarm nodes, sending those flagged LogicWire to mLogicWires and the
    ''' rest to mAlarms, then collects the Instrument nodes into mInstruments. For a duplicate key,
    ''' the first node found is kept.
    ''' </summary>
    Private Sub ParseMachine()
        mAlarms = New Dictionary(Of UInt16, clsNodeInfo)
        mInstruments = New Dictionary(Of UInt16, clsNodeInfo)
        mLogicWires = New Dictionary(Of String, clsNodeInfo)

        For Each n As clsNodeInfo In GetNodeInfosOfXmlName("Digital_Alarm", Nothing, False, "")
            If n.LogicWire Then
                Dim k As String = clsNodeInfo.GetLogicWireKey(n)
                If mLogicWires.ContainsKey(k) = False Then
                    mLogicWires.Add(k, n)
                End If
            Else
                Dim u As UInt16 = n.DralaliaBusId
                If mAlarms.ContainsKey(u) = False Then mAlarms.Add(u, n)
            End If
        Next

        For Each n As clsNodeInfo In GetNodeInfosOfXmlName("Instrument", Nothing, False, "")
            Dim u As UInt16 = n.DralaliaBusId
            If mInstruments.ContainsKey(u) = False Then
                mInstruments.Add(u, n)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns True when the file entry differs from the machine entry, and then overwrites the
    ''' machine entry and its XML attributes with the file values. Address, label, LogicWire,
    ''' Digital and Output are always compared. Positions, decimals, unit and format are compared
    ''' only for non-logic-wires, which ParseFSA never fills for logic wires. Because Compare calls
    ''' it, modifications are applied during comparison, not in AddItems or RemoveItems.
    ''' </summary>
    Private Function ModifyNodeInfo(local As clsNodeInfo, extern As clsNodeInfo) As Boolean
        ModifyNodeInfo = False
        Dim x As Xml.XmlElement = local.XmlElement
        If extern.DralaliaBusAddress <> local.DralaliaBusAddress _
        OrElse extern.DralaliaBusLabel <> local.DralaliaBusLabel _
        OrElse extern.LogicWire <> local.LogicWire _
        OrElse extern.Digital <> local.Digital _
        OrElse extern.Output <> local.Output Then
            ModifyNodeInfo = True
        End If

        If ModifyNodeInfo = False AndAlso local.LogicWire = False Then
            If extern.PositionsString <> local.PositionsString _
            OrElse extern.Decimals <> local.Decimals _
            OrElse extern.Unit <> local.Unit _
            OrElse extern.Format <> local.Format Then
                ModifyNodeInfo = True
            End If
        End If

        If ModifyNodeInfo Then

            local.DralaliaBusAddress = extern.DralaliaBusAddress
            x.SetAttribute("DralaliaBusAddress", extern.DralaliaBusAddress.ToString)

            local.DralaliaBusLabel = extern.DralaliaBusLabel
            x.SetAttribute("DralaliaBusLabel", extern.DralaliaBusLabel)

            local.LogicWire = extern.LogicWire
            x.SetAttribute("LogicWire", ConvertBooleanToString(extern.LogicWire))

            local.Digital = extern.Digital
            x.SetAttribute("Digital", ConvertBooleanToString(extern.Digital))

            local.Output = extern.Output
            x.SetAttribute("Output", extern.Output.ToString)

            ' Tested after LogicWire was overwritten, so the file's flag decides whether the
            ' position and format attributes are copied.
            If Not local.LogicWire Then
                local.PositionsString = extern.PositionsString
                x.SetAttribute("POSITIONS", extern.PositionsString)

                local.Decimals = extern.Decimals
                x.SetAttribute("Decimals", extern.Decimals.ToString)

                local.Unit = extern.Unit
                x.SetAttribute("Unit", extern.Unit)

                local.Format = extern.Format
                x.SetAttribute("Format", extern.Format)
            End If

        End If

    End Function

    ''' <summary>
    ''' A file key found among the machine keys is checked by ModifyNodeInfo and recorded if it
    ''' changed. A file key absent from the machine keys is queued for adding, and a machine key
    ''' absent from the file is queued for removal. Unchanged entries appear in no set. The modified
    ''' sets hold machine objects, and the added sets hold file objects.
    ''' </summary>
    Private Sub Compare()

        AlarmsAdd = New Dictionary(Of UInt16, clsNodeInfo)
        InstrumentsAdd = New Dictionary(Of UInt16, clsNodeInfo)
        LogicWiresAdd = New Dictionary(Of String, clsNodeInfo)
        mAlarmsMod = New Dictionary(Of UInt16, clsNodeInfo)
        mInstrumentsMod = New Dictionary(Of UInt16, clsNodeInfo)
        mLogicWiresMod = New Dictionary(Of String, clsNodeInfo)

        'De adaugat elemente existente acum si nu existente in baza 
        For Each u As UInt16 In Alarms.Keys
            If mAlarms.ContainsKey(u) Then
                'posibila modificare
                Dim n As clsNodeInfo = mAlarms(u)
                If ModifyNodeInfo(n, Alarms(u)) Then mAlarmsMod.Add(u, n)
            Else
                'posibila adaugare
                If AlarmsAdd.ContainsKey(u) = False Then AlarmsAdd.Add(u, Alarms(u))
            End If
        Next

        For Each u As UInt16 In Instruments.Keys
            If mInstruments.ContainsKey(u) Then
                'posibila modificare
                Dim n As clsNodeInfo = mInstruments(u)
                If ModifyNodeInfo(n, Instruments(u)) Then mInstrumentsMod.Add(u, n)
            Else
                'posibila adaugare
                If InstrumentsAdd.ContainsKey(u) = False Then InstrumentsAdd.Add(u, Instruments(u))
            End If
        Next

        For Each s As String In LogicWires.Keys
            If mLogicWires.ContainsKey(s) Then
                'posibila modificare
                Dim n As clsNodeInfo = mLogicWires(s)
                If ModifyNodeInfo(n, LogicWires(s)) Then mLogicWiresMod.Add(s, n)
            Else
                'posibila adaugare
                If LogicWiresAdd.ContainsKey(s) = False Then LogicWiresAdd.Add(s, LogicWires(s))
            End If
        Next
        'iata cealalta bucata
        mAlarmsRem = New Dictionary(Of UInt16, clsNodeInfo)
        mInstrumentsRem = New Dictionary(Of UInt16, clsNodeInfo)
        mLogicWiresRem = New Dictionary(Of String, clsNodeInfo)
        ''''''''''''''''''''''''''' eliminat element care nu mai exista in noua versiune
        For Each u As UInt16 In mAlarms.Keys
            If Alarms.ContainsKey(u) = False Then
                If mAlarmsRem.ContainsKey(u) = False Then
                    mAlarmsRem.Add(u, mAlarms(u))
                End If
            End If
        Next

        For Each u As UInt16 In mInstruments.Keys
            If Instruments.ContainsKey(u) = False Then
                If mInstrumentsRem.ContainsKey(u) = False Then
                    mInstrumentsRem.Add(u, mInstruments(u))
                End If
            End If
        Next

        For Each s As String In mLogicWires.Keys
            If LogicWires.ContainsKey(s) = False Then
                If mLogicWiresRem.ContainsKey(s) = False Then
                    mLogicWiresRem.Add(s, mLogicWires(s))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Chooses the parent tree node for a new item. An entry with exactly one position goes under
    ''' that position's node. Otherwise a logic wire goes under LogicWiresNode, and any other entry
    ''' goes under the common parent of its positions. Panel is the fallback when the position is
    ''' out of range, the lookup throws, or no common parent exists.
    ''' </summary>
    Private Function FindTarget(ni As clsNodeInfo) As TreeNode
        Dim f As Integer = GetFirstWorkingPosition(True)
        Dim l As List(Of Integer) = ListOfPositions(ni)
        FindTarget = Panel
        If l.Count = 1 Then
            Dim p As Integer = l.Item(0)
            If p > 0 And p <= Positions.Count Then
                Try
                    ' The position number is offset by the first working position and used as a
                    ' character index into gASSP, and that character is the Positions key. For
                    ' example, p = 2 and f = 1 select the third character.
                    Dim dp As TreeNode = Positions(Mid(gASSP, p + f, 1))
                    If dp Is Nothing = False Then
                        FindTarget = dp
                    End If
                Catch ex As Exception
                End Try
            End If
        ElseIf ni.LogicWire Then
            FindTarget = LogicWiresNode
        Else
            Dim p As TreeNode = FindCommonAncestor(ni)
            If p Is Nothing = False Then
                FindTarget = p
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the parent shared by the nodes of all listed positions, or Nothing as soon as two of
    ''' them have different parents. With no positions the loop does not run and Nothing is
    ''' returned, so FindTarget falls back to Panel. Uses the same gASSP indexing as FindTarget.
    ''' </summary>
    Function FindCommonAncestor(ni As clsNodeInfo) As TreeNode
        Dim common As TreeNode = Nothing
        Dim f As Integer = GetFirstWorkingPosition(True)
        For Each i As Integer In ListOfPositions(ni)
            Dim pnode As TreeNode = Positions(Mid(gASSP, i + f, 1))
            If common Is Nothing Then
                common = pnode.Parent
            ElseIf pnode.Parent Is common = False Then
                common = Nothing
                Exit For
            End If
        Next
        Return common
    End Function

    ''' <summary>
    ''' Failures are recorded by RemoveItem and do not stop the remaining removals.
    ''' </summary>
    Private Sub RemoveItems()
        For Each ni As clsNodeInfo In mAlarmsRem.Values
            RemoveItem(ni)
        Next
        For Each ni As clsNodeInfo In mInstrumentsRem.Values
            RemoveItem(ni)
        Next
        For Each ni As clsNodeInfo In mLogicWiresRem.Values
            RemoveItem(ni)
        Next
    End Sub

    ''' <summary>
    ''' Logic wires are also created as Digital_Alarm elements, which is where ParseMachine looks
    ''' for them, telling them apart by their LogicWire flag.
    ''' </summary>
    Private Sub AddItems()
        For Each k As UInt16 In AlarmsAdd.Keys
            AddItem("Digital_Alarm", AlarmsAdd(k))
        Next
        For Each k As UInt16 In InstrumentsAdd.Keys
            AddItem("Instrument", InstrumentsAdd(k))
        Next
        For Each k As String In LogicWiresAdd.Keys
            AddItem("Digital_Alarm", LogicWiresAdd(k))
        Next
    End Sub

    ''' <summary>
    ''' Looks up the tree node for the entry's XML element and removes it. Any failure, including an
    ''' element with no tree node, is logged to ee under the entry's Text or, if that is empty, its
    ''' Description.
    ''' </summary>
    Private Sub RemoveItem(ByVal ni As clsNodeInfo)
        Try
            Dim p As TreeNode = NodesByXml(ni.XmlElement)
            basXML.RemoveNode(p, False)
        Catch ex As Exception
            Dim s As String = ni.Text
            If s.Length = 0 Then s = ni.Description
            ee.Add("Could not remove " & s & " " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Places the entry under the node FindTarget chooses and passes the clsNodeInfo to AddNode
    ''' with it. xn is used only in the error text, where logic wires are named Logic_Wire.
    ''' </summary>
    Private Sub AddItem(ByVal xmlName As String, ByVal ni As clsNodeInfo)
        Dim txt As String = ni.DralaliaBusLabel
        Dim xn As String = xmlName
        If ni.LogicWire Then xn = "Logic_Wire"
        Try
            Dim p As TreeNode = FindTarget(ni)
            basXML.AddNode(p, xmlName, txt, ni, Nothing, False)
        Catch ex As Exception
            If ni.LogicWire Then
                ee.Add("Could not add " & xn & " " & txt & " " & ex.Message)
            Else
                ee.Add("Could not add " & xn & " " & txt & " " & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' With errors, it lists at most the first eight, adds the total count, and asks whether to
    ''' keep the import. Answering No reloads the configuration from disk and returns before saving,
    ''' discarding all changes. Without errors, it shows the added, removed and modified counts and
    ''' can open the report. Both remaining paths end by saving gDoc over the current configuration
    ''' file.
    ''' </summary>
    Private Sub InformUser()
        Dim s As String = Tit & ":" & vbCrLf

        If ee.Count > 0 Then
            Dim i As Integer = 0
            For Each e As String In ee
                s &= e & vbCrLf
                i += 1
                ' i counts the messages already shown, so the cut comes after the eighth: with 12
                ' errors, the dialog lists 8 and then Total errors = 12.
                If i > 7 Then
                    s = s & "...." & gTR("Total errors") & " = " & ee.Count & vbCrLf
                    Exit For
                End If
            Next
            s &= vbCrLf & gTR("Do you want to save the import anyway?")
            If MsgBox(s, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Tit) = MsgBoxResult.No Then
                ReloadFileWithoutSaving()
                Return
            End If
        Else
            s &= gTR("Added") & ":" & vbCrLf & vbTab & AlarmsAdd.Count & " " & gTR("Alarms") & vbCrLf _
        & vbTab & InstrumentsAdd.Count & " " & gTR("Instruments") & vbCrLf _
        & vbTab & LogicWiresAdd.Count & " " & gTR("Logic wires") & vbCrLf _
        & gTR("Removed") & ":" & vbCrLf & vbTab & mAlarmsRem.Count & " " & gTR("Alarms") & vbCrLf _
        & vbTab & mInstrumentsRem.Count & " " & gTR("Instruments") & vbCrLf _
        & vbTab & mLogicWiresRem.Count & " " & gTR("Logic wires") & vbCrLf _
        & gTR("Modified") & ":" & vbCrLf & vbTab & mAlarmsMod.Count & " " & gTR("Alarms") & vbCrLf _
        & vbTab & mInstrumentsMod.Count & " " & gTR("Instruments") & vbCrLf _
        & vbTab & mLogicWiresMod.Count & " " & gTR("Logic wires") & vbCrLf _
        & vbCrLf & "Open detailed report now?"
            If FSA_Synch_InformUser(s, Tit) = MsgBoxResult.Yes Then
                Dim f As String = gAppPath & "\Detailed FSA Synch Report.txt"
                ' Opens the report with the program associated with .txt files;
                ' DetailedSynchronizationReport has already written it during Analyze.
                System.Diagnostics.Process.Start(f)
            End If
        End If

        gDoc.Save(CurrentPath())
    End Sub
    'Makes a detailed synch report and writes it to file
    Private Function DetailedSynchronizationReport() As String

        ' Lists alarms, instruments and logic wires in turn, each split into Added, Removed and
        ' Modified, with selected attributes read from each entry's XML element. Alarm and
        ' instrument entries without an element are skipped. The file is overwritten on each run,
        ' and its path is returned.
        Dim f As String = gAppPath & "\Detailed FSA Synch Report.txt"
        Dim t1 As String = vbTab
        Dim t2 As String = t1 & t1
        Dim s As New Text.StringBuilder
        Dim i As Integer = -1 'Change of status index
        ' Indexed by i, so this order must match the dictionary arrays below: added, removed,
        ' modified.
        Dim sRemoved As String() = {gTR("Added"), gTR("Removed"), gTR("Modified")}
        s.AppendLine(f & " " & gTR("Prepared") & " " & Now.ToString(DateFormat))

        s.AppendLine()
        s.AppendLine(gTR("Alarms"))

        Dim d As Dictionary(Of UInt16, clsNodeInfo)
        Dim kAlarms() As Dictionary(Of UInt16, clsNodeInfo) = {AlarmsAdd, mAlarmsRem, mAlarmsMod}

        i = -1
        For Each d In kAlarms
            i += 1
            s.AppendLine(t1 & sRemoved(i) & ":")
            For Each k As UInt16 In d.Keys
                Dim ni As clsNodeInfo = d(k)
                Dim x As Xml.XmlElement = ni.XmlElement
                If x Is Nothing Then Continue For
                s.Append(t2)
                ' Looping over the names on the outside fixes the output order, whatever the order
                ' of the attributes in the element.
                For Each v As String In Split("DralaliaBusLabel DralaliaBusAddress DralaliaBusId", " ")
                    For Each a As Xml.XmlAttribute In x.Attributes
                        If a.Name = v Then
                            s.Append(v & "=" & a.Value & " ")
                        End If
                    Next
                Next
                s.AppendLine()
            Next
        Next

        s.AppendLine()
        s.AppendLine(gTR("Instruments"))

        Dim iInstruments() As Dictionary(Of UInt16, clsNodeInfo) = {InstrumentsAdd, mInstrumentsRem, mInstrumentsMod}

        i = -1
        For Each d In iInstruments
            i += 1
            s.AppendLine(t1 & sRemoved(i) & ":")
            For Each k As UInt16 In d.Keys
                Dim ni As clsNodeInfo = d(k)
                Dim x As Xml.XmlElement = ni.XmlElement
                If x Is Nothing Then Continue For
                s.Append(t2)
                For Each v As String In Split("DralaliaBusLabel DralaliaBusAddress DralaliaBusId Unit Decimals", " ")
                    For Each a As Xml.XmlAttribute In x.Attributes
                        If a.Name = v Then
                            s.Append(v & "=" & a.Value & " ")
                        End If
                    Next
                Next
                s.AppendLine()
            Next
        Next

        s.AppendLine()
        s.AppendLine(gTR("Logic Wires"))

        Dim kLogicWires() As Dictionary(Of String, clsNodeInfo) = {LogicWiresAdd, mLogicWiresRem, mLogicWiresMod}

        i = -1
        For Each d3 As Dictionary(Of String, clsNodeInfo) In kLogicWires
            i += 1
            s.AppendLine(t1 & sRemoved(i) & ":")
            For Each k3 As String In d3.Keys
                Dim ni As clsNodeInfo = d3(k3)
                Dim x As Xml.XmlElement = ni.XmlElement
                s.Append(t2)
                For Each v As String In Split("DralaliaBusLabel DralaliaBusAddress DralaliaBusId Output Digital", " ")
                    For Each a As Xml.XmlAttribute In x.Attributes
                        If a.Name = v Then
                            s.Append(v & "=" & a.Value & " ")
                        End If
                    Next
                Next
                s.AppendLine()
            Next
        Next
        ' Opened for writing with creation enabled and TristateFalse, so an existing report is
        ' replaced and the text is written as ASCII.
        Dim ts As TextStream = fso.OpenTextFile(f, IOMode.ForWriting, True, Tristate.TristateFalse)
        ts.Write(s.ToString)
        ts.Close()
        Return f
    End Function

    ''' <summary>
    ''' Discards in-memory changes by clearing IniDoc, closing gDB, emptying the tree and closing
    ''' the XML, then reopens the same file through frmLogger.OpenFile. The path is read first
    ''' because it is still needed after the document is closed.
    ''' </summary>
    Public Sub ReloadFileWithoutSaving()
        Dim curdiag As String = CurrentPath()
        IniDoc = Nothing
        gDB.Close()
        frmLogger.tvwBox.Nodes.Clear()
        basXML.CloseXML()
        frmLogger.OpenFile(curdiag)

    End Sub

    ''' <summary>
    ''' Returns the zero-based index in gASSP of the first working position ID. A stored
    ''' FirstWorkingPosition attribute is used directly, so an ID that is the third character of
    ''' gASSP gives 2. Otherwise the user is prompted, starting from the first serviced position of
    ''' the first RobotAndLiftoutNodesByAddress entry, until one valid character is given. An empty
    ''' answer returns the default 1 when Required is False; when Required is True, it adds a
    ''' reminder to the prompt and asks again.
    ''' </summary>
    Function GetFirstWorkingPosition(Required As Boolean) As Integer
        Dim ret As Integer = 1
        Dim boxTitle As String = gTR("First working position")
        Dim s As String = AttributeValue("AutomaticProgram", "FirstWorkingPosition")
        If s.Length = 0 Then
            Dim nif As clsNodeInfo = RobotAndLiftoutNodesByAddress.Values(0).Tag
            s = Left(frmCells.ServicedPositionsString(nif), 1)
            Dim prompt As String = gTR("First working position was not found.") & _
                vbCrLf & gTR("Please submit ID for the first working position.") & _
                vbCrLf & gTR("Valid Position IDs") & " = " & gASSP
            Do
                s = InputBox(prompt, boxTitle, s)
                Dim sty As MsgBoxStyle = MsgBoxStyle.Exclamation
                If s.Length > 0 OrElse s.Trim.Length > 0 Then
                    If s.Length = 1 Then
                        If InStr(gASSP, s) > 0 Then
                            ret = InStr(gASSP, s) - 1
                            Dim ndoc As Xml.XmlNode = gDoc.DocumentElement.SelectSingleNode("descendant::AutomaticProgram")
                            If ndoc Is Nothing = False Then
                                Dim a As Xml.XmlAttribute = gDoc.CreateAttribute("FirstWorkingPosition")
                                a.Value = s
                                ' Stored on the first AutomaticProgram descendant so later calls
                                ' read it instead of prompting. If there is no such element, the
                                ' value applies to this call only.
                                CType(ndoc, Xml.XmlElement).Attributes.Append(a)
                            End If
                            Exit Do
                        Else
                            MsgBox(gTR("Position ID is not valid") & vbCrLf & "'" & s & "'", sty, boxTitle)
                        End If
                    Else
                        MsgBox(gTR("Position ID is one character only!" & vbCrLf & s), sty, boxTitle)
                    End If
                Else
                    If Required Then
                        Dim q As String = gTR("First working position is required!")
                        If InStr(prompt, q) = 0 Then prompt = prompt & vbCrLf & q
                    Else
                        Exit Do
                    End If
                End If
            Loop
        Else
            ' A stored ID that is not in gASSP makes InStr return 0, which gives -1.
            ret = InStr(gASSP, s) - 1
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Expands a position string into numbers: "1,3-5" gives 1, 3, 4, 5, and an empty string gives
    ''' an empty list. When gExec is set, runtime errors are skipped with On Error Resume Next;
    ''' otherwise they reach the caller.
    ''' </summary>
    Private Function ListOfPositions(ByVal ni As clsNodeInfo) As List(Of Integer)
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        Dim ret As New List(Of Integer)
        If ni.PositionsString.Length > 0 Then
            Dim s As String = ni.PositionsString
            Dim c As String
            Dim a1() As String = Split(s, ",")
            For Each c In a1
                If InStr(c, "-") > 0 Then
                    Dim n1() As String = Split(c, "-")
                    Dim i1 As Integer = Val(n1(0))
                    Dim i2 As Integer = Val(n1(1))
                    ' A reversed range such as 5-3 adds nothing, because the loop does not run.
                    For i As Integer = i1 To i2
                        ret.Add(i)
                    Next
                Else
                    ret.Add(Val(c))
                End If
            Next
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Keeps only digits, commas and hyphens. It then drops single numbers outside 0 to
    ''' Positions.Count - 1 and repeated single numbers, and keeps a range only if it starts and
    ''' ends with a digit, is ascending, starts above 0 and ends below Positions.Count. With 10
    ''' positions, "1, 2,2,5-7,12,8-3" becomes "1,2,5-7", and a string with nothing left becomes
    ''' empty.
    ''' </summary>
    Private Sub CheckPositions(ByVal ni As clsNodeInfo)
        Dim s1 As String = "" 'temporar variabila de pozitii filtrate
        Dim s As String = Trim(ni.PositionsString)
        If s.Length > 0 Then
            Dim s2 As String = "" 'temporar variabila de pozitii intermediara

            For x1 As Integer = 1 To s.Length
                Dim c As String = Mid(s, x1, 1)
                If InStr("0123456789-,", c) > 0 Then
                    s1 &= c
                End If
            Next

            Dim a1() As String = Split(s1, ",")
            s1 = ""
            For Each a As String In a1
                If Len(a) > 0 Then
                    Dim p As Integer = InStr(a, "-")
                    If p = 0 Then
                        Dim x As Integer = Val(a)
                        If x > -1 And x < Positions.Count Then
                            ' Wrapping both sides in commas keeps 1 from matching inside 11.
                            If InStr("," & s1, "," & x & ",") = 0 Then s1 &= x & ","
                        End If
                    ElseIf a Like "#*-*#" Then
                        Dim n1 As Integer = Val(Left(a, p - 1))
                        Dim n2 As Integer = Val(Mid(a, p + 1))
                        If n2 >= n1 Then
                            If n1 > 0 And n2 < Positions.Count Then
                                s1 &= n1 & "-" & n2 & ","
                                a = ""
                            End If
                        End If
                    End If
                End If
            Next
            ' Strips the trailing comma that every kept item adds.
            If Len(s1) > 1 Then
                s1 = Left(s1, Len(s1) - 1)
            Else
                s1 = ""
            End If
        End If
        ni.PositionsString = s1
    End Sub

End Module
