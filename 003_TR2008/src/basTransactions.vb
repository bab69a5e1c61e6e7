''' <summary>
''' Undo and redo of the edits to gDoc. Each edit is a clsTransaction: "Add", "Delete" or "Change".
''' Between StartComplex and EndComplex the first edit heads the group and the others go into its
''' Complex list, so one Undo takes back the whole group.
''' </summary>
Module basTransactions

    Public UndoRedos As New List(Of clsTransaction)
    ''' <summary>
    ''' Index of the last transaction done; -1 when all are undone.
    ''' </summary>
    Public CurrentUndoIndex As Integer = -1
    Private InComplex As Boolean
    Private Head As clsTransaction
    Private Replaying As Boolean

    Public Sub ClearUndoRedoManager()
        UndoRedos = New List(Of clsTransaction)
        CurrentUndoIndex = -1
        InComplex = False
        Head = Nothing
    End Sub

    Public Sub StartComplex()
        InComplex = True
        Head = Nothing
    End Sub

    Public Sub EndComplex()
        InComplex = False
        Head = Nothing
    End Sub

    Public Sub AdderTransaction(ByVal xe As XmlElement, ByVal Note As String)
        Dim t As New clsTransaction With {.Type = "Add", .Element = xe, .Note = Note, .xmlParent = xe.ParentNode, .xmlNext = NextElement(xe)}
        If NodePerXML IsNot Nothing AndAlso NodePerXML.ContainsKey(xe) Then t.Node = NodePerXML(xe) : t.Caption = t.Node.Text
        Record(t)
    End Sub

    Public Sub DeleteTransaction(ByVal xe As XmlElement, ByVal xParent As XmlElement, ByVal xNext As XmlElement, ByVal Caption As String, ByVal Note As String)
        Record(New clsTransaction With {.Type = "Delete", .Element = xe, .xmlParent = xParent, .xmlNext = xNext, .Caption = Caption, .Note = Note})
    End Sub

    Public Sub ChangeTransaction(ByVal xe As XmlElement, ByVal n As TreeNode, ByVal xa As XmlAttribute, ByVal OldValue As String, ByVal NewValue As String)
        Record(New clsTransaction With {.Type = "Change", .Element = xe, .Node = n, .Attribute = xa, .OldValue = OldValue, .NewValue = NewValue, .xmlParent = TryCast(xe.ParentNode, XmlElement), .Caption = n.Text})
    End Sub

    Private Sub Record(ByVal t As clsTransaction)
        If Replaying Then Exit Sub
        If Head IsNot Nothing Then
            Head.Complex.Add(t)
            Exit Sub
        End If
        ' A new edit drops the undone transactions after the current one.
        If CurrentUndoIndex < UndoRedos.Count - 1 Then UndoRedos.RemoveRange(CurrentUndoIndex + 1, UndoRedos.Count - CurrentUndoIndex - 1)
        UndoRedos.Add(t)
        CurrentUndoIndex = UndoRedos.Count - 1
        If InComplex Then Head = t
    End Sub

    Public Sub Undo()
        If CurrentUndoIndex < 0 OrElse CurrentUndoIndex >= UndoRedos.Count Then Exit Sub
        Replay(UndoRedos(CurrentUndoIndex), True)
        CurrentUndoIndex -= 1
        frmMain.EnableControls()
    End Sub

    Public Sub Redo()
        If CurrentUndoIndex >= UndoRedos.Count - 1 Then Exit Sub
        CurrentUndoIndex += 1
        Replay(UndoRedos(CurrentUndoIndex), False)
        frmMain.EnableControls()
    End Sub

    ''' <summary>
    ''' Undo takes back the group's parts last to first, then its head; Redo does them in order.
    ''' </summary>
    Private Sub Replay(ByVal t As clsTransaction, ByVal Back As Boolean)
        Dim Steps As New List(Of clsTransaction) From {t}
        Steps.AddRange(t.Complex)
        If Back Then Steps.Reverse()
        Dim WasLoading As Boolean = LoadingDocument
        Replaying = True
        LoadingDocument = True
        Try
            For Each s As clsTransaction In Steps
                If s.Type = "Change" Then
                    s.Element.SetAttribute(s.Attribute.Name, If(Back, s.OldValue, s.NewValue))
                    If NodePerXML.ContainsKey(s.Element) Then RenameNode(NodePerXML(s.Element), GetNodeCaption(NodePerXML(s.Element)), True)
                ElseIf (s.Type = "Add") = Back Then
                    RemoveElement(s)
                Else
                    InsertElement(s)
                End If
                MakeTreeNodeDictionary(frmMain.tvwBox)
            Next
        Finally
            LoadingDocument = WasLoading
            Replaying = False
        End Try
    End Sub

    Private Sub RemoveElement(ByVal t As clsTransaction)
        t.xmlParent = t.Element.ParentNode
        t.xmlNext = NextElement(t.Element)
        t.xmlParent.RemoveChild(t.Element)
        If NodePerXML.ContainsKey(t.Element) Then
            Dim p As TreeNode = NodePerXML(t.Element).Parent
            NodePerXML(t.Element).Remove()
            If p IsNot Nothing Then p.Text = GetNodeCaption(p)
        End If
    End Sub

    Private Sub InsertElement(ByVal t As clsTransaction)
        Dim xNext As XmlElement = t.xmlNext
        If xNext IsNot Nothing AndAlso xNext.ParentNode IsNot t.xmlParent Then xNext = Nothing
        t.xmlParent.InsertBefore(t.Element, xNext)
        If NodePerXML.ContainsKey(t.xmlParent) Then
            Dim p As TreeNode = NodePerXML(t.xmlParent)
            Dim n As TreeNode = Nothing
            If xNext IsNot Nothing AndAlso NodePerXML.ContainsKey(xNext) Then n = NodePerXML(xNext)
            t.Node = LoadNodeAt(t.Element, p, n)
            p.Text = GetNodeCaption(p)
        End If
    End Sub

    Private Function NextElement(ByVal xe As XmlElement) As XmlElement
        Dim x As XmlNode = xe.NextSibling
        Do Until x Is Nothing OrElse x.NodeType = XmlNodeType.Element
            x = x.NextSibling
        Loop
        Return x
    End Function

End Module
