' Starts the main window and handles its user-interface language. frmMain_Load runs the module and
' form initialisers in a fixed order. After each step it calls AddElapsedString, which adds a
' timed line to a log built in the shared sb, sw and et fields, and the load writes that log to
' Startup.log at the end. Languages come from GetLanguages and fill the Languages menu. Picking
' one calls ChangeLanguage, which runs the translate routine of each open form and saves the
' choice. The Translates collection built by AddTranslatedControlsCollection is what Translator
' passes to TagTranslator, so it must exist before any translation.
#Region "Imports"

Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Reflection.Assembly
Imports pr = TR2008.My.Resources
Imports System.Windows.Forms.DockStyle

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Controls"

#End Region

#Region "Variables"

#Region "Public variables"

#End Region

#Region "Private variables"

#End Region

#End Region

#Region "Translation"

#Region "Language"

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The builder and stopwatch must exist before the first AddElapsedString call, because
        ' that method reads sb, sw and et.
        sb = New StringBuilder
        sw = Stopwatch.StartNew
        sb.AppendLine("Log of startup Process")
        sb.AppendLine(TimeOfDay & " Started")
        ' et holds the stopwatch reading at the last checkpoint, so each logged figure is the time
        ' of one step, not the total since startup.
        et = sw.Elapsed.TotalMilliseconds

        ' Each Try block stops at its first exception, but the later blocks still run. The message
        ' box appears only when gExec is False.
        Try

            basGlobal.Initialize()        ' basGlobal.vb
            AddElapsedString("basGlobal.Initialize")

            basTranslator.Initialize()      ' Perhaps in basGlobal.Initialize
            AddElapsedString("basTranslator.Initialize")

            basRobotData.Initialize()               ' Moved from Form_Load
            AddElapsedString("basRobotData.Initialize")

            basNodeFinder.Initialize()
            AddElapsedString("basNodeFinder.Initialize")

            FileAssociation()       ' registry.vb
            AddElapsedString("FileAssociation")

            AddTranslatedControlsCollection()       '     frmMain.vb
            AddElapsedString("AddTranslatedControlsCollection")

            PopulateIconDictionary()       ' basXML.vb
            AddElapsedString("PopulateIconDictionary")

        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
        End Try

        ' AddTranslatedControlsCollection runs again here, so Translates exists even if the first
        ' block failed before reaching it. Each call replaces the collection with a new one.
        Try

            AddTranslatedControlsCollection()
            AddElapsedString("AddTranslatedControlsCollection")

            LoadLanguages()
            AddElapsedString("LoadLanguages")

            ' The File menu's item count is stored before the recent-file entries are added, so
            ' those entries start at this index.
            FirstRecentIndex = mnuFile.DropDownItems.Count
            LoadRecent()
            AddElapsedString("LoadRecent")

            LoadVersions()
            AddElapsedString("LoadVersions")

            LoadCustomCursors()
            AddElapsedString("LoadCustomCursors")

        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
        End Try

        ' From here on, calls not wrapped in Try pass any exception out of the Load handler, which
        ' skips the remaining steps, including writing the log.
        AddTranslations()       ' basTranslator.vb
        AddElapsedString("AddTranslations")


        Try
            RestoreMenuSettingsFromRegistry()
            AddElapsedString("RestoreMenuSettingsFromRegistry")
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
        End Try

        Try
            SetTreeViewFont()
            AddElapsedString("SetTreeViewFont")
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
        End Try

        ' The saved language defaults to "English". This runs after Translates is built and the
        ' menu settings are restored, so the restored menus get translated too.
        ChangeLanguage(GetSetting("TR2008", "Options", "Language", "English"))
        AddElapsedString("ChangeLanguage")

        basUSB.Initialize()        ' basUSB.vb
        AddElapsedString("basUSB.Initialize")

        UpdateCommentCheckmark(Nothing)
        AddElapsedString("UpdateCommentCheckmark")

        EnableControls()
        AddElapsedString("EnableControls")

        SetPosition(Me)
        AddElapsedString("SetPosition(Me)")


        Dim FileName As String
        Dim OK As Boolean
        Try
            ' Only the first command-line argument is used. It is opened only if the file exists,
            ' and added to the recent list only when OpenFile returns True.
            If My.Application.CommandLineArgs.Count > 0 Then
                FileName = My.Application.CommandLineArgs(0)
                If fso.FileExists(FileName) Then
                    OK = OpenFile(FileName, Nothing)
                    If OK Then AddToRecent(FileName)
                End If
            End If
            AddElapsedString("CommandLineArgs")

        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
        End Try

        ' The stored string defaults to "1", which CBool converts to True. ToggleText then applies
        ' whatever check state results.
        mnuTextInToolBar.Checked = CBool(GetSetting("TR2008", "Options", "Show Text", "1"))
        ToggleText()
        SetCaption()
        AddElapsedString("SetCaption")


        ' The window is shown before the USB check and the log write, so both happen after the
        ' form is visible.
        Me.Show()
        AddElapsedString("Me.Show")


        CheckUSB(True)
        AddElapsedString("CheckUSB")


        ' The log goes to the application folder. ForWriting with create set to True overwrites
        ' the previous startup log. TristateFalse writes it as ASCII.
        Dim logFile As String = basGlobal.gAppPath & "\" & "Startup.log"

        ' Create or overwrite the file. 
        Dim fs As Scripting.TextStream = fso.OpenTextFile(logFile, Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateFalse)
        ' Add text to the file.
        fs.Write(sb.ToString)
        fs.Close()

    End Sub

    ''' <summary>
    ''' Reads the font settings from the registry and applies one shared Font object to both tree
    ''' views and the text box.
    ''' </summary>
    Private Sub SetTreeViewFont()

        Dim fontName As String = GetSetting("TR2008", "Font", "Name", "Courier New")
        Dim dSize As String
        dSize = GetSetting("TR2008", "Font", "Size", "10")
        ' Val reads only a dot as the decimal point. For example, a stored "10,5" becomes "10.5",
        ' giving 10.5 instead of stopping at the comma and giving 10.
        dSize = Replace(dSize, ",", ".")
        Dim fontSize As Single = CSng(Val(dSize))

        Dim fontbase = FontStyle.Regular
        ' The style is stored as the integer value of the FontStyle flags. For example, "3" gives
        ' Bold plus Italic, and the default "0" gives Regular.
        Dim textStyle = CType(GetSetting("TR2008", "Font", "Style", "0"), FontStyle)
        Dim f As Font = New Font(fontName, fontSize, textStyle)

        tvwBox.Font = f
        tvwImp.Font = f
        txtBox.Font = f

    End Sub

    ''' <summary>
    ''' Each menu item is passed with its own Boolean. Automatic comment, no-modification comment,
    ''' ask-to-remove and line numbers get False; the others get True.
    ''' </summary>
    Private Sub RestoreMenuSettingsFromRegistry()
        RestoreMenuSetting(mnuMarkAndEpandModifiedNodes, True)
        RestoreMenuSetting(mnuAskForConfirmation, True)
        RestoreMenuSetting(mnuShowMenuBar, True)
        RestoreMenuSetting(mnuShowToolBar, True)
        RestoreMenuSetting(mnuAutomaticComment, False)
        RestoreMenuSetting(mnuAskForConfirmationComment, True)
        RestoreMenuSetting(mnuNoModificationComment, False)
        RestoreMenuSetting(mnuAskToRemoveInstructions, False)
        RestoreMenuSetting(mnuShowLineNumbers, False)
    End Sub


    ''' <summary>
    ''' With no document open, the caption shows the version string. Otherwise it shows the current
    ''' path. When the import label is visible, it appends the import tree's Tag, which must then be
    ''' non-null. The mode suffix is added in both cases.
    ''' </summary>
    Private Sub SetCaption()

        If gDoc Is Nothing Then
            Text = GetVersionString(False, False, True)
        Else
            Text = CurrentPath()
            If lblImpPath.Visible Then
                Text &= " - " & tvwImp.Tag.ToString
                lblMachPath.Text = CurrentPath()

            End If
        End If
        If gDralaliaMode Then Text &= " (Dralalia mode)"

    End Sub

    ''' <summary>
    ''' Checks the USB device each time the timer fires, and turns the timer off for good if one
    ''' check is slow.
    ''' </summary>
    Private Sub tmrUSBdevice_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUSBdevice.Tick

        ' Prevent checking USB if a transfer is ongoing; e.g. if connection is terminated.
        ' Will cause problems
        If TransMissionOngoing Then Exit Sub

        Dim d As DateTime = Now
        CheckUSB(True)
        ' Seconds is the whole-seconds part of the TimeSpan. A check taking 0.8 s gives 0 and
        ' keeps the timer running, while 1.2 s gives 1, which is above 0.5, and disables it.
        If (Now - d).Seconds > 0.5 Then     ' If problem, disabling automatic checking
            tmrUSBdevice.Enabled = False
            MsgBox("Automatic checking of USBdevice disabled", MsgBoxStyle.Information)
        End If

    End Sub

    ''' <summary>
    ''' Logs the time since the previous checkpoint, then moves the checkpoint. For example, with et
    ''' at 120 and an elapsed time of 155.4, the line ends with "= 35 ms" and et becomes 155.4.
    ''' </summary>
    Private Sub AddElapsedString(ByVal item As String)
        sb.AppendLine(TimeOfDay.ToString("HH:mm:ss") & " " & item & " = " & Math.Round(sw.Elapsed.TotalMilliseconds - et) & " ms")
        Me.et = sw.Elapsed.TotalMilliseconds
    End Sub

    ''' <summary>
    ''' Loads four cursors from embedded .ico resources named with the assembly name, a dot and the
    ''' cursor name, such as "&lt;assembly&gt;.MoveBefore.ico". They are stored in CustomCursors
    ''' under the bare cursor name.
    ''' </summary>
    Private Sub LoadCustomCursors()
        Dim AssemblyName As String
        Dim s As Stream
        Dim CursorName As String
        Try
            AssemblyName = GetExecutingAssembly().GetName().Name.ToString
            For Each CursorName In Split("MoveAsChild CopyAsChild MoveBefore CopyBefore", " ")
                s = GetExecutingAssembly().GetManifestResourceStream(AssemblyName & "." & CursorName & ".ico")
                ' Any failure ends the loop without a message. Cursors added before the failure
                ' stay in CustomCursors, and the rest are missing.
                CustomCursors.Add(CursorName, New System.Windows.Forms.Cursor(s))
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The dropdown is cleared first, so calling this again rebuilds the menu rather than adding
    ''' the items twice.
    ''' </summary>
    Private Sub LoadLanguages()
        mnuLanguages.DropDownItems.Clear()
        Dim Language As String
        Dim Languages As Collection
        Dim mnuItem As ToolStripMenuItem = Nothing
        Languages = New Collection : For Each l As String In GetLanguages() : Languages.Add(l) : Next
        Language = ""
        For i As Integer = 1 To Languages.Count
            Language = CStr(Languages(i))
            ' The icon is looked up in imgBox by the language name. If no image has that key, the
            ' item gets no image.
            mnuItem = New ToolStripMenuItem(Language, imgBox.Images(Language))
            AddHandler mnuItem.Click, AddressOf Language_Click
            mnuLanguages.DropDownItems.Add(mnuItem)
        Next
    End Sub

    ''' <summary>
    ''' Only the clicked item stays checked. A ToolStripMenuItem's ToString returns its Text, which
    ''' is the language name used when the item was created.
    ''' </summary>
    Private Sub Language_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For Each mnuItem As ToolStripMenuItem In mnuLanguages.DropDownItems
            mnuItem.Checked = False
        Next
        CType(sender, ToolStripMenuItem).Checked = True
        ChangeLanguage(sender.ToString)
    End Sub

    Private Sub ChangeLanguage(ByVal Language As String)
        ' CurrentLanguage is set before any translate routine runs, so each of them reads the new
        ' language. Only forms currently open are retranslated.
        CurrentLanguage = Language
        For Each frm As Form In My.Application.OpenForms
            Select Case frm.Name
                Case "frmFind"
                    My.Forms.frmFind.Translator()
                Case "frmMain"
                    Translator()
                    RetranslateNodes()
                Case "frmAbout"
                    My.Forms.frmAbout.Translator()
                Case "frmHelp"
                    My.Forms.frmHelp.Translator()
                Case "frmEdit"
                    My.Forms.frmEdit.Translator()
                Case "frmPassword"
                    My.Forms.frmPassword.Translator()
                Case "frmHistory"
                    My.Forms.frmHistory.Translate()
                Case "frmFlags"
                    My.Forms.frmFlags.Translate()
            End Select
        Next
        ' The choice is saved only after all open forms are translated. frmMain_Load reads this
        ' same key at the next startup.
        SaveSetting("TR2008", "Options", "Language", Language)
    End Sub

    Private Sub RetranslateNodes()
        If gDoc Is Nothing Then Exit Sub
    End Sub

    ''' <summary>
    ''' TagTranslator must run first, so the menu texts are already translated when they are copied
    ''' into the toolbar tooltips.
    ''' </summary>
    Private Sub Translator()
        TagTranslator(Translates)
        ' Each toolbar button's tooltip is its menu item's translated text plus that item's
        ' shortcut display string, so a changed shortcut shows up here automatically.
        cmdNew.ToolTipText = mnuNew.Text & " " & mnuNew.ShortcutKeyDisplayString
        cmdClose.ToolTipText = mnuClose.Text & " " & mnuClose.ShortcutKeyDisplayString
        cmdOpen.ToolTipText = mnuOpen.Text & " " & mnuOpen.ShortcutKeyDisplayString
        cmdSave.ToolTipText = mnuSave.Text & " " & mnuSave.ShortcutKeyDisplayString
        cmdProgramListing.ToolTipText = mnuProgramListing.Text & " " & mnuProgramListing.ShortcutKeyDisplayString
        cmdUndo.ToolTipText = mnuUndo.Text & " " & mnuUndo.ShortcutKeyDisplayString
        cmdHistory.ToolTipText = mnuHistory.Text & " " & mnuHistory.ShortcutKeyDisplayString
        cmdRedo.ToolTipText = mnuRedo.Text & " " & mnuRedo.ShortcutKeyDisplayString
        cmdLock.ToolTipText = mnuLock.Text & " " & mnuLock.ShortcutKeyDisplayString
        cmdNewRev.ToolTipText = mnuNewRev.Text & " " & mnuNewRev.ShortcutKeyDisplayString
        cmdToggle.ToolTipText = mnuToggle.Text & " " & mnuToggle.ShortcutKeyDisplayString
        Dim Status As String = "OFF"
        ' The ON/OFF text reflects FoundUSBdevice at the time of this call. Nothing here refreshes
        ' it when the device state changes later.
        If FoundUSBdevice Then Status = "ON"
        cmdUSBstatus.ToolTipText = mnuCheckUSB.Text & " " & Status
        cmdPRG_PC.ToolTipText = mnuProgrammerPC.Text & " " & mnuProgrammerPC.ShortcutKeyDisplayString
        cmdPC_PRG.ToolTipText = mnuPCProgrammer.Text & " " & mnuPCProgrammer.ShortcutKeyDisplayString
        cmdFind.ToolTipText = mnuFindReplace.Text & " " & mnuFindReplace.ShortcutKeyDisplayString
        cmdPrg66.ToolTipText = mnuListPrg66.Text & " " & mnuListPrg66.ShortcutKeyDisplayString
        cmdIOs.ToolTipText = mnuListIOs.Text & " " & mnuListIOs.ShortcutKeyDisplayString
        cmdImport.ToolTipText = mnuImportFile.Text & " " & mnuImportFile.ShortcutKeyDisplayString
        cmdCompare.ToolTipText = mnuCompare.Text & " " & mnuCompare.ShortcutKeyDisplayString
        cmdQuickHelp.ToolTipText = mnuQuickHelp.Text & " " & mnuQuickHelp.ShortcutKeyDisplayString
        ' The arrow-key names go through gTR, so the shortcut text follows the current language,
        ' unlike the fixed "Alt+" prefix.
        BackButton.ToolTipText = BackMenu.Text & " Alt+" & gTR("Left Arrow")
        ForwardButton.ToolTipText = ForwardMenu.Text & " Alt+" & gTR("Right Arrow")
    End Sub

    ''' <summary>
    ''' Builds a new Translates collection on every call, holding the controls whose text
    ''' TagTranslator replaces. PopulateTag is given the finished list once, after all the items are
    ''' added.
    ''' </summary>
    Private Sub AddTranslatedControlsCollection()
        Translates = New Collection
        Translates.Add(mnuNew)
        Translates.Add(mnuImportMachine)
        Translates.Add(mnuFile)
        Translates.Add(mnuOpen)
        Translates.Add(mnuSave)
        Translates.Add(mnuProgramListing)
        Translates.Add(mnuSaveAs)
        Translates.Add(mnuClose)
        Translates.Add(mnuExit)
        Translates.Add(mnuRemoveLatestRevision)
        Translates.Add(mnuLock)
        Translates.Add(mnuNewRev)
        Translates.Add(mnuLanguages)
        Translates.Add(mnuUndoRedo)
        Translates.Add(mnuUndo)
        Translates.Add(mnuRedo)
        Translates.Add(mnuTools)
        Translates.Add(mnuFindReplace)
        Translates.Add(mnuConfigurationOfFlags)
        Translates.Add(mnuFlagsSummary)
        Translates.Add(mnuGeneralInfo)
        Translates.Add(mnuSummaryOfDescriptions)
        Translates.Add(mnuExpandNotes)
        Translates.Add(mnuExpandReminders)
        Translates.Add(mnuCheckProgram)
        Translates.Add(mnuCollapseTree)
        Translates.Add(mnuRemoveNotes)
        Translates.Add(mnuNote)
        Translates.Add(mnuNotes)
        Translates.Add(mnuReminder)
        Translates.Add(mnuRemoveReminders)
        Translates.Add(mnuListLiftOutSpeeds)
        Translates.Add(mnuCommentModification)
        Translates.Add(mnuAutomaticComment)
        Translates.Add(mnuAskForConfirmationComment)
        Translates.Add(mnuNoModificationComment)
        Translates.Add(mnuModifiedNodes)
        Translates.Add(mnuNotesAndReminders)
        Translates.Add(cmdStop)
        Translates.Add(mnuShowCommented)
        Translates.Add(cmdView)
        Translates.Add(mnuTextInToolBar)
        Translates.Add(mnuShowMenuBar)
        Translates.Add(mnuShowToolBar)
        Translates.Add(mnuTextInToolBar)
        Translates.Add(ToolStripLabel1)
        Translates.Add(ToolStripLabel2)
        Translates.Add(ToolStripLabel3)
        Translates.Add(ToolStripLabel4)
        Translates.Add(ToolStripLabel5)
        Translates.Add(ToolStripLabel6)
        Translates.Add(BackMenu)
        Translates.Add(ForwardMenu)
        Translates.Add(NavigationMenu)
        Translates.Add(ClearNavHistoryMenu)
        Translates.Add(BackButton)
        Translates.Add(ForwardButton)
        Translates.Add(NavigateLabel)
        Translates.Add(mnuTransfer)
        Translates.Add(mnuPCProgrammer)
        Translates.Add(mnuCheckUSB)
        Translates.Add(mnuProgrammerPC)
        Translates.Add(mnuToggle)
        Translates.Add(mnuFontTool)
        Translates.Add(mnuAskToRemoveInstructions)
        Translates.Add(mnuOptions)
        Translates.Add(mnuAskForConfirmation)
        Translates.Add(mnuMarkAndEpandModifiedNodes)
        Translates.Add(mnuShowILAs)
        Translates.Add(mnuShowLineNumbers)
        Translates.Add(mnuImport)
        Translates.Add(mnuImportFile)
        Translates.Add(mnuCompare)
        Translates.Add(mnuVersions)
        Translates.Add(mnuComments)
        Translates.Add(mnuUpdateAllComments)
        Translates.Add(mnuRemoveAllComments)
        Translates.Add(FindReplaceCommentsMenu)
        Translates.Add(mnuHelp)
        Translates.Add(mnuQuickHelp)
        Translates.Add(mnuAbout)
        Translates.Add(mnuShortcuts)
        Translates.Add(mnuParameterInMessage)
        Translates.Add(mnuUseMoveInstructions)
        PopulateTag(Translates)
    End Sub

#End Region

#End Region

End Class
