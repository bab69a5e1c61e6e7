' Prepares the main logger form at load time, handles its shutdown, and opens project files.
' frmMain_Load runs the module initializers behind a splash screen, gathers the controls to
' translate, restores the recent list and window position, then opens the command-line file or the
' most recent one before enabling controls. OpenFile is the single path for loading a project: it
' closes the current file, opens the database and XML, then rebuilds the tree, log list, graphics
' and per-project side files. Closing runs FormClosing first (save position, backup, log, close
' file, possibly cancel) and then FormClosed, which releases the port and database and ends the
' process.
Imports System.IO
Imports System.linq

Partial Public Class frmLogger
    Inherits System.Windows.Forms.Form


#Region "Initialization, events and settings"

    Private Sub Initializers()
        ' On Error Resume Next lets each later initializer run even if an earlier one raises, so
        ' the splash is always closed at the end.
        On Error Resume Next
        frmSplash.Show()
        basGlobal.Initialize()
        basSound.Initialize()
        basPDF.Initialize()
        basTranslator.Initialize()
        CheckPassword()
        basEnums.Initialize()
        basLogSettings.Initialize()

        ' Docs
        mnuContents.Visible = Not gExec
        cmdHelp.Visible = mnuContents.Visible
        ' Help folders and images are prepared only outside gExec mode, matching the help menu and
        ' button that are hidden in that mode.
        If gExec = False Then
            CreateHelpFoldersAndCopyImages()
        End If

        frmSplash.Close()
    End Sub

    ''' <summary>
    ''' Double buffering is switched on through reflection because the property is not public on
    ''' these list views; the Instance and NonPublic flags are needed to find it.
    ''' </summary>
    Private Sub AvoidFlickering()
        ' You can also directly call the Property DoubleBuffered instead of SetValue, but you lose the ability
        ' to call it on tabpages for instance
        Me.lstBox.[GetType]().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(lstBox, True, Nothing)
        Me.lstLog.[GetType]().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(lstLog, True, Nothing)
        Me.lstBaskets.[GetType]().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(lstBaskets, True, Nothing)

    End Sub

    Private Sub PrepareLanguages()
        Dim ToolStrips As List(Of ToolStrip)
        Dim Menus As List(Of MenuStrip)
        Dim MenuDropDownButtons As List(Of ToolStripDropDownButton)
        Dim ContextMenus As List(Of ContextMenuStrip)

        On Error Resume Next
        ToolStrips = New List(Of ToolStrip)
        ToolStrips.Add(Me.ToolStripMain)
        ToolStrips.Add(Me.ToolStripTree)
        ToolStrips.Add(Me.ToolStripListBox)
        Menus = New List(Of MenuStrip)
        Menus.Add(Me.mnuStrip)
        MenuDropDownButtons = New List(Of ToolStripDropDownButton)
        MenuDropDownButtons.Add(mnuAfterItems)
        ContextMenus = New List(Of ContextMenuStrip)
        ContextMenus.Add(mnuPopup)


        ' The collection returned from the strips and menus is extended with three labels, which
        ' PopulateTranslationTags does not receive.
        cc = basNonStrict.PopulateTranslationTags(Me, ToolStrips, Menus, MenuDropDownButtons, ContextMenus)

        cc.Add(lblOperator)
        cc.Add(LatestCodeLabel)
        cc.Add(LatestBarcodeLabel)

        'this basTranslator sub populates basTranslator.Languages
        LoadLanguages()
        ' this module loads the translator table with the active language 
        ChangeLanguage(GetSetting("Dralalia Logger 2008", "Options", "Language", "English"))
    End Sub

    Private Sub OpenFile_LatestOrCommandArgument()
        'Opens the argument file or the file of the gracefully closed instance of the logger
        Dim Path As String

        Path = ""
        ' A command-line path is used only if the file exists; otherwise the latest recent file is
        ' tried instead.
        If My.Application.CommandLineArgs.Count > 0 Then
            Path = My.Application.CommandLineArgs(0)
            If Not fso.FileExists(Path) Then
                Path = ""
            End If
        End If
        If Path.Length = 0 Then
            Path = LatestRecent()
        End If

        If Path.Length > 0 Then
            If fso.FileExists(Path) Then
                ' Only files with a cmgx extension, compared in lower case, are opened, and the
                ' path is added to the recent list only when OpenFile reports success.
                If LCase(fso.GetExtensionName(Path)) = "cmgx" Then
                    If OpenFile(Path) Then
                        AddToRecent(Path)
                    End If
                End If
            End If
        End If
    End Sub

    Friend Function LatestRecent() As String
        If Recent.Count > 0 Then
            ' Mid from position 3 drops the first two characters of the menu text, so a text such
            ' as "1 C:\a.cmgx" gives "C:\a.cmgx" after Trim.
            LatestRecent = Mid(Recent(0).Text, 3).Trim
            ' The help project is never reopened automatically; the second recent entry is used
            ' instead, or nothing when there is none.
            If fso.GetFileName(LatestRecent).ToLower = "help.cmgx" Then
                If Recent.Count > 1 Then
                    LatestRecent = Mid(Recent(1).Text, 3).Trim
                Else
                    LatestRecent = ""
                End If
            End If
        Else
            ' With no recent files the example installation in the application folder is offered.
            LatestRecent = gAppPath & "\Installations\Example.cmgx"
        End If
        ' Whatever was chosen, including the example installation, is blanked when the file is
        ' missing, so callers get either an existing path or an empty string.
        If Not fso.FileExists(LatestRecent) Then
            LatestRecent = ""
        End If
    End Function

    Private Sub ShowHideControls()
        mnuEnableLicence.Enabled = Not gLicence
        cmdSMS.Visible = Not gExec
        SMSmenu.Visible = Not gExec

        ' Both settings default to "1", so the toolbar and the text are shown when nothing has
        ' been stored yet.
        Me.mnuToolbar.Checked = CBool(GetSetting("Dralalia Logger 2008", "Options", "Toolbar-frmLogger", "1"))
        Me.ToolStripMain.Visible = Me.mnuToolbar.Checked
        Me.mnuToggleText.Checked = CBool(GetSetting("Dralalia Logger 2008", "Options", "Show Text", "1"))
        Me.ToggleText()

        'Simulator
        SimulationMenu.Visible = fso.FileExists(gAppPath & "\Simulation.txt")
        Me.SimButton.Visible = Me.SimulationMenu.Visible
        Me.SimSep.Visible = Me.SimulationMenu.Visible
        Me.SimLabel.Visible = Me.SimulationMenu.Visible

        'Document management
        cmdBarcodes.Visible = False
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initializers()
        PrepareLanguages()
        AvoidFlickering()

        ' Taken before LoadRecent adds its entries, so this is the index of the first recent item
        ' in the File menu; GetFileToOpen reads the item at this index.
        Me.FirstRecentIndex = Me.mnuFile.DropDownItems.Count

        LoadRecent()
        SetClearList()

        CheckUSB(True)

        basGlobal.SetPosition(Me)

        ' The form is shown before the file is opened so that the progress bar and tree are
        ' visible while loading.
        Show()

        OpenFile_LatestOrCommandArgument()
        SetCaption()

        CheckLicence("")
        EnableControls()
        ShowHideControls()

        ' Loaded is set only after the startup file has been opened, so OpenFile skips the
        ' supervisor check for that first open.
        Me.Loaded = True

        Me.lstBaskets.Columns(0).TextAlign = HorizontalAlignment.Center

        lstBaskets.HeaderStyle = ColumnHeaderStyle.None

        basSMSobject.InitializeSMSobject()

        ' Silent basket printouts are on only when the ini setting equals 1.
        gPrintout = (GetInixSetting("Basket Printouts", "Start Basket Printouts Silently") = 1)
    End Sub
