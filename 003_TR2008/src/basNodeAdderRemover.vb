' Keeps the XML document gDoc and its tree views in step when nodes are renamed, created,
' reindexed, copied, moved or removed. Each edit changes the XML first, then validates it against
' the document's schema and rebuilds the affected tree nodes. MakeTreeNodeDictionary is called
' after the tree changes so that the NodePerXML lookups done afterwards find the new nodes. New
' elements get their mandatory attributes and children from their XSDNode description. They are
' placed in schema order, or in X order for D and R elements. Changes are then recorded through
' AdderTransaction and DeleteTransaction, with a move grouped between StartComplex and EndComplex.
Imports System.Xml

Module basNodeAdderRemover

    ''' <summary>
    ''' Changes a node's caption by detaching it and reinserting it at its old index, so it keeps
    ''' its place among its siblings. A root node is looked up in tvwBox's collection, or otherwise
    ''' in tvwImp's. When Reposition is set and the node is visible, it becomes the selected node.
    ''' </summary>
    Public Sub RenameNode(ByVal n As TreeNode, ByVal Name As String, Optional Reposition As Boolean = True)

        Dim tvn As TreeNodeCollection

        If n.TreeView Is frmMain.tvwBox Then
            tvn = frmMain.tvwBox.Nodes
        Else
            tvn = frmMain.tvwImp.Nodes
        End If
        If Not n.Parent Is Nothing Then tvn = n.Parent.Nodes
        ' The index is read before Remove: Mono resets it to 0 on a detached node.
        Dim Index As Integer = n.Index
        n.Remove()
        n.Text = Name
        tvn.Insert(Index, n)
        If Reposition Then
            If n.IsVisible Then n.TreeView.SelectedNode = n
        End If

    End Sub

    ''' <summary>
    ''' Adds the number of nodes at every depth below nn to x, so x must be initialised by the
    ''' caller. For example, two children with three children each add 2 + 3 + 3 = 8.
    ''' </summary>
    Public Sub DescendantsCount(ByVal nn As TreeNodeCollection, ByRef x As Integer)
        Dim n As TreeNode
        x += nn.Count
        For Each n In nn
            DescendantsCount(n.Nodes, x)
        Next
    End Sub

    Private AddCommentInputInProgress As Boolean
    ''' <summary>
    ''' Prompts for a description of the element at Xpath under xr, stores it in that element's D
    ''' attribute and returns the entered text, or "" when nothing applies. If Xpath finds nothing,
    ''' the element is created under its parent path. When that parent is Flags, the flag may also
    ''' be shared with other robots or lift-outs through AddFlagsConfiguration.
    ''' </summary>
    Public Function AddMissingDescription(ByVal xr As XmlElement, ByVal ar As Argument, ByVal Index As String, ByVal Xpath As String) As String
        Dim msg As String
        Dim sdesc As String = ""
        Dim DescNode As TreeNode = Nothing
        Dim fl As XSDNode
        Dim xx As XmlElement = Nothing
        Dim xd As XmlNode
        Dim xd2 As XmlElement
        Dim iCut As Integer

        If AddCommentInputInProgress Then Return sdesc

        ' Index must not be all zeros and must be long enough: at least one character and not "0"
        ' for Aux, or two characters and not "00" for every other argument name.
        If ar.Name = "Aux" Then
            If Not (Not Index = "0" AndAlso Index.Length >= 1) Then
                Return ""
            End If
        Else
            If Not (Not Index = "00" AndAlso Index.Length >= 2) Then
                Return ""
            End If
        End If
        If Xpath.Length = 0 Then Return ""

        msg = gTR("Description missing for") & " " & gTR(ar.Name) & " " & Index

        AddCommentInputInProgress = True
        sdesc = InputBox(msg, gTR("Description necessary for comment"), "...").Trim
        AddCommentInputInProgress = False

        ' An empty or blank answer cancels the change without touching the document.
        If sdesc.Length = 0 Then Return ""

        xd = xr.SelectSingleNode(Xpath)

        If xd Is Nothing Then
            'check if we are dealing with for example I.1.R
            iCut = InStr(Xpath, "[", CompareMethod.Binary)
            If iCut > 0 Then
                'Deeper search is also compensative for Flag description when added from Instruction
                Xpath = Left(Xpath, iCut - 3)
                xd = xr.SelectSingleNode(Xpath)
                If Not xd Is Nothing Then
                    xx = CType(xd, XmlElement)
                    DescNode = NodePerXML.Item(xx)
                    fl = GetXSDnode(DescNode)

                    If fl Is Nothing Then
                        ' When no schema node is known and gExec is false, execution breaks into
                        ' the debugger and the entered text is returned without creating an
                        ' element.
                        If Not gExec Then
                            Stop
                            Return sdesc
                        End If
                    End If

                    xd2 = xx
                    ' Creates the missing child using the first child type from the parent's
                    ' schema, with Index as its X. The returned element replaces xx, so the D
                    ' attribute below lands on the new child.
                    xx = CreateAndAddNode(fl.Children(0), xx, DescNode, Index)

                    DescNode = NodePerXML.Item(xx)
                    ' LoadingDocument is raised only while the flag-sharing step runs. xd2 still
                    ' holds the parent element, which is how a Flags parent is recognised.
                    LoadingDocument = True
                    If xd2.Name = "Flags" Then AddFlagsConfiguration(xr, DescNode.Parent, xx.GetAttribute("X"), sdesc)
                    LoadingDocument = False
                End If
            End If
        Else
            xx = CType(xd, XmlElement)
            DescNode = NodePerXML.Item(xx)
        End If

        ' xx stays Nothing when neither the full path nor its parent path matched, and then
        ' nothing is written. Otherwise the caption is rebuilt from the updated attributes and the
        ' change is recorded.
        If Not xx Is Nothing Then
            xx.SetAttribute("D", sdesc.Trim)
            DescNode.Text = GetNodeCaption(DescNode, Nothing, Nothing)
            AdderTransaction(xx, "")
        End If

        Return sdesc

    End Function


    Public Sub AddFlagsConfiguration(ByVal xr As XmlElement, ByVal n As TreeNode, ByVal fi As String, ByVal Desc As String)
        Dim msg As String
        Dim Rnum As String
        Dim Rtype As String
        Dim fl As XSDNode
        Dim flDesc As XSDNode
        Dim xp As XmlElement = Nothing
        Dim xd As XmlNode
        Dim xd2 As XmlElement
        Dim FromNode As TreeNode
        Dim lstAllReady As New List(Of String)
        Dim lstNew As New List(Of String)
        Dim lstXmlElm As New List(Of XmlElement)
        Dim CurrentRoutine As String
        Dim v As MsgBoxResult
        Dim InputData() As String
        Dim z As Integer
        Dim z1 As Integer

        msg = gTR("Enter Robot / Lift-out number/s (comma separated) for sharing of flag")
        msg &= vbNewLine & gTR("Format example:") & " R4, R11, L02"

        msg = InputBox(msg, gTR("Shared Flag?")).Trim

        ' The prompt is shown first, but nothing happens unless the machine has at least two Robot
        ' and Liftout elements in total. This exit comes before the wait cursor is set.
        If gDoc.GetElementsByTagName("Robot").Count + gDoc.GetElementsByTagName("Liftout").Count < 2 Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        If msg.Length > 0 Then

            ' Code of the container being edited, such as "R" plus its Number attribute. It
            ' matches a normalised entry only when Number is stored with two digits.
            CurrentRoutine = Left(xr.Name, 1) & xr.GetAttribute("Number")

            InputData = Split(msg, ",")
            For z = 0 To InputData.Length - 1
                Rnum = Trim(InputData(z))
                ' Entries are accepted only when they start with R or L, in either case, and are
                ' followed by a number. For example " r4" becomes Rtype "R", z1 4 and Rnum "R04",
                ' and "L2" becomes "L02".
                If InStr("RL", UCase(Left(Rnum, 1))) > 0 AndAlso IsNumeric(Mid(Rnum, 2)) Then
                    Rtype = UCase(Left(Rnum, 1))
                    z1 = CInt(Mid(Rnum, 2))
                    Rnum = Rtype & z1.ToString("00")
                    If Left(Rnum, 1) = "R" Then
                        Rtype = "Robot"
                    Else
                        Rtype = "Liftout"
                    End If
                    ' Skips numbers larger than the count of elements of that type. The Val of
                    ' "04" is 4, so R04 needs at least four Robot elements.
                    If gDoc.GetElementsByTagName(Rtype).Count >= Val(Mid(Rnum, 2)) Then
                        xd = gDoc.SelectSingleNode("Machine/" & Rtype & "[@Number='" & Mid(Rnum, 2) & "']")
                        If Not Rnum = CurrentRoutine Then
                            ' Targets that already have a flag description with X equal to fi go
                            ' to lstAllReady and are only reported. The rest go to lstNew, and
                            ' both lists ignore duplicates.
                            If xd.SelectSingleNode("Descriptions/Flags/D[@X='" & fi & "']") Is Nothing Then
                                If Not lstNew.Contains(Rnum) Then lstNew.Add(Rnum)
                            Else
                                If Not lstAllReady.Contains(Rnum) Then lstAllReady.Add(Rnum)
                            End If
                        End If
                    End If
                End If
            Next

            If lstNew.Count > 0 Then

                msg = gTR("The flag will be shared to the following:") & vbNewLine
                For Each Rnum In lstNew
                    msg &= Rnum & ", "
                Next
                ' Removes the trailing ", " left by the loop above.
                If Right(msg, 2) = ", " Then msg = Left(msg, msg.Length - 2)

                If lstAllReady.Count > 0 Then
                    msg &= vbNewLine & gTR("The flag is already defined on the other side and will not be configured for:") & vbNewLine
                    For Each Rnum In lstAllReady
                        msg &= Rnum & ", "
                    Next

                    If Right(msg, 2) = ", " Then msg = Left(msg, msg.Length - 2)
                    msg &= vbNewLine
                End If


                msg &= vbNewLine & gTR("Should the flag be shared in both directions?")
                v = MsgBox(msg, MsgBoxStyle.YesNoCancel, gTR("Shared Flag"))
                If Not v = MsgBoxResult.Cancel Then
                    xd = xr.SelectSingleNode("Programs/R[@X='65']") ' 65 dedicated to mandatory description of Ready flag line
                    ' The schema type for a new R routine is the first child type of the node two
                    ' levels above n. The same fl is reused when R routines are created in the
                    ' targets.
                    fl = GetXSDnode(n.Parent.Parent.FirstNode).Children(0)
                    If xd Is Nothing Then
                        ' The routine is created under xr's first child, and its tree node is
                        ' loaded under the first child of n's grandparent.
                        xp = CreateAndAddNode(fl, CType(xr.FirstChild, XmlElement), n.Parent.Parent.FirstNode, "65")
                        lstXmlElm.Add(xp)
                    Else
                        xp = CType(xd, XmlElement)
                    End If
                    For Each Rnum In lstNew
                        If Left(Rnum, 1) = "R" Then
                            Rtype = "Robot"
                        Else
                            Rtype = "Liftout"
                        End If

                        xr = CType(gDoc.SelectSingleNode("Machine/" & Rtype & "[@Number='" & Mid(Rnum, 2) & "']"), XmlElement)

                        ' The flag description is created only if still missing. Its tree caption
                        ' gets Desc appended through RenameNode, so the node keeps its position.
                        If xr.SelectSingleNode("Descriptions/Flags/D[@X='" & fi & "']") Is Nothing Then
                            flDesc = GetXSDnode(n).Children(0)
                            xd2 = CType(xr.SelectSingleNode("Descriptions/Flags"), XmlElement)
                            FromNode = NodePerXML.Item(xd2)
                            xd2 = CreateAndAddNode(flDesc, xd2, FromNode, fi)
                            xd2.SetAttribute("D", Desc)
                            xd2.SetAttribute("X", fi)
                            FromNode = NodePerXML.Item(xd2)
                            RenameNode(FromNode, FromNode.Text & Desc)
                            lstXmlElm.Add(xd2)
                        End If
                        If Left(Rnum, 1) = "R" Then
                            CurrentRoutine = "G"
                        Else
                            CurrentRoutine = "."
                        End If
                        ' Target reference: "G" for a robot or "." for a lift-out, then the flag
                        ' index, "-" and the target number. For example, fi "05" shared with R04
                        ' gives "G05-04".
                        CurrentRoutine &= fi & "-" & Mid(Rnum, 2)

                        xd2 = gDoc.CreateElement("I")
                        xd2.SetAttribute("A", CurrentRoutine)
                        xd2.SetAttribute("C", Desc)
                        ' Inserting before xp's last child keeps that last line at the end of the
                        ' routine. The tree node is loaded before the node of that last child.
                        xd2 = CType(xp.InsertBefore(xd2, xp.LastChild), XmlElement)
                        ValidateXMLnode(xd2)
                        FromNode = LoadNodeAt(xd2, NodePerXML.Item(xp), NodePerXML.Item(CType(xp.LastChild, XmlElement)))
                        lstXmlElm.Add(xd2)
                    Next
                    If v = MsgBoxResult.Yes Then
                        For Each Rnum In lstNew
                            If Left(Rnum, 1) = "R" Then
                                Rtype = "Robot"
                            Else
                                Rtype = "Liftout"
                            End If
                            xr = CType(gDoc.SelectSingleNode("Machine/" & Rtype & "[@Number='" & Mid(Rnum, 2) & "']"), XmlElement)
                            xd = xr.SelectSingleNode("Programs/R[@X='65']")
                            If xd Is Nothing Then
                                xp = CreateAndAddNode(fl, CType(xr.FirstChild, XmlElement), NodePerXML.Item(CType(xr.FirstChild, XmlElement)), "65")
                                lstXmlElm.Add(xp)
                            Else
                                xp = CType(xd, XmlElement)
                            End If
                            ' The reverse line names the source container: G or . comes from its
                            ' element name, and the number from its Number attribute.
                            If XMLPerNode(n.Parent.Parent).Name = "Robot" Then
                                CurrentRoutine = "G"
                            Else
                                CurrentRoutine = "."
                            End If
                            CurrentRoutine &= fi & "-" & XMLPerNode(n.Parent.Parent).GetAttribute("Number")
                            xd2 = gDoc.CreateElement("I")
                            xd2.SetAttribute("A", CurrentRoutine)
                            xd2.SetAttribute("C", Desc)
                            xd2 = CType(xp.InsertBefore(xd2, xp.LastChild), XmlElement)
                            ValidateXMLnode(xd2)
                            FromNode = LoadNodeAt(xd2, NodePerXML.Item(xp), NodePerXML.Item(CType(xp.LastChild, XmlElement)))
                            lstXmlElm.Add(xd2)
                        Next
                    End If
                End If

                ' The dictionary is rebuilt before AdderTransaction runs on the collected
                ' elements, so that NodePerXML lookups include the new nodes.
                MakeTreeNodeDictionary(frmMain.tvwBox)
                For Each xd2 In lstXmlElm
                    AdderTransaction(xd2, "")
                Next
            End If
        End If

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Rewrites the Robots and Liftouts counts on Machine/Project from the current number of such
    ''' elements, then refreshes that node's caption.
    ''' </summary>
    Public Sub UpdateProjectAttributes()
        Dim x As XmlElement
        Dim n As TreeNode

        x = CType(gDoc.SelectSingleNode("Machine/Project"), XmlElement)
        x.SetAttribute("Robots", gDoc.GetElementsByTagName("Robot").Count.ToString)
        x.SetAttribute("Liftouts", gDoc.GetElementsByTagName("Liftout").Count.ToString)

        n = NodePerXML.Item(x)
        n.Text = GetNodeCaption(n, Nothing, Nothing)
    End Sub

    Public Sub RenameAllRobots(ByVal Type As String, ByVal StartNode As XmlElement)
    End Sub

    ''' <summary>
    ''' Gives xe the index NewIndex, moves it to its X-ordered place under xp, reloads the children
    ''' of tree node p and returns xe's new tree node.
    ''' </summary>
    Public Function ReindexNode(ByVal xe As XmlElement, ByVal p As TreeNode, ByVal xp As XmlElement, ByVal NewIndex As String, ByVal cd As XSDNode) As TreeNode
        Dim OldIndex As String = xe.GetAttribute("X")
        Dim xi As XmlElement
        Dim xs As XmlElement
        Dim Rtype As String
        Dim xd2 As XmlElement
        Dim xd As XmlNode
        Dim n2 As TreeNode

        xe.SetAttribute("X", NewIndex)

        If xe.Name = "R" Then
            Rtype = CType(xe.SelectSingleNode("I"), XmlElement).GetAttribute("A")
            Mid(Rtype, 2, 2) = NewIndex
            CType(xe.SelectSingleNode("I"), XmlElement).SetAttribute("A", Rtype)
            'also the flag descriptions in prc_names if it is an = routine
            If Left(Rtype, 1) = "=" Then
                ' The default indexer returns the first PrcNames child of the grandparent. Its D
                ' with the old index is reindexed by a recursive call under that D's own tree
                ' parent.
                xd2 = CType(xe.ParentNode.ParentNode("PrcNames"), XmlElement)
                If Not xd2 Is Nothing Then
                    xd = xd2.SelectSingleNode("D[@X='" & OldIndex & "']")
                    If Not xd Is Nothing Then
                        xd2 = CType(xd, XmlElement)
                        n2 = NodePerXML.Item(xd2)
                        ReindexNode(xd2, n2.Parent, CType(n2.Parent.Tag, clsNodeInfo).XMLelement, NewIndex, GetXSDnode(n2))
                    End If
                End If
            End If
        End If

        ' The insertion point is found while xe is still in xp. Because it is the first sibling
        ' whose X is greater than NewIndex, it can never be xe itself.
        xi = FindXMLInsertionPoint(cd, xp, xe)

        ' The clone takes xe's place. The old xe is detached afterwards, which is why the element
        ' is looked up again by its new X before the tree node is returned.
        xs = CType(xe.Clone, XmlElement)
        xp.RemoveChild(xe)
        If xi Is Nothing Then
            xp.AppendChild(xs)
        Else
            xp.InsertBefore(xs, xi)
        End If

        ValidateXMLnode(xs)

        ' Rebuilds every child of p from the XML instead of moving one tree node, so the tree
        ' order follows the new XML order.
        p.Nodes.Clear()

        LoadChildNodes(xp, p, False)
        MakeTreeNodeDictionary(p.TreeView)
        If xe.Name = "R" Then
            xe = CType(xp.SelectSingleNode("R[@X='" & NewIndex & "']"), XmlElement)
        Else
            xe = CType(xp.SelectSingleNode("D[@X='" & NewIndex & "']"), XmlElement)
        End If

        Return NodePerXML.Item(xe)
    End Function

    ''' <summary>
    ''' Fills every mandatory attribute of the new element xe as described by dc. It uses the
    ''' attribute's default if there is one, otherwise a value from its type. X gets the first free
    ''' index among the dc.Name descendants of xp, A gets a routine code, and a Trolley element gets
    ''' the first unused trolley value.
    ''' </summary>
    Private Sub SetXMLattributesOfCreatedNode(ByVal xe As XmlElement, ByVal dc As XSDNode, ByVal xp As XmlElement)

        'mandatory attributes fill with proper values
        Dim v As String = ""
        Dim vt As String

        Dim x2 As XmlElement

        Dim i As Integer
        Dim bdX As Integer

        vt = ""
        For Each da As XSDnodeAttribute In dc.Attributes.Values
            If Not da.OptionalUse Then
                If da.DefaultValue.Length > 0 Then
                    v = da.DefaultValue
                Else
                    ' For restricted string types the last enumeration value is used. Otherwise
                    ' the pattern is used with every '#' turned into '0', or else Min is formatted
                    ' when a Min to Max range exists.
                    If Left(da.Type, 2) = "st" AndAlso Not da.Type = "string" Then
                        If da.Enumeration.Count > 0 Then
                            v = da.Enumeration(da.Enumeration.Count - 1)
                        ElseIf da.Pattern.Length > 0 Then
                            v = Replace(GetPatternString(da.Pattern), "#", "0")
                        ElseIf da.Min < da.Max Then
                            v = Format(da.Min, da.FormatString)
                        End If
                    Else
                        Select Case da.Type
                            Case "byte", "integer"
                                v = "0"
                            Case "string"
                                v = ""
                        End Select
                    End If
                    If da.Name = "X" Then
                        ' GetElementsByTagName searches all descendants of xp, not only its
                        ' children, to collect the existing X values.
                        For Each x2 In xp.GetElementsByTagName(dc.Name)
                            vt &= " " & x2.GetAttribute("X")
                        Next

                        bdX = 1
                        ' Takes the first formatted index that is not found as a substring of the
                        ' collected values. With " 01 02" and format "00" this gives "03". If
                        ' every index up to dc.Max is taken, v stays at the formatted dc.Max.
                        For i = bdX To dc.Max
                            v = Format(i, da.FormatString)
                            If InStr(vt, v, CompareMethod.Binary) = 0 Then
                                Exit For
                            End If
                        Next
                    ElseIf da.Name = "A" Then
                        ' The first child of an empty routine gets the routine code for the
                        ' parent's T attribute plus the parent's X. Any later child gets "J"
                        ' inside a Prg routine and "R" in other routines.
                        If xp.ChildNodes.Count = 0 Then
                            v = RoutinesCodeFromThreeLetterName.Item(xp.GetAttribute("T"))
                            v &= xp.GetAttribute("X")
                        Else
                            If xp.GetAttribute("T") = "Prg" Then
                                v = "J"
                            Else
                                v = "R"
                            End If
                        End If
                    ElseIf xe.Name = "Trolley" Then
                        Dim s As New System.Text.StringBuilder
                        Dim z As Integer
                        Dim n As XmlNode
                        Dim ss As XmlNodeList
                        ' Trolley values are collected from all robots in the machine, and the
                        ' first value from Min to Max not among them is taken.
                        ss = gDoc.SelectNodes("Machine/Robot/Configuration/Trolley")
                        For Each n In ss
                            z = CInt(CType(n, XmlElement).GetAttribute("V"))
                            s.Append(" " & Format(z, da.FormatString))
                        Next
                        For i = da.Min To da.Max
                            v = Format(i, da.FormatString)
                            If InStr(s.ToString, v, CompareMethod.Binary) = 0 Then Exit For
                        Next
                    End If
                End If
                xe.SetAttribute(da.Name, v)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies node s, or moves it when RemoveSource is set, to beside or inside t and returns the
    ''' new tree node. A routine gets a new index from the user, and the function returns Nothing if
    ''' that is refused. Nodes coming from tvwImp are always copied. The add and the delete are
    ''' recorded as one grouped change.
    ''' </summary>
    Public Function CopyOrMoveNode(ByVal s As TreeNode, ByVal t As TreeNode, ByVal CopyAs As String, ByVal RemoveSource As Boolean, ByRef DeletedValues() As Object) As TreeNode
        Dim xd As XmlNode
        Dim ToNode As TreeNode = Nothing
        Dim ToXParent As XmlElement
        Dim ToXNode As XmlElement
        Dim WhereToInsert As XmlElement
        Dim NextT As TreeNode = Nothing
        Dim DelText As String = ""
        Dim DelXParent As XmlElement
        Dim DelNode As TreeNode
        Dim xd2 As XmlNode
        Dim AddAction As String
        Dim ToXType As XmlElement
        Dim FromXNode As XmlElement
        Dim Xs As XSDNode
        Dim Xt As XSDNode
        Dim Robot As String

        LoadingDocument = True

        'verify the validity of the copy
        Xs = GetXSDnode(s)
        If Xs Is Nothing Then Return Nothing

        ' Replaces the source schema node with the matching child of the source parent's schema
        ' node, so the settings used come from the parent's context.
        Xt = GetXSDnode(s.Parent)
        For Each xx As XSDNode In Xt.Children
            If xx.Name = Xs.Name Then
                Xs = xx
                Exit For
            End If
        Next

        FromXNode = CType(s.Tag, clsNodeInfo).XMLelement
        If FromXNode Is Nothing Then Return Nothing

        ToXNode = CType(FromXNode.Clone, XmlElement)
        ToNode = Nothing

        ToXNode.RemoveAttribute("Checked")
        ' Nodes from the import tree are rebuilt element by element through CopyXmlNode, so the
        ' copy is created by gDoc and has no Checked attribute at any depth.
        If s.TreeView Is frmMain.tvwImp Then ToXNode = CopyXmlNode(ToXNode, Nothing)

        ' An R or D element dropped onto a node of another kind goes inside the target. In every
        ' other case it becomes a sibling under the target's parent.
        If ToXNode.Name = "R" AndAlso Not CType(t.Tag, clsNodeInfo).XMLelement.Name = "R" Then
            ToNode = t
        ElseIf ToXNode.Name = "D" AndAlso Not CType(t.Tag, clsNodeInfo).XMLelement.Name = "D" Then
            ToNode = t
        Else
            ToNode = t.Parent
        End If

        If ToNode Is Nothing And Not gExec Then Stop

        ToXParent = CType(ToNode.Tag, clsNodeInfo).XMLelement
        WhereToInsert = Nothing

        If ToXNode.Name = "R" Then
            xd = ToXParent.SelectSingleNode("ancestor::Robot")
            If xd Is Nothing Then
                xd = ToXParent.SelectSingleNode("ancestor::Liftout")
            End If
            ' The container element's name, with underscores turned back to spaces, is mapped to
            ' the three-letter routine type that AskForNewRoutineIndexAndModify may convert the
            ' routine to.
            Robot = Replace(ToXParent.Name, "_", " ")
            Robot = RoutinesContainerToThreeLetterName.Item(Robot)

            If Not AskForNewRoutineIndexAndModify(ToXNode, CType(xd, XmlElement), Robot) Then
                Exit Function
            End If
        End If

        If Xs.Name = "I" Then
            WhereToInsert = CType(t.Tag, clsNodeInfo).XMLelement
            Dim xEem As XmlNodeList = ToXParent.SelectNodes("child::I")
            If WhereToInsert Is CType(xEem.Item(0), XmlElement) Then WhereToInsert = CType(xEem.Item(1), XmlElement)
        ElseIf ToXNode.Name = "Robot" Or ToXNode.Name = "Liftout" Then
            WhereToInsert = CType(t.Tag, clsNodeInfo).XMLelement
        Else
            WhereToInsert = FindXMLInsertionPoint(Xs, ToXParent, ToXNode)
        End If

        If WhereToInsert Is Nothing Then
            ToXParent.AppendChild(ToXNode)
        Else
            ToXParent.InsertBefore(ToXNode, WhereToInsert)
            ' The tree node of the element the copy was inserted before is kept, so LoadNodeAt can
            ' place the new tree node in the same position.
            NextT = NodePerXML.Item(WhereToInsert)
        End If

        ToXType = Nothing

        DelText = ""

        DelXParent = CType(FromXNode.ParentNode, XmlElement)

        AddAction = ""
        If s.TreeView Is frmMain.tvwImp Then AddAction = gTR("Imported")

        DelNode = s.Parent

        If s.TreeView Is frmMain.tvwBox AndAlso RemoveSource Then
            ' The next element sibling of the source is remembered before removal. It is passed to
            ' DeleteTransaction as the position the element was removed from.
            If Not DelXParent.LastChild Is FromXNode Then
                xd2 = FromXNode.NextSibling
                Do Until xd2 Is Nothing
                    If xd2.NodeType = XmlNodeType.Element Then
                        ToXType = CType(xd2, XmlElement)
                        Exit Do
                    End If
                    xd2 = xd2.NextSibling
                Loop
            End If

            DelText = s.Text
            DelXParent.RemoveChild(FromXNode)
            s.Remove()

            ' When the source came from a different parent, that parent's tree children are
            ' rebuilt from its XML after the removal.
            If Not DelXParent Is ToXParent Then
                DelNode.Nodes.Clear()
                LoadChildNodes(DelXParent, DelNode, False)
            End If
        End If

        ValidateXMLnode(ToXParent)

        LoadNodeAt(ToXNode, ToNode, NextT)
        MakeTreeNodeDictionary(frmMain.tvwBox)

        StartComplex()
        AdderTransaction(ToXNode, AddAction)

        ' DelNode is the source's old parent, so this checks that the source came from tvwBox even
        ' though s itself is already detached.
        If DelNode.TreeView Is frmMain.tvwBox Then
            If RemoveSource Then
                DeleteTransaction(FromXNode, DelXParent, ToXType, DelText, "")
            End If
        End If
        EndComplex()

        LoadingDocument = False

        CopyOrMoveNode = NodePerXML.Item(ToXNode)

    End Function


    Private Function AskForNewRoutineIndexAndModify(ByVal xRoutine As XmlElement, ByVal xRobot As XmlElement, ByVal Type As String) As Boolean

        Dim FoundModification As Boolean = False

        Dim ErrMsg As String
        Dim Err_Rnum As String
        Dim CurrentRoutine As String
        Dim ContainerName As String
        Dim Routine As String
        Dim AreInUse As String
        Dim delim As String
        Dim MaxIndex As Integer
        Dim t As String
        Dim LastCode As String

        Dim xe As XmlElement
        Dim xe2 As XmlElement
        Dim xi As XmlElement
        Dim xd As XmlNode

        Dim i As Integer
        Dim xz As Integer

        If xRoutine Is Nothing Then Exit Function

        If RoutinesCodeFromThreeLetterName.ContainsKey(Type) Then
            If Not xRobot Is Nothing Then
                ContainerName = Replace(RoutinesContainerFromThreeLetterName(Type), " ", "_")

                xe = CType(xRobot.SelectSingleNode(ContainerName), XmlElement)
                xi = CType(xRoutine.SelectSingleNode("I"), XmlElement)
                CurrentRoutine = Mid(CType(xRoutine.SelectSingleNode("I"), XmlElement).GetAttribute("A"), 2)
                LastCode = xRoutine.GetAttribute("T")

                If Not LastCode = Type Then
                    xRoutine.SetAttribute("T", Type)
                    xi.SetAttribute("A", RoutinesCodeFromThreeLetterName.Item(Type) & CurrentRoutine)
                    ' Lines with A "J" belong to Prg routines and lines with A "R" to the other
                    ' types, so the line codes are swapped whenever the conversion goes from or to
                    ' Prg.
                    If LastCode = "Prg" Then
                        For Each xe2 In xRoutine.SelectNodes("I[@A='J']")
                            xe2.SetAttribute("A", "R")
                        Next
                    ElseIf Type = "Prg" Then
                        For Each xe2 In xRoutine.SelectNodes("I[@A='R']")
                            xe2.SetAttribute("A", "J")
                        Next
                    End If
                End If

                ErrMsg = gTR("Changing routine type") & " " & LastCode & " " & CurrentRoutine & " => " & Type & " ??"

                Err_Rnum = gTR("Enter new index for") & " " & LastCode & " " & CurrentRoutine
                If LastCode = Type Then ErrMsg = Err_Rnum

                AreInUse = ""
                Routine = ""
                delim = ""

                Routine = xRoutine.GetAttribute("X")

                ' Builds a comma-separated list of the X values already used in the target
                ' container. It is both shown to the user and searched for free values.
                For Each xd In xe.ChildNodes
                    If xd.NodeType = XmlNodeType.Element Then
                        AreInUse &= delim & CType(xd, XmlElement).GetAttribute("X")
                        delim = ", "
                    End If
                Next

                MaxIndex = 64
                If xRoutine.GetAttribute("T") = "Prg" Then
                    MaxIndex = 66
                End If

                ' If the routine's current X is taken, the first i whose two-digit form is absent
                ' from the list is proposed. It is stored unpadded, so 3 gives "3".
                If InStr(AreInUse, Routine, CompareMethod.Binary) > 0 Then
                    For i = 1 To MaxIndex
                        If InStr(AreInUse, Format(i, "00"), CompareMethod.Binary) = 0 Then
                            Routine = i.ToString
                            Exit For
                        End If
                    Next
                End If

                ' Routine is empty only when xRoutine has no X attribute.
                If Routine.Length = 0 Then
                    Err_Rnum = gTR("There are no free indices!")
                    MsgBox(Err_Rnum, MsgBoxStyle.Exclamation, ErrMsg)
                    FoundModification = False
                Else
                    t = Err_Rnum & vbNewLine & gTR("already used") & vbNewLine & AreInUse
                    xz = GetUserIntegerInput(1, MaxIndex, Routine, t, ErrMsg)

                    If xz >= 1 Then
                        t = xi.GetAttribute("A")
                        ' The first letter of A is kept and the number is replaced. An input of 7
                        ' sets X to "07" and A to that letter followed by "07".
                        xi.SetAttribute("A", Left(t, 1) & Format(xz, "00"))
                        xRoutine.SetAttribute("X", Format(xz, "00"))
                        FoundModification = True
                    End If
                End If

            End If
        End If

        Return FoundModification

    End Function

    ''' <summary>
    ''' Creates an element of type dc under xp, fills its mandatory attributes and recursively adds
    ''' dc.Min copies of each child type. With a tree parent p, the optional X overrides the
    ''' generated one, the element goes to its ordered place and is validated and loaded into the
    ''' tree. With p Nothing, it is only appended to the XML.
    ''' </summary>
    Public Function CreateAndAddNode(ByVal dc As XSDNode, ByVal xp As XmlElement, ByVal p As TreeNode, Optional ByVal X As String = "") As XmlElement
        Dim FromNode As TreeNode = Nothing
        Dim iX As XmlElement
        Dim ox As XmlElement
        Dim xd As XSDNode
        Dim d As Integer

        ox = gDoc.CreateElement(dc.Name)
        If p Is Nothing Then
            SetXMLattributesOfCreatedNode(ox, dc, xp)
            xp.AppendChild(ox)
        Else
            SetXMLattributesOfCreatedNode(ox, dc, xp)
            If X.Length > 0 Then ox.SetAttribute("X", X)
            iX = FindXMLInsertionPoint(dc, xp, ox)
            If iX Is Nothing Then
                xp.AppendChild(ox)
            Else
                xp.InsertBefore(ox, iX)
                FromNode = NodePerXML.Item(iX)
            End If

        End If

        ' Recursive calls pass no tree parent, so mandatory children are only built in XML. They
        ' appear in the tree when the top element is loaded below.
        For Each xd In dc.Children
            For d = 1 To xd.Min
                CreateAndAddNode(xd, ox, Nothing)
            Next
        Next

        If Not p Is Nothing Then
            ValidateXMLnode(ox)
            LoadNodeAt(ox, p, FromNode)
            MakeTreeNodeDictionary(p.TreeView)
        End If

        CreateAndAddNode = ox
    End Function

    ''' <summary>
    ''' Returns the element of xp before which xe belongs, or Nothing to append at the end.
    ''' </summary>
    Public Function FindXMLInsertionPoint(ByVal dc As XSDNode, ByVal xp As XmlElement, ByVal xe As XmlElement) As XmlElement
        Dim xd As XSDNode
        Dim iX As XmlElement = Nothing
        Dim sFind As String = ""

        Dim i As XmlElement = Nothing
        Dim xD2 As XmlNode
        Dim xx As Object
        Dim x() As String
        Dim z As Integer

        ' D and R children are ordered by X as strings. The first sibling whose X is greater is
        ' returned, so zero-padded values order numerically, for example "09" before "10".
        If InStr("§D§R", "§" & dc.Name, CompareMethod.Binary) > 0 Then
            sFind = xe.GetAttribute("X")
            xD2 = xp.FirstChild
            Do Until xD2 Is Nothing
                If xD2.NodeType = XmlNodeType.Element Then
                    i = CType(xD2, XmlElement)
                    If i.GetAttribute("X") > sFind Then
                        iX = i
                        Exit Do
                    End If
                End If
                xD2 = xD2.NextSibling
            Loop
        Else
            ' Other elements follow the schema's child order. For schema children A, B, C and a
            ' new B, it looks for the last B in xp, then the last A, and returns the element after
            ' the match. If xp holds A and C, it returns C.
            For Each xx In dc.Parent.Children
                xd = CType(xx, XSDNode)
                sFind &= " " & xd.Name
                If xd.Name = dc.Name Then
                    x = Split(sFind, " ")
                    For z = UBound(x) To 0 Step -1
                        sFind = x(z)
                        xD2 = xp.LastChild
                        Do Until xD2 Is Nothing
                            If xD2.NodeType = XmlNodeType.Element Then
                                i = CType(xD2, XmlElement)
                                If i.Name = sFind Then
                                    Do
                                        xD2 = xD2.NextSibling
                                        If xD2 Is Nothing Then Exit Do
                                        If xD2.NodeType = XmlNodeType.Element Then
                                            iX = CType(xD2, XmlElement)
                                            Exit Do
                                        End If
                                    Loop
                                    Return iX
                                End If
                            End If
                            xD2 = xD2.PreviousSibling
                        Loop
                    Next
                    ' When no earlier-ordered sibling exists, the element goes before xp's first
                    ' element child, or is appended when xp has none.
                    If iX Is Nothing Then
                        xD2 = xp.FirstChild
                        Do Until xD2 Is Nothing
                            If xD2.NodeType = XmlNodeType.Element Then
                                iX = CType(xD2, XmlElement)
                                Exit Do
                            End If
                            xD2 = xD2.NextSibling
                        Loop
                    End If
                    Exit For
                End If
            Next
        End If


        FindXMLInsertionPoint = iX
    End Function

    ''' <summary>
    ''' Validates the subtree at xe against the schemas of gDoc. Problems are only written to the
    ''' console by ValidationEventHandler and do not stop the edit.
    ''' </summary>
    Public Sub ValidateXMLnode(ByVal xe As XmlNode)
        Dim handler As New System.Xml.Schema.ValidationEventHandler(AddressOf ValidationEventHandler)
        gDoc.Validate(handler, xe)
    End Sub

    ''' <summary>
    ''' Returns the child of Parent whose caption starts with Index. If there is none, it creates a
    ''' D element with that X and the default description "Description", and sets Added. Captions
    ''' are compared as strings, so the scan stops at the first caption that sorts higher.
    ''' </summary>
    Public Function GetOrAddDescriptionNode(ByVal Parent As TreeNode, ByVal Index As String, Optional ByRef Added As Boolean = False) As TreeNode
        Dim z As String
        Dim n As TreeNode
        Dim n2 As TreeNode
        Dim n3 As TreeNode
        Dim xd As XSDNode
        Dim xe As XmlElement
        Dim xe2 As XmlElement

        z = Index

        n = Nothing
        n2 = Nothing
        n3 = Nothing

        For Each n In Parent.Nodes
            If Left(n.Text, z.Length) = z Then
                n3 = n
                Exit For
            ElseIf Left(n.Text, z.Length) > z Then
                n2 = n
                Exit For
            End If
        Next

        If n3 Is Nothing Then
            xe = CType(CType(Parent.Tag, clsNodeInfo).XMLelement, XmlElement)
            xd = CType(GetXSDnode(Parent), XSDNode).Children(0)
            xe2 = CreateAndAddNode(xd, xe, Parent, Index)
            Added = True
            n3 = NodePerXML.Item(xe2)
            xe2.SetAttribute("X", Index)
            xe2.SetAttribute("D", gTR("Description"))
        End If
        Return n3
    End Function

    ''' <summary>
    ''' Deletes tree node n and its XML element, then revalidates the parent and rebuilds the node
    ''' dictionary. Root nodes and elements already detached from the XML are ignored.
    ''' </summary>
    Public Sub RemoveNodeAndChildren(ByVal n As TreeNode)
        Dim vr As Boolean
        Dim ni As clsNodeInfo
        Dim xe As XmlElement
        Dim xe2 As XmlElement
        Dim tvw As TreeView
        Dim n2 As TreeNode
        Dim n1 As TreeNode = n.Parent
        Dim notd As XmlNode
        Dim nDesc As TreeNode

        If n1 Is Nothing Then Exit Sub

        ni = CType(n.Tag, clsNodeInfo)
        xe = ni.XMLelement

        If xe.ParentNode Is Nothing Then Exit Sub

        ' A Prc routine also removes its name description under PrcNames with the same X, found
        ' anywhere in the document. Any exception from that lookup or removal is ignored.
        If xe.GetAttribute("T") = "Prc" Then
            notd = xe.OwnerDocument.SelectSingleNode("descendant::PrcNames/D[@X='" & xe.GetAttribute("X") & "']")
            If Not notd Is Nothing Then
                Try
                    nDesc = NodePerXML.Item(CType(notd, XmlElement))
                    If Not nDesc Is Nothing Then
                        RemoveNodeAndChildren(nDesc)
                    End If

                Catch ex As Exception
                End Try
            End If
        End If

        ' Remembers whether the find results list n, so the list is refreshed after the node is
        ' gone.
        If frmFind.Visible Then
            For Each ll As ListViewItem In frmFind.lstResult.Items
                If n Is CType(ll.Tag, TreeNode) Then
                    vr = True
                    Exit For
                End If
            Next
        End If

        xe2 = CType(xe.ParentNode, XmlElement)
        tvw = n.TreeView
        n2 = Nothing
        If xe.Name = "I" Then n2 = n.NextNode

        n.Remove()
        ni = Nothing

        xe.ParentNode.RemoveChild(xe)

        ValidateXMLnode(xe2)
        MakeTreeNodeDictionary(tvw)

        If CType(n1.Tag, clsNodeInfo).XMLelement.Name = "R" Then RenumberInstructions(n2)
        If vr Then frmFind.RefreshResult()

    End Sub

    ''' <summary>
    ''' Removes the first child until none is left. Each removal shifts the rest forward, so indexes
    ''' are not used.
    ''' </summary>
    Public Sub RemoveAllChildNodesOfAParent(ByVal n As TreeNode)
        Dim n2 As TreeNode
        Do
            n2 = n.FirstNode
            If n2 Is Nothing Then Exit Do
            RemoveNodeAndChildren(n2)
        Loop
    End Sub

    ''' <summary>
    ''' Rewrites the first three characters of every line in n's routine as a two-digit counter and
    ''' a space, but only while line numbers are shown. Lines with A "§" are neither numbered nor
    ''' counted. A caption shorter than four characters becomes three spaces first, so it ends as
    ''' "00 ". RenameNode is called without repositioning, so the selection is not changed.
    ''' </summary>
    Public Sub RenumberInstructions(ByVal n As TreeNode)
        If Not frmMain.mnuShowLineNumbers.Checked Then Exit Sub

        Dim n2 As TreeNode
        Dim c As Integer = 0
        Dim t As String

        If n Is Nothing Then Exit Sub

        If n.Parent Is Nothing Then Exit Sub
        n2 = n.Parent.FirstNode
        Do Until n2 Is Nothing
            If n2.Text.Length < 4 Then n2.Text = "   "
            If Not CType(n2.Tag, clsNodeInfo).XMLelement.GetAttribute("A") = "§" Then
                t = n2.Text
                Mid(t, 1, 3) = Format(c, "00") & " "
                RenameNode(n2, t, False)
                c += 1
            End If
            n2 = n2.NextNode
        Loop

    End Sub

    ''' <summary>
    ''' Rebuilds xs as new elements created by gDoc, appended under xp when xp is given. All
    ''' attributes except Checked are copied and child elements are copied recursively. Text and
    ''' other non-element nodes are not copied.
    ''' </summary>
    Private Function CopyXmlNode(ByVal xs As XmlElement, ByVal xp As XmlElement) As XmlElement
        Dim xe As XmlElement
        Dim xa As XmlAttribute
        Dim xd As XmlNode

        xe = gDoc.CreateElement(xs.Name)
        If Not xp Is Nothing Then
            xe = CType(xp.AppendChild(xe), XmlElement)
        End If

        For Each xa In xs.Attributes
            If xa.Name = "Checked" Then
                'skip
            Else
                xe.SetAttribute(xa.Name, xa.Value)
            End If
        Next

        For Each xd In xs.ChildNodes
            If xd.NodeType = XmlNodeType.Element Then
                CopyXmlNode(CType(xd, XmlElement), xe)
            End If
        Next

        Return xe

    End Function

    Private Sub ValidationEventHandler(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        Select Case e.Severity
            Case System.Xml.Schema.XmlSeverityType.Error : Console.WriteLine("Error: {0}", e.Message)
            Case System.Xml.Schema.XmlSeverityType.Warning : Console.WriteLine("Warning {0}", e.Message)
        End Select
    End Sub

End Module
