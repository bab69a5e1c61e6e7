' Implements the main form's file handling: creating projects from a template, opening, saving,
' closing, and a recent-files list kept both in a text file under the application folder and as
' File-menu items from FirstRecentIndex onward. Opening goes through OpenFile, which first calls
' Closefile (and so AskToSave) and then loads into either the main tree or the import tree.
' Successful opens, new projects and Save As feed AddToRecent, which rewrites the list file and
' puts the path at the top of the menu before RenumberRecentMenus relabels the items. The Meridian
' flag is set on each open and decides whether recent entries are recorded and where the lock
' state comes from. gLocked also blocks saving and prompting.
Imports System.Xml
Imports Scripting

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "File Management"

    ''' <summary>
    ''' Builds the recent-file menu items from the list file at load time. Each line ends in CRLF,
    ''' so a last line without a trailing CRLF is never read. Paths that no longer exist are
    ''' skipped, and at most 30 items are added. Any exception is swallowed, leaving the menu as far
    ''' as it got.
    ''' </summary>
    Private Sub LoadRecent()

        ' recent files are handled dinamically adding and removing menu items in File menu

        Dim Path As String = gAppPath & "\Openedcmex.txt"
        Dim items As String = ""
        Dim sp As String
        Dim c As Integer
        Dim d As Date = Now

        Try
            ' Creating an empty file here lets ReadRecentFile open it for reading without a
            ' missing-file error.
            If Not fso.FileExists(Path) Then fso.OpenTextFile(Path, IOMode.ForWriting, True).Close()
            Dim listText As String = ReadRecentFile(Path)
            If listText.Length = 0 Then
                ' The item just before the first recent entry is hidden when the list is empty and
                ' shown otherwise.
                mnuFile.DropDownItems(FirstRecentIndex - 1).Visible = False
            Else
                mnuFile.DropDownItems(FirstRecentIndex - 1).Visible = True
                Dim txt As String = listText
                Dim p As Integer = 0

                Do
                    p = InStr(txt, vbCrLf)
                    If p = 0 Then Exit Do
                    sp = Strings.Left(txt, p - 1)
                    txt = Mid(txt, p + 2)
                    d = Now

                    If sp.Length > 0 Then
                        ' Duplicates are detected by a substring search in the space-joined list
                        ' of paths already added, not by exact comparison.
                        If fso.FileExists(sp) AndAlso InStr(items, sp) = 0 Then
                            items = items & " " & sp
                            c = c + 1
                            mnuFile.DropDownItems.Add(sp, Nothing, AddressOf Recent_Click)

                            If c = 30 Then
                                Exit Do
                            End If
                        End If
                    End If
                Loop
            End If

            RenumberRecentMenus()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Relabels every item from FirstRecentIndex to the end as "&lt;char&gt;. path". Any existing
    ''' "x. " prefix is stripped first, so calling this repeatedly does not stack prefixes. For
    ''' example, the tenth recent item (offset 9) takes the tenth character, giving "a. ".
    ''' </summary>
    Private Sub RenumberRecentMenus()

        Dim C As String = "123456789abcdefghijklmnopqrstuvxyz"
        Dim I As Integer
        Dim MI As ToolStripMenuItem
        Dim t As String

        For I = FirstRecentIndex To mnuFile.DropDownItems.Count - 1
            MI = mnuFile.DropDownItems.Item(I)
            t = MI.Text
            If Strings.Left(t, 3) Like "?. " Then t = Mid(t, 4)
            MI.Text = Mid(C, I - FirstRecentIndex + 1, 1) & ". " & t
        Next

    End Sub

    ''' <summary>
    ''' ToolStripItem.ToString returns the item's Text, so the menu label, including its number
    ''' prefix, is recovered here.
    ''' </summary>
    Private Sub Recent_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim path As String = sender.ToString

        If Strings.Left(path, 3) Like "?. " Then path = Mid(path, 4)
        ' The entry is moved only if the open succeeds: the old item and the file line are
        ' dropped, then AddToRecent re-inserts the path at the top.
        If OpenFile(path, Nothing) Then
            mnuFile.DropDownItems.Remove(CType(sender, ToolStripMenuItem))
            RemoveFromRecent(path)
            AddToRecent(path)
        End If

    End Sub

    ''' <summary>
    ''' Meridian files are never recorded in the recent list.
    ''' </summary>
    Private Sub AddToRecent(ByVal Path As String)

        If Meridian Then Exit Sub

        Dim s As String = gAppPath & "\Openedcmex.txt"
        Dim txt As String
        Dim p As Integer
        Dim item As Object, MI As ToolStripMenuItem

        If Not fso.FileExists(s) Then fso.OpenTextFile(s, IOMode.ForWriting, True).Close()
        txt = ReadRecentFile(s)

        ' Removes every occurrence of the path line, case-insensitively, so that after prepending
        ' the file holds the path exactly once, at the top.
        Do
            p = InStr(txt, Path & vbCrLf, CompareMethod.Text)
            If p = 0 Then Exit Do
            txt = Strings.Left(txt, p - 1) & Mid(txt, p + Len(Path) + 2)
        Loop

        txt = Path & vbCrLf & txt
        ' Overwrites the whole list file with the rebuilt text.
        With fso.GetFile(s).OpenAsTextStream(IOMode.ForWriting)
            .Write(txt)
            .Close()
        End With

        ' check if recently added was older, in that case remove from list
        For Each item In mnuFile.DropDownItems
            If item.GetType.ToString = "System.Windows.Forms.ToolStripMenuItem" Then
                MI = item
                ' Mid(..., 4) skips the three-character "N. " prefix so the comparison is against
                ' the bare path, ignoring case and surrounding spaces. Only the first match is
                ' removed.
                If Mid(MI.Text.ToLower, 4).Trim = Path.ToLower.Trim Then
                    mnuFile.DropDownItems.Remove(MI)
                    Exit For
                End If
            End If
        Next

        MI = New ToolStripMenuItem(Path)
        AddHandler MI.Click, AddressOf Recent_Click
        ' Inserting at FirstRecentIndex makes the new path entry 1 once renumbered.
        mnuFile.DropDownItems.Insert(FirstRecentIndex, MI)
        RenumberRecentMenus()

    End Sub

    ''' <summary>
    ''' Deletes only the first occurrence of the path line from the list file. The file is rewritten
    ''' whenever it is non-empty, even if the path was not found. Menu items are left to the caller.
    ''' </summary>
    Private Sub RemoveFromRecent(ByVal Path As String)

        Dim s As String = gAppPath & "\Openedcmex.txt"

        Dim txt As String = ""
        Dim p As Integer

        If Not fso.FileExists(s) Then fso.OpenTextFile(s, IOMode.ForWriting, True).Close()
        txt = ReadRecentFile(s)
        If txt.Length > 0 Then
            p = InStr(txt, Path & vbCrLf)
            If p > 0 Then
                txt = Strings.Left(txt, p - 1) & Mid(txt, p + Path.Length + 2)
            End If

            With fso.GetFile(s).OpenAsTextStream(IOMode.ForWriting)
                .Write(txt)
                .Close()
            End With
        End If

    End Sub

    Private Function ReadRecentFile(ByVal p As String) As String
        Dim ts As TextStream = CType(fso.OpenTextFile(p, IOMode.ForReading), TextStream)
        Try
            ' The end-of-stream check comes first, so an empty file yields an empty string instead
            ' of being read with ReadAll.
            If ts.AtEndOfStream Then Return ""
            Return ts.ReadAll
        Finally
            ' The Finally block closes the stream on both the empty path and the read path.
            ts.Close()
        End Try
    End Function

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        mnuNew_Click(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Creates a project at Path from Template.cmex. The user is asked for robot and lift-out
    ''' counts, which are written into a copy of the template that is then saved, opened and
    ''' recorded as recent. A negative value from either prompt stops the process without saving.
    ''' </summary>
    Private Sub NewProject(Path As String)

        Dim Caption As String = gTR("New Project")
        Dim ProjectTemplate = gAppPath & "\Installations\Template.cmex"
        Dim ErrString As String
        Dim PUVersNum As Dictionary(Of Integer, String)
        Dim Nrobots As Integer
        Dim PUversion As String = ""
        Dim Nlot As Integer

        ' A template left directly in the application folder is moved into Installations the first
        ' time it is needed there.
        If Not fso.FileExists(ProjectTemplate) Then
            If Not fso.FolderExists(gAppPath & "\Installations") Then fso.CreateFolder(gAppPath & "\Installations")
            If fso.FileExists(gAppPath & "\Template.cmex") Then
                fso.CopyFile(gAppPath & "\Template.cmex", ProjectTemplate, True)
                fso.DeleteFile(gAppPath & "\Template.cmex", True)
            End If
        End If

        If Not fso.FileExists(ProjectTemplate) Then
            ErrString = gTR("File not found") & vbCrLf & ProjectTemplate & vbCrLf & gTR("Cannot create new Project")
            MsgBox(ErrString, MsgBoxStyle.Exclamation, Caption)
        Else
            ' Stops if the user cancels saving the currently open file.
            If Not Closefile() Then Exit Sub

            PUVersNum = XMLPUVersions.GetAvailablePUVersions

            For Each PUversion In PUVersNum.Values
                ' Do nothing just assign last one
            Next

            ' Both counts are limited to 0..16, which matches the 16 letters used below for the N
            ' attribute.
            Nrobots = GetUserIntegerInput(0, 16, "1", gTR("Enter number of Robots"), Caption)
            If Nrobots > -1 Then
                Nlot = GetUserIntegerInput(0, 16, "0", gTR("Enter number of Lift-outs"), Caption)
                If Nlot > -1 Then
                    Dim xdoc As New XmlDocument
                    Dim xmlDE As XmlElement

                    xdoc.Load(ProjectTemplate)
                    xmlDE = xdoc.DocumentElement

                    If xmlDE IsNot Nothing Then
                        Dim e As XmlElement, i As Integer
                        Dim p, r, n As XmlElement

                        ' create new cartiglio for Screen and save xml to avoid asking message
                        AppendCartiglio(Nothing)

                        e = CType(xmlDE.SelectSingleNode("Project"), XmlElement)
                        e.SetAttribute("PUversion", PUversion)
                        e.SetAttribute("Robots", Nrobots.ToString)
                        e.SetAttribute("Liftouts", Nlot.ToString)

                        p = CType(xmlDE.SelectSingleNode("Robot"), XmlElement)
                        r = CType(xmlDE.SelectSingleNode("Liftout"), XmlElement)
                        n = Nothing

                        ' With zero robots the template Robot element is removed. The Liftout
                        ' reference r is still valid for the loop, which then does not run.
                        If Nrobots = 0 Then xmlDE.RemoveChild(p)

                        ' add empty robots before liftout and only one if none
                        For i = 1 To Nrobots
                            If i = 1 Then
                                n = p
                            Else
                                n = CType(p.Clone, XmlElement)
                            End If
                            n.SetAttribute("N", Mid("ABCDEFGHIJKLMNOP", i, 1))
                            n.SetAttribute("Number", i.ToString)
                            If i > 1 Then xmlDE.InsertBefore(n, r)
                        Next

                        ' The Liftout element is removed only after the robot loop, because that
                        ' loop uses it as its insertion point.
                        If Nlot = 0 Then xmlDE.RemoveChild(r)

                        ' As with robots, the template Liftout becomes number 1 and clones are
                        ' appended at the end of the document element.
                        For i = 1 To Nlot
                            If i = 1 Then
                                n = r
                            Else
                                n = CType(r.Clone, XmlElement)
                            End If
                            n.SetAttribute("N", Mid("ABCDEFGHIJKLMNOP", i, 1))
                            n.SetAttribute("Number", i.ToString)
                            If i > 1 Then xmlDE.AppendChild(n)
                        Next

                        xdoc.Save(Path)
                        OpenXML(Path, i)
                        AddToRecent(Path)
                        txtBox.Clear()
                        Me.Text = CurrentPath()
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks for the new project's file name, defaulting to the Installations folder. Cancelling the
    ''' dialog does nothing.
    ''' </summary>
    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click

        Dim Path As String
        Dim Caption As String = gTR("New Project")
        Dim SavDia As SaveFileDialog = SaveFileDialog1

        With SavDia
            .Filter = gTR("Dralalia TR2008 files") & " (*.cmex)|*.cmex|" & gTR("All files") & " (*.*)|*.*"
            .FileName = gAppPath & "\Installations\" & gTR("New") & ".cmex"
            .Title = gTR("Name for new Project")
            .InitialDirectory = gAppPath & "\Installations"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Path = .FileName
            Else
                Exit Sub
            End If
        End With
        SavDia = Nothing

        NewProject(Path)

    End Sub


    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        GetAndOpenFile()
    End Sub

    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        GetAndOpenFile()
    End Sub

    ''' <summary>
    ''' Opens a file chosen by the user. On success, any recent item whose text contains the path is
    ''' removed before AddToRecent re-adds it at the top.
    ''' </summary>
    Private Sub GetAndOpenFile()

        Dim Path As String = GetFileToOpen()
        Dim mi As ToolStripMenuItem
        Dim I As Integer

        If Path.Length > 0 Then
            If fso.FileExists(Path) Then
                If OpenFile(Path, Nothing) Then
                    For I = FirstRecentIndex To mnuFile.DropDownItems.Count - 1
                        mi = mnuFile.DropDownItems(I)
                        If InStr(mi.Text, Path) > 0 Then
                            mnuFile.DropDownItems.Remove(mi)
                            Exit For
                        End If
                    Next
                    AddToRecent(Path)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Pre-fills the dialog from the current file's name and folder. If deriving those throws, it
    ''' falls back to the Programs folder with no file name. Returns an empty string when cancelled,
    ''' which GetAndOpenFile treats as nothing to do.
    ''' </summary>
    Private Function GetFileToOpen() As String

        Dim ret As String = ""
        Dim OpeDia As OpenFileDialog = OpenFileDialog1

        With OpeDia
            .Filter = gTR("Dralalia TR2008 files") & " (*.cmex)|*.cmex|" & gTR("All files") & " (*.*)|*.*"
            Try
                .FileName = fso.GetFileName(CurrentPath())
                .InitialDirectory = fso.GetParentFolderName(CurrentPath())
                .Title = gTR("Select file to import from or to compare")
            Catch ex As Exception
                .FileName = ""
                .InitialDirectory = gAppPath & "\Programs"
            End Try
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ret = .FileName
            End If
        End With
        OpeDia = Nothing
        Return ret

    End Function

    ''' <summary>
    ''' Loads Path into the given tree, defaulting to the main tree. Returns True only when the load
    ''' succeeded. Loading into the main tree first closes the current file, and returns False if
    ''' the user cancels the save prompt.
    ''' </summary>
    Public Function OpenFile(ByVal Path As String, Optional ByVal Tree As TreeView = Nothing) As Boolean

        Dim err As Collection, Count As Integer
        Dim t0 As Date, ok As Boolean
        Dim ff As TextStream, IsNew As Boolean, s As String
        Dim tmp As System.Xml.XmlElement

        If Tree Is Nothing Then Tree = tvwBox

        If Tree Is tvwBox Then
            If Not Closefile() Then Return False
        End If

        ' The Meridian flag is set here for every open and is read later by AddToRecent, SaveAs
        ' and the lock logic below.
        Meridian = Path.ToLower.StartsWith(MeridianFolder)

        If Meridian Then
            IsNew = False
            ff = CType(fso.OpenTextFile(Path, IOMode.ForReading, False), TextStream)
            If ff.AtEndOfStream Then
                IsNew = True
            Else
                s = ff.ReadAll
                ' A Meridian file that is empty or shorter than 10 characters is treated as a
                ' blank project. NewProject runs on that path, and OpenFile returns its default
                ' False.
                IsNew = s.Length < 10
            End If
            ff.Close()
            If IsNew Then
                Show()
                NewProject(Path)
                Exit Function
            End If
        End If

        err = New Collection

        ' Menu and toolbar stay disabled until loading finishes and are re-enabled further down
        ' whether or not the load succeeded.
        MenuBar.Enabled = False
        ToolBar.Enabled = False

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        StatusProgress.Visible = True
        StatusProgress.Value = 0

        txtBox.Text = ""
        t0 = Now
        Tree.Visible = False
        ClearNavigation()

        ' The import tree uses ImportXML and remembers its source path in Tag. The main tree uses
        ' OpenXML.
        If Tree Is tvwImp Then
            ok = ImportXML(Path, Count)
            tvwImp.Tag = Path
        Else
            ok = OpenXML(Path, Count)
            NodeInClipBoard = Nothing 'cleans previous Node in clipboard when opening new file
        End If

        StatusProgress.Visible = False

        If ok Then
            RefreshNodeStyles()
            ' Count comes back from the load. When it is positive, the first red nodes are brought
            ' into view.
            If Count > 0 Then
                Refresh()
                RedCount = 0
                ExpandRed(Tree.Nodes(0))
                Tree.Nodes(0).EnsureVisible()
            End If

            OpenFile = True

            Try
                ' The document is saved right after a successful load, and any error is shown only
                ' when gExec is False.
                SaveXML("")
                frmHistory.Close()
            Catch ex As Exception
                If Not gExec Then
                    MsgBox(ex.Message)
                End If
            End Try


        End If

        If Tree Is tvwImp Then
            If tvwImp.Nodes.Count > 0 Then
                tvwImp.SelectedNode = tvwImp.Nodes(0)
            End If
        Else
            If tvwBox.Nodes.Count > 0 Then
                tvwBox.SelectedNode = tvwBox.Nodes(0)
            End If
        End If

        MenuBar.Enabled = True
        ToolBar.Enabled = True

        If Meridian Then
            ' For Meridian files the lock comes from the file's read-only attribute (bit value 1).
            ' Otherwise it comes from Locked="1" on the Machine element, and a failure there
            ' leaves gLocked unchanged.
            gLocked = CBool(CInt(fso.GetFile(Path).Attributes) And 1)
        Else
            Try
                tmp = CType(gDoc.SelectSingleNode("Machine"), XmlElement)
                gLocked = tmp.GetAttribute("Locked") = "1"
            Catch ex As Exception
            End Try
        End If

        ToggleBackcolor()
        Tree.Visible = True
        SetCaption()
        EnableControls()
        If ok Then ListConfigFlags(Me, New EventArgs)

        tvwBox.Focus()
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        txtBox.ReadOnly = True
        RefreshVersionMenus()

    End Function

    ''' <summary>
    ''' Walks the tree depth-first and makes red nodes visible, stopping once the count passes 15.
    ''' The 16th red node increments RedCount to 16 and returns before EnsureVisible, so at most 15
    ''' are shown. Every visited node's Tag must be a clsNodeInfo, because the cast runs for each
    ''' node.
    ''' </summary>
    Private Sub ExpandRed(ByVal n As TreeNode)

        Dim xmlREF As System.Xml.XmlElement
        Dim nod As TreeNode
        xmlREF = CType(CType(n.Tag, clsNodeInfo).XMLelement, System.Xml.XmlElement)

        If n.ForeColor = Color.Red Then
            RedCount = RedCount + 1
            If RedCount > 15 Then Exit Sub
            n.ForeColor = Color.Red
            n.EnsureVisible()
        End If

        For Each nod In n.Nodes
            ExpandRed(nod)
            If RedCount > 15 Then Exit Sub
        Next

    End Sub

    Public Sub LoadProgressUpdate(ByVal Progress As Integer)
        ' Capping at 98 keeps the second assignment, one higher, at 99 at most.
        If Progress > 99 Then Progress = 98
        StatusProgress.Value = Progress
        StatusProgress.Value = Progress + 1
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Me.WindowState <> FormWindowState.Minimized Then SavePosition(Me)
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing the form is cancelled when the user cancels the save prompt.
        e.Cancel = Not Me.Closefile()
    End Sub

    ''' <summary>
    ''' Resets all per-document state: tree, XML, clipboard nodes, undo history (index -1), title,
    ''' import view and labels. It returns False only when AskSave is True and the prompt is
    ''' cancelled.
    ''' </summary>
    Public Function Closefile(Optional ByVal AskSave As Boolean = True) As Boolean

        Dim isImp As Boolean

        If AskSave Then
            If AskToSave() = MsgBoxResult.Cancel Then Return False
        End If

        tvwBox.Nodes.Clear()
        CloseXML()

        NodeInClipBoard = Nothing
        NodesInClipBoard = New List(Of TreeNode)
        ToggleBackcolor()
        EnableControls()
        txtBox.Clear()
        CurrentRobot = Nothing
        UndoRedos = New List(Of clsTransaction)
        CurrentUndoIndex = -1

        Me.Text = "TR 2008"
        Refresh()
        isImp = Me.mnuImportFile.Checked

        ' If the import view was active, it is unchecked and ToggleView switches back.
        If isImp = True Then
            Me.mnuImportFile.Checked = False
            ToggleView()
        End If

        lblCommessa.Text = ""
        lblClient.Text = ""
        lblMeridian.Text = ""

        Return True

    End Function

    'EVENTO DEL BOTTONE DI CHIUSURA DEL MENU FILE
    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click

        Call Closefile()
        Call SetCaption()

    End Sub

    'EVENTO DEL BOTTONE DI CHIUSURA
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Call Closefile()
        Call SetCaption()

    End Sub

    Private Sub Exiter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        ' If this call goes through, the tree is empty, so the Closefile triggered by Me.Close
        ' through FormClosing finds no nodes and returns without prompting.
        Closefile()
        Me.Close()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click, cmdSave.Click
        ' Locked documents are never saved through Save.
        If gLocked Then Exit Sub
        SaveXML("")
    End Sub

    Private Sub mnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click

        SaveAs()

    End Sub

    ''' <summary>
    ''' Saves the document under a new name and reopens it from there. Before saving, Revision is
    ''' reset to 0, the lock is cleared and the cartiglio history is replaced.
    ''' </summary>
    Private Sub SaveAs(Optional ByVal Path As String = "")

        Dim Fname As String, n As System.Xml.XmlElement, txt As String, SavDia As SaveFileDialog

        If gDoc Is Nothing Then Exit Sub

        Fname = fso.GetFileName(CurrentPath()).ToLower

        ' Fname is lower-cased, and # matches one digit, so a name such as prm123456_1r2.cmex
        ' matches and Save As is refused with an explanation.
        If Fname Like "prm######_#r#*.cmex" Then
            txt = gTR("This is a file downloaded from the CMDralaliaWeb site.") & vbCrLf & _
                  gTR("If you modify the name, the factory will not recognize it.")
            If gLocked Then
                txt = txt & vbCrLf & gTR("Open a new revision if you need to modify the file.")
            End If
            MsgBox(txt, MsgBoxStyle.Information, Fname.ToUpper)
            Exit Sub
        End If

        If Path.Length = 0 Then
            SavDia = SaveFileDialog1
            With SavDia
                .Filter = gTR("Dralalia TR2008 files") & " (*.cmex)|*.cmex|" & gTR("All files") & " (*.*)|*.*"
                .FileName = fso.GetFileName(CurrentPath())
                ' Meridian documents are steered toward the Installations folder instead of their
                ' own folder.
                If Meridian Then
                    .InitialDirectory = gAppPath & "\Installations"
                Else
                    .InitialDirectory = fso.GetParentFolderName(CurrentPath())
                End If
                .Title = CurrentPath()
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    Path = .FileName
                Else
                    Exit Sub
                End If
            End With
            SavDia = Nothing
        End If

        ' when "Save As" a locked file you need to check and be sure that a new revision
        ' will be saved otherwise retrive will be useless
        n = CType(gDoc.GetElementsByTagName("Machine").Item(0), XmlElement)

        If n.GetAttribute("Locked") = "1" Then
            ' A locked document may be saved only under a different file name. The comparison is
            ' on the file name only, so the same name in another folder is also refused.
            If fso.GetFileName(Path).ToLower = Fname Then
                MsgBox(gTR("Cannot save a locked file with the same name!") & vbCrLf & Path, MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If

        'reset revision and lock, clear hystory and create a new cartiglio
        n.SetAttribute("Revision", "0")
        n.SetAttribute("Locked", "0")
        ClearCartiglio()
        AppendCartiglio(Nothing)

        SaveXML(Path)
        ' AskSave is False because the document was just saved, so reopening does not prompt.
        Closefile(False)
        OpenFile(Path, Nothing)
        AddToRecent(Path)
        ToggleBackcolor()
        SetCaption()
        EnableControls()

    End Sub

    ''' <summary>
    ''' Returns Yes when there is nothing to ask about: the document is locked, no tree is loaded,
    ''' or it is not dirty. Callers therefore proceed. The default style ORs OkCancel (1) with
    ''' AbortRetryIgnore (2), giving 3, which is YesNoCancel, plus Question. Yes saves before
    ''' returning, No returns without saving, and Cancel tells callers to abort.
    ''' </summary>
    Public Function AskToSave(Optional ByVal Msg As String = "",
                                  Optional ByVal Style As MsgBoxStyle = MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question) _
                                  As MsgBoxResult
        Dim res As MsgBoxResult = MsgBoxResult.Yes

        If gLocked Then Return res

        If tvwBox.Nodes.Count > 0 Then
            If DirtyXML() Then
                ' A caller-supplied message is kept and separated from the save question by a
                ' blank line.
                If Msg.Length > 0 Then Msg &= vbCrLf & vbCrLf
                Msg &= gTR("Save Changes?") & vbCrLf & CurrentPath()

                res = MsgBox(Msg, Style)

                If res = MsgBoxResult.Yes Then
                    SaveXML("")
                End If
            End If
        End If

        Return res

    End Function

    Private Sub ProgramListingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProgramListing.Click
        SaveProgramListing()
    End Sub

#End Region

#Region " Refresh "

    ''' <summary>
    ''' The toolbar button runs the same listing routine as the menu entry.
    ''' </summary>
    Private Sub cmdProgramListing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProgramListing.Click
        SaveProgramListing()
    End Sub

#End Region


    ''' <summary>
    ''' Runs on each timer tick and on a click of StatusDate. It does nothing while a transmission
    ''' is ongoing and otherwise re-evaluates control states and resets the cursor. Errors are
    ''' ignored so the timer keeps running.
    ''' </summary>
    Private Sub tmrRefresh_Tick(sender As Object, e As System.EventArgs) Handles tmrRefresh.Tick, StatusDate.Click
        Try
            If TransMissionOngoing Then Exit Sub
            EnableControls()
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Catch ex As Exception
        End Try
    End Sub

End Class