#End Region

#Region "Exit"
    Private Sub frmMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            ' Escape closes the form through the normal path, so FormClosing can still cancel the
            ' close.
            Case ChrW(Keys.Escape) '0x1B
                Me.Close()
                e.Handled = True
        End Select
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        frmAbout.ShowDialog()
    End Sub

    Private Sub frmLogger_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The columns of lstBox are resized only while a transmission or simulation is running.
        If TransMissionOngoing Or SimulationOnGoing Then
            ResizeListBox()
        End If
    End Sub

    Private Sub ResizeListBox()
        Dim w As Integer

        With Me.lstBox
            If .Columns.Count < 4 Then Exit Sub
            ' The width is split into 13 units and 11 are used (2+4+4+1); with a client width of
            ' 650, w is 50 and the columns get 100, 200, 200 and 50.
            w = .ClientSize.Width \ 13
            .Columns(0).Width = 2 * w
            .Columns(1).Width = 4 * w
            .Columns(2).Width = 4 * w
            .Columns(3).Width = w
        End With
    End Sub

    Private Sub SetCaption()
        If gDoc Is Nothing Then
            Me.Text = GetVersionString(False, False, True)
        Else
            Me.Text = CurrentPath()
        End If
    End Sub

    Friend Sub LoadListBox()
        Dim lstItem As ListViewItem
        Dim w As Integer
        Dim s As String
        Dim NodeText As String
        Dim k As String
        Dim n As TreeNode
        Dim ni As clsNodeInfo

        ' The list is rebuilt from scratch each time: columns use the untranslated name as key and
        ' the translated text as header, sized 1, 2 and 1 quarters of the width.
        With Me.lstLog
            .BeginUpdate()
            .Columns.Clear()
            .Items.Clear()
            w = .ClientSize.Width \ 4

            s = ""

            s = "Position"
            .Columns.Add(s, gTR(s), w)

            s = "Basket"
            .Columns.Add(s, gTR(s), 2 * w)

            s = "Diff Take"
            .Columns.Add(s, gTR(s), w)

            ' Fill positions in Log Listbox
            For Each PosId As String In NodesByPosID.Keys
                ' Each row is linked both ways to its tree node: the node info keeps the row in
                ' ListItem and the row keeps the node in Tag.
                n = NodesByPosID(PosId)
                ni = DirectCast(n.Tag, clsNodeInfo)
                NodeText = ni.Text
                ' When producing help, the node text is replaced by the translated position type,
                ' keeping a leading two-digit number; "07 Press" becomes "07 " followed by the
                ' translated type.
                If ProducingHelp Then
                    k = Mid(NodeText, 1, 2)
                    If IsNumeric(k) Then
                        NodeText = k & " " & gTR(ni.PositionType)
                    Else
                        NodeText = gTR(ni.PositionType)
                    End If
                End If
                lstItem = .Items.Add(NodeText)

                ' Basket and Diff Take cells are created empty here so both columns exist on every
                ' row.
                lstItem.SubItems.Add("") 'Basket
                lstItem.SubItems.Add("")  'Diff

                lstItem.ImageKey = n.ImageKey
                ni.ListItem = lstItem
                lstItem.Tag = n
            Next

            .FullRowSelect = True
            .HideSelection = False

            .EndUpdate()
        End With
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'No need to save current path here. We do that when opening and closing files
        'Just prepare the .ini file
        CloseSerialPort()

        ' The closing time is stored in the settings before the event is logged and the database
        ' is closed.
        SaveSetting("Dralalia Logger 2008", "Application", "Closed", gNow.ToShortDateString & " " & gNow.ToLongTimeString)
        LogEvent("Application closing")

        If Not gLDB Is Nothing Then gLDB.Close()
        If gExec Then
            ' In gExec mode the fisamode.txt marker in the application folder is deleted, and any
            ' error doing so is ignored.
            Dim f As String = gAppPath & "\fisamode.txt"
            Try
                fso.DeleteFile(f, True)
            Catch ex As Exception
            End Try
        End If

        End
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The position is saved first, even when the close is cancelled below.
        SavePosition(Me)

        ' During a simulation in gExec mode the close is refused and a message is shown instead.
        If SimulationOnGoing AndAlso gExec Then
            e.Cancel = True
            CloseSimulatorMessage()
            Exit Sub
        End If
        SaveBackupDatabase()

        SaveLog(True)

        ' The close is cancelled when CloseFile refuses, leaving the form open after the backup
        ' and log have already been saved.
        e.Cancel = Not CloseFile(True)

    End Sub
