' Builds the right-click menu for a node of the main tree, and handles left-click multiple
' selection in both trees. PreparePopup starts from the clsNodeInfo in the tree node's Tag to
' reach its XML element, and uses basNodeFinder to reach the matching XSD node. It then appends
' sections in a fixed order: properties, edit, add, remove, change index, insert and comment, copy
' and paste, shared note and reminder items, and locate entries. Each item carries in its Tag what
' its handler needs: an XSD attribute, an attribute name, an XSD node or a tree node. The mouse-up
' handlers mark selections by switching node image keys to "multiple", driven by the form's Shift
' and Control values.
Option Explicit On


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Shift and Control keys pressed?

    'Selected Treeview nodes

    'This function creates the context menu for a node
    Private Function PreparePopup(ByVal n As TreeNode) As ContextMenuStrip

        'Standard variables
        Dim Routine, Key, Dummy As String
        ' Item always points at the last top-level entry added, so later checks on
        ' Item.DropDownItems look at whichever section came before.
        Dim Item, SubItem, ValueItem As ToolStripMenuItem
        Dim Menu As ContextMenuStrip

        ' No menu is produced for a node whose XML element has no parent node, for example one
        ' detached from its document.
        If CType(n.Tag, clsNodeInfo).XMLelement.ParentNode Is Nothing Then Return Nothing

        'Connection of Treeview node to XML data node
        Dim NodeInfo As clsNodeInfo = CType(n.Tag, clsNodeInfo)
        ' x is the element that the attribute, name and XPath checks below read. It is reassigned
        ' only in the routine lookup near the end.
        Dim x As Xml.XmlElement = NodeInfo.XMLelement
        Dim xParent As Xml.XmlElement = Nothing
        ' ParentName and xParent stay empty and Nothing for a root tree node. Only the non-root
        ' branches below read them.
        Dim ParentName As String
        ParentName = ""
        If Not n.Parent Is Nothing Then
            ParentName = CType(x.ParentNode, Xml.XmlElement).Name
        End If
        If Not n.Parent Is Nothing Then
            xParent = CType(x.ParentNode, Xml.XmlElement)
        End If

        ' A node without a matching XSD definition gets no menu at all.
        Dim Element As XSDNode = basNodeFinder.GetXSDnode(n)
        If Element Is Nothing Then Return Nothing

        ' NodeType drives the Change Index, Insert and Comment sections further down.
        Dim NodeType As String = NodeInfo.GetNodeType(False)
        Dim Text As String = n.Text

        'Strip off leading digits (handles).
        If NodeType = "D" Or NodeType = "I" Then Text = Mid(Text, 4)

        ' Ok, Ok2 and Ok3 are scratch flags that are reused for unrelated tests throughout the
        ' method.
        Dim Ok As Boolean
        Dim Ok2, Ok3 As Boolean

        'Prepare context menu
        Menu = New ContextMenuStrip

        'Properties
        Dim PropertyHeader As String = ""
        ' An XSD element with attributes gets a Properties submenu. Otherwise a single item
        ' labelled with the node text is added, tagged "No Properties".
        If Element.Attributes.Count > 0 Then

            'Create Menu
            Item = Menu.Items.Add(gTR("Properties"))

            'Loop through properties
            Dim list As Collection
            ' Attribute becomes the Tag of plain property items, so ChangeProperty gets the XSD
            ' attribute description, not just its name.
            Dim Attribute As XSDnodeAttribute

            ' Keys are walked in the order the Attributes collection yields them, which sets the
            ' order of the submenu entries.
            For Each Key In Element.Attributes.Keys
                Attribute = Element.Attributes(Key)

                'Show properties with value
                PropertyHeader = gTR(Key) & " = "
                ' On the root node every attribute except Note, Reminder and Locked is listed with
                ' its raw value. Spaces on both sides of each word make the InStr test an exact
                ' word match.
                If n.Parent Is Nothing Then
                    Ok = InStr(" Note Reminder Locked ", " " & Key & " ") = 0
                    If Ok Then
                        'Single attribute
                        PropertyHeader = PropertyHeader & x.GetAttribute(Key)

                        'Create menu item
                        SubItem = Item.DropDownItems.Add(PropertyHeader, Nothing, AddressOf ChangeProperty)
                        ' Revision is listed on the root but can never be edited from here.
                        SubItem.Enabled = Not gLocked AndAlso Key <> "Revision"

                        SubItem.Tag = Attribute
                    End If
                Else

                    ' Attributes of elements whose parent is Robot or Liftout get no property
                    ' items at all. With no trailing space in the search, a parent name that is a
                    ' prefix of either word, such as "Rob", is also excluded.
                    Ok = InStr(" Robot Liftout", " " & ParentName) = 0
                    If Ok Then

                        'Leave out attributes handled otherwise
                        Ok = InStr(" Note Reminder X R", " " & Key) = 0
                        If Ok Then
                            'Defaults
                            Ok2 = x.HasAttribute(Key)
                            If Ok2 Then
                                If Key = "Grip" Then
                                    PropertyHeader = PropertyHeader & gTR(x.GetAttribute(Key))
                                Else
                                    PropertyHeader = PropertyHeader & x.GetAttribute(Key)
                                End If
                            Else
                                PropertyHeader = PropertyHeader & "0"
                            End If

                            'Create menu item
                            SubItem = Item.DropDownItems.Add(PropertyHeader, Nothing, AddressOf ChangeProperty)
                            ' T cannot be edited when the parent element's name starts with
                            ' "Coordinates". Every property is disabled while gLocked is set.
                            SubItem.Enabled = Not gLocked And (Key <> "T" Or Strings.Left(xParent.Name, "Coordinates".Length) <> "Coordinates")

                            'Add property values
                            Ok = x.Name = "Robot"
                            ' On a Robot element, T offers every entry of RobotTypes. Grip offers
                            ' the grips that RobotGrips returns for the element's current T, so
                            ' the Grip list follows the chosen type.
                            If Ok Then
                                If Key = "T" Or Key = "Grip" Then

                                    'Defaults
                                    Dummy = x.GetAttribute(Key)
                                    list = RobotTypes
                                    If Key = "Grip" Then list = RobotGrips(x.GetAttribute("T"))

                                    'Loop through properties
                                    For Each Routine In list
                                        'Add value to drop-down list
                                        ValueItem = SubItem.DropDownItems.Add(Routine, Nothing, AddressOf ChangePropertyValue)
                                        ' Value items carry the attribute name rather than the XSD
                                        ' attribute, so ChangePropertyValue learns which attribute
                                        ' to set from the item's Tag.
                                        ValueItem.Tag = Key

                                        'Currently selected value
                                        ValueItem.Checked = (Dummy = Routine)
                                        ' The current value is checked and disabled, so only a
                                        ' different value can be picked.
                                        ValueItem.Enabled = Not gLocked And Not ValueItem.Checked
                                    Next
                                End If
                            End If

                            'Add property values
                            If Attribute.Enumeration.Count > 0 Then
                                ' An R element with key T gets no enumeration list. All other
                                ' element and key pairs do when the XSD gives values.
                                Ok = x.Name <> "R" Or Key <> "T"
                                If Ok Then

                                    'Defaults
                                    Dummy = x.GetAttribute(Key)

                                    'Loop through properties
                                    For Each Routine In Attribute.Enumeration
                                        'Add value to drop-down list
                                        ValueItem = SubItem.DropDownItems.Add(Routine, Nothing, AddressOf ChangePropertyValue)
                                        ValueItem.Tag = Key


                                        'Currently selected value
                                        ValueItem.Checked = (Dummy = Routine)
                                        ValueItem.Enabled = Not gLocked And Not ValueItem.Checked
                                        ' For TS, the first two characters of each value are read
                                        ' as a number and compared as text with the T attribute.
                                        ' For example, value "05..." gives 5, which matches T="5"
                                        ' but not T="05".
                                        If Key = "TS" Then
                                            Dim ts As String = x.GetAttribute("T")
                                            Dim sink As Integer = CInt(Strings.Left(Routine, 2))
                                            Ok = ts = sink.ToString()
                                            If Ok Then
                                                ValueItem.Checked = True
                                                ' The header shows the matching TS value only when
                                                ' TS itself is empty. An explicit TS value is
                                                ' already in the header.
                                                Ok = x.GetAttribute(Key).Length = 0
                                                If Ok Then
                                                    SubItem.Text = SubItem.Text & Routine
                                                End If
                                                ValueItem.Enabled = Not gLocked And Not ValueItem.Checked
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            'Add range of values
                            If Key <> "Number" Then
                                ' A numeric range list is built only when Min < Max and Max is
                                ' below 30, which keeps the drop-down short. For example, Min 1
                                ' and Max 4 give four items formatted with FormatString.
                                Ok = Attribute.Min < Attribute.Max
                                If Ok Then

                                    'Defaults
                                    Ok = Attribute.Max < 30
                                    If Ok Then
                                        Dummy = x.GetAttribute(Key)
                                        Dim v As Integer
                                        ' With an empty attribute, v stays 0, so a range that
                                        ' includes 0 shows 0 as the current value.
                                        If Dummy.Length > 0 Then v = CInt(Dummy)

                                        'Loop through numerals
                                        For j As Integer = Attribute.Min To Attribute.Max

                                            'Add value to drop-down list
                                            ValueItem = SubItem.DropDownItems.Add(Format$(j, Attribute.FormatString), Nothing, AddressOf ChangePropertyValue)
                                            ValueItem.Tag = Key

                                            'Currently selected value
                                            ValueItem.Checked = v = j
                                            ValueItem.Enabled = Not gLocked And Not ValueItem.Checked
                                        Next
                                    End If
                                End If
                            End If

                            ' Only an item with no value list keeps the attribute in its Tag.
                            ' Items with lists act only as parents for their value items.
                            If SubItem.DropDownItems.Count = 0 Then
                                SubItem.Tag = Attribute
                            End If
                        Else
                            ' "N" reaches this branch because of the prefix match above. It gets
                            ' its own editable entry, shown with its value when present.
                            If Key = "N" Then
                                If x.HasAttribute(Key) Then
                                    PropertyHeader = PropertyHeader & x.GetAttribute(Key)
                                End If
                                SubItem = Item.DropDownItems.Add(PropertyHeader, Nothing, AddressOf ChangeProperty)
                                SubItem.Tag = Attribute
                                SubItem.Enabled = Not gLocked
                            End If
                        End If
                    End If

                End If
            Next

            ' A Properties submenu left empty by the filters above is dropped rather than shown
            ' empty.
            If Item.DropDownItems.Count = 0 Then Menu.Items.Remove(Item)
        Else
            Item = Menu.Items.Add(Text, Nothing, AddressOf ChangeProperty)
            Item.Tag = "No Properties"
        End If


        'Instruction Editor
        If x.Name = "I" Then
            ' Edit is disabled on the first and last child of an instruction's parent, the same
            ' limits the mouse handlers apply to multiple selection.
            If Menu.Items.Count > 0 Then Menu.Items.Add("-")
            Item = Menu.Items.Add(gTR("Edit"), Nothing, AddressOf EditInstruction)
            Item.Enabled = Not gLocked AndAlso Not n.Parent.FirstNode Is n AndAlso Not n.Parent.LastNode Is n
            Item.ShortcutKeyDisplayString = "F2"

            'Replace object Item's tag with object Element
            Item.Tag = Element

        End If

        'Add children
        If x.Name <> "R" Then
            If Element.Children.Count > 0 Then
                ' A separator is added only when the previous section's item has a drop-down.
                If Item.DropDownItems.Count > 0 Then Menu.Items.Add("-")
                Item = Menu.Items.Add(gTR("Add"))
                For Each Child As XSDNode In Element.Children
                    If Child.Name.Length > 0 Then
                        Text = gTR(Child.Name)
                        ' R children are labelled from GetNodeType(True) with its last character
                        ' dropped before being passed through gTR.
                        If Child.Name = "R" Then
                            Text = NodeInfo.GetNodeType(True)
                            Text = gTR(Strings.Left(Text, Text.Length - 1))
                        End If
                        SubItem = Item.DropDownItems.Add(Text, Nothing, AddressOf Adder)
                        ' Each Add entry is enabled only when IsAddable allows that child under
                        ' this node and editing is not locked.
                        SubItem.Enabled = Not gLocked AndAlso IsAddable(Child, n)
                        SubItem.Tag = Child
                        SubItem.ShortcutKeys = Keys.F4
                    End If
                Next
            End If
        Else
            If Item.DropDownItems.Count > 0 Then Menu.Items.Add("-")
            Item = Menu.Items.Add(gTR("Add"))
            ' The label comes from the parent's node type, since the new R is a sibling of this
            ' one.
            Text = CType(n.Parent.Tag, clsNodeInfo).GetNodeType(True)
            Text = gTR(Strings.Left(Text, Text.Length - 1))
            SubItem = Item.DropDownItems.Add(Text, Nothing, AddressOf Adder)
            SubItem.Enabled = Not gLocked AndAlso IsAddable(Element, n.Parent)
            SubItem.Tag = Element
            SubItem.ShortcutKeys = Keys.F4
        End If

        ' Remove is never offered on the root or while locked.
        If Not gLocked AndAlso Not n.Parent Is Nothing Then
            'Remover
            Ok = IsRemovable(n)
            If Ok Then
                If Menu.Items.Count > 0 Then Menu.Items.Add("-")
                Item = Menu.Items.Add(gTR("Remove"), Nothing, AddressOf Remove)
                Item.ShortcutKeys = Keys.Delete
                Item.ShortcutKeyDisplayString = gTR("Del")
            Else
                ' When IsRemovable refuses, Remove is still offered if the element contains any D
                ' or R element at any depth, since GetElementsByTagName searches all descendants.
                ' No separator is added in this branch.
                Ok2 = x.GetElementsByTagName("D").Count > 0
                Ok3 = x.GetElementsByTagName("R").Count > 0
                If Ok2 Or Ok3 Then
                    Item = Menu.Items.Add(gTR("Remove"), Nothing, AddressOf Remove)
                    Item.ShortcutKeys = Keys.Delete
                    Item.ShortcutKeyDisplayString = gTR("Del")
                End If
            End If
        End If

        If Not gLocked Then
            'Change index
            Ok = InStr(" D K R", " " & NodeType) > 0
            If Ok Then
                If Menu.Items.Count > 0 Then Menu.Items.Add("-")
                Menu.Items.Add(gTR("Change Index"), Nothing, AddressOf ChangeDescriptionIndex).Tag = Element
            End If
        End If

        'Edit comments and change commented attribute
        If Not gLocked Then
            If NodeType = "I" Then
                If Item.DropDownItems.Count > 0 Then Menu.Items.Add("-")
                Item = Menu.Items.Add(gTR("Insert"), Nothing, AddressOf InsertInstruction)
                Item.ShortcutKeys = Keys.F4
                ' Insert is disabled on the first child of the parent.
                Item.Enabled = Not n Is n.Parent.FirstNode
                Item = Menu.Items.Add(gTR("Comment"), Nothing, AddressOf EditComment)
                Item.ShortcutKeys = Keys.F5
                Dim sink As String = NodeInfo.XMLelement.GetAttribute("C")
                ' Comment is checked only when attribute C holds real text. An empty value and the
                ' placeholder "..." both count as no comment.
                Item.Checked = (sink.Length > 0) AndAlso (sink <> "...")

                Item = Menu.Items.Add(gTR("Commented"), Nothing, AddressOf ToggleCommented)
                Item.ShortcutKeyDisplayString = "F7"
                ' Commented cannot be toggled on the first or last child, or when attribute A
                ' starts with "§". Its check mark mirrors Commented="1".
                Item.Enabled = Not n.Parent.FirstNode Is n AndAlso
                               Not n.Parent.LastNode Is n AndAlso
                               Strings.Left(x.GetAttribute("A"), 1) <> "§"
                Item.Checked = x.GetAttribute("Commented") = "1"

            ElseIf NodeType = "D" Then

                'Add instructions
                If Item.DropDownItems.Count > 0 Then Menu.Items.Add("-")
                ' On a D node, Insert goes through Adder with the node's own XSD definition in
                ' Tag, the same path the Add submenu uses.
                Item = Menu.Items.Add(gTR("Insert"), Nothing, AddressOf Adder)
                Item.ShortcutKeys = Keys.F4
                Item.Tag = basNodeFinder.GetXSDnode(n)
            End If
        End If

        If Not gLocked Then
            'Copy Node
            If Menu.Items.Count > 0 Then Menu.Items.Add("-")
            ' The lambda ignores the menu sender and always passes tvwBox, so Copy acts on that
            ' tree.
            Item = Menu.Items.Add(gTR("Copy"), Nothing, Sub(s, ev) CopyNodeToClipBoard(tvwBox, ev))
            Item.ShortcutKeys = Keys.Control Or Keys.C

            'Paste Node
            If Not NodeInClipBoard Is Nothing Then
                ' The paste label shows at most the first 43 characters of the clipboard node's
                ' text, trimmed.
                Dim NameOfNodeInClipBoard As String = Strings.Left(NodeInClipBoard.Text, 43).Trim
                Item = Menu.Items.Add(gTR("Insert") & " " & NameOfNodeInClipBoard, Nothing, Sub(s, ev) PasteNodeFromClipBoard(tvwBox, ev))
                Item.ShortcutKeys = Keys.Control Or Keys.V
                ' Paste is enabled only if IsDropAllowed accepts the clipboard node with the
                ' current node as target, as for a drag and drop.
                Item.Enabled = IsDropAllowed(NodeInClipBoard, n, 0, False, False)
            End If
        End If

        'Render
        If Menu.Items.Count > 0 Then Menu.Items.Add("-")
        ' These menu items are shared by every context menu. Adding them here moves them out of
        ' any menu built earlier, and their Checked and Enabled states are set again for the
        ' current node on each call.
        ' Mono leaves an item in its old menu when another menu adds it, so it is taken out first.
        For Each SharedItem As ToolStripItem In New ToolStripItem() {mnuNote, mnuExpandNotes, mnuRemoveNotes, mnuReminder, mnuExpandReminders, mnuRemoveReminders}
            ' The shared items are detached from their previous owner before being added, so each
            ' one belongs to exactly one menu at a time.
            If SharedItem.Owner IsNot Nothing Then SharedItem.Owner.Items.Remove(SharedItem)
        Next
        Menu.Items.Add(mnuNote)
        ' Note is checked when a note text exists, and Reminder only when the Reminder attribute
        ' is "1". The remove-all items are disabled while locked.
        mnuNote.Checked = (x.GetAttribute("Note").Length > 0)
        Menu.Items.Add(mnuExpandNotes)
        Menu.Items.Add(mnuRemoveNotes)
        mnuRemoveNotes.Enabled = Not gLocked
        Menu.Items.Add("-")
        Menu.Items.Add(mnuReminder)
        mnuReminder.Checked = (x.GetAttribute("Reminder") = "1")
        Menu.Items.Add(mnuExpandReminders)
        Menu.Items.Add(mnuRemoveReminders)
        mnuRemoveReminders.Enabled = Not gLocked

        'Add jump to subroutine
        If n.Nodes.Count = 0 Then

            'Instruction call to routine?
            Dim Key1 As String = ""
            Dim NodeInRoutine As TreeNode = Nothing
            Dim HookLocation As Xml.XmlElement = Nothing
            If x.Name = "I" Then
                Key = NodeInfo.XMLelement.GetAttribute("A")
                ' Only an instruction whose A attribute starts with H, K, C, P or s, and does not
                ' end in "c00", is looked up as a call.
                If Key Like "[HKCPs]*" Then
                    If Not Key.EndsWith("c00") Then
                        Dim NodeXML As Xml.XmlNode
                        ' The search scope is the nearest Robot ancestor, or the nearest Liftout
                        ' ancestor if there is none. Without either, no jump is offered.
                        NodeXML = x.SelectSingleNode("ancestor::Robot")
                        If NodeXML Is Nothing Then NodeXML = x.SelectSingleNode("ancestor::Liftout")
                        If Not NodeXML Is Nothing Then
                            HookLocation = CType(NodeXML, Xml.XmlElement)
                            Key1 = Strings.Right(Key, 3).ToLower
                            ' The routine name comes from the last three characters of A,
                            ' lowercased. The position of their first letter in "cps" picks the
                            ' character at the same position in "<=?". For example, "...c05" gives
                            ' "c05", then "<" & "05" = "<05".
                            Routine = Mid$("<=?", InStr("cps", Strings.Left(Key1, 1)), 1) & Mid$(Key1, 2)
                            ' The first instruction in that scope whose A equals the computed name
                            ' is taken as the routine's start.
                            NodeXML = HookLocation.SelectSingleNode("descendant::I[@A='" & Routine & "']")
                            If Not NodeXML Is Nothing Then

                                'We've found the routine in memory.
                                x = CType(NodeXML, Xml.XmlElement)

                                ' NodePerXML maps the found element back to its tree node.
                                ' Characters 6 to 13 of that node's text, trimmed, become the
                                ' label, and the node itself becomes the Tag that LocateRoutine
                                ' reads.
                                NodeInRoutine = NodePerXML.Item(x)
                                If Menu.Items.Count > 0 Then Menu.Items.Add("-")
                                Routine = Mid$(NodeInRoutine.Text, 6, 8).Trim
                                Item = Menu.Items.Add(gTR("Locate Routine") & " " & Routine, Nothing, AddressOf LocateRoutine)
                                Item.Tag = NodeInRoutine
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Locate on other side is offered only while the second tree is shown.
        If tvwImp.Visible Then
            'Add "Locate on other side"
            If Menu.Items.Count > 0 Then Menu.Items.Add("-")
            Item = Menu.Items.Add(gTR("Locate on other side"), Nothing, AddressOf LocateOnOtherSide)
        End If

        'Ready
        Return Menu
    End Function

    ''' <summary>
    ''' Handles only left-clicks on instruction nodes. The Shift and Control values set the mode,
    ''' and all selection state is kept as node image keys.
    ''' </summary>
    Private Sub tvwBox_MouseUp(sender As Object, e As MouseEventArgs) Handles tvwBox.MouseUp

        'Left Click to select a node for multiple selection
        Dim Key As String
        'Find node
        Dim Item As TreeNode = tvwBox.GetNodeAt(e.Location)
        If Not Item Is Nothing Then

            'Define NodeInfo
            Dim NodeInfo As clsNodeInfo = CType(Item.Tag, clsNodeInfo)

            ' Right-clicks and other buttons do nothing here.
            If e.Button = Windows.Forms.MouseButtons.Left Then

                'Define X
                Dim x As Xml.XmlElement = XMLPerNode.Item(Item)

                'Select node
                If x.Name = "I" Then

                    'Select individual nodes if Left-click + Ctrl
                    If Shift = True And Control = True Then

                        ' With Ctrl and Shift held, a click toggles the node. A node already in
                        ' the selection gets back "line", or its own instruction icon when line
                        ' numbers are hidden. Otherwise it becomes "multiple".
                        Key = "multiple"
                        If GetMultipleSelections.Contains(Item) Then
                            Key = "line"
                            If Not mnuShowLineNumbers.Checked Then
                                Key = GetInstructionIcon(Item)
                            End If
                        End If

                        Item.ImageKey = Key
                        Item.SelectedImageKey = Key
                        Exit Sub

                    End If

                    'Select range of nodes if Shift+Left-click
                    If Shift = True Then
                        If Not CurrentNode Is Nothing Then
                            If Item IsNot CurrentNode Then
                                ' Shift ranges work only between siblings of the current node.
                                ' Clicking the current node itself or a node under another parent
                                ' marks nothing.
                                If Item.Parent Is CurrentNode.Parent Then

                                    'Select range of nodes if Shift+Left-click
                                    Dim StartItem As TreeNode = Nothing
                                    Dim EndItem As TreeNode = Nothing
                                    ' Whichever of the two nodes appears first among the siblings
                                    ' becomes the start, so the range works in both directions.
                                    For Each Sibling As TreeNode In Item.Parent.Nodes
                                        If Item Is Sibling Then
                                            StartItem = Item
                                            Exit For
                                        ElseIf CurrentNode Is Sibling Then
                                            StartItem = CurrentNode
                                            Exit For
                                        End If
                                    Next
                                    If StartItem Is Item Then
                                        EndItem = CurrentNode
                                    Else
                                        EndItem = Item
                                    End If
                                    ' The parent's first and last children are never marked. For
                                    ' example, with siblings 0 to 5, a current node at 4 and a
                                    ' click on 0, nodes 1 to 4 are marked.
                                    If StartItem Is StartItem.Parent.FirstNode Then
                                        StartItem = StartItem.NextNode
                                    End If
                                    If EndItem Is EndItem.Parent.LastNode Then
                                        EndItem = EndItem.PrevNode
                                    End If
                                    Dim n As TreeNode = StartItem
                                    ' If trimming makes the start pass the end, as with only two
                                    ' siblings, the loop body never runs.
                                    Do While n.Index <= EndItem.Index
                                        n.ImageKey = "multiple"
                                        n.SelectedImageKey = n.ImageKey
                                        If n Is EndItem Then Exit Do
                                        n = n.NextNode
                                    Loop
                                End If
                            End If
                        End If

                        Exit Sub
                    End If

                    'Select single node if Ctrl+Left-click
                    If Control = True Then
                        'Ctrl+Left-click will switch the multipleselection status of the selected node
                        If Item Is Item.Parent.FirstNode Or Item Is Item.Parent.LastNode Then
                        Else

                            Key = "multiple"
                            If GetMultipleSelections.Contains(Item) Then
                                Key = "line"
                                If Not mnuShowLineNumbers.Checked Then
                                    Key = GetInstructionIcon(Item)
                                End If
                            End If

                            Item.ImageKey = Key
                            Item.SelectedImageKey = Key
                        End If

                        Exit Sub
                    End If

                    'Left-click in the absence of Shift or Control
                    'Empty the list of nodes that have been selected for multiple selection
                    RemoveMultipleSelections()
                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' Mirrors tvwBox_MouseUp for the second tree with three differences: a node without an XML
    ''' mapping is ignored, deselection always restores "line", and Ctrl alone also toggles the
    ''' first and last children.
    ''' </summary>
    Private Sub tvwImp_MouseUp(sender As Object, e As MouseEventArgs) Handles tvwImp.MouseUp

        'Left Click to select a Imp node for multiple selection
        'Find node
        Dim Item As TreeNode = tvwImp.GetNodeAt(e.Location)
        If Not Item Is Nothing Then

            'Define NodeInfo
            Dim NodeInfo As clsNodeInfo = CType(Item.Tag, clsNodeInfo)

            If e.Button = Windows.Forms.MouseButtons.Left Then

                'Get x pseudo-algorithmic element
                Dim x As Xml.XmlElement
                x = XMLPerImpNode.Item(Item)
                ' Nodes with no XML element behind them are skipped before x is read.
                If x Is Nothing Then Exit Sub

                'Select node
                If x.Name = "I" Then

                    'Select individual nodes if Left-click + Ctrl
                    If Shift = True And Control = True Then

                        ' Membership comes from GetMultipleSelectionsImport, the second tree's own
                        ' selection list.
                        If GetMultipleSelectionsImport.Contains(Item) Then
                            Item.ImageKey = "line"
                        Else
                            Item.ImageKey = "multiple"
                        End If

                        Item.SelectedImageKey = Item.ImageKey
                        Exit Sub

                    End If

                    'Select range of nodes if Shift+Left-click
                    If Shift = True Then
                        If Not CurrentImpNode Is Nothing Then
                            If Item IsNot CurrentImpNode Then
                                ' Ranges are limited to siblings of CurrentImpNode, with the
                                ' parent's first and last children trimmed off, as in the main
                                ' tree.
                                If Item.Parent Is CurrentImpNode.Parent Then

                                    'Select range of nodes if Shift+Left-click
                                    Dim StartItem As TreeNode = Nothing
                                    Dim EndItem As TreeNode = Nothing
                                    For Each Sibling As TreeNode In Item.Parent.Nodes
                                        If Item Is Sibling Then
                                            StartItem = Item
                                            Exit For
                                        ElseIf CurrentImpNode Is Sibling Then
                                            StartItem = CurrentImpNode
                                            Exit For
                                        End If
                                    Next
                                    If StartItem Is Item Then
                                        EndItem = CurrentImpNode
                                    Else
                                        EndItem = Item
                                    End If
                                    ' As in the main tree, trimming can leave the start past the
                                    ' end, in which case nothing is marked.
                                    If StartItem Is StartItem.Parent.FirstNode Then
                                        StartItem = StartItem.NextNode
                                    End If
                                    If EndItem Is EndItem.Parent.LastNode Then
                                        EndItem = EndItem.PrevNode
                                    End If
                                    Dim n As TreeNode = StartItem
                                    Do While n.Index <= EndItem.Index
                                        n.ImageKey = "multiple"
                                        n.SelectedImageKey = n.ImageKey
                                        If n Is EndItem Then Exit Do
                                        n = n.NextNode
                                    Loop
                                End If
                            End If
                        End If

                        Exit Sub
                    End If

                    'Select single node if Ctrl+Left-click
                    If Control = True Then
                        'Ctrl+Left-click will switch the multipleselection status of the selected node

                        If GetMultipleSelectionsImport.Contains(Item) Then
                            Item.ImageKey = "line"
                        Else
                            Item.ImageKey = "multiple"
                        End If

                        Item.SelectedImageKey = Item.ImageKey
                        Exit Sub
                    End If

                    'Left-click in the absence of Shift or Control
                    'Empty the list of nodes that have been selected for multiple selection
                    RemoveMultipleSelectionsImport()
                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' Handler for the Locate Routine item. It reads the tree node stored in the menu item's Tag
    ''' and calls EnsureVisible, which expands its ancestors and scrolls it into view.
    ''' </summary>
    Private Sub LocateRoutine(sender As Object, e As EventArgs)

        Dim Item As TreeNode = Nothing
        If Not sender Is Nothing Then
            Dim subItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            If Not subItem Is Nothing Then
                ' The Tag was set by PreparePopup to the routine's tree node, so no XML lookup is
                ' needed here.
                Item = DirectCast(subItem.Tag, TreeNode)
                If Not Item Is Nothing Then
                    Item.EnsureVisible()
                End If
            End If
        End If

    End Sub

End Class
