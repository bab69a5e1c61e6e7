' Handles the main form's work with the programmer device, file locking and revisions, bulk
' comment rebuilding and tree navigation history. Transfers start from the robot element above the
' current tree selection and call the USB transfer routines. Received text is kept in a
' ReceivedFile child element, and the user can then load it into the document. Locking sets
' Locked="1" on the Machine element. NewRevision saves a copy as "<base>.Rev N.cmex" with
' Locked="0", RemoveLatestRevision deletes that copy again, and FirstFreeRevision supplies the
' numbering for both. UpdateAllComments must save routine names into the shared RoutineNames and
' rNames fields before RemoveAllComments clears them, and only then rebuild the comments.
Option Strict Off
Option Explicit On
Imports System.Xml
Imports Scripting
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recurses through n's subtree and applies ImageKey only to nodes whose element name is one of
    ''' the listed group names. Other nodes keep their image but are still descended into. A group
    ''' with no children is forced to "unchecked" and its ancestors are refreshed. For the "R",
    ''' "Messages" and "PrcNames" groups the choice is also written to the XML as Checked="1", or
    ''' the attribute is removed.
    ''' </summary>
    Private Sub PropagateCheckmarkToDescendants(ByVal n As TreeNode, ByVal ImageKey As String)
        ' The method checks ancestors to n that as checked / not checked
        ' depending on wether the node is empty or not
        '
        Dim Objname As String
        Dim ObjNames As String
        Dim node As TreeNode
        Dim obj As XmlElement
        '
        obj = CType(n.Tag, clsNodeInfo).XMLelement
        If obj Is Nothing Then Exit Sub
        '
        Objname = obj.Name
        ' An element named "Indirect_Call_Subroutines" becomes "Indirect Call Subroutines" here,
        ' so it can match the space-separated phrase in the list below.
        Objname = Replace(Objname, "_", " ")
        '
        ObjNames = " Programs Subroutines"
        ObjNames = ObjNames + " Indirect Call Subroutines"
        ObjNames = ObjNames + " Procedures"
        ObjNames = ObjNames + " Reserved Subroutines"
        '
        If InStr(ObjNames + " Robot Liftout R Messages PrcNames ", " " + Objname + " ") > 0 Then
            ' An empty group cannot hold a checked item, so it is always shown unchecked, whatever
            ' ImageKey asks for.
            If n.Nodes.Count = 0 Then
                n.ImageKey = "unchecked"
                n.SelectedImageKey = n.ImageKey
                PropagateCheckmarkToAncestors(n)
            Else
                n.ImageKey = ImageKey
                n.SelectedImageKey = n.ImageKey
                ' Only these three groups keep their state in the document, so it survives a save
                ' and reload; for the others the state lives only in the tree image.
                If InStr(" R Messages PrcNames ", " " + Objname + " ") > 0 Then
                    If n.ImageKey = "checked" Then
                        obj.SetAttribute("Checked", "1")
                    Else
                        obj.RemoveAttribute("Checked")
                    End If
                End If
            End If
        End If
        '
        For Each node In n.Nodes
            ' Children are visited even when n itself is not a group, so groups nested under
            ' ordinary nodes still get the new image.
            PropagateCheckmarkToDescendants(node, ImageKey)
        Next
        '
    End Sub
    '
    Private Function GetRobotForTransfer(ByVal Title As String) As XmlElement
        ' find object selected in node tree
        Dim node As TreeNode
        '
        '
        node = tvwBox.SelectedNode
        ' An empty tree yields Nothing. With no selection, the root is selected first, which also
        ' changes what the user sees selected.
        If tvwBox.Nodes.Count = 0 Then Return Nothing
        '
        If node Is Nothing Then
            tvwBox.SelectedNode = tvwBox.Nodes.Item(0)
            node = tvwBox.SelectedNode
        End If
        '
        If node Is Nothing Then Return Nothing
        '
        GetRobotForTransfer = Nothing
        '
        node = GetParentRobot(node)
        '
        If Not node Is Nothing Then
            '
            GetRobotForTransfer = CType(node.Tag, clsNodeInfo).XMLelement
            '
        End If
    End Function
    '
    Private Function Programmer_PC(Optional ByVal Silent As Boolean = False) As Boolean
        ' Receive robot program from Programmer
        Dim obj As XmlElement
        Dim rcvObj As XmlElement
        Dim node As XmlNode
        Dim ReceivedData As String
        Dim ex As Exception
        '
        ' remove current object
        If tvwImp.Visible Then
            ' When the import tree is showing, the view is switched back so that the transfer
            ' targets the document being edited.
            mnuImportFile.Checked = False
            ToggleView()
        End If
        '
        Programmer_PC = False
        ' The result stays False unless text arrives and passes the format check below.
        obj = GetRobotForTransfer(mnuProgrammerPC.Text)
        '
        If Not obj Is Nothing Then
            '
            ReceivedData = ""
            '
            Try
                ' Any exception from the transfer is swallowed; ReceivedData stays empty and
                ' nothing in the document changes.
                ReceivedData = USB_Transfer_PRG_PC(obj, Silent)
            Catch ex
            End Try
            '
            If ReceivedData.Length > 0 Then
                'remove /0   - eot terminations
                ReceivedData = Replace(ReceivedData, vbNullChar, "")
                '
                ' Received data are two files ( cmex and cme, or
                If ReceivedData Like "*(*){*\**}*" Then
                    ' Reaching here means the text contained, in this order, a "(", a ")", a "{",
                    ' a backslash and a "}", with anything in between. In a Like pattern the "*"
                    ' after the backslash is a wildcard, not a literal asterisk.
                    Programmer_PC = True
                    '
                    txtBox.ReadOnly = True
                    '
                    obj.RemoveAttribute("Program")
                    '
                    node = obj.SelectSingleNode("ReceivedFile")
                    ' An existing ReceivedFile child is reused, so a second receive overwrites the
                    ' first instead of adding another element.
                    If node Is Nothing Then node = obj.AppendChild(gDoc.CreateElement("ReceivedFile"))
                    '
                    rcvObj = CType(node, Xml.XmlElement)
                    ' The timestamp uses the local date and time format of the machine.
                    rcvObj.SetAttribute("DateTime", Now.ToString)
                    '
                    rcvObj.InnerText = XMLEncodeDecodeReceivedFile(ReceivedData, True)
                    ' In silent mode the received text is only stored on the element; the user is
                    ' not asked and the tree is not reloaded.
                    If Silent = False Then
                        Dim Mgs As String
                        Mgs = gTR("Replace contents with recived file?") & vbCrLf & NodePerXML(obj).Text
                        ' The dialog defaults to No. On Yes, the element's content is replaced,
                        ' the element is validated and the undo history is dropped. The element's
                        ' tree node is then reloaded, the node dictionary rebuilt and the root
                        ' selected. The dictionary rebuild must follow LoadChildNodes because that
                        ' call creates new tree nodes.
                        If MsgBox((Mgs), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, NodePerXML.Item(obj).Text) = MsgBoxResult.Yes Then
                            If ChangeXmlContent(obj) Then
                                '
                                ValidateXMLnode(obj)
                                '
                                ClearUndoRedoManager()
                                '
                                LoadChildNodes(obj, NodePerXML.Item(obj), False)
                                MakeTreeNodeDictionary(tvwBox)
                                tvwBox.SelectedNode = tvwBox.Nodes(0)
                                If Not gExec Then ExpandRed(tvwBox.Nodes(0))
                            End If
                        Else
                            ' On No, the raw text is only shown in the text box, while the
                            ' ReceivedFile copy stays in the document.
                            Me.txtBox.AppendText(vbCrLf & vbCrLf & ReceivedData)
                        End If
                        '
                    End If
                    '
                Else
                    ' Text that fails the pattern is written to BadFormat.txt in the application
                    ' folder, replacing any earlier copy, and the function returns False.
                    Dim ts As TextStream = fso.OpenTextFile(gAppPath & "\BadFormat.txt", IOMode.ForWriting, True)
                    ts.Write(ReceivedData)
                    ts.Close()
                    If Not gExec Then Stop
                End If
                '
            End If
            '
        End If
        '
        TransMissionOngoing = False
    End Function
    '
    Private Sub PC_Programmer()
        ' Transfer selected robot as program to program memory inside  Programmer
        '
        Dim obj As XmlElement
        '
        ' remove current object
        If tvwImp.Visible Then
            mnuImportFile.Checked = False
            ToggleView()
        End If
        '
        obj = GetRobotForTransfer(mnuPCProgrammer.Text)
        '
        If Not obj Is Nothing Then
            '
            txtBox.ReadOnly = True
            ' The stop button is visible only while USB_Transfer_PC_PRG is running.
            cmdStop.Visible = True
            USB_Transfer_PC_PRG(obj)
            cmdStop.Visible = False
            '
        End If
        '
        TransMissionOngoing = False
        '
    End Sub
    '
    Private Sub CheckUSB(ByVal Silent As Boolean)
        ' Check that FOedIT can find DaltaNor device
        Dim usbDevice As LoggerDevice
        ' The outer Try catches a failure to construct the LoggerDevice, and the inner Try catches
        ' failures from FindLogger or GetReleaseID. The polling timer is enabled only on success
        ' and disabled on either error. A "not found" result leaves the timer as it was.
        Dim Msg As String
        '
        Msg = ""
        '
        '
        Try
            '
            usbDevice = New LoggerDevice()
            '
            Try
                If FindLogger() Then
                    Msg = gTR("Found DaltaNor device") & vbCrLf
                    Msg = Msg + "DaltaNor.dll " & gTR("version") & " " + usbDevice.GetReleaseID()
                    ' The success message includes the release ID reported by the device library.
                    If Silent = False Then MsgBox((Msg), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, mnuCheckUSB.Text)
                    tmrUSBdevice.Enabled = True
                Else
                    If Silent = False Then MsgBox((gTR("Could not find DaltaNor device!")), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, mnuCheckUSB.Text)
                End If
                '
            Catch ex As Exception
                If Silent = False Then MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, mnuCheckUSB.Text)
                tmrUSBdevice.Enabled = False
            End Try
        Catch ex As Exception
            '
            Msg = gTR("Could not create DaltaNor object.")
            Msg = Msg & vbCrLf & Err.Description
            '
            If Silent = False Then MsgBox(Msg, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, mnuCheckUSB.Text)
            tmrUSBdevice.Enabled = False
        End Try
        '
        Dim ImageKey As String = "USB_OFF32"
        Dim status As String = "OFF"
        ' The toolbar icon and tooltip depend only on FoundUSBdevice, not on which branch ran
        ' above.
        If FoundUSBdevice Then
            ImageKey = "USB_ON32"
            status = "ON"
        End If
        cmdUSBstatus.Image = Me.img32Box.Images(ImageKey)
        cmdUSBstatus.ToolTipText = status
        cmdUSBstatus.ToolTipText = mnuCheckUSB.Text + " " + status
    End Sub
    '
    Private Sub CheckUSB_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCheckUSB.Click
        ' Menu : Check USB
        CheckUSB(False)
    End Sub
    '
    Private Sub cmdUSBstatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdUSBstatus.Click
        CheckUSB(False)
    End Sub
    '
    Private Sub mnuLock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuLock.Click
        ' Lock file to ensure no changes are made to a received file
        '
        LockFile()
        '
    End Sub
    '
    Private Sub mnuNewRev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNewRev.Click
        ' Create a new revision for a open locked programs
        NewRevision()
    End Sub
    '
    Private Sub mnuRemoveLatestRevision_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRemoveLatestRevision.Click
        ' Remove the open latest revision and go back to the file it was made from
        RemoveLatestRevision()
    End Sub
    '
    Private Sub cmdLock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdLock.Click
        'File is about ready changed to new future revision, wanted features should be checked off
        LockFile()
    End Sub
    '
    Private Sub cmdNewRev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNewRev.Click
        ' Dublicate locked revision file as a new file with a going to be saved as a new revision
        '
        NewRevision()
        '
    End Sub
    '
    Private Sub LockFile()
        '
        ' Check if Environment allowes locking file
        ' See parameters What can be Locked ( Program abstracts, NC macro , PDL macros for PDL Plus and so on
        '
        Dim xMachine As System.Xml.XmlElement
        '
        If gDoc Is Nothing Then Exit Sub
        '
        If gLocked = True Then Exit Sub
        '
        If Meridian Then Exit Sub
        '
        If DirtyXML() Then
            ' With unsaved changes, locking goes ahead unless the answer is Cancel or No.
            Dim Answ As MsgBoxResult
            Answ = AskToSave("", (MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question))
            If Answ = MsgBoxResult.Cancel Or Answ = MsgBoxResult.No Then Exit Sub
        End If
        '
        ' Restric edit to whole file
        ' Saves for every time someting whiile file is locked
        ' Checks are performed with regards to new node, New nodes are not allowed to be inserted
        ' Parrent node can not be deleted nor the sequense change
        ' Only local change of comments are allowed
        ' Format Parameters can be updted
        '
        'Mark xml as locked
        xMachine = gDoc.SelectSingleNode("Machine")
        ' SelectSingleNode on the document selects the root element, so the root must be named
        ' Machine. The lock is saved to disk at once, so the locked state is what the file holds.
        xMachine.SetAttribute("Locked", "1")
        gLocked = True
        SaveXML("")
        'Changing caption for root
        tvwBox.Nodes(0).Text = GetNodeCaption(tvwBox.Nodes(0), Nothing, Nothing)
        '
        ToggleBackcolor()
        '
        EnableControls()
        '
    End Sub
    '
    Private Sub NewRevision()
        '
        Dim Path As String
        Dim NewFileName As String
        Dim LatestRev As String
        Dim Base As String
        Dim Revision As Integer
        Dim NextRev As Integer
        Dim xMachine As XmlElement
        Dim endOfBase As Integer
        Dim AddAttr As XmlAttribute
        '
        If gDoc Is Nothing Then Exit Sub
        '
        ' No unlocked file has revision
        If gLocked = False Then
            Exit Sub
        End If
        '
        If Meridian Then Exit Sub
        '
        xMachine = gDoc.GetElementsByTagName("Machine").Item(0)
        ' A file marked Locked="0" is itself an unlocked revision, so no revision is made from it.
        ' A missing Locked attribute does not stop the method.
        If xMachine.HasAttribute("Locked") AndAlso xMachine.GetAttribute("Locked") = "0" Then Exit Sub
        '
        Revision = 0
        '
        If Not (xMachine.HasAttribute("Revision")) Then
            ' A locked file without a Revision attribute is treated as revision 0, the base file.
            AddAttr = gDoc.CreateAttribute("Revision")
            AddAttr.Value = "0"
            xMachine.Attributes.Append(AddAttr)
        End If
        '
        If xMachine.HasAttribute("Revision") Then
            ' With Option Strict Off the attribute text is converted to Integer implicitly, and
            ' non-numeric text throws.
            Revision = xMachine.GetAttribute("Revision")
        End If
        '
        Path = CurrentPath()
        Base = fso.GetBaseName(Path)
        ' The match ignores case, so a base name "Press.Rev 2" becomes "Press", and so does
        ' "Press.REV 2".
        endOfBase = InStr(Base, ".rev", CompareMethod.Text)
        If endOfBase > 0 Then Base = Strings.Left(Base, endOfBase - 1).Trim
        LatestRev = ""
        ' FirstFreeRevision returns the next unused number and sets LatestRev to the newest
        ' existing file in the chain.
        NextRev = FirstFreeRevision(Path, LatestRev)
        '
        'Does already a newer revision exist?
        If Revision <> (NextRev - 1) Then
            ' For example, with Revision 1 open while "Press.Rev 1" and "Press.Rev 2" exist,
            ' NextRev is 3. Since 1 is not 3 − 1, the user is offered "Press.Rev 2" instead. A
            ' revision is made only from the newest file.
            Dim MsgTxt As String
            MsgTxt = gTR("A revision to this file has already been created!") & vbCrLf
            MsgTxt = MsgTxt & Path & vbCrLf & vbCrLf
            MsgTxt = MsgTxt & gTR("Do you want to open the latest revision?")
            If MsgBox(MsgTxt, MsgBoxStyle.YesNo + MsgBoxStyle.Question, mnuNewRev.Text) = MsgBoxResult.Yes Then
                OpenFile(LatestRev, Nothing)
            End If
            Exit Sub
        End If
        '
        NewFileName = fso.GetParentFolderName(Path) & "\" & Base & ".Rev " & NextRev & ".cmex"
        'Mark xml as unlocked in the new file
        xMachine.SetAttribute("Locked", "0")
        ' For example, from Revision 1 the in-memory document gets Locked="0" and Revision="2" and
        ' is saved as "Press.Rev 2.cmex" in the same folder.
        xMachine.SetAttribute("Revision", NextRev.ToString)
        '
        'New file aquires save the old as new
        SaveXML(NewFileName)
        '
        'Remove the reference to the lockod file and use the new instead
        Closefile(False)
        ' Closing and reopening makes the new file the current path, so later saves go to the
        ' revision and not to the locked file.
        OpenFile(NewFileName, Nothing)
        AddToRecent(NewFileName)
        'Getting caption for root and file name
        tvwBox.Nodes(0).Text = GetNodeCaption(tvwBox.Nodes(0), Nothing, Nothing)
        '
        '
        ToggleBackcolor()
        '
        EnableControls()
        '
    End Sub
    '
    Private Sub RemoveLatestRevision()
        '
        Dim Path As String
        Dim LatestRev As String
        Dim xMachine As XmlElement
        '
        If gDoc Is Nothing Then Exit Sub
        '
        ' Only the unlocked file made by NewRevision can be removed
        If gLocked = True Then Exit Sub
        '
        If Meridian Then Exit Sub
        '
        xMachine = gDoc.GetElementsByTagName("Machine").Item(0)
        ' Only unlocked documents with a Revision attribute and ".rev" in their file name qualify
        ' for removal.
        If Not xMachine.HasAttribute("Revision") Then Exit Sub
        '
        Path = CurrentPath()
        If InStr(fso.GetBaseName(Path), ".rev", CompareMethod.Text) = 0 Then Exit Sub
        '
        'Is it the latest revision?
        LatestRev = ""
        ' For example, with "Press.Rev 2.cmex" open and holding Revision 2, FirstFreeRevision
        ' finds Rev 1 and Rev 2 and returns 3. Since 2 = 3 − 1, removal goes ahead. An older
        ' revision in the chain is refused.
        If CInt(xMachine.GetAttribute("Revision")) <> FirstFreeRevision(Path, LatestRev) - 1 Then Exit Sub
        '
        If MsgBox(mnuRemoveLatestRevision.Text & "?" & vbCrLf & Path, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, mnuRemoveLatestRevision.Text) <> MsgBoxResult.Yes Then Exit Sub
        '
        'Remove the file and open the revision before it
        Closefile(False)
        ' The document is closed first, then the file is deleted and its entries removed from the
        ' recent list and the File menu.
        fso.DeleteFile(Path)
        RemoveFromRecent(Path)
        For Each MI As ToolStripItem In mnuFile.DropDownItems
            ' The first three characters of each menu item's text are skipped before the rest is
            ' compared with the path.
            If Mid(MI.Text.ToLower, 4).Trim = Path.ToLower.Trim Then
                mnuFile.DropDownItems.Remove(MI)
                Exit For
            End If
        Next
        ' The chain is scanned again after the delete, so LatestRev becomes the previous file.
        ' Deleting Rev 2 reopens Rev 1, and deleting Rev 1 reopens the base ".cmex".
        FirstFreeRevision(Path, LatestRev)
        OpenFile(LatestRev, Nothing)
        AddToRecent(LatestRev)
        '
        ToggleBackcolor()
        '
        EnableControls()
        '
    End Sub
    '
    Private Function FirstFreeRevision(ByVal p As String, ByRef LatestRevPath As String) As Integer
        'Find the next available revision name
        '
        Dim Base As String
        Dim parent As String
        Dim Revision As Integer
        Dim endOfBase As Integer
        '
        Base = fso.GetBaseName(p)
        parent = fso.GetParentFolderName(p)
        endOfBase = InStr(Base, ".rev", CompareMethod.Text)
        If endOfBase > 0 Then Base = Strings.Left(Base, endOfBase - 1).Trim
        Revision = 0
        ' The chain always starts at the base name with a ".cmex" extension, whatever extension p
        ' had. Whether that base file exists is not checked.
        p = parent & "\" & Base & ".cmex"
        ' For example, if "Press.Rev 1.cmex" exists and "Press.Rev 2.cmex" does not, the first
        ' pass sets Latest to "Press.cmex" and finds Rev 1. The second pass sets Latest to Rev 1
        ' and does not find Rev 2, so the function returns 2. The search stops at the first gap.
        Do ' Find free revision increment
            LatestRevPath = p ' One behind is latest
            Revision += 1
            p = parent & "\" & Base & ".Rev " & Revision & ".cmex"
        Loop While fso.FileExists(p)
        '
        Return (Revision)
        '
    End Function
    '
    Public Sub ToggleBackcolor()
        '
        Dim bc As Color = mBackcolor
        '
        If gLocked Then bc = Color.FromArgb(255, 230, 230)
        If gLocked Then bc = Color.LightPink
        ' Unlocked files use the saved mBackcolor, while locked files get a pink toolbar and menu
        ' bar as a visible sign of the lock.
        ToolBar.BackColor = bc
        MenuBar.BackColor = bc
        Me.Refresh()
        '
    End Sub

    Private Sub StatusLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StatusLabel.Click

    End Sub

    Private Sub txtBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtBox.TextChanged

    End Sub

    Default Public Property NodeText(ByVal n As TreeNode) As String
        Get
            '
            Return n.Text
            '
        End Get
        Set(ByVal Value As String)
            '
        End Set
    End Property
    '
    Private Sub tvwBox_NodeMouseHover(ByVal sender As Object, ByVal e As TreeNodeMouseHoverEventArgs) Handles tvwBox.NodeMouseHover
        '
    End Sub
    '
    Private Sub cmdUndo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdUndo.Click, mnuUndo.Click
        '
        Undo()
        ' The history window is reloaded only if it is open, so it shows the state after the undo.
        If IsFormOpen("frmHistory") Then
            Call frmHistory.LoadHistory()
        End If
    End Sub
    Private Sub cmdRedo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRedo.Click, mnuRedo.Click
        Redo()
        If IsFormOpen("frmHistory") Then
            Call frmHistory.LoadHistory()
        End If
    End Sub
    '
    Private Sub cmdHistory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHistory.Click, mnuHistory.Click
        ' Only one history window exists; if it is already open, it is brought to the front
        ' instead of shown again.
        If IsFormOpen("frmHistory") Then
            frmHistory.Activate()
        Else
            frmHistory.Show()
        End If
        '
    End Sub
    '
    Private Sub mnuRemoveAllComments_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRemoveAllComments.Click
        Try
            RemoveAllComments(False)
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, Nothing)
        End Try
    End Sub
    '
    Private Function RemoveAllComments(ByVal Silent As Boolean) As String
        ' Save current file under name with original comments
        ' Then ; remove all default comments from yT21 function block
        '
        Dim OldFileName As String
        Dim NewFileName As String
        Dim node As xml.XmlElement
        Dim sFile As String
        Dim Msg As String
        '
        RemoveAllComments = ""
        If gDoc Is Nothing Then Exit Function
        ' The method goes on only when AskToSave returns Yes. Otherwise it returns an empty
        ' string, which UpdateAllComments treats as a signal to stop.
        If AskToSave("", (MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question)) <> MsgBoxResult.Yes Then Exit Function
        '
        OldFileName = CurrentPath()
        '
        sFile = " (with original comments)"
        ' Keeps the suffix from being added twice. When the current name already has it, the
        ' suffix is added again only if the backup would otherwise land on the current path.
        If InStr(OldFileName, sFile) > 0 Then sFile = ""
        '
        NewFileName = fso.GetParentFolderName(OldFileName)
        ' When Meridian is set, the backup goes to the "Temp Meridian" folder under the
        ' application path instead of beside the file.
        If Meridian Then NewFileName = gAppPath & "\Temp Meridian\"
        NewFileName = NewFileName + "\" + fso.GetBaseName(OldFileName) & sFile & "." & fso.GetExtensionName(OldFileName)
        ' For example, with "Press (with original comments).cmex" open, sFile is empty and the
        ' backup path would equal the current path. The backup is then named "Press (with original
        ' comments) (with original comments).cmex".
        If StrComp(NewFileName, OldFileName, CompareMethod.Text) = 0 Then NewFileName = fso.GetParentFolderName(OldFileName) + "\" + fso.GetBaseName(OldFileName) & " (with original comments)." & fso.GetExtensionName(OldFileName)
        '
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        'Saving current under new name
        gDoc.Save(NewFileName)
        ' The backup is written before any comment is cleared, so it holds the original comments.
        AddToRecent(NewFileName)
        '
        LoadingDocument = True
        '
        For Each node In gDoc.GetElementsByTagName("I")
            node.SetAttribute("C", "")
        Next
        '
        Msg = gTR("A backup was saved")
        Msg = Msg + vbCrLf & NewFileName
        '
        If Silent = False Then
            ' Capture selected node
            gDoc.Save(OldFileName)
            ' In non-silent mode the cleared document overwrites the current file and is reloaded.
            ' In silent mode the changes stay in memory only, and the caller must save them.
            tvwBox.Nodes.Clear()
            Call OpenXML(OldFileName, 0)
            AddToRecent(OldFileName)
            '
            MsgBox((Msg), MsgBoxStyle.Information, mnuRemoveAllComments.Text)
        End If
        '
        LoadingDocument = False
        Cursor.Current = System.Windows.Forms.Cursors.Default
        '
        RemoveAllComments = Msg
        '
        '
    End Function
    '

    Private Sub FindReplaceCommentsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FindReplaceCommentsMenu.Click
        ' Opens the comment find-and-replace dialog modally.
        frmComments.ShowDialog()
    End Sub

    Private Sub mnuUpdateAllComments_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuUpdateAllComments.Click
        '
        UpdateAllComments()
        '
    End Sub
    '
    Private Function mGetListOfAllIPUs() As List(Of Xml.XmlElement)
        ' Collects Robot elements first, then Liftout elements, each in document order. The list
        ' is stored in the shared IPUs field as well as returned.
        Dim xIPU As System.Xml.XmlElement
        IPUs = New List(Of Xml.XmlElement)
        For Each xIPU In gDoc.GetElementsByTagName("Robot")
            IPUs.Add(xIPU)
        Next
        For Each xIPU In gDoc.GetElementsByTagName("Liftout")
            IPUs.Add(xIPU)
        Next
        Return (IPUs)
    End Function
    '
    Private Sub mReconstructComments(ByVal IPUs As List(Of Xml.XmlElement))
        Dim xIPU As System.Xml.XmlElement
        LoadingDocument = True
        For Each xIPU In IPUs
            ' The shared rNames must point at this element's saved names before the recursion
            ' starts, because mUpdateAllComments reads them from that field.
            rNames = RoutineNames.Item(xIPU)
            mUpdateAllComments(Nothing, xIPU)
        Next
        LoadingDocument = False
    End Sub
    '
    Private Sub mSaveRoutineNames()
        Dim xIPU As System.Xml.XmlElement
        Dim xIPU2 As System.Xml.XmlElement
        ' Each element gets its own name dictionary, which mGetRoutineNames fills through the
        ' shared rNames field.
        RoutineNames = New Dictionary(Of Xml.XmlElement, Dictionary(Of String, String))
        For Each xIPU In IPUs
            rNames = New Dictionary(Of String, String)
            RoutineNames.Add(xIPU, rNames)
            mGetRoutineNames(Nothing, xIPU)
        Next
        For Each xIPU2 In IPUs
            rNames = RoutineNames.Item(xIPU2)
        Next
        '
    End Sub
    '
    Private Sub UpdateAllComments()
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Routine names must be captured before RemoveAllComments runs, because the C attributes
        ' that hold them are emptied there.
        IPUs = mGetListOfAllIPUs()
        ' Save all user defined comments by name as they may get lost
        mSaveRoutineNames()
        '
        Dim Msg As String = ""
        Try
            ' Silent mode skips the reload, so the XmlElement keys saved in RoutineNames and the
            ' entries in NodePerXML still refer to the live document when comments are rebuilt
            ' below. If the save prompt is not answered Yes, nothing is cleared and Msg stays
            ' empty, and the update stops there.
            Msg = RemoveAllComments(True)
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, Nothing)
        End Try
        If Msg.Length = 0 Then
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        '
        'Update for every ipu
        mReconstructComments(IPUs)
        ' This is where the rebuilt comments are written, since the silent clear saved nothing.
        ' The backup file still holds the original comments.
        Dim Path As String = CurrentPath()
        gDoc.Save(Path)
        tvwBox.Nodes.Clear()
        Call OpenXML(Path, 0)
        AddToRecent(Path)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox(Msg, vbInformation, mnuUpdateAllComments.Text)
        '
    End Sub
    '
    Private Sub mGetRoutineNames(ByVal n As TreeNode, ByVal xIPU As XmlElement)
        Dim ASCII As String
        Dim node As TreeNode
        Dim obj As XmlElement
        Dim S As XmlNode
        Dim ex As Exception
        '
        If n Is Nothing Then n = NodePerXML.Item(xIPU)
        obj = XMLPerNode.Item(n)
        If obj.Name = "I" AndAlso obj.PreviousSibling Is Nothing Then
            '
            ASCII = obj.GetAttribute("A")
            If ASCII.StartsWith("=") Then
                Try
                    ' For A = "=12", the query looks for a PrcNames/D element with X = '12'
                    ' anywhere in the document. A failed query, or no match, falls back to the C
                    ' attribute.
                    S = gDoc.DocumentElement.SelectSingleNode("descendant::PrcNames/D[@X='" & Mid(ASCII, 2) & "']")
                    If Not S Is Nothing Then
                        obj = CType(S, XmlElement)
                        rNames.Add(ASCII, obj.GetAttribute("D"))
                        GoTo exitHere
                    End If
                Catch ex
                End Try
            End If
            rNames.Add(ASCII, obj.GetAttribute("C"))
exitHere:
        End If
        '
        For Each node In n.Nodes
            mGetRoutineNames(node, xIPU)
        Next
        '
    End Sub
    '
    Private Sub mUpdateAllComments(ByVal n As TreeNode, ByVal xIPU As XmlElement)
        Dim ASCII As String
        Dim node As TreeNode
        Dim ID As String
        Dim obj As XmlElement
        Dim call_ID As String
        ' A routine's first instruction gets back the name saved under its own A text. Other
        ' instructions get the saved name of the routine they branch to, or a freshly computed
        ' default comment.
        If n Is Nothing Then n = NodePerXML.Item(xIPU)
        obj = XMLPerNode.Item(n)
        If obj.Name = "I" Then
            '
            ASCII = obj.GetAttribute("A")
            If obj.PreviousSibling Is Nothing Then
                'Program start, can there be a rname for this line
                If rNames.ContainsKey(ASCII) Then obj.SetAttribute("C", rNames.Item(ASCII))
            Else
                'jump to the call?
                call_ID = isBranching(ASCII)
                ' A branch whose target has no saved name keeps the empty comment left by
                ' RemoveAllComments.
                If call_ID.Length > 0 Then
                    If rNames.ContainsKey(call_ID) Then obj.SetAttribute("C", rNames.Item(call_ID))
                    '
                Else
                    'Reset comment
                    ID = GetDefaultCommentToInstruction(obj, xIPU, False, False)
                    ' An empty default becomes "..." unless A occurs inside "RJ". So "R", "J" and
                    ' an empty A keep an empty comment, while "X5" gets "...".
                    If ID.Length = 0 AndAlso InStr("RJ", ASCII) = 0 Then ID = "..."
                    obj.SetAttribute("C", ID)
                    '
                End If
            End If
        End If
        '
        For Each node In n.Nodes
            mUpdateAllComments(node, xIPU)
        Next
        '
    End Sub
    '
    Private Function isBranching(ByVal ASCII As String) As String
        Dim cMap As String
        Dim updated_to As String
        Dim lookForLetters As String
        Dim call_program_instr As String
        ' The position of a character in cMap links it to the same position in "CPs" or "cPS". For
        ' example, "P" is position 2 in "CPs" and maps to "=".
        cMap = "<=?#>"
        updated_to = ""
        '
        Dim first As String = Strings.Left(ASCII, 1)
        lookForLetters = "CPs"
        Dim lookForLettersProc = "cPS"
        '
        If InStr(cMap, first) > 0 Then
            'Jump to name is already expanded, no change needed
            updated_to = ASCII
        ElseIf (first = "H" Or first = "K") AndAlso Not ASCII.EndsWith("c00") Then
            ' H s c8 
            ' K s c8 name 
            'H    0
            'K    0fbc  c00
            'K    0fbc  c8  0004 
            call_program_instr = (Mid(ASCII, 4, 1))
            ' The fourth character is looked up in "cPS". For "Hx S0042", "S" is at position 3, so
            ' the result is "?" followed by "0042", giving "?0042". H or K text ending in "c00" is
            ' not handled here; it falls to the Else branch, where it yields "".
            Dim lookForProcs As Integer = InStr(lookForLettersProc, call_program_instr)
            If lookForProcs > 0 Then
                updated_to = Mid(cMap, lookForProcs, 1) & Mid(ASCII, 5)
            End If
        Else
            Dim indx As Integer
            ' The first character is looked up case-sensitively in "CPs". For example, "P17"
            ' becomes "=17", which matches the "="-prefixed keys stored by mGetRoutineNames.
            indx = InStr(lookForLetters, first)
            If indx > 0 Then
                updated_to = Mid(cMap, indx, 1) & Mid(ASCII, 2)
            End If
        End If
        Return (updated_to)
    End Function
    '
    Private Sub BackMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BackMenu.Click, BackButton.Click
        Navigate(True)
    End Sub
    '
    Private Sub ForwardMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ForwardMenu.Click, ForwardButton.Click
        Navigate(False)
    End Sub
    '
    Private Sub Navigate(ByVal Back As Boolean)
        ' Follows Explorer standard
        '
        Dim node As TreeNode
        Try
            If NavigationList.Count > 0 Then
                'Step back or step forward
                If Back Then ' Browse History back
                    ' The index is clamped at both ends, so Back on the first entry leaves it in
                    ' place.
                    If CurrentNavigateIndex > 0 Then CurrentNavigateIndex -= 1
                Else ' Browse History forward
                    If CurrentNavigateIndex < NavigationList.Count - 1 Then CurrentNavigateIndex += 1
                End If
                node = NavigationList.Item(CurrentNavigateIndex)
                ' Navigating is set only when the selection actually changes, so that
                ' UpdateNavigation skips recording the step it triggers.
                If Not node Is CurrentNode Then
                    Navigating = True
                    tvwBox.SelectedNode = node
                End If
                EnableControls()
            End If
            '
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
        End Try
    End Sub
    '
    Private Sub ClearHistoryToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearNavHistoryMenu.Click
        ClearNavigation()
    End Sub
    '
    Private Sub ClearNavigation()
        ' Nulify history
        CurrentNavigateIndex = -1
        ' An index of −1 means there is no current entry; the first recorded node makes it 0.
        NavigationList = New List(Of TreeNode)
        EnableControls()
    End Sub
    '
    Private Sub ClearNavigationTail()
        ' A new selection drops the entries ahead of the current one, as Explorer does.
        If CurrentNavigateIndex < NavigationList.Count - 1 Then NavigationList.RemoveRange(CurrentNavigateIndex + 1, NavigationList.Count - CurrentNavigateIndex - 1)
    End Sub
    '
    Private Sub UpdateNavigation()
        '
        If Not tvwBox.Visible Then Exit Sub
        '
        If Navigating Then
            ' The flag is consumed so that only the selection made by Navigate goes unrecorded.
            Navigating = False
        Else
            If Not CurrentNode Is Nothing Then
                ' Entries ahead of the index are dropped before the add. From [A, B, C] at index
                ' 0, selecting D gives [A, D] with the index at 1.
                ClearNavigationTail()
                NavigationList.Add(CurrentNode)
                CurrentNavigateIndex = NavigationList.Count - 1
            End If
        End If
        '
    End Sub
    '
End Class
