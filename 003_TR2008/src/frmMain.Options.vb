' Handlers for the main form's option and tool menus. They save check states and font choices with
' SaveSetting under the application name "TR2008" and apply them to the trees and the text box.
' Other handlers walk the loaded XML document gDoc to highlight commented instructions, show
' general info, build a flag-configuration report in txtBox and write lift-out speed printouts.
' Most XML work maps elements back to tree nodes through NodePerXML, so the trees must already
' reflect gDoc. Several handlers exit early when gDoc is Nothing or the tree is empty.
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Environment
Imports TR2008.basGlobal
Imports TR2008.basTranslator
Imports TR2008.basXML
Imports TR2008.basFileOperations
Imports TR2008.basNodeAdderRemover
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Variable declarations"
#End Region

    Private Sub mnuTextInToolBar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTextInToolBar.Click
        ToggleText()
        ' ToggleText runs first, so the saved value is the new check state; CInt of a VB Boolean
        ' gives -1 for True and 0 for False, so the stored text is "-1" or "0".
        SaveSetting(appname:="TR2008", section:="Options", key:="Show Text", setting:=CInt(mnuTextInToolBar.Checked).ToString)
    End Sub
    Private Sub mnuShowToolBar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuShowToolBar.Click
        ' The key is the control's Name, so renaming the menu item changes the key under which its
        ' state is saved; EnableControls then applies the new state.
        SaveSetting("TR2008", "OptionMenus", mnuShowToolBar.Name, CInt(mnuShowToolBar.Checked).ToString)
        EnableControls()
    End Sub
    Private Sub mnuShowMenuBar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuShowMenuBar.Click
        SaveSetting("TR2008", "OptionMenus", mnuShowMenuBar.Name, CInt(mnuShowMenuBar.Checked).ToString)
        EnableControls()
    End Sub
    Private Sub mnuFontTool_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFontTool.Click
        FontDlg.Font = tvwBox.Font
        FontDlg.ShowEffects = False
        FontDlg.ShowDialog()
        ' This is a reference comparison: the fonts are replaced and saved only when the dialog's
        ' Font is a different object from the one assigned before the dialog was shown.
        If FontDlg.Font Is tvwBox.Font = False Then
            Dim aFont As Font = FontDlg.Font
            tvwBox.Font = aFont
            txtBox.Font = aFont
            tvwImp.Font = aFont
            SaveSetting("TR2008", "Font", "Name", aFont.Name)
            SaveSetting("TR2008", "Font", "Size", aFont.Size.ToString)
            ' Style is stored as the integer of the FontStyle flags, e.g. Bold plus Italic gives
            ' 3.
            SaveSetting("TR2008", "Font", "Style", CInt(aFont.Style).ToString)
            With tvwBox
                If .Nodes.Count > 0 Then
                    ' Hiding the tree while every node's font is rewritten keeps it from being
                    ' redrawn after each change.
                    .Visible = False
                    ' Only the first root node and its descendants are walked; any further root
                    ' nodes keep their own NodeFont.
                    SetNodeFont(.Nodes.Item(0), aFont)
                    .Visible = True
                End If
            End With
            With tvwImp
                If .Nodes.Count > 0 Then
                    .Visible = False
                    SetNodeFont(.Nodes.Item(0), aFont)
                    .Visible = True
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Sets NodeFont depth first on n and on every descendant, with one level of recursion per tree
    ''' level.
    ''' </summary>
    Private Sub SetNodeFont(ByVal n As TreeNode, ByVal f As Font)
        n.NodeFont = f
        For Each aNode As TreeNode In n.Nodes
            SetNodeFont(aNode, f)
        Next

    End Sub
    Private Sub mnuAskToRemoveInstructions_Click(sender As Object, e As EventArgs) Handles mnuAskToRemoveInstructions.Click
        CheckMenuAndSaveSetting(mnuAskToRemoveInstructions)
    End Sub
    Private Sub mnuShowILAs_Click(sender As Object, e As EventArgs) Handles mnuShowILAs.Click
        ' With no document loaded nothing happens; otherwise the user may reopen CurrentPath so
        ' the rebuilt tree uses the new display choice.
        If gDoc Is Nothing = False Then
            Dim aMsg As String = gTR("The file must be reloaded") & vbCrLf & gTR("Reload now?")
            If MsgBox(aMsg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, gTR("Modify Display")) = MsgBoxResult.Yes Then
                OpenFile(CurrentPath(), Nothing)
            End If
        End If
    End Sub
    Private Sub mnuShowLineNumbers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowLineNumbers.Click
        ' The setting is saved before the captions are rebuilt; the Boolean passed to
        ' RefreshCaptions and RefreshNodeIcons tells apart the main tree (False) and tvwImp
        ' (True).
        CheckMenuAndSaveSetting(mnuShowLineNumbers)
        Cursor.Current = Cursors.WaitCursor
        If tvwBox.Nodes.Count > 0 Then
            RefreshCaptions(tvwBox.Nodes(0), False)
            RefreshNodeIcons(False)
        End If
        If tvwImp.Nodes.Count > 0 Then
            RefreshCaptions(tvwImp.Nodes(0), True)
            RefreshNodeIcons(True)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub AskForConfirmationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAskForConfirmation.Click
        'Menu to check if the user wants to save the before the program ends.
        CheckMenuAndSaveSetting(mnuAskForConfirmation)
    End Sub

    Private Sub mnuMarkAndEpandModifiedComments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMarkAndEpandModifiedNodes.Click
        'Mark and expand modified comments or labels in the tree.
        CheckMenuAndSaveSetting(mnuMarkAndEpandModifiedNodes)
    End Sub
    'Comment when instruction is disabled
    Private Sub AutomaticComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutomaticComment.Click
        UpdateCommentCheckmark(mnuAutomaticComment)
    End Sub

    Private Sub AskForConfirmationComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAskForConfirmationComment.Click
        'Enable or disable instruction asking for confirmation
        UpdateCommentCheckmark(mnuAskForConfirmationComment)
    End Sub
    Private Sub NoModificationComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNoModificationComment.Click
        'All instructions are set as enabled/disabled.
        UpdateCommentCheckmark(mnuNoModificationComment)
    End Sub
    ''' <summary>
    ''' Makes the three comment-mode menus behave as one choice. Checking one unchecks the other
    ''' two; unchecking the checked one turns AskForConfirmation back on. For example, unchecking
    ''' Automatic leaves Automatic off and AskForConfirmation on, and unchecking AskForConfirmation
    ''' itself rechecks it. With no menu passed, states are left as they are and only the caption
    ''' and saved settings are refreshed.
    ''' </summary>
    Private Sub UpdateCommentCheckmark(Optional ByVal m As ToolStripMenuItem = Nothing)
        ' Only the keys are read; they form the group of three menus walked below.
        Dim colMenus As New Dictionary(Of ToolStripMenuItem, String)
        colMenus.Add(mnuAutomaticComment, mnuAutomaticComment.Text)
        colMenus.Add(mnuAskForConfirmationComment, mnuAskForConfirmationComment.Text)
        colMenus.Add(mnuNoModificationComment, mnuNoModificationComment.Text)
        Dim mnuX As ToolStripMenuItem
        If m IsNot Nothing Then
            If m.Checked Then
                For Each mnuX In colMenus.Keys
                    If mnuX IsNot m Then mnuX.Checked = False
                Next
            Else
                mnuAskForConfirmationComment.Checked = True
            End If
        End If
        For Each mnuX In colMenus.Keys
            ' The caption is the translated Tag plus the checked menu's text; if more than one is
            ' checked, the last one in the loop sets it.
            If mnuX.Checked Then mnuCommentModification.Text = gTR(mnuCommentModification.Tag.ToString) & " = " & mnuX.Text
            'When AskForConfirmation is checked, no text is added to the instruction.
            SaveSetting("TR2008", "OptionMenus", mnuX.Name, CInt(mnuX.Checked).ToString)
        Next
    End Sub
    ''' <summary>
    ''' Shared by the menu item and the toolbar button.
    ''' </summary>
    Private Sub mnuFlagsSummary_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFlagsSummary.Click, cmdFlagsSummary.Click
        If gDoc Is Nothing Then Exit Sub
        If IsFormOpen("frmFlags") Then
            frmFlags.Activate()
        Else
            ' Disposing the default instance makes the next reference to frmFlags create a new
            ' form, which is set to Mode "Show" before it appears.
            frmFlags.Dispose()
            frmFlags.Mode = "Show"
            frmFlags.Show()
        End If
    End Sub
    Private Sub mnuShowCommented_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuShowCommented.Click
        ShowCommentedInstructions()
    End Sub
    Public Sub ShowCommentedInstructions()
        If gDoc Is Nothing Then Exit Sub
        Try
            Dim aNode As TreeNode
            For Each xe As XmlElement In gDoc.GetElementsByTagName("I")
                If xe.GetAttribute("Commented") = "1" Then
                    aNode = NodePerXML(xe)
                    aNode.EnsureVisible()
                    aNode.BackColor = Color.Magenta
                End If
            Next
        Catch ex As Exception
            If gExec = False Then MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub mnuGeneralInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuGeneralInfo.Click
        Try
            Dim aNode As TreeNode
            ' The path is absolute, so the root element must be Machine; with no document loaded,
            ' the resulting exception is caught below.
            Dim xn As XmlNode = gDoc.SelectSingleNode("Machine/Project/GeneralInfo")
            If xn Is Nothing = False Then
                Dim xel As XmlElement = xn
                txtBox.Text = xel.InnerText
                ' The text box is made editable so the general info can be changed, and the
                ' matching node is selected in tvwBox.
                txtBox.ReadOnly = False
                aNode = NodePerXML(xel)
                tvwBox.SelectedNode = aNode
            End If
        Catch ex As Exception
            If gExec = False Then MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub ListConfigFlags(ByVal sender As Object, ByVal e As EventArgs) Handles mnuConfigurationOfFlags.Click
        Cursor.Current = Cursors.WaitCursor
        Dim datFecha As Date = Now
        Dim strMsg As String = gTR("No flag configurations found.")
        ' There is no early exit for a missing document; any failure, including gDoc being
        ' Nothing, drops the whole report and shows the message instead.
        Try
            Dim strFlagLE As String
            Dim RorL, strIdent, strFlag, strFlagR As String
            Dim aDic As Dictionary(Of String, List(Of String))
            Dim strType As String
            Dim strShared, strDesc, strSharedDesc As String
            Dim colFlagsUsed As Dictionary(Of String, String)
            Dim strLE As String
            Dim strKey As String
            Dim strLine As String
            Dim strXType As String
            With New StringBuilder
                colFlagsUsed = New Dictionary(Of String, String)
                .Append(Me.mnuConfigurationOfFlags.Text & vbCrLf & CurrentPath() & vbCrLf)
                For Each strElem As String In Split("Robot Liftout", " ")
                    For Each xel As XmlElement In gDoc.GetElementsByTagName(strElem)
                        ' Own label: the first letter of the element name plus its Number, e.g.
                        ' Robot 01 gives "R01".
                        strFlagLE = Microsoft.VisualBasic.Left(strElem, 1) & xel.GetAttribute("Number")
                        strLine = ""
                        ' Flags starting with "G" refer to a robot (R), and flags starting with
                        ' "." refer to a lift-out (L).
                        For Each strS As String In Split("G .", " ")
                            If strS = "G" Then
                                RorL = "R"
                            Else
                                RorL = "L"
                            End If
                            For Each XN As Xml.XmlNode In xel.SelectNodes("descendant::I[starts-with(@A,'" & strS & "')]")
                                strFlag = CType(XN, XmlElement).GetAttribute("A")
                                strLE = Microsoft.VisualBasic.Left(strFlag, 1)
                                strFlagR = "  => "
                                ' Assumes A holds a prefix, a two-character ident and a partner
                                ' number in its last two characters. For example, "G05-03" gives
                                ' ident "05" and partner "03".
                                strIdent = Microsoft.VisualBasic.Mid(strFlag, 2, 2)
                                strFlag = Microsoft.VisualBasic.Right(strFlag, 2)
                                strDesc = gTR("Missing description")
                                strSharedDesc = strDesc
                                Dim xelFlagDesc As XmlElement = Nothing
                                Dim xNode As XmlNode = xel.SelectSingleNode("Descriptions/Flags/D[@X='" & strIdent & "']")
                                If xNode Is Nothing = False Then
                                    xelFlagDesc = xNode
                                    strDesc = xelFlagDesc.GetAttribute("D")
                                End If
                                If strLE = "." Then strXType = "Liftout" Else strXType = "Robot"
                                ' Looks up the partner element by the trailing two characters, so
                                ' its Number attribute must match exactly, e.g. "03".
                                xNode = gDoc.SelectSingleNode("Machine/" & strXType & "[@Number='" & strFlag & "']")
                                If xNode Is Nothing = False Then
                                    Dim xel2 As XmlElement = xNode
                                    xNode = xel2.SelectSingleNode("Descriptions/Flags/D[@X='" & strIdent & "']")
                                    If xNode Is Nothing = False Then
                                        Dim xel3 As XmlElement = xNode
                                        strSharedDesc = xel3.GetAttribute("D")
                                    End If
                                    If strElem = "Liftout" Then
                                        strType = "."
                                    Else
                                        strType = "G"
                                    End If
                                    strShared = "descendant::I[@A='" & strType & strIdent & "-" & xel.GetAttribute("Number") & "']"
                                    If xel2.SelectSingleNode(strShared) Is Nothing = False Then
                                        strFlagR = " <=> "
                                    End If
                                    ' Key "05R03" equals the partner's own key (ident plus its
                                    ' label "R03"), so the partner's flag 05 is also left out of
                                    ' the non-shared list. It is added only when the partner
                                    ' exists.
                                    strKey = strIdent & RorL & strFlag
                                    If colFlagsUsed.ContainsKey(strKey) = False Then
                                        colFlagsUsed.Add(strKey, strIdent)
                                    End If
                                End If
                                ' Key ident plus own label, e.g. "05R01"; the non-shared pass
                                ' below builds the same key from each description's X attribute.
                                strKey = strIdent & strFlagLE
                                If colFlagsUsed.ContainsKey(strKey) = False Then
                                    colFlagsUsed.Add(strKey, strIdent)
                                End If
                                ' Produces lines such as "R01 <=> R03: 05 description", adding the
                                ' partner's description only when the two differ other than in
                                ' letter case.
                                strFlag = strFlagLE & strFlagR & RorL & strFlag
                                strShared = ""
                                If Not LCase(strDesc) = LCase(strSharedDesc) Then
                                    strShared = strFlagR & strSharedDesc
                                End If
                                .Append(vbCrLf & strFlag & ": " & strIdent & " " & strDesc & strShared)
                                strLine = vbCrLf
                                ' Any flag found clears the "none found" message, so it appears
                                ' only when no element had matching flags.
                                strMsg = ""
                                If xelFlagDesc Is Nothing = False Then
                                    Dim n As TreeNode = NodePerXML(xelFlagDesc)
                                    ' The flag's description node is renamed, e.g. "05 -
                                    ' description (R01 => R03)", so the tree shows the connection.
                                    RenameNode(n, strIdent & " - " & strDesc & " (" & strFlag & ")", True)
                                End If
                            Next
                        Next
                        'strLine leaves a blank line between Robots or Liftouts
                        .Append(strLine)
                    Next
                Next
                If strMsg.Length > 0 Then
                    .AppendLine()
                    .AppendLine(strMsg)
                    strMsg = ""
                End If
                .AppendLine()
                .AppendLine()
                .AppendLine(gTR("Non-shared flags"))
                aDic = New Dictionary(Of String, List(Of String))
                For Each strElem As String In Split("Robot Liftout", " ")
                    For Each xel As XmlElement In gDoc.GetElementsByTagName(strElem)
                        strFlagLE = Microsoft.VisualBasic.Left(strElem, 1) & xel.GetAttribute("Number")
                        .AppendLine()
                        .AppendLine(strElem & " " & xel.GetAttribute("Number"))
                        ' Iterates the child D elements of Descriptions/Flags; if an element has
                        ' no such node, the loop fails and the report is dropped through the
                        ' Catch.
                        For Each xn As XmlNode In xel.SelectSingleNode("Descriptions/Flags")
                            Dim xelFlagDesc As XmlElement = xn
                            strFlag = xelFlagDesc.GetAttribute("X")
                            strKey = strFlag & strFlagLE
                            If colFlagsUsed.ContainsKey(strKey) = False Then
                                strDesc = xelFlagDesc.GetAttribute("D")
                                ' Descriptions reading "Reserved", in English or translated, are
                                ' left out.
                                If Not (strDesc = "Reserved" Or strDesc = gTR("Reserved")) Then .AppendLine(strFlag & " " & strDesc)
                            End If
                        Next
                    Next
                Next
                If strMsg.Length > 0 Then
                    .Append(strMsg)
                End If
                txtBox.Text = .ToString
            End With
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, mnuConfigurationOfFlags.Text)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    'Lift out speeds
    Private Sub mnuListLiftOutSpeeds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListLiftOutSpeeds.Click
        If gDoc Is Nothing Then Exit Sub
        Dim maxSpeeds As New Dictionary(Of Integer, Collection)
        For Each xel As Xml.XmlElement In gDoc.GetElementsByTagName("Robot")
            ' Robots are grouped by the maximum lift-out speed derived from their T attribute. For
            ' example, two robots giving 50 and one giving 80 form two groups and two printouts.
            Dim val As Integer = GetMaxSpeedForLiftoutOfCurrentRobot(xel.GetAttribute("T"))
            If maxSpeeds.ContainsKey(val) = False Then
                Dim col As New Collection()
                maxSpeeds.Add(val, col)
            End If
            Dim col2 As Collection = maxSpeeds.Item(val)
            col2.Add(xel)
        Next
        Dim colFiles As New Collection
        Dim strFiles As String = ""
        For Each val As Integer In maxSpeeds.Keys
            Dim Mje As String = gTR("List Lift Out Speeds") & ", " & gTR("Robots") & " "
            Dim st As String = ""
            For Each xel As XmlElement In maxSpeeds.Item(val)
                Mje = Mje & st & xel.GetAttribute("N")
                st = ", "
            Next
            ' Collection is 1-based, so the first robot of the group drives the printout and the
            ' robot names become its title; the returned string is used as the file path shown and
            ' opened below.
            Mje = RobotLiftoutSpeedsPrintout(maxSpeeds.Item(val)(1), Mje)
            strFiles = strFiles & vbCrLf & vbCrLf & Mje
            colFiles.Add(Mje)
        Next
        If colFiles.Count > 0 Then
            If MsgBox(gTR("File/s saved as") & strFiles & vbCrLf & vbCrLf & gTR("Open now?"), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                For Each Mje As String In colFiles
                    Try
                        ' Files that fail to open are skipped silently.
                        System.Diagnostics.Process.Start(Mje)
                    Catch ex As Exception
                    End Try
                Next
            End If
        End If
    End Sub
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        If tvwBox.Nodes.Count = 0 Then Exit Sub
        If frmFind.WindowState = FormWindowState.Minimized Then frmFind.WindowState = FormWindowState.Normal
        ' Hiding the form first lets Show(Me) bring back an already open find window with this
        ' form as owner; both find handlers do the same.
        frmFind.Visible = False
        frmFind.Show(Me)
    End Sub
    Private Sub FindReplaceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFindReplace.Click
        If tvwBox.Nodes.Count = 0 Then Exit Sub
        If frmFind.WindowState = FormWindowState.Minimized Then frmFind.WindowState = FormWindowState.Normal
        frmFind.Visible = False
        frmFind.Show(Me)
    End Sub
    Private Sub CollapseTreeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCollapseTree.Click
        Try
            ' Defaults to the main tree when no tree has been made active.
            If ActiveTree Is Nothing Then ActiveTree = tvwBox
            Cursor.Current = Cursors.WaitCursor
            ' Collapse(False) also collapses all child nodes (Mono's Collapse() leaves them
            ' expanded). Expanding the root afterwards leaves only the first level visible. On an
            ' empty tree, Item(0) throws and the exception is swallowed.
            ActiveTree.Nodes.Item(0).Collapse(False)
            ActiveTree.Nodes.Item(0).Expand()
            Cursor.Current = Cursors.Default
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuCheckProgram_Click(sender As Object, e As EventArgs) Handles mnuCheckProgram.Click
        ' The check is done entirely by basCheckProgram.ListProgramCheck.
        basCheckProgram.ListProgramCheck()
    End Sub
End Class 'frmMain
