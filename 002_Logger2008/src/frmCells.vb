' Shows the cells of each robot and liftout node as a grouped list of cell index, position ID,
' contents and description. Clicking a cell's PosID column assigns a one-character position ID to
' it. UpdateList rebuilds the whole list from RobotAndLiftoutNodesByAddress, and the two check
' boxes rebuild it when toggled: EmptyCheck widens which cells are listed, and CheckUser switches
' IDs between internal and user-friendly form. An edit in lstBox_MouseUp is checked against the
' node's serviced positions and for duplicates, then stored in the cell description and saved with
' SaveCellAssociations.
#Region " Imports "

Imports System.Text

#End Region


Public Class frmCells

#Region " Private Sub frmCells_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed "
    Private Sub frmCells_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the form as soon as it has closed, so a new instance is needed to show it
        ' again.
        Dispose()
    End Sub
#End Region

#Region " Private Sub frmCells_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing "
    Private Sub frmCells_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stores the window position before closing; this pairs with SetPosition in the Load
        ' handler.
        SavePosition(Me)
    End Sub
#End Region

#Region " Private Sub frmCells_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load "
    Private Sub frmCells_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPosition(Me)
        ' DoubleBuffered is protected on ListView, so it is set through reflection to cut flicker
        ' while the list is cleared and refilled.
        lstBox.GetType() _
            .GetProperty("DoubleBuffered", _
            System.Reflection.BindingFlags.Instance Or _
            System.Reflection.BindingFlags.NonPublic) _
            .SetValue(lstBox, True, Nothing)

        ' Columns must exist before UpdateList adds subitems to them.
        LoadControls()
        Me.Text = gTR("Cell contents and Descriptions")


        UpdateList()
        tmrUpdate.Enabled = True
        ' When gExec is set, the user-friendly toggle is hidden.
        If gExec Then CheckUser.Visible = False
    End Sub
#End Region

#Region " Private Sub LoadControls() "
    Private Sub LoadControls()
        With lstBox
            With .Columns
                .Clear()
                ' Split with no delimiter splits on spaces, giving four columns keyed by their
                ' English name with translated headers.
                For Each s As String In Split("Cell PosID Value Description")
                    With .Add(s, gTR(s))
                    End With
                Next s

            End With

        End With
        ResizeForm()
    End Sub
#End Region

#Region " Private Sub frmCells_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize "
    Private Sub frmCells_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeForm()
    End Sub
#End Region

#Region " Private Sub ResizeForm() "
    Private Sub ResizeForm()

        ' Errors are ignored, as when Resize fires before LoadControls has created the four
        ' columns.
        Try
            ' Width is split into tenths: three narrow columns take one tenth each and Description
            ' takes 6.9, so a 1000-pixel client area gives 100, 100, 100 and 690.
            Dim wid As Integer = lstBox.ClientRectangle.Width \ 10
            lstBox.Columns(0).Width = wid
            lstBox.Columns(1).Width = wid
            lstBox.Columns(2).Width = wid
            lstBox.Columns(3).Width = CInt(wid * 6.9)
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region " Friend Sub UpdateList "
    Friend Sub UpdateList()

        ' Everything is cleared and refilled between BeginUpdate and EndUpdate so the list redraws
        ' once.
        lstBox.BeginUpdate()
        lstBox.Groups.Clear()
        lstBox.Items.Clear()

        ' Each node gets one group, whose Tag keeps the node's address byte so lstBox_MouseUp can
        ' find the node again.
        For Each key As Byte In RobotAndLiftoutNodesByAddress.Keys
            Dim ri As clsNodeInfo = CType(RobotAndLiftoutNodesByAddress(key).Tag, clsNodeInfo)
            Dim grp As ListViewGroup
            grp = New ListViewGroup(ri.Text)
            lstBox.Groups.Add(grp)
            grp.Tag = key
            grp.HeaderAlignment = HorizontalAlignment.Center
            Dim bg As Color = Color.White

            ' The row counter restarts per group, so the first listed cell of each group is
            ' LightCyan and colours alternate from there.
            Dim itemcount As Integer = 0
            ' Cells 0 to 65. Cells 0 and 65 are listed even without a description, and a cell
            ' with an empty PosId is listed only when EmptyCheck (Show All Cells) is checked.
            For i As Byte = 0 To 65
                Dim cdi As Cell = ri.CellDescriptions(i)
                ' AndAlso binds tighter than OrElse, so this reads: (has a description, or is cell
                ' 0 or 65) and has a PosId; or EmptyCheck is checked.
                If (cdi.Description.Length > 0 OrElse i = 0 OrElse i = 65) AndAlso _
                    (cdi.PosId.Length > 0) OrElse EmptyCheck.Checked Then
                    itemcount += 1
                    If itemcount Mod 2 = 0 Then
                        bg = Color.White
                    Else
                        bg = Color.LightCyan
                    End If

                    With lstBox.Items.Add(i.ToString("00"))
                        .BackColor = bg
                        ' The item is added to the list first and then attached to the group
                        ' through the last index.
                        grp.Items.Add(lstBox.Items(lstBox.Items.Count - 1))
                        Dim PosID As String = cdi.PosId
                        ' Only the displayed text is converted; the stored PosId stays in internal
                        ' form.
                        If CheckUser.Checked Then PosID = ToUserFriendly(PosID)
                        With .SubItems.Add(PosID)
                            ' lstBox_MouseUp uses this subitem name to tell a PosID click from
                            ' clicks on other columns.
                            .Name = "PosID"
                        End With
                        .SubItems.Add(ri.CellContents(i).ToString)
                        Dim s As String = cdi.Description
                        ' Cells 0 and 65 get a translated fallback description when none is set.
                        If i = 0 And s.Length = 0 Then s = gTR("Latest Reading")
                        If i = 65 And s.Length = 0 Then s = gTR("Waste Basket")
                        .SubItems.Add(s)
                    End With
                End If
            Next i
        Next key
        lstBox.EndUpdate()

    End Sub
