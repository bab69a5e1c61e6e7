' Shows the undo/redo history as a tree: a root "Document Opened" entry, then one node per
' recorded transaction with its sub-transactions as children, and the entry at the current undo
' position drawn bold italic. Selecting an entry selects the matching node in the main form's
' tree. Double-clicking a top-level entry undoes or redoes until that position is reached, then
' rebuilds the list. Captions go through the translator, and clearing is allowed only while the
' root entry is selected.
Imports System.Xml

Public Class frmHistory
    ''' <summary>
    ''' Controls whose captions are translated; each keeps its untranslated text in Tag so Translate
    ''' can be run again.
    ''' </summary>
    Dim cc As New List(Of Control)

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub frmHistory_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SavePosition(Me)
    End Sub

    Private Sub frmHistory_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPosition(Me)
        lblInfo.Text = "Double-click to return to state."
        cmdRefresh.Visible = Not gExec

        'Apply translator.
        cc.Add(cmdClose)
        cc.Add(cmdRefresh)
        cc.Add(Me)
        cc.Add(lblInfo)
        For Each c In cc
            ' Must run before Translate, which reads the original text back from Tag.
            c.Tag = c.Text
        Next

        Translate()
        Me.LoadHistory()
    End Sub

    Sub Translate()
        For Each c In cc
            c.Text = gTR(c.Tag.ToString)
        Next
    End Sub

    Sub LoadHistory()
        ' With gExec set, failing lines are skipped so a partial list is still shown; otherwise
        ' errors are raised.
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Me.tvwBox.Nodes.Clear()
        ' i starts at 0, so the root is numbered 0; the double-click handler parses this leading
        ' number back out of the node text.
        Dim i As Integer
        Dim parent As TreeNode = Me.tvwBox.Nodes.Add(i & " - " & GetTimeString(DocOpened) & " - " & gTR("Document Opened"))
        ' Entry i is current when i = CurrentUndoIndex + 1, e.g. CurrentUndoIndex -1 (nothing
        ' applied) marks the root, and 2 marks entry 3.
        If i = CurrentUndoIndex + 1 Then
            Me.tvwBox.SelectedNode = parent
            parent.NodeFont = New Font(Me.tvwBox.Font, FontStyle.Italic Or FontStyle.Bold)
            ' Reassigning the text makes the node re-measure for the wider bold font.
            parent.Text = parent.Text
        End If

        For Each t As clsTransaction In UndoRedos
            i += 1
            parent = Me.tvwBox.Nodes.Add(i.ToString & " - " & t.GetTime & " - " & GetNodeText(t))
            parent.Tag = t
            ' A transaction whose single part is a Delete is labelled as a Move.
            If t.Complex.Count = 1 Then
                If t.Complex(0).Type = "Delete" Then parent.Text &= " (" & gTR("Move") & ")"
            End If
            For Each complex As clsTransaction In t.Complex
                ' Each child is tagged with its sub-transaction so AfterSelect can locate it.
                parent.Nodes.Add(GetNodeText(complex)).Tag = complex
            Next
            If i = CurrentUndoIndex + 1 Then
                Me.tvwBox.SelectedNode = parent
                parent.NodeFont = New Font(Me.tvwBox.Font, FontStyle.Italic Or FontStyle.Bold)
                parent.Text = parent.Text
            End If
        Next

        cmdClear.Enabled = False
        If Me.tvwBox.Nodes.Count > 0 Then
            ' Clear is offered only when the root, the empty-history position, is selected.
            cmdClear.Enabled = (Me.tvwBox.SelectedNode Is Me.tvwBox.Nodes(0))
        End If

    End Sub

    ''' <summary>
    ''' Builds "type : robot / source / caption", adds old and new values for changes and the note
    ''' in brackets; returns an empty string on any error.
    ''' </summary>
    Private Function GetNodeText(ByVal t As clsTransaction) As String
        Dim s As String = ""
        Dim n As TreeNode = Nothing
        Try
            s = gTR(t.Type) & " : "
            '---------------------------------------------------------------------------
            Dim src As String = ""
            Dim pElement As XmlElement = t.xmlParent
            Dim xeInsert As XmlElement = t.Element
            Try
                ' For "I" elements the source is the T attribute plus the X number; otherwise the
                ' translated parent name.
                If t.Element.Name = "I" Then
                    src = pElement.GetAttribute("T") & " N°" & pElement.GetAttribute("X")
                Else
                    src = gTR(pElement.Name)
                End If

                If NodePerXML.ContainsKey(t.Element) Then n = NodePerXML.Item(t.Element)
                ' Without a tree node for the element, its robot is looked up from the parent
                ' element.
                If n Is Nothing Then xeInsert = pElement
                ' Names contained in this padded list put the robot after the source; the replace
                ' collapses "/  /" when the robot string is empty.
                If InStr(" Robot Liftout Project ", t.Element.Name) > 0 Then
                    src = src & " / " & GetParentRobotShortString(xeInsert) & " / " & RemoveSpacesBeforeComment(t.Element, t)
                    src = Replace(src, "/  /", "/")
                Else
                    src = GetParentRobotShortString(xeInsert) & " / " & src & " / " & RemoveSpacesBeforeComment(t.Element, t)
                End If
            Catch ex As Exception
                If Not gExec Then Stop
            End Try

            Select Case t.Type
                Case "Change"
                    ' E.g. "Change : R1 / ... (Speed: 10 => 20)".
                    s &= src & " (" & gTR(t.Attribute.Name) & ": " & t.OldValue & " => " & t.NewValue & ")"
                Case "Add", "Delete"
                    Dim strT As String = t.Element.GetAttribute("T")
                    Dim strX As String = t.Element.GetAttribute("X")
                    If t.Element.Name = "I" Then
                        s &= src
                    Else
                        s &= src
                    End If
            End Select
            '---------------------------------------------------------------------------
            Dim extra As String = t.Note
            If extra.Length > 0 Then extra = " " & "[" & extra & "]"
            Return s & extra
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Uses the element's node text, trimming padding before its C comment, e.g. "P1     hello"
    ''' with C "hello" gives "P1 hello"; without a node, repeated spaces in the transaction caption
    ''' are collapsed.
    ''' </summary>
    Private Function RemoveSpacesBeforeComment(ByVal xe As XmlElement, ByVal t As clsTransaction) As String
        Dim s As String = ""
        If NodePerXML.ContainsKey(xe) Then
            Dim n As TreeNode = NodePerXML.Item(xe)
            s = n.Text
            Dim c As String = xe.GetAttribute("C")
            If c.Length > 0 Then
                Dim i As Integer = InStr(s, c)
                If i > 0 Then
                    s = Strings.Left(s, i - 1).Trim & " " & c
                End If
            Else
                s = s.Trim
            End If
        Else
            s = t.Caption
            Do Until InStr(s, "  ") = 0
                s = Replace(s, "  ", " ")
            Loop
        End If
        Return s
    End Function

    Private Function GetParentRobotShortString(ByVal xe As XmlElement) As String
        Dim n As TreeNode = GetParentRobot(xe)
        Dim s As String = ""
        If Not n Is Nothing Then
            Dim x As XmlElement = XMLPerNode(n)
            ' First letter of the element name plus its Number, e.g. "Robot" with Number 2 gives
            ' "R2"; empty when no robot node is found.
            s = Strings.Left(x.Name, 1) & x.GetAttribute("Number")
        End If
        Return s
    End Function
    ''' <summary>
    ''' Splits on single spaces and rejoins the non-empty tokens, so "a   b " becomes "a b".
    ''' </summary>
    Private Function EliminateWhiteSpace(ByVal s As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim arr() As String = Split(s, " ")
        For Each tok As String In arr
            If tok.Length > 0 Then
                sb.Append(tok.Trim)
                sb.Append(" ")
            End If
        Next
        Return sb.ToString.Trim
    End Function

    Private Function Trimmer(ByVal s As String) As String
        Dim t As String = ""
        If InStr(s, "  ") > 0 Then

        End If
        Return t
    End Function

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        Me.LoadHistory()
    End Sub

    Private Sub tvwBox_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBox.AfterSelect
        ' The root carries no transaction in Tag.
        If e.Node Is Me.tvwBox.Nodes(0) Then Exit Sub
        Try
            Dim t As clsTransaction = e.Node.Tag
            ' A transaction without its own node selects its parent element's node in the main
            ' tree instead.
            If t.Node Is Nothing Then
                Dim n As TreeNode = Nothing
                If NodePerXML.ContainsKey(t.xmlParent) Then
                    n = NodePerXML.Item(t.xmlParent)
                    frmMain.tvwBox.SelectedNode = n
                    n.EnsureVisible()
                End If
            Else
                ' Only when the node is still attached to a tree.
                If Not t.Node.TreeView Is Nothing Then frmMain.tvwBox.SelectedNode = t.Node
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub tvwBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwBox.DoubleClick
        Dim n As TreeNode = tvwBox.SelectedNode
        ' Only top-level entries are positions; child nodes are ignored.
        If Not n Is Nothing AndAlso Not n.Parent Is Nothing Then
            Exit Sub
        End If
        Try
            If Not n Is Nothing Then
                ' Val reads the leading number, so "3 - ..." gives index 2. With CurrentUndoIndex
                ' 4 the loop undoes twice; with CurrentUndoIndex 0 it redoes twice.
                Dim index As Integer = CInt(Val(n.Text)) - 1
                Dim StepsToGo As Integer = CurrentUndoIndex - index

                ' The main tree is hidden while stepping and shown again on both the normal and
                ' the error path.
                frmMain.tvwBox.Visible = False
                If Not StepsToGo = 0 Then
                    If StepsToGo > 0 Then
                        For t As Integer = CurrentUndoIndex To index + 1 Step -1
                            Undo()
                        Next
                    Else
                        For t As Integer = CurrentUndoIndex To index - 1
                            Redo()
                        Next
                    End If
                End If

                frmMain.tvwBox.Visible = True
                LoadHistory()
            End If
        Catch ex As Exception
            frmMain.tvwBox.Visible = True
            If Not gExec Then MsgBox(ex.Message)
            LoadHistory()
        End Try
        cmdClear.Enabled = False
        If tvwBox.Nodes.Count > 0 Then
            cmdClear.Enabled = (tvwBox.SelectedNode Is tvwBox.Nodes(0))
        End If
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        If Me.tvwBox.SelectedNode Is Me.tvwBox.Nodes(0) Then
            ' -1 is the index for "nothing applied", matching the root entry.
            CurrentUndoIndex = -1
            UndoRedos = New List(Of clsTransaction)
            Me.tvwBox.Nodes.Clear()
            frmMain.EnableControls()
            Me.Close()
        End If

    End Sub
End Class
