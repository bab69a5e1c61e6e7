''' <summary>
''' Shows HTML help pages in a web browser beside a contents tree, and keeps the tree selection and
''' the browser in step. On load the form records each control's text for translation, translates
''' it, builds the tree (partly from the main window's menu bar) and adds a row of toolbar shortcut
''' buttons. Selecting a node or clicking a button calls LoadHelp. After each navigation,
''' wb_Navigated selects the matching node; the repositioning flag stops that selection from loading
''' the page again. When gExec is False, pages are always regenerated through HelpDocuments, and
''' missing generator Subs are printed as stubs.
''' </summary>
Public Class frmHelp
    ''' <summary>
    ''' Filled with the form's controls, then cut down by LoadTranslationTags to those whose texts
    ''' are translated.
    ''' </summary>
    Private cc As New List(Of Object)
    Friend Language As String = "English"
    Private HTMLtranslator As New HTMLtranslator
    Private Done As Boolean
    Private Code As String
    ''' <summary>
    ''' Keyed by the untranslated page name, which is the base name of the .htm file; wb_Navigated
    ''' uses it to find the node for a loaded page. If a name repeats, the first node keeps the key.
    ''' </summary>
    Private HelpNodes As New Dictionary(Of String, TreeNode)
    ''' <summary>
    ''' True only while wb_Navigated changes the selection, so tvwBox_AfterSelect skips loading the
    ''' page again.
    ''' </summary>
    Private repositioning As Boolean
    ''' <summary>
    ''' Filled only when gExec is False, so getNode returns Nothing when gExec is True.
    ''' </summary>
    Private nodesByPage As New Dictionary(Of String, TreeNode)

    Private Sub frmHelp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.HTMLtranslator = Nothing
        SavePosition(Me)
    End Sub
    Private Sub frmHelp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            Case "'"c
        End Select
    End Sub
    Private Sub frmHelp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetPosition(Me)

        ' Tags must be captured before Translate, so each Tag holds the design-time text when the
        ' list is handed to TagTranslator.
        LoadTranslationTags()
        Translate()
        ' Borrows the main window's image under the key "Maintenance", so
        ' AddHelpButton("Maintenance") finds it in imgBox.
        Me.imgBox.Images.Add("Maintenance", frmLogger.cmdMaintenances.Image)
        LoadControls()
        Me.Show()
        EnableControls()
    End Sub
    ''' <summary>
    ''' Gathers top-level controls plus those in the left splitter panel. It keeps only types
    ''' outside the exclusion list and copies each kept control's Text into its Tag.
    ''' </summary>
    Private Sub LoadTranslationTags()
        Dim ctrl As Control
        For Each ctrl In Me.Controls
            cc.Add(ctrl)
        Next ctrl
        For Each ctrl In Me.SplitContainer1.Panel1.Controls
            cc.Add(ctrl)
        Next ctrl

        Dim r As New List(Of Object)
        For Each ctrl In cc
            Dim aa As String = ctrl.GetType.ToString
            ' Takes the short type name: "System.Windows.Forms.Button" becomes "Button".
            Dim i As Integer = InStrRev(aa, ".")
            If i > 0 Then aa = Mid(aa, i + 1)
            ' This is a substring test, so a type is excluded whenever its short name appears
            ' anywhere in the list. For example, "Button" is not found and is kept, while
            ' "ListView" is found and is skipped.
            If InStr("DateTimePicker SplitContainer StatusStrip MenuStrip ListView ComboBox", aa) = 0 Then
                ctrl.Tag = ctrl.Text
                r.Add(ctrl)
            End If
        Next ctrl
        cc = r
    End Sub
    Friend Sub Translate()
        ' Language is refreshed first, so the reload of the selected page looks in the new
        ' language's folder.
        Language = CurrentLanguage
        TagTranslator(cc)
        Dim n As TreeNode = Me.tvwBox.SelectedNode
        If n IsNot Nothing Then LoadHelp(n.Text)
        LeftButton.ToolTipText = gTR("Go back in history")
        Me.RightButton.ToolTipText = gTR("Go forward in history")
        Me.BackButton.ToolTipText = gTR("Go back in contents")
        Me.ForwardButton.ToolTipText = gTR("Go forward in contents")

    End Sub
    Private Sub tvwBox_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBox.AfterSelect
        Dim n As TreeNode = e.Node
        If n Is Nothing Then Exit Sub
        If repositioning Then Exit Sub
        ' Tag holds "Name.htm" as set by AddHelpNode; GetFileName drops any directory part.
        Dim a As String = n.Tag.ToString
        LoadHelp(fso.GetFileName(a))

    End Sub
    ''' <summary>
    ''' Builds the contents tree with m as the root and M_1 to M_4 as the current parent at each
    ''' depth; the Main Window branch follows the main window's menu bar.
    ''' </summary>
    Private Sub LoadControls()
        Dim m As TreeNode
        Dim M_1 As TreeNode
        Dim M_2 As TreeNode
        Dim M_3 As TreeNode

        Dim M_4 As TreeNode

        ' With gExec True, errors in this method are ignored; otherwise they are raised.
        If gExec Then On Error Resume Next Else On Error GoTo 0

        ' Reads the help generator's source into Code, so AddHelpNode can tell which page Subs
        ' already exist.
        If Not gExec Then
            Dim s As String = gAppPath & "\Logger\Help Production\clsHelpDocuments.vb"
            Dim ts As Scripting.TextStream = fso.OpenTextFile(s, Scripting.IOMode.ForReading, True)
            Code = ts.ReadAll
            ts.Close()
        End If


        Me.tvwBox.Nodes.Clear()
        HelpNodes.Clear()

        Dim Shortcut As String = ""
        m = AddHelpNode(Nothing, "Logger2008")
        M_1 = AddHelpNode(m, "Introduction")
        M_2 = AddHelpNode(M_1, "Nomenclature")

        M_2 = AddHelpNode(M_1, "Other relevant Dralalia Software Applications")
        M_3 = AddHelpNode(M_2, "Dralalia System")
        M_3 = AddHelpNode(M_2, "Project 2008")
        M_3 = AddHelpNode(M_2, "TR 2008")
        If Not gExec Then M_2 = AddHelpNode(M_1, "Dralalia Software assistance")

        M_1 = AddHelpNode(m, "Main Window")
        M_2 = AddHelpNode(M_1, "Menubar")
        Shortcut = ""
        Dim menItem As ToolStripMenuItem, oItem As Object, mnuItem As ToolStripMenuItem, strKey As String

        For Each menItem In frmLogger.mnuStrip.Items
            ' Only visible menus with drop-downs get a node, and the "Dralalia Mode" menu is left
            ' out.
            If menItem.Tag.ToString <> "Dralalia Mode" AndAlso menItem.Visible AndAlso menItem.HasDropDownItems Then


                M_3 = AddHelpNode(M_2, menItem.Tag.ToString)

                For Each oItem In menItem.DropDownItems
                    ' Comparing type names skips separators and any other drop-down items that are
                    ' not menu items.
                    If oItem.GetType.Name = GetType(ToolStripMenuItem).Name Then
                        mnuItem = oItem
                        Shortcut = mnuItem.ShortcutKeyDisplayString
                        ' Turns Nothing into "", so Shortcut.Length in AddHelpNode does not fail.
                        If String.IsNullOrEmpty(Shortcut) Then Shortcut = ""


                        If mnuItem.Tag IsNot Nothing Then
                            M_4 = AddHelpNode(M_3, mnuItem.Tag.ToString, Shortcut)
                            ' Each settings group gets a page named "Setting_" plus the group with
                            ' spaces as underscores; "Data Base" becomes "Setting_Data_Base.htm".
                            ' Because M_4 is reassigned on each pass, each group node is added
                            ' under the one before it.
                            If mnuItem.Name = "mnuSettings" Then
                                For Each strKey In GetGroups()
                                    M_4 = AddHelpNode(M_4, "Setting_" & Replace(strKey, " ", "_"))
                                Next
                            End If
                        End If
                    End If
                Next
            End If
        Next
        M_2 = AddHelpNode(M_1, "Tool bar")
        M_2 = AddHelpNode(M_1, "Popup Menu")
        M_1 = AddHelpNode(m, "Maintenance")
        M_1 = AddHelpNode(m, "DataBases")
        M_1 = AddHelpNode(m, "Barcode Reader")
        M_2 = AddHelpNode(M_1, "Barcode Symbologies and Label Standards")
        M_2 = AddHelpNode(M_1, "Type of Reader")
        M_2 = AddHelpNode(M_1, "Program from Bar Code")
        M_2 = AddHelpNode(M_1, "Barcode Associations")


        If Not gExec Then
            M_1 = AddHelpNode(m, "FDA 21 CFR Part 11 Compliance")
            M_2 = AddHelpNode(M_1, "Computer Administrator")

        End If
        m.Expand()
        ' Each name is also the image key in imgBox and the page base name, so "SMS" needs an
        ' "SMS" image and opens "SMS.htm".
        AddHelpButton("Languages")
        AddHelpButton("SMS")
        AddHelpButton("Icons")
        AddHelpButton("Printouts")
        AddHelpButton("Check USB")
        AddHelpButton("Settings")
        AddHelpButton("Barcode Reader")
        AddHelpButton("Instruments")
        AddHelpButton("Alarms")
        AddHelpButton("Baskets Analyzer")
        AddHelpButton("Baskets in Line")
        AddHelpButton("Start Logger")
        AddHelpButton("Stop Logger")
        AddHelpButton("Maintenance")
        AddHelpButton("Intervention")

    End Sub

    Private Sub ToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim b As ToolStripButton
        b = sender
        LoadHelp(b.Tag.ToString)

    End Sub
    Dim Buttons As New List(Of ToolStripButton)
    ''' <summary>
    ''' Creates a toolbar button whose Tag is the page file name. Its image comes from imgBox by the
    ''' same name, and its tooltip is translated. The 10-pixel right margin spaces the buttons
    ''' apart.
    ''' </summary>
    Private Function AddHelpButton(ByVal Name As String) As ToolStripButton
        Dim h As ToolStripButton = New ToolStripButton
        Buttons.Add(h)
        h.Tag = Name & ".htm"
        AddHandler h.Click, AddressOf ToolStripButton_Click
        h.Image = Me.imgBox.Images(Name)
        h.ToolTipText = gTR(Name)

        h.Margin = New Padding(0, 0, 10, 0)
        Me.ToolStrip1.Items.Add(h)
        Return h

    End Function


    ''' <summary>
    ''' Adds a node under p, or at the top level when p is Nothing. The caption is the translated
    ''' name plus any shortcut: "Open" with "Ctrl+O" gives gTR("Open") &amp; " (Ctrl+O)", and the
    ''' Tag is "Open.htm".
    ''' </summary>
    Private Function AddHelpNode(ByVal p As TreeNode, ByVal Name As String, Optional ByVal Shortcut As String = "") As TreeNode
        If gExec Then On Error Resume Next Else On Error GoTo 0

        Dim t As TreeNode = Nothing

        Dim ss As String = ""
        If Shortcut.Length > 0 Then ss = " (" & Shortcut & ")"

        Dim n As TreeNodeCollection = Nothing
        If p Is Nothing Then
            n = Me.tvwBox.Nodes
        Else
            n = p.Nodes
        End If
        t = n.Add(gTR(Name) & ss)
        t.Tag = Name & ".htm"
        If HelpNodes.ContainsKey(Name) Then
            ' Only a design run, with gExec False, stops in the debugger on a repeated name.
            If Not gExec Then Stop
        Else
            HelpNodes.Add(Name, t)
        End If


        ' Runs only when gExec is False. It registers the node for getNode and prints a generator
        ' Sub stub to the debug output when Code has none for this page.
        If Not gExec Then
            If InStr("Exit", Name) > 0 Then Name = "[" & Name & "]"
            If nodesByPage.ContainsKey(Name) Then
                If Not gExec Then Stop
            Else
                nodesByPage.Add(Name, t)
            End If

            ' Spaces become underscores to form a valid Sub name: "Tool bar" gives "Public Sub
            ' Tool_bar", the same name LoadHelp calls.
            Dim aa As String = "Public Sub " & Replace(Name, " ", "_")
            If InStr(Code, aa) = 0 Then
                aa = aa & vbCrLf & "AddHeader(""" & Name & """)"
                If Shortcut.Length > 0 Then aa = aa & vbCrLf & "doc.AppendLine(gTR(""Shortcut"")&"" = " & Shortcut & """)"
                aa = aa & vbCrLf & "SaveHtmlFile(""" & Name & """)" & vbCrLf & "End Sub" & vbCrLf
                Debug.Print(aa)
            End If
        End If
        Return t

    End Function
    ''' <summary>
    ''' Builds the path as gAppPath\Help\&lt;Language&gt;\&lt;FileName&gt;. When gExec is False or
    ''' the file is missing, it first calls the HelpDocuments method named after the base name with
    ''' underscores; "Tool bar.htm" calls Tool_bar. It then points the browser at the path.
    ''' </summary>
    Friend Sub LoadHelp(ByVal FileName As String)
        Dim s As String = gAppPath & "\Help\" & Language & "\" & FileName

        If Not gExec OrElse Not fso.FileExists(s) Then
            Dim sTranslatorName As String = gAppPath & "\Help\" & CurrentLanguage & "\" & FileName
            Dim mName As String = Replace(fso.GetBaseName(FileName), " ", "_")
            Try
                CallByName(HelpDocuments, mName, vbMethod)      ' coded calls
                ' Lets the timer move focus to the browser on its next tick, after navigation has
                ' begun.
                tmrFocus.Enabled = True
                Try
                    Me.wb.Url = New System.Uri(s)

                Catch ex As Exception
                    If Not gExec Then MsgBox(ex.Message)
                End Try


            Catch ex As Exception
                If Not gExec Then MsgBox(ex.Message)

            End Try
        Else
            ' The page already exists, so it is shown directly and any navigation error is
            ' ignored.
            tmrFocus.Enabled = True
            Try
                Me.wb.Url = New System.Uri(s)
            Catch ex As Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Looks up a node by untranslated page name; returns Nothing for unknown names.
    ''' </summary>
    Friend Function getNode(ByVal page As String) As TreeNode
        If nodesByPage.ContainsKey(page) Then
            Return nodesByPage.Item(page)
        End If
        Return Nothing
    End Function

    Private Sub tmrFocus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFocus.Tick
        ' Disabled first, so focus is given only once per load.
        Me.tmrFocus.Enabled = False
        Me.wb.Focus()
    End Sub

    Private Sub wb_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles wb.Navigated
        ' Recovers the page name from the URL: "/Help/English/Tool%20bar.htm" gives "Tool bar",
        ' the HelpNodes key. Only %20 is decoded.
        Dim s As String = e.Url.AbsolutePath
        Dim t As String = fso.GetBaseName(s)

        t = Replace(t, "%20", " ")
        If Me.HelpNodes.ContainsKey(t) Then
            Me.repositioning = True
            Me.tvwBox.SelectedNode = Me.HelpNodes.Item(t)
            Me.repositioning = False
        End If
        ' The history buttons follow the browser's back/forward state after each navigation.
        EnableControls()


    End Sub
    Private Sub EnableControls()
        Me.LeftButton.Enabled = wb.CanGoBack
        Me.RightButton.Enabled = wb.CanGoForward
    End Sub

    Private Sub wb_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles wb.Navigating


    End Sub

    ''' <summary>
    ''' Left and Right walk the browser history; Back and Forward walk the tree in contents order.
    ''' </summary>
    Private Sub RightButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightButton.Click
        wb.GoForward()
    End Sub

    Private Sub LeftButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftButton.Click
        wb.GoBack()
    End Sub

    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        GoBack()
    End Sub

    Private Sub ForwardButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForwardButton.Click
        GoForward()
    End Sub
    ''' <summary>
    ''' Moves to the next node in depth-first order: first child, else next sibling, else the next
    ''' sibling of the nearest ancestor that has one. If the climb reaches the first top-level node
    ''' without finding one, that node is selected.
    ''' </summary>
    Private Sub GoForward()
        Dim n As TreeNode = tvwBox.SelectedNode
        If n Is Nothing Then Exit Sub

        If n.Nodes.Count > 0 Then
            n = n.Nodes(0)
        ElseIf n.Parent Is Nothing Then
            Exit Sub
        Else
            If n Is n.Parent.LastNode Then
                Do
                    n = n.Parent
                    If n.NextNode IsNot Nothing Then
                        n = n.NextNode
                        Exit Do
                    End If

                Loop Until n Is Me.tvwBox.Nodes(0)
            Else
                n = n.NextNode
            End If
        End If
        Me.tvwBox.SelectedNode = n

    End Sub
    ''' <summary>
    ''' Moves to the previous node in depth-first order: the parent of a first child, otherwise the
    ''' deepest last descendant of the previous sibling. From a top-level node, it jumps to the
    ''' deepest last node of the whole tree.
    ''' </summary>
    Private Sub GoBack()
        Dim n As TreeNode = tvwBox.SelectedNode
        If n Is Nothing Then Exit Sub

        If n.Parent Is Nothing Then
            n = Me.tvwBox.Nodes(tvwBox.Nodes.Count - 1)
            While n.Nodes.Count > 0
                n = n.Nodes(n.Nodes.Count - 1)
            End While
        Else
            If n Is n.Parent.FirstNode Then
                n = n.Parent
            Else
                n = n.PrevNode
                While n.Nodes.Count > 0
                    n = n.Nodes(n.Nodes.Count - 1)
                End While
            End If
        End If
        If n IsNot Nothing Then
            Me.tvwBox.SelectedNode = n
        End If


    End Sub

    Private Sub wb_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wb.DocumentCompleted


    End Sub

    Private Sub wb_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles wb.PreviewKeyDown
        KeysDown(e.Control, e.KeyValue)
    End Sub

    ''' <summary>
    ''' Also handles the form's KeyDown, so the arrow keys work from both the form and the tree.
    ''' </summary>
    Private Sub tvwBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwBox.KeyDown, Me.KeyDown
        KeysDown(e.Control, e.KeyValue)

    End Sub
    ''' <summary>
    ''' Ctrl with Left or Right moves through the browser history; plain Left or Right moves through
    ''' the contents tree using GoBack and GoForward.
    ''' </summary>
    Private Sub KeysDown(ByVal Control As Boolean, ByVal KeyValue As Integer)
        If Control Then
            Select Case KeyValue
                Case Keys.Right

                    wb.GoForward()

                Case Keys.Left
                    wb.GoBack()
                Case Keys.Control Or Keys.Control

            End Select
        Else
            Select Case KeyValue
                Case Keys.Right
                    GoForward()
                Case Keys.Left
                    GoBack()
            End Select
        End If

    End Sub
End Class