#End Region

#Region " Private Sub cmdClose_Click(sender As Object, e As System.EventArgs) Handles cmdClose.Click "
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
#End Region

#Region " Private Sub tmrUpdate_Tick(sender As Object, e As System.EventArgs) Handles tmrUpdate.Tick "
    Private Sub tmrUpdate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick

    End Sub
#End Region

#Region " Private Sub lstBox_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseClick "
    Private Sub lstBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseClick

    End Sub
#End Region

#Region " Private Sub lstBox_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseUp "
    Private Sub lstBox_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseUp
        Dim LVHTI As ListViewHitTestInfo
        LVHTI = lstBox.HitTest(e.Location)
        Dim lvs As ListViewItem.ListViewSubItem
        Dim lvi As ListViewItem

        lvs = LVHTI.SubItem
        ' Clicks that miss an item, a subitem or a group do nothing.
        If lvs Is Nothing Then Exit Sub
        lvi = LVHTI.Item
        If lvi Is Nothing Then Exit Sub
        Dim grp As ListViewGroup = LVHTI.Item.Group
        If grp Is Nothing Then Exit Sub

        If lvs.Name = "PosID" Then
            Dim msg As String = gTR("Assign PosID to cell")
            ' The group Tag holds the node address set in UpdateList; Val and CByte turn it back
            ' into the dictionary key.
            Dim tnri As TreeNode = RobotAndLiftoutNodesByAddress(CByte(Val(grp.Tag.ToString)))  ' find the TreeNode robot for the cell
            Dim ri As clsNodeInfo = tnri.Tag
            ' The item text is the two-digit cell index, so "07" gives 7.
            Dim i As Byte = Val(lvi.Text)
            Dim ServicedPositions As String = ""

            ' The concatenated keys serve both as the list shown in the prompt and as the set a
            ' typed ID is checked against.
            For Each key As String In ri.ServicedPositions().Keys
                ServicedPositions &= key
            Next key
            If CheckUser.Checked Then ServicedPositions = ToUserFriendly(ServicedPositions)
            Dim promptText As String = msg & " " & i.ToString("00") & " " & gTR("in") & " " & grp.Header & vbCrLf & gTR("Valid Position IDs") & ": " & ServicedPositions
            Dim OldText As String
            ' Invalid entries show a message and prompt again; the loop ends only on a saved
            ' assignment, a cancel or an empty entry.
            Do
                OldText = lvs.Text
                ' An empty cell other than cell 0 is offered a default PosID derived from its
                ' index.
                If OldText.Length = 0 AndAlso i > 0 Then OldText = DefaultPosIDForCellIndex(i, ri)
                Dim NewText As String = InputBox(promptText, msg, OldText)
                ' InputBox returns an empty string on Cancel, so cancelling and clearing the box
                ' both leave the cell unchanged.
                If NewText.Length = 0 Then Exit Do ' cancelled
                Dim style As MsgBoxStyle = MsgBoxStyle.Exclamation
                ' Input of only spaces trims to empty and also ends the loop.
                NewText = NewText.Trim
                If NewText.Length > 0 Then
                    If NewText.Length = 1 Then
                        ' The entry is compared with the serviced positions in the displayed form
                        ' and is converted to the internal ID only after it passes.
                        If InStr(ServicedPositions, NewText) > 0 Then
                            If CheckUser.Checked Then NewText = ToInternal(NewText)
                            Dim tn As TreeNode = NodesByPosID(NewText)  ' find the TreeNode for the given PosID
                            Dim pi As clsNodeInfo = tn.Tag
                            ' If the user declines a duplicate, the loop prompts again. The
                            ' display, the node's CellIndex and the stored PosId change only after
                            ' acceptance.
                            If TestForDuplicateCellAssignments(ri, pi, NewText, i) Then
                                Dim dname As String = NewText
                                If CheckUser.Checked Then dname = ToUserFriendly(NewText)
                                lvs.Text = dname
                                pi.CellIndex = i
                                ' save the text
                                ri.CellDescriptions(i).PosId = NewText
                                SaveCellAssociations()
                                Exit Do ' DONE
                            End If

                        Else ' not found   
                            MsgBox(gTR("Position ID is not valid") & vbCrLf & "'" & NewText & "'", style, msg)
                        End If
                    Else
                        MsgBox(gTR("Position ID is one character only!") & vbCrLf & NewText, style, msg)
                    End If

                Else
                    Exit Do
                End If
            Loop
        End If

    End Sub