#End Region

#Region "File handling"

    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click, mnuOpen.Click
        GetAndOpenFile()
    End Sub

    Private Sub GetAndOpenFile()
        Dim p As String

        p = GetFileToOpen()
        ' An empty path means the dialog was cancelled.
        If p.Length > 0 Then
            If fso.FileExists(p) Then
                If OpenFile(p) Then
                    AddToRecent(p)
                End If
            End If
        End If
    End Sub

    Private Function GetFileToOpen() As String
        GetFileToOpen = ""
        With Me.OpenFileDialog1
            .Filter = gTR("Dralalia Project files") & " (*.cmgx)|*.cmgx|" & gTR("All files") & " (*.*)|*.*"
            Try
                ' The first recent entry is offered as the default file; when no item exists at
                ' that index the indexer throws and the dialog starts in the Installations folder.
                .FileName = Mid(Me.mnuFile.DropDownItems(Me.FirstRecentIndex).Text, 3).Trim
            Catch ex As Exception
                .FileName = ""
                .InitialDirectory = gAppPath & "\Installations"
            End Try

            .Title = fso.GetParentFolderName(CurrentPath())
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                GetFileToOpen = .FileName
            End If
        End With
    End Function

    Public Function OpenFile(ByVal Path As String) As Boolean
        Dim rs As Microsoft.VisualBasic.Collection
        Dim p As String
        Dim d As Date
        Dim Graphics As Boolean

        OpenFile = False

        ' The supervisor check applies only once the form has loaded, and gDralaliaMode lets the
        ' open continue without it.
        If Loaded Then
            If Not EnsureSupervisor(False) Then
                If Not gDralaliaMode Then
                    MsgBox("Supervisor ")
                    Exit Function
                End If
            End If
        End If

        ' A current file that refuses to close stops the open, and False is returned without
        ' changing anything.
        If Not CloseFile(False) Then Exit Function

        ' The XML and everything after it are read only when the database opens.
        If OpenDatabase(Path, "") Then
            ToggleStrips(False)
            d = gNow()
            StatusProgress.Visible = True
            StatusProgress.Value = 0
            ' BeginUpdate and EndUpdate keep the tree from redrawing for every node added while
            ' OpenXML runs.
            tvwBox.BeginUpdate()
            Graphics = OpenXML(Path)
            tvwBox.EndUpdate()
            StatusProgress.Visible = False

            Dim fBarCodes As Boolean = False
            ' OpenFile returns True only when OpenXML succeeded, but the steps below still run in
            ' either case.
            If Graphics Then
                IniDoc = Nothing
                SetIniProperties()
                OpenFile = True
                If GetInixSetting("Barcode", "Label Associations") = 1 Then
                    If Not ProducingHelp Then CheckBarcodeAssociations()
                End If
            End If

            ReadRobotMessagesAndCells()
            ' Cells must be defined by the user when AssignCellsToPositions cannot assign them.
            Me.userMustDefineCells = Not AssignCellsToPositions()


            ToggleStrips(True)
            SetCaption()
            EnableControls()
            If basSerial_BCR_41245.Initialize() Then
                BarCodesForm = New frmBarcodes
                ' The barcode form is shown with this form as owner and then hidden at once, so it
                ' exists, owned, before it is needed.
                BarCodesForm.Show(Me)
                BarCodesForm.Hide()
            End If
            Cursor.Current = Cursors.Default

            Me.txtBox.ReadOnly = True

            If Me.tvwBox.Nodes.Count > 0 Then Me.tvwBox.Nodes(0).Expand()

            LoadListBox()

            PopulateObjectsTable()
            ShowGraphics(Me)

            ' The exclusion list is reset on every open and filled from the optional file next to
            ' the project.
            excludeInstruments = New List(Of UInt16)
            excludeAll = False
            p = fso.GetParentFolderName(CurrentPath()) & "\NotSubscribedInstruments.xml"
            If IO.File.Exists(p) Then
                Dim doc As XDocument
                doc = XDocument.Load(p)
                If doc.Root.Name.LocalName = "NotSubscribedInstruments" Then
                    If Not IsNothing(doc.Root.@LB) Then
                        'go through the file and get u16 instrument types to exclude
                        Dim u As UInt16
                        Dim s As String, v As String = ""
                        Dim w() As String

                        s = doc.Root.@LB
                        If s = "all" Then
                            excludeAll = True
                        Else
                            ' Split with no delimiter splits on spaces, so "3 17  x" gives "3",
                            ' "17", "" and "x"; the empty part is skipped and Val turns "x" into
                            ' 0.
                            w = Split(s)
                            For Each v In w
                                v = v.Trim
                                If v.Length > 0 Then
                                    u = Val(v)
                                    excludeInstruments.Add(u)
                                End If
                            Next
                        End If
                    End If

                End If
            End If

            p = IO.Path.GetDirectoryName(CurrentPath()) & "\FlagsToConfirmMessage.xml"
            ' The flags file is created only when missing, never overwritten, with one Robot
            ' element per Robot in the project XML, numbered by its bus address and with Flag "0".
            If Not IO.File.Exists(p) Then
                Dim docFlags As New XDocument
                Dim rootFlags As XElement
                Dim roboElement As XElement
                Dim doc As XDocument
                Dim roboNode As XElement

                docFlags.Add(New XComment("Whenver a robot receives a message with parameter, it will send the corresponding flag ON." & vbLf & _
                    "    If the Flag attribute = ""0"", the flag will not be sent."))


                rootFlags = New XElement("Flags")
                docFlags.Add(rootFlags)
                doc = XDocument.Load(CurrentPath())

                For Each roboNode In doc.Descendants("Robot")
                    roboElement = <Robot Number=<%= roboNode.@DralaliaBusAddress %> Flag="0"/>
                    rootFlags.Add(roboElement)
                Next

                docFlags.Save(p)
            End If
        Else
            ' When the database cannot be opened, gExec mode shows a message with the path.
            If gExec Then
                MsgBox("Could not open database" & vbNewLine & Path, MsgBoxStyle.Exclamation)
            Else
                Stop
            End If
        End If

        rs = Nothing

        ' The cursor and text box are reset on both the success and the database-failure paths.
        Cursor.Current = Cursors.Default
        Me.txtBox.Text = ""

    End Function


#End Region

End Class