#End Region

#Region " Private Function TestForDuplicateCellAssignments(ByVal ri As clsNodeInfo, ByVal pi As clsNodeInfo, ByVal testPosID As String, ByVal cellIndex As Byte) As Boolean "
    ''' <summary>
    ''' Looks through the node's other cells for one already holding testPosID and asks for
    ''' confirmation on the first match. Returns False only when the user answers No. It changes no
    ''' cell, so the earlier cell keeps its PosId.
    ''' </summary>
    Private Function TestForDuplicateCellAssignments(ByVal ri As clsNodeInfo, ByVal pi As clsNodeInfo, ByVal testPosID As String, ByVal cellIndex As Byte) As Boolean
        Dim msg As String = ""
        Dim trialPos As String = ""
        Dim cellIndices As String = ""
        For Each cd As Cell In ri.CellDescriptions.Values
            If cd.index <> cellIndex Then
                If cd.PosId = testPosID Then
                    Dim tp As String = testPosID
                    If CheckUser.Checked Then tp = ToUserFriendly(tp)
                    trialPos = "'" & tp & "' (" & pi.Node.Text & ") "
                    msg = trialPos & gTR("is already assigned to") & " " & gTR("cell") & " " & cd.index.ToString("00") & "."
                    Exit For
                End If
            End If
        Next
        If msg.Length > 0 Then
            msg = gTR("Assigning") & " " & trialPos & gTR("to") & " " & gTR("cell") & " " & cellIndex.ToString("00") & "." & vbCrLf & msg & vbCrLf & gTR("Are you sure?")
            If MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, gTR("Position assignment to cell")) = MsgBoxResult.No Then Return False
        End If
        Return True
    End Function
#End Region

#Region " Private Function DefaultPosIDForCellIndex(ByVal cellIndex As Byte, ByVal ri As clsNodeInfo) As String "
    ''' <summary>
    ''' Picks a default PosID by position in the serviced-positions string. Cells up to its length
    ''' take the character at that index; higher cells continue into the first part, whose length
    ''' comes from FSA.GetFirstWorkingPosition(False).
    ''' </summary>
    Private Function DefaultPosIDForCellIndex(ByVal cellIndex As Byte, ByVal ri As clsNodeInfo) As String
        Dim sp As String = ServicedPositionsString(ri)
        Dim spFirstPart As String
        Dim spLastPart As String = ServicedPositionsString(ri)
        Dim spRemainder As String
        Dim firstPositionOfServicedPosition As Integer = FSA.GetFirstWorkingPosition(False)
        spFirstPart = Strings.Left(sp, firstPositionOfServicedPosition)
        ' The remainder starts after the last occurrence of sp's final character. For sp "ABCD"
        ' that is position 4, so it is empty and both thresholds below equal 4. With first part
        ' "AB", cell 3 gives "C", cell 5 "A", cell 6 "B" and cell 7 an empty string.
        spRemainder = Mid(sp, InStrRev(sp, Strings.Right(spLastPart, 1)) + 1)
        If cellIndex > spLastPart.Length Then
            If cellIndex > (spLastPart & spRemainder).Length Then
                Return Mid(spFirstPart, cellIndex - (spLastPart & spRemainder).Length, 1)
            Else
                Return Mid(spLastPart & spRemainder, cellIndex, 1)
            End If
        Else
            Return Mid(spLastPart, cellIndex, 1)
        End If
    End Function
#End Region

#Region " Public Function ServicedPositionsString(ByVal ri As clsNodeInfo) As String "
    ''' <summary>
    ''' Concatenates the serviced position keys in the dictionary's enumeration order;
    ''' lstBox_MouseUp builds the same string inline.
    ''' </summary>
    Public Function ServicedPositionsString(ByVal ri As clsNodeInfo) As String
        Dim spDict As Dictionary(Of String, TreeNode) = ri.ServicedPositions()
        Dim sb As StringBuilder = New StringBuilder
        For Each pos As String In spDict.Keys
            sb.Append(pos)
        Next
        Return sb.ToString
    End Function
#End Region

#Region " Private Sub EmptyCheck_CheckedChanged(sender As Object, e As System.EventArgs) Handles EmptyCheck.CheckedChanged "
    Private Sub EmptyCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EmptyCheck.CheckedChanged
        ' Rebuilds the list so the change in which cells are shown takes effect at once.
        UpdateList()
    End Sub
#End Region

#Region " Private Sub CheckUser_CheckedChanged(sender As Object, e As System.EventArgs) Handles CheckUser.CheckedChanged "
    Private Sub CheckUser_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckUser.CheckedChanged
        ' Rebuilds the list so IDs switch between internal and user-friendly form at once.
        UpdateList()
    End Sub
#End Region

End Class
