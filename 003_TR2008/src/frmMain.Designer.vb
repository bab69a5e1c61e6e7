Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.cmdStop = New System.Windows.Forms.Button
        Me.tvwBox = New System.Windows.Forms.TreeView
        Me.imgBox = New System.Windows.Forms.ImageList(Me.components)
        Me.lblMachPath = New System.Windows.Forms.Label
        Me.tvwImp = New System.Windows.Forms.TreeView
        Me.txtBox = New System.Windows.Forms.RichTextBox
        Me.lblImpPath = New System.Windows.Forms.Label
        Me.StatusBar = New System.Windows.Forms.StatusStrip
        Me.StatusDate = New System.Windows.Forms.ToolStripStatusLabel
        Me.cmdView = New System.Windows.Forms.ToolStripSplitButton
        Me.mnuShowToolBar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuShowMenuBar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTextInToolBar = New System.Windows.Forms.ToolStripMenuItem
        Me.lblNodeInClipboard = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusProgress = New System.Windows.Forms.ToolStripProgressBar
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblCommessa = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblMeridian = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblClient = New System.Windows.Forms.ToolStripStatusLabel
        Me.mnuToolbar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAskForConfirmation = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCommentModification = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAutomaticComment = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAskForConfirmationComment = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNoModificationComment = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuBar = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportMachine = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuProgramListing = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuLock = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNewRev = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemoveLatestRevision = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuClose = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuLanguages = New System.Windows.Forms.ToolStripMenuItem
        Me.NavigationMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.BackMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ForwardMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ClearNavHistoryMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUndoRedo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUndo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRedo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHistory = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFontTool = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuMarkAndEpandModifiedNodes = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAskToRemoveInstructions = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuShowILAs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuShowLineNumbers = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTransfer = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCheckUSB = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuPCProgrammer = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuProgrammerPC = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuToggle = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCompare = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCheckProgram = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListPrg66 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuConfigurationOfFlags = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListIOs = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFlagsSummary = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGeneralInfo = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSummaryOfDescriptions = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFindReplace = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuModifiedNodes = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuNotes = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNote = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExpandNotes = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemoveNotes = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuReminders = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuReminder = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExpandReminders = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemoveReminders = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCollapseTree = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuListLiftOutSpeeds = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNotesAndReminders = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuShowCommented = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuVersions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuComments = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUpdateAllComments = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemoveAllComments = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripSeparator
        Me.FindReplaceCommentsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuQuickHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuShortcuts = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuParameterInMessage = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUseMoveInstructions = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.famfam = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBar = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.cmdNew = New System.Windows.Forms.ToolStripButton
        Me.cmdOpen = New System.Windows.Forms.ToolStripButton
        Me.cmdClose = New System.Windows.Forms.ToolStripButton
        Me.cmdSave = New System.Windows.Forms.ToolStripButton
        Me.cmdProgramListing = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.NavigateLabel = New System.Windows.Forms.ToolStripLabel
        Me.BackButton = New System.Windows.Forms.ToolStripButton
        Me.ForwardButton = New System.Windows.Forms.ToolStripButton
        Me.sepUndoRedo = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel6 = New System.Windows.Forms.ToolStripLabel
        Me.cmdLock = New System.Windows.Forms.ToolStripButton
        Me.cmdNewRev = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.cmdUndo = New System.Windows.Forms.ToolStripButton
        Me.cmdHistory = New System.Windows.Forms.ToolStripButton
        Me.cmdRedo = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel
        Me.cmdUSBstatus = New System.Windows.Forms.ToolStripButton
        Me.cmdPC_PRG = New System.Windows.Forms.ToolStripButton
        Me.cmdPRG_PC = New System.Windows.Forms.ToolStripButton
        Me.cmdToggle = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel
        Me.cmdImport = New System.Windows.Forms.ToolStripButton
        Me.cmdCompare = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel
        Me.cmdFind = New System.Windows.Forms.ToolStripButton
        Me.cmdPrg66 = New System.Windows.Forms.ToolStripButton
        Me.cmdFlagsSummary = New System.Windows.Forms.ToolStripButton
        Me.cmdIOs = New System.Windows.Forms.ToolStripButton
        Me.cmdQuickHelp = New System.Windows.Forms.ToolStripButton
        Me.tmrUSBdevice = New System.Windows.Forms.Timer(Me.components)
        Me.bgdWorker = New System.ComponentModel.BackgroundWorker
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.img32Box = New System.Windows.Forms.ImageList(Me.components)
        Me.FontDlg = New System.Windows.Forms.FontDialog
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        Me.MenuBar.SuspendLayout()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 104)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdStop)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvwBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMachPath)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tvwImp)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtBox)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblImpPath)
        Me.SplitContainer1.Size = New System.Drawing.Size(1135, 484)
        Me.SplitContainer1.SplitterDistance = 526
        Me.SplitContainer1.TabIndex = 4
        Me.SplitContainer1.TabStop = False
        '
        'cmdStop
        '
        Me.cmdStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStop.BackColor = System.Drawing.Color.Red
        Me.cmdStop.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStop.ForeColor = System.Drawing.Color.Black
        Me.cmdStop.Location = New System.Drawing.Point(224, 388)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(290, 78)
        Me.cmdStop.TabIndex = 8
        Me.cmdStop.Text = "Stop Transfer"
        Me.cmdStop.UseVisualStyleBackColor = False
        Me.cmdStop.Visible = False
        '
        'tvwBox
        '
        Me.tvwBox.AllowDrop = True
        Me.tvwBox.BackColor = System.Drawing.Color.White
        Me.tvwBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwBox.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwBox.FullRowSelect = True
        Me.tvwBox.HideSelection = False
        Me.tvwBox.ImageIndex = 0
        Me.tvwBox.ImageList = Me.imgBox
        Me.tvwBox.Location = New System.Drawing.Point(0, 16)
        Me.tvwBox.Name = "tvwBox"
        Me.tvwBox.SelectedImageIndex = 2
        Me.tvwBox.ShowNodeToolTips = True
        Me.tvwBox.Size = New System.Drawing.Size(526, 468)
        Me.tvwBox.TabIndex = 1
        '
        'imgBox
        '
        Me.imgBox.ImageStream = CType(resources.GetObject("imgBox.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgBox.TransparentColor = System.Drawing.Color.Transparent
        Me.imgBox.Images.SetKeyName(0, "")
        Me.imgBox.Images.SetKeyName(1, "")
        Me.imgBox.Images.SetKeyName(2, "")
        Me.imgBox.Images.SetKeyName(3, "chess")
        Me.imgBox.Images.SetKeyName(4, "")
        Me.imgBox.Images.SetKeyName(5, "")
        Me.imgBox.Images.SetKeyName(6, "")
        Me.imgBox.Images.SetKeyName(7, "")
        Me.imgBox.Images.SetKeyName(8, "")
        Me.imgBox.Images.SetKeyName(9, "")
        Me.imgBox.Images.SetKeyName(10, "")
        Me.imgBox.Images.SetKeyName(11, "")
        Me.imgBox.Images.SetKeyName(12, "")
        Me.imgBox.Images.SetKeyName(13, "")
        Me.imgBox.Images.SetKeyName(14, "")
        Me.imgBox.Images.SetKeyName(15, "")
        Me.imgBox.Images.SetKeyName(16, "")
        Me.imgBox.Images.SetKeyName(17, "")
        Me.imgBox.Images.SetKeyName(18, "Français")
        Me.imgBox.Images.SetKeyName(19, "Deutsch")
        Me.imgBox.Images.SetKeyName(20, "Italiano")
        Me.imgBox.Images.SetKeyName(21, "Español")
        Me.imgBox.Images.SetKeyName(22, "Svenska")
        Me.imgBox.Images.SetKeyName(23, "English")
        Me.imgBox.Images.SetKeyName(24, "")
        Me.imgBox.Images.SetKeyName(25, "")
        Me.imgBox.Images.SetKeyName(26, "checked")
        Me.imgBox.Images.SetKeyName(27, "halfchecked")
        Me.imgBox.Images.SetKeyName(28, "unchecked")
        Me.imgBox.Images.SetKeyName(29, "input")
        Me.imgBox.Images.SetKeyName(30, "description")
        Me.imgBox.Images.SetKeyName(31, "cell")
        Me.imgBox.Images.SetKeyName(32, "X")
        Me.imgBox.Images.SetKeyName(33, "Y")
        Me.imgBox.Images.SetKeyName(34, "")
        Me.imgBox.Images.SetKeyName(35, "flag")
        Me.imgBox.Images.SetKeyName(36, "line")
        Me.imgBox.Images.SetKeyName(37, "number")
        Me.imgBox.Images.SetKeyName(38, "special")
        Me.imgBox.Images.SetKeyName(39, "timer")
        Me.imgBox.Images.SetKeyName(40, "table")
        Me.imgBox.Images.SetKeyName(41, "output")
        Me.imgBox.Images.SetKeyName(42, "general")
        Me.imgBox.Images.SetKeyName(43, "general")
        Me.imgBox.Images.SetKeyName(44, "project")
        Me.imgBox.Images.SetKeyName(45, "closeImport")
        Me.imgBox.Images.SetKeyName(46, "CopyAsChild")
        Me.imgBox.Images.SetKeyName(47, "CopyBefore")
        Me.imgBox.Images.SetKeyName(48, "import")
        Me.imgBox.Images.SetKeyName(49, "MoveAsChild")
        Me.imgBox.Images.SetKeyName(50, "MoveBefore")
        Me.imgBox.Images.SetKeyName(51, "auxiliarie")
        Me.imgBox.Images.SetKeyName(52, "case")
        Me.imgBox.Images.SetKeyName(53, "USB_CHECK")
        Me.imgBox.Images.SetKeyName(54, "USB_OFF")
        Me.imgBox.Images.SetKeyName(55, "USB_ON")
        Me.imgBox.Images.SetKeyName(56, "transparent")
        Me.imgBox.Images.SetKeyName(57, "messages")
        Me.imgBox.Images.SetKeyName(58, "prcnames")
        Me.imgBox.Images.SetKeyName(59, "multiple")
        Me.imgBox.Images.SetKeyName(60, "blank")
        Me.imgBox.Images.SetKeyName(61, "Auxil")
        Me.imgBox.Images.SetKeyName(62, "AuxOff")
        Me.imgBox.Images.SetKeyName(63, "AuxOn")
        Me.imgBox.Images.SetKeyName(64, "AuxWait")
        Me.imgBox.Images.SetKeyName(65, "Branch")
        Me.imgBox.Images.SetKeyName(66, "BranchCond")
        Me.imgBox.Images.SetKeyName(67, "Case")
        Me.imgBox.Images.SetKeyName(68, "Cell")
        Me.imgBox.Images.SetKeyName(69, "CellDec")
        Me.imgBox.Images.SetKeyName(70, "Code")
        Me.imgBox.Images.SetKeyName(71, "CodeHist")
        Me.imgBox.Images.SetKeyName(72, "Coordinates")
        Me.imgBox.Images.SetKeyName(73, "CoordinateX")
        Me.imgBox.Images.SetKeyName(74, "CoordinateY")
        Me.imgBox.Images.SetKeyName(75, "FlagConfig")
        Me.imgBox.Images.SetKeyName(76, "FlagOff")
        Me.imgBox.Images.SetKeyName(77, "FlagOn")
        Me.imgBox.Images.SetKeyName(78, "FlagRead")
        Me.imgBox.Images.SetKeyName(79, "FlagTimedOff")
        Me.imgBox.Images.SetKeyName(80, "FlagTimedOn")
        Me.imgBox.Images.SetKeyName(81, "FlagWaitOff")
        Me.imgBox.Images.SetKeyName(82, "FlagWaitOn")
        Me.imgBox.Images.SetKeyName(83, "Input")
        Me.imgBox.Images.SetKeyName(84, "InputPrgReadGroup")
        Me.imgBox.Images.SetKeyName(85, "InputRead")
        Me.imgBox.Images.SetKeyName(86, "InputReadGroup")
        Me.imgBox.Images.SetKeyName(87, "InputWaitOff")
        Me.imgBox.Images.SetKeyName(88, "InputWaitOn")
        Me.imgBox.Images.SetKeyName(89, "Line")
        Me.imgBox.Images.SetKeyName(90, "Move")
        Me.imgBox.Images.SetKeyName(91, "MoveCell")
        Me.imgBox.Images.SetKeyName(92, "MoveNumber")
        Me.imgBox.Images.SetKeyName(93, "MoveShift")
        Me.imgBox.Images.SetKeyName(94, "Output")
        Me.imgBox.Images.SetKeyName(95, "OutputOff")
        Me.imgBox.Images.SetKeyName(96, "OutputOn")
        Me.imgBox.Images.SetKeyName(97, "OutputRead")
        Me.imgBox.Images.SetKeyName(98, "OutputTimedOff")
        Me.imgBox.Images.SetKeyName(99, "OutputTimedOn")
        Me.imgBox.Images.SetKeyName(100, "OutputWaitOff")
        Me.imgBox.Images.SetKeyName(101, "OutputWaitOn")
        Me.imgBox.Images.SetKeyName(102, "Pause")
        Me.imgBox.Images.SetKeyName(103, "Return")
        Me.imgBox.Images.SetKeyName(104, "ReturnCond")
        Me.imgBox.Images.SetKeyName(105, "Routine")
        Me.imgBox.Images.SetKeyName(106, "Stop")
        Me.imgBox.Images.SetKeyName(107, "TimerRead")
        Me.imgBox.Images.SetKeyName(108, "TimerSet")
        Me.imgBox.Images.SetKeyName(109, "TimerWait")
        Me.imgBox.Images.SetKeyName(110, "Message")
        Me.imgBox.Images.SetKeyName(111, "TimerWaitReduced")
        Me.imgBox.Images.SetKeyName(112, "[")
        Me.imgBox.Images.SetKeyName(113, "CoordinateZ")
        Me.imgBox.Images.SetKeyName(114, "Z")
        Me.imgBox.Images.SetKeyName(115, "CoordinateXLeft")
        Me.imgBox.Images.SetKeyName(116, "CoordinateXRight")
        Me.imgBox.Images.SetKeyName(117, "Speed")
        Me.imgBox.Images.SetKeyName(118, "PWM")
        Me.imgBox.Images.SetKeyName(119, "Speed1")
        Me.imgBox.Images.SetKeyName(120, "Speed2")
        Me.imgBox.Images.SetKeyName(121, "Speed3")
        Me.imgBox.Images.SetKeyName(122, "Speed4")
        Me.imgBox.Images.SetKeyName(123, "N")
        Me.imgBox.Images.SetKeyName(124, "SpdPos")
        Me.imgBox.Images.SetKeyName(125, "LiftExtHist")
        Me.imgBox.Images.SetKeyName(126, "LiftExtProg")
        Me.imgBox.Images.SetKeyName(127, "InstrConfig")
        Me.imgBox.Images.SetKeyName(128, "RS232")
        Me.imgBox.Images.SetKeyName(129, "Dot")
        Me.imgBox.Images.SetKeyName(130, "CommX")
        '
        'lblMachPath
        '
        Me.lblMachPath.AutoEllipsis = True
        Me.lblMachPath.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMachPath.ForeColor = System.Drawing.Color.Blue
        Me.lblMachPath.Location = New System.Drawing.Point(0, 0)
        Me.lblMachPath.Margin = New System.Windows.Forms.Padding(3, 11, 3, 0)
        Me.lblMachPath.Name = "lblMachPath"
        Me.lblMachPath.Size = New System.Drawing.Size(526, 16)
        Me.lblMachPath.TabIndex = 9
        Me.lblMachPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblMachPath.Visible = False
        '
        'tvwImp
        '
        Me.tvwImp.AllowDrop = True
        Me.tvwImp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwImp.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwImp.FullRowSelect = True
        Me.tvwImp.HideSelection = False
        Me.tvwImp.ImageIndex = 56
        Me.tvwImp.ImageList = Me.imgBox
        Me.tvwImp.Location = New System.Drawing.Point(0, 16)
        Me.tvwImp.Name = "tvwImp"
        Me.tvwImp.SelectedImageKey = "blank"
        Me.tvwImp.Size = New System.Drawing.Size(605, 468)
        Me.tvwImp.TabIndex = 1
        Me.tvwImp.Visible = False
        '
        'txtBox
        '
        Me.txtBox.AutoWordSelection = True
        Me.txtBox.DetectUrls = False
        Me.txtBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBox.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBox.Location = New System.Drawing.Point(0, 16)
        Me.txtBox.Name = "txtBox"
        Me.txtBox.Size = New System.Drawing.Size(605, 468)
        Me.txtBox.TabIndex = 0
        Me.txtBox.Text = ""
        '
        'lblImpPath
        '
        Me.lblImpPath.AutoEllipsis = True
        Me.lblImpPath.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblImpPath.ForeColor = System.Drawing.Color.Blue
        Me.lblImpPath.Location = New System.Drawing.Point(0, 0)
        Me.lblImpPath.Margin = New System.Windows.Forms.Padding(3, 11, 3, 0)
        Me.lblImpPath.Name = "lblImpPath"
        Me.lblImpPath.Size = New System.Drawing.Size(605, 16)
        Me.lblImpPath.TabIndex = 10
        Me.lblImpPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblImpPath.Visible = False
        '
        'StatusBar
        '
        Me.StatusBar.AllowDrop = True
        Me.StatusBar.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusDate, Me.cmdView, Me.lblNodeInClipboard, Me.StatusProgress, Me.StatusLabel, Me.ToolStripStatusLabel1, Me.lblCommessa, Me.lblMeridian, Me.lblClient})
        Me.StatusBar.Location = New System.Drawing.Point(0, 588)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.ShowItemToolTips = True
        Me.StatusBar.Size = New System.Drawing.Size(1135, 25)
        Me.StatusBar.TabIndex = 5
        Me.StatusBar.Text = "StatusStrip1"
        '
        'StatusDate
        '
        Me.StatusDate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatusDate.Margin = New System.Windows.Forms.Padding(0, 3, 10, 2)
        Me.StatusDate.Name = "StatusDate"
        Me.StatusDate.Size = New System.Drawing.Size(39, 20)
        Me.StatusDate.Text = "Date"
        '
        'cmdView
        '
        Me.cmdView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.cmdView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShowToolBar, Me.mnuShowMenuBar, Me.mnuTextInToolBar})
        Me.cmdView.Image = CType(resources.GetObject("cmdView.Image"), System.Drawing.Image)
        Me.cmdView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdView.Margin = New System.Windows.Forms.Padding(0, 2, 10, 0)
        Me.cmdView.Name = "cmdView"
        Me.cmdView.Size = New System.Drawing.Size(55, 23)
        Me.cmdView.Text = "View"
        '
        'mnuShowToolBar
        '
        Me.mnuShowToolBar.Checked = True
        Me.mnuShowToolBar.CheckOnClick = True
        Me.mnuShowToolBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuShowToolBar.Name = "mnuShowToolBar"
        Me.mnuShowToolBar.Size = New System.Drawing.Size(181, 22)
        Me.mnuShowToolBar.Text = "Tool Bar"
        '
        'mnuShowMenuBar
        '
        Me.mnuShowMenuBar.Checked = True
        Me.mnuShowMenuBar.CheckOnClick = True
        Me.mnuShowMenuBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuShowMenuBar.Name = "mnuShowMenuBar"
        Me.mnuShowMenuBar.Size = New System.Drawing.Size(181, 22)
        Me.mnuShowMenuBar.Text = "Menu Bar"
        '
        'mnuTextInToolBar
        '
        Me.mnuTextInToolBar.Checked = True
        Me.mnuTextInToolBar.CheckOnClick = True
        Me.mnuTextInToolBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuTextInToolBar.Name = "mnuTextInToolBar"
        Me.mnuTextInToolBar.Size = New System.Drawing.Size(181, 22)
        Me.mnuTextInToolBar.Text = "Text in Tool Bar"
        '
        'lblNodeInClipboard
        '
        Me.lblNodeInClipboard.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblNodeInClipboard.ForeColor = System.Drawing.Color.Red
        Me.lblNodeInClipboard.Margin = New System.Windows.Forms.Padding(0, 3, 10, 2)
        Me.lblNodeInClipboard.Name = "lblNodeInClipboard"
        Me.lblNodeInClipboard.Size = New System.Drawing.Size(683, 20)
        Me.lblNodeInClipboard.Spring = True
        Me.lblNodeInClipboard.Text = "lblNodeInClipboard"
        '
        'StatusProgress
        '
        Me.StatusProgress.Margin = New System.Windows.Forms.Padding(1, 3, 10, 3)
        Me.StatusProgress.Name = "StatusProgress"
        Me.StatusProgress.Size = New System.Drawing.Size(300, 19)
        Me.StatusProgress.Visible = False
        '
        'StatusLabel
        '
        Me.StatusLabel.Margin = New System.Windows.Forms.Padding(0, 3, 10, 2)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(86, 20)
        Me.StatusLabel.Text = "StatusLabel"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(33, 20)
        Me.ToolStripStatusLabel1.Text = "     "
        '
        'lblCommessa
        '
        Me.lblCommessa.Name = "lblCommessa"
        Me.lblCommessa.Size = New System.Drawing.Size(77, 20)
        Me.lblCommessa.Text = "Commessa"
        '
        'lblMeridian
        '
        Me.lblMeridian.Name = "lblMeridian"
        Me.lblMeridian.Size = New System.Drawing.Size(62, 20)
        Me.lblMeridian.Text = "Meridian"
        '
        'lblClient
        '
        Me.lblClient.Name = "lblClient"
        Me.lblClient.Size = New System.Drawing.Size(45, 20)
        Me.lblClient.Text = "Client"
        '
        'mnuToolbar
        '
        Me.mnuToolbar.Checked = True
        Me.mnuToolbar.CheckOnClick = True
        Me.mnuToolbar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuToolbar.Name = "mnuToolbar"
        Me.mnuToolbar.Size = New System.Drawing.Size(152, 22)
        Me.mnuToolbar.Text = "Toolbar"
        '
        'mnuAskForConfirmation
        '
        Me.mnuAskForConfirmation.Checked = True
        Me.mnuAskForConfirmation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuAskForConfirmation.Name = "mnuAskForConfirmation"
        Me.mnuAskForConfirmation.Size = New System.Drawing.Size(415, 22)
        Me.mnuAskForConfirmation.Text = "Ask for confirmation before deletions"
        '
        'mnuCommentModification
        '
        Me.mnuCommentModification.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAutomaticComment, Me.mnuAskForConfirmationComment, Me.mnuNoModificationComment})
        Me.mnuCommentModification.Name = "mnuCommentModification"
        Me.mnuCommentModification.Size = New System.Drawing.Size(415, 22)
        Me.mnuCommentModification.Text = "Comment Modification"
        '
        'mnuAutomaticComment
        '
        Me.mnuAutomaticComment.CheckOnClick = True
        Me.mnuAutomaticComment.Name = "mnuAutomaticComment"
        Me.mnuAutomaticComment.Size = New System.Drawing.Size(212, 22)
        Me.mnuAutomaticComment.Text = "Automatic"
        '
        'mnuAskForConfirmationComment
        '
        Me.mnuAskForConfirmationComment.Checked = True
        Me.mnuAskForConfirmationComment.CheckOnClick = True
        Me.mnuAskForConfirmationComment.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuAskForConfirmationComment.Name = "mnuAskForConfirmationComment"
        Me.mnuAskForConfirmationComment.Size = New System.Drawing.Size(212, 22)
        Me.mnuAskForConfirmationComment.Text = "Ask For Confirmation"
        '
        'mnuNoModificationComment
        '
        Me.mnuNoModificationComment.CheckOnClick = True
        Me.mnuNoModificationComment.Name = "mnuNoModificationComment"
        Me.mnuNoModificationComment.Size = New System.Drawing.Size(212, 22)
        Me.mnuNoModificationComment.Text = "No Modification"
        '
        'MenuBar
        '
        Me.MenuBar.BackColor = System.Drawing.SystemColors.Control
        Me.MenuBar.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuLanguages, Me.NavigationMenu, Me.mnuUndoRedo, Me.mnuOptions, Me.mnuTransfer, Me.mnuImport, Me.mnuTools, Me.mnuVersions, Me.mnuComments, Me.mnuHelp})
        Me.MenuBar.Location = New System.Drawing.Point(0, 77)
        Me.MenuBar.Name = "MenuBar"
        Me.MenuBar.Padding = New System.Windows.Forms.Padding(6, 2, 0, 5)
        Me.MenuBar.Size = New System.Drawing.Size(1135, 27)
        Me.MenuBar.TabIndex = 7
        Me.MenuBar.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.mnuOpen, Me.mnuImportMachine, Me.ToolStripMenuItem13, Me.mnuSave, Me.mnuSaveAs, Me.ToolStripMenuItem15, Me.mnuProgramListing, Me.ToolStripMenuItem2, Me.mnuLock, Me.mnuNewRev, Me.mnuRemoveLatestRevision, Me.ToolStripMenuItem10, Me.mnuClose, Me.ToolStripMenuItem1, Me.mnuExit, Me.ToolStripMenuItem3})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(42, 20)
        Me.mnuFile.Text = "File"
        '
        'mnuNew
        '
        Me.mnuNew.Image = CType(resources.GetObject("mnuNew.Image"), System.Drawing.Image)
        Me.mnuNew.Name = "mnuNew"
        Me.mnuNew.ShortcutKeyDisplayString = "Ctrl+N"
        Me.mnuNew.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuNew.Size = New System.Drawing.Size(287, 22)
        Me.mnuNew.Text = "New"
        '
        'mnuOpen
        '
        Me.mnuOpen.Image = CType(resources.GetObject("mnuOpen.Image"), System.Drawing.Image)
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.ShortcutKeyDisplayString = "Ctrl+O"
        Me.mnuOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOpen.Size = New System.Drawing.Size(287, 22)
        Me.mnuOpen.Text = "Open"
        '
        'mnuImportMachine
        '
        Me.mnuImportMachine.Name = "mnuImportMachine"
        Me.mnuImportMachine.Size = New System.Drawing.Size(287, 22)
        Me.mnuImportMachine.Text = "Import contents of the machine"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(284, 6)
        '
        'mnuSave
        '
        Me.mnuSave.Image = CType(resources.GetObject("mnuSave.Image"), System.Drawing.Image)
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.ShortcutKeyDisplayString = "Ctrl+S"
        Me.mnuSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSave.Size = New System.Drawing.Size(287, 22)
        Me.mnuSave.Text = "Save"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Size = New System.Drawing.Size(287, 22)
        Me.mnuSaveAs.Text = "Save As"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(284, 6)
        '
        'mnuProgramListing
        '
        Me.mnuProgramListing.Name = "mnuProgramListing"
        Me.mnuProgramListing.ShortcutKeyDisplayString = "Ctrl+L"
        Me.mnuProgramListing.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuProgramListing.Size = New System.Drawing.Size(287, 22)
        Me.mnuProgramListing.Text = "Program Listing"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(284, 6)
        Me.ToolStripMenuItem2.Visible = False
        '
        'mnuLock
        '
        Me.mnuLock.Name = "mnuLock"
        Me.mnuLock.Size = New System.Drawing.Size(287, 22)
        Me.mnuLock.Text = "Lock"
        '
        'mnuNewRev
        '
        Me.mnuNewRev.Name = "mnuNewRev"
        Me.mnuNewRev.Size = New System.Drawing.Size(287, 22)
        Me.mnuNewRev.Text = "New Revision"
        '
        'mnuRemoveLatestRevision
        '
        Me.mnuRemoveLatestRevision.Name = "mnuRemoveLatestRevision"
        Me.mnuRemoveLatestRevision.Size = New System.Drawing.Size(287, 22)
        Me.mnuRemoveLatestRevision.Text = "Remove Latest Revision"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(284, 6)
        '
        'mnuClose
        '
        Me.mnuClose.Image = CType(resources.GetObject("mnuClose.Image"), System.Drawing.Image)
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.ShortcutKeyDisplayString = "Alt+C"
        Me.mnuClose.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuClose.Size = New System.Drawing.Size(287, 22)
        Me.mnuClose.Text = "Close"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(284, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.ShortcutKeyDisplayString = "Alt+X"
        Me.mnuExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mnuExit.Size = New System.Drawing.Size(287, 22)
        Me.mnuExit.Text = "Exit"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(284, 6)
        '
        'mnuLanguages
        '
        Me.mnuLanguages.Name = "mnuLanguages"
        Me.mnuLanguages.Size = New System.Drawing.Size(90, 20)
        Me.mnuLanguages.Text = "Languages"
        '
        'NavigationMenu
        '
        Me.NavigationMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BackMenu, Me.ForwardMenu, Me.ClearNavHistoryMenu})
        Me.NavigationMenu.Name = "NavigationMenu"
        Me.NavigationMenu.Size = New System.Drawing.Size(89, 20)
        Me.NavigationMenu.Text = "Navigation"
        '
        'BackMenu
        '
        Me.BackMenu.Name = "BackMenu"
        Me.BackMenu.Size = New System.Drawing.Size(160, 22)
        Me.BackMenu.Text = "Back"
        '
        'ForwardMenu
        '
        Me.ForwardMenu.Name = "ForwardMenu"
        Me.ForwardMenu.Size = New System.Drawing.Size(160, 22)
        Me.ForwardMenu.Text = "Forward"
        '
        'ClearNavHistoryMenu
        '
        Me.ClearNavHistoryMenu.Name = "ClearNavHistoryMenu"
        Me.ClearNavHistoryMenu.Size = New System.Drawing.Size(160, 22)
        Me.ClearNavHistoryMenu.Text = "Clear History"
        '
        'mnuUndoRedo
        '
        Me.mnuUndoRedo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUndo, Me.mnuRedo, Me.mnuHistory})
        Me.mnuUndoRedo.Name = "mnuUndoRedo"
        Me.mnuUndoRedo.Size = New System.Drawing.Size(85, 20)
        Me.mnuUndoRedo.Text = "UndoRedo"
        '
        'mnuUndo
        '
        Me.mnuUndo.Image = CType(resources.GetObject("mnuUndo.Image"), System.Drawing.Image)
        Me.mnuUndo.Name = "mnuUndo"
        Me.mnuUndo.ShortcutKeyDisplayString = "Ctrl+Z"
        Me.mnuUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.mnuUndo.Size = New System.Drawing.Size(171, 22)
        Me.mnuUndo.Text = "Undo"
        '
        'mnuRedo
        '
        Me.mnuRedo.Image = CType(resources.GetObject("mnuRedo.Image"), System.Drawing.Image)
        Me.mnuRedo.Name = "mnuRedo"
        Me.mnuRedo.ShortcutKeyDisplayString = "Ctrl+W"
        Me.mnuRedo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.mnuRedo.Size = New System.Drawing.Size(171, 22)
        Me.mnuRedo.Text = "Redo"
        '
        'mnuHistory
        '
        Me.mnuHistory.Image = CType(resources.GetObject("mnuHistory.Image"), System.Drawing.Image)
        Me.mnuHistory.Name = "mnuHistory"
        Me.mnuHistory.ShortcutKeyDisplayString = "Ctrl+H"
        Me.mnuHistory.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.mnuHistory.Size = New System.Drawing.Size(171, 22)
        Me.mnuHistory.Text = "History"
        '
        'mnuOptions
        '
        Me.mnuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFontTool, Me.ToolStripMenuItem17, Me.mnuCommentModification, Me.ToolStripMenuItem14, Me.mnuAskForConfirmation, Me.mnuMarkAndEpandModifiedNodes, Me.mnuAskToRemoveInstructions, Me.ToolStripMenuItem18, Me.mnuShowILAs, Me.mnuShowLineNumbers})
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(70, 20)
        Me.mnuOptions.Text = "Options"
        '
        'mnuFontTool
        '
        Me.mnuFontTool.Name = "mnuFontTool"
        Me.mnuFontTool.Size = New System.Drawing.Size(415, 22)
        Me.mnuFontTool.Text = "Font"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(412, 6)
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(412, 6)
        '
        'mnuMarkAndEpandModifiedNodes
        '
        Me.mnuMarkAndEpandModifiedNodes.Checked = True
        Me.mnuMarkAndEpandModifiedNodes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuMarkAndEpandModifiedNodes.Name = "mnuMarkAndEpandModifiedNodes"
        Me.mnuMarkAndEpandModifiedNodes.Size = New System.Drawing.Size(415, 22)
        Me.mnuMarkAndEpandModifiedNodes.Text = "Mark and Epand Modiified Nodes"
        '
        'mnuAskToRemoveInstructions
        '
        Me.mnuAskToRemoveInstructions.Name = "mnuAskToRemoveInstructions"
        Me.mnuAskToRemoveInstructions.Size = New System.Drawing.Size(415, 22)
        Me.mnuAskToRemoveInstructions.Text = "Ask to remove Instructions after remove Desription"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(412, 6)
        '
        'mnuShowILAs
        '
        Me.mnuShowILAs.Checked = True
        Me.mnuShowILAs.CheckOnClick = True
        Me.mnuShowILAs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuShowILAs.Name = "mnuShowILAs"
        Me.mnuShowILAs.Size = New System.Drawing.Size(415, 22)
        Me.mnuShowILAs.Text = "Show IL ## as Waiting In ##, etc"
        '
        'mnuShowLineNumbers
        '
        Me.mnuShowLineNumbers.Checked = True
        Me.mnuShowLineNumbers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuShowLineNumbers.Name = "mnuShowLineNumbers"
        Me.mnuShowLineNumbers.Size = New System.Drawing.Size(415, 22)
        Me.mnuShowLineNumbers.Text = "Show line numbers for instructions"
        '
        'mnuTransfer
        '
        Me.mnuTransfer.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCheckUSB, Me.ToolStripSeparator2, Me.mnuPCProgrammer, Me.mnuProgrammerPC, Me.ToolStripMenuItem11, Me.mnuToggle})
        Me.mnuTransfer.Name = "mnuTransfer"
        Me.mnuTransfer.Size = New System.Drawing.Size(75, 20)
        Me.mnuTransfer.Text = "Transfer"
        '
        'mnuCheckUSB
        '
        Me.mnuCheckUSB.Image = CType(resources.GetObject("mnuCheckUSB.Image"), System.Drawing.Image)
        Me.mnuCheckUSB.Name = "mnuCheckUSB"
        Me.mnuCheckUSB.Size = New System.Drawing.Size(268, 22)
        Me.mnuCheckUSB.Text = "Check USB Device "
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(265, 6)
        '
        'mnuPCProgrammer
        '
        Me.mnuPCProgrammer.Image = CType(resources.GetObject("mnuPCProgrammer.Image"), System.Drawing.Image)
        Me.mnuPCProgrammer.Name = "mnuPCProgrammer"
        Me.mnuPCProgrammer.ShortcutKeyDisplayString = "Ctrl+T"
        Me.mnuPCProgrammer.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.mnuPCProgrammer.Size = New System.Drawing.Size(268, 22)
        Me.mnuPCProgrammer.Text = "PC=>Programmer"
        '
        'mnuProgrammerPC
        '
        Me.mnuProgrammerPC.Image = CType(resources.GetObject("mnuProgrammerPC.Image"), System.Drawing.Image)
        Me.mnuProgrammerPC.Name = "mnuProgrammerPC"
        Me.mnuProgrammerPC.ShortcutKeyDisplayString = "Ctrl+R"
        Me.mnuProgrammerPC.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuProgrammerPC.Size = New System.Drawing.Size(268, 22)
        Me.mnuProgrammerPC.Text = "Programmer=>PC"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(265, 6)
        '
        'mnuToggle
        '
        Me.mnuToggle.Image = CType(resources.GetObject("mnuToggle.Image"), System.Drawing.Image)
        Me.mnuToggle.Name = "mnuToggle"
        Me.mnuToggle.ShortcutKeyDisplayString = "Ctrl+Y"
        Me.mnuToggle.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.mnuToggle.Size = New System.Drawing.Size(268, 22)
        Me.mnuToggle.Text = "Toggle Transfer Block"
        '
        'mnuImport
        '
        Me.mnuImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportFile, Me.mnuCompare})
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(63, 20)
        Me.mnuImport.Text = "Import"
        '
        'mnuImportFile
        '
        Me.mnuImportFile.Image = CType(resources.GetObject("mnuImportFile.Image"), System.Drawing.Image)
        Me.mnuImportFile.Name = "mnuImportFile"
        Me.mnuImportFile.ShortcutKeyDisplayString = "Ctrl+I"
        Me.mnuImportFile.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.mnuImportFile.Size = New System.Drawing.Size(191, 22)
        Me.mnuImportFile.Text = "Import File"
        '
        'mnuCompare
        '
        Me.mnuCompare.Image = CType(resources.GetObject("mnuCompare.Image"), System.Drawing.Image)
        Me.mnuCompare.Name = "mnuCompare"
        Me.mnuCompare.ShortcutKeyDisplayString = "Ctrl+F2"
        Me.mnuCompare.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F2), System.Windows.Forms.Keys)
        Me.mnuCompare.Size = New System.Drawing.Size(191, 22)
        Me.mnuCompare.Text = "Compare"
        '
        'mnuTools
        '
        Me.mnuTools.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCheckProgram, Me.mnuListPrg66, Me.mnuConfigurationOfFlags, Me.mnuListIOs, Me.ToolStripMenuItem19, Me.mnuFlagsSummary, Me.mnuGeneralInfo, Me.ToolStripMenuItem9, Me.mnuSummaryOfDescriptions, Me.ToolStripMenuItem8, Me.mnuFindReplace, Me.mnuModifiedNodes, Me.ToolStripMenuItem4, Me.mnuNotes, Me.mnuReminders, Me.ToolStripMenuItem7, Me.mnuCollapseTree, Me.ToolStripMenuItem6, Me.mnuListLiftOutSpeeds, Me.mnuNotesAndReminders, Me.ToolStripMenuItem16, Me.mnuShowCommented})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.ShortcutKeys = System.Windows.Forms.Keys.None
        Me.mnuTools.Size = New System.Drawing.Size(55, 20)
        Me.mnuTools.Text = "Tools"
        '
        'mnuCheckProgram
        '
        Me.mnuCheckProgram.Name = "mnuCheckProgram"
        Me.mnuCheckProgram.ShortcutKeyDisplayString = "Ctrl+Shift+F9"
        Me.mnuCheckProgram.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.F9), System.Windows.Forms.Keys)
        Me.mnuCheckProgram.Size = New System.Drawing.Size(334, 22)
        Me.mnuCheckProgram.Text = "Check Program"
        '
        'mnuListPrg66
        '
        Me.mnuListPrg66.Image = CType(resources.GetObject("mnuListPrg66.Image"), System.Drawing.Image)
        Me.mnuListPrg66.Name = "mnuListPrg66"
        Me.mnuListPrg66.ShortcutKeyDisplayString = "Ctrl+Shift+K"
        Me.mnuListPrg66.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.mnuListPrg66.Size = New System.Drawing.Size(334, 22)
        Me.mnuListPrg66.Text = "List Prg 66"
        '
        'mnuConfigurationOfFlags
        '
        Me.mnuConfigurationOfFlags.Name = "mnuConfigurationOfFlags"
        Me.mnuConfigurationOfFlags.Size = New System.Drawing.Size(334, 22)
        Me.mnuConfigurationOfFlags.Text = "List Configuration of Flags"
        '
        'mnuListIOs
        '
        Me.mnuListIOs.Image = CType(resources.GetObject("mnuListIOs.Image"), System.Drawing.Image)
        Me.mnuListIOs.Name = "mnuListIOs"
        Me.mnuListIOs.ShortcutKeyDisplayString = "Ctrl+Shift+J"
        Me.mnuListIOs.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.J), System.Windows.Forms.Keys)
        Me.mnuListIOs.Size = New System.Drawing.Size(334, 22)
        Me.mnuListIOs.Text = "List IOs"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(331, 6)
        '
        'mnuFlagsSummary
        '
        Me.mnuFlagsSummary.Image = CType(resources.GetObject("mnuFlagsSummary.Image"), System.Drawing.Image)
        Me.mnuFlagsSummary.Name = "mnuFlagsSummary"
        Me.mnuFlagsSummary.ShortcutKeyDisplayString = "Ctrl+Alt+F"
        Me.mnuFlagsSummary.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuFlagsSummary.Size = New System.Drawing.Size(334, 22)
        Me.mnuFlagsSummary.Text = "Flags Summary"
        '
        'mnuGeneralInfo
        '
        Me.mnuGeneralInfo.Name = "mnuGeneralInfo"
        Me.mnuGeneralInfo.ShortcutKeyDisplayString = "Ctrl+G"
        Me.mnuGeneralInfo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.mnuGeneralInfo.Size = New System.Drawing.Size(334, 22)
        Me.mnuGeneralInfo.Text = "General Info"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(331, 6)
        '
        'mnuSummaryOfDescriptions
        '
        Me.mnuSummaryOfDescriptions.Name = "mnuSummaryOfDescriptions"
        Me.mnuSummaryOfDescriptions.ShortcutKeyDisplayString = "Ctrl+D"
        Me.mnuSummaryOfDescriptions.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mnuSummaryOfDescriptions.Size = New System.Drawing.Size(334, 22)
        Me.mnuSummaryOfDescriptions.Text = "Summary of Descriptions"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(331, 6)
        '
        'mnuFindReplace
        '
        Me.mnuFindReplace.Image = CType(resources.GetObject("mnuFindReplace.Image"), System.Drawing.Image)
        Me.mnuFindReplace.Name = "mnuFindReplace"
        Me.mnuFindReplace.ShortcutKeyDisplayString = "Ctrl+F"
        Me.mnuFindReplace.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuFindReplace.Size = New System.Drawing.Size(334, 22)
        Me.mnuFindReplace.Text = "Find Replace"
        '
        'mnuModifiedNodes
        '
        Me.mnuModifiedNodes.CheckOnClick = True
        Me.mnuModifiedNodes.Name = "mnuModifiedNodes"
        Me.mnuModifiedNodes.Size = New System.Drawing.Size(334, 22)
        Me.mnuModifiedNodes.Text = "Expand all modified nodes"
        Me.mnuModifiedNodes.Visible = False
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(331, 6)
        Me.ToolStripMenuItem4.Visible = False
        '
        'mnuNotes
        '
        Me.mnuNotes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNote, Me.mnuExpandNotes, Me.mnuRemoveNotes})
        Me.mnuNotes.Name = "mnuNotes"
        Me.mnuNotes.Size = New System.Drawing.Size(334, 22)
        Me.mnuNotes.Text = "Notes"
        Me.mnuNotes.Visible = False
        '
        'mnuNote
        '
        Me.mnuNote.Name = "mnuNote"
        Me.mnuNote.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.mnuNote.Size = New System.Drawing.Size(274, 22)
        Me.mnuNote.Text = "Note"
        '
        'mnuExpandNotes
        '
        Me.mnuExpandNotes.Name = "mnuExpandNotes"
        Me.mnuExpandNotes.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F11), System.Windows.Forms.Keys)
        Me.mnuExpandNotes.Size = New System.Drawing.Size(274, 22)
        Me.mnuExpandNotes.Text = "Expand Notes"
        '
        'mnuRemoveNotes
        '
        Me.mnuRemoveNotes.Name = "mnuRemoveNotes"
        Me.mnuRemoveNotes.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.F11), System.Windows.Forms.Keys)
        Me.mnuRemoveNotes.Size = New System.Drawing.Size(274, 22)
        Me.mnuRemoveNotes.Text = "Remove Notes"
        '
        'mnuReminders
        '
        Me.mnuReminders.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuReminder, Me.mnuExpandReminders, Me.mnuRemoveReminders})
        Me.mnuReminders.Name = "mnuReminders"
        Me.mnuReminders.Size = New System.Drawing.Size(334, 22)
        Me.mnuReminders.Text = "Reminders"
        Me.mnuReminders.Visible = False
        '
        'mnuReminder
        '
        Me.mnuReminder.Name = "mnuReminder"
        Me.mnuReminder.ShortcutKeys = System.Windows.Forms.Keys.F12
        Me.mnuReminder.Size = New System.Drawing.Size(302, 22)
        Me.mnuReminder.Text = "Reminder"
        '
        'mnuExpandReminders
        '
        Me.mnuExpandReminders.Name = "mnuExpandReminders"
        Me.mnuExpandReminders.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F12), System.Windows.Forms.Keys)
        Me.mnuExpandReminders.Size = New System.Drawing.Size(302, 22)
        Me.mnuExpandReminders.Text = "Expand Reminders"
        '
        'mnuRemoveReminders
        '
        Me.mnuRemoveReminders.Name = "mnuRemoveReminders"
        Me.mnuRemoveReminders.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.F12), System.Windows.Forms.Keys)
        Me.mnuRemoveReminders.Size = New System.Drawing.Size(302, 22)
        Me.mnuRemoveReminders.Text = "Remove Reminders"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(331, 6)
        '
        'mnuCollapseTree
        '
        Me.mnuCollapseTree.Name = "mnuCollapseTree"
        Me.mnuCollapseTree.ShortcutKeyDisplayString = "Ctrl+Q"
        Me.mnuCollapseTree.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.mnuCollapseTree.Size = New System.Drawing.Size(334, 22)
        Me.mnuCollapseTree.Text = "Collapse Tree"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(331, 6)
        '
        'mnuListLiftOutSpeeds
        '
        Me.mnuListLiftOutSpeeds.Name = "mnuListLiftOutSpeeds"
        Me.mnuListLiftOutSpeeds.Size = New System.Drawing.Size(334, 22)
        Me.mnuListLiftOutSpeeds.Text = "List Lift Out Speeds"
        '
        'mnuNotesAndReminders
        '
        Me.mnuNotesAndReminders.Name = "mnuNotesAndReminders"
        Me.mnuNotesAndReminders.Size = New System.Drawing.Size(334, 22)
        Me.mnuNotesAndReminders.Text = "Show Notes and Reminders"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(331, 6)
        '
        'mnuShowCommented
        '
        Me.mnuShowCommented.Name = "mnuShowCommented"
        Me.mnuShowCommented.ShortcutKeyDisplayString = "Ctrl+F7"
        Me.mnuShowCommented.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F7), System.Windows.Forms.Keys)
        Me.mnuShowCommented.Size = New System.Drawing.Size(334, 22)
        Me.mnuShowCommented.Text = "Show Commented Instructions"
        '
        'mnuVersions
        '
        Me.mnuVersions.Name = "mnuVersions"
        Me.mnuVersions.Size = New System.Drawing.Size(75, 20)
        Me.mnuVersions.Text = "Versions"
        '
        'mnuComments
        '
        Me.mnuComments.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUpdateAllComments, Me.mnuRemoveAllComments, Me.ToolStripMenuItem20, Me.FindReplaceCommentsMenu})
        Me.mnuComments.Name = "mnuComments"
        Me.mnuComments.Size = New System.Drawing.Size(88, 20)
        Me.mnuComments.Text = "Comments"
        '
        'mnuUpdateAllComments
        '
        Me.mnuUpdateAllComments.Name = "mnuUpdateAllComments"
        Me.mnuUpdateAllComments.Size = New System.Drawing.Size(259, 22)
        Me.mnuUpdateAllComments.Text = "Update Everything"
        '
        'mnuRemoveAllComments
        '
        Me.mnuRemoveAllComments.Name = "mnuRemoveAllComments"
        Me.mnuRemoveAllComments.Size = New System.Drawing.Size(259, 22)
        Me.mnuRemoveAllComments.Text = "Remove All Comments"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(256, 6)
        '
        'FindReplaceCommentsMenu
        '
        Me.FindReplaceCommentsMenu.Name = "FindReplaceCommentsMenu"
        Me.FindReplaceCommentsMenu.Size = New System.Drawing.Size(259, 22)
        Me.FindReplaceCommentsMenu.Text = "Find / Replace in Comments"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuQuickHelp, Me.mnuShortcuts, Me.mnuParameterInMessage, Me.mnuUseMoveInstructions, Me.ToolStripMenuItem5, Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(48, 20)
        Me.mnuHelp.Text = "Help"
        '
        'mnuQuickHelp
        '
        Me.mnuQuickHelp.Image = CType(resources.GetObject("mnuQuickHelp.Image"), System.Drawing.Image)
        Me.mnuQuickHelp.Name = "mnuQuickHelp"
        Me.mnuQuickHelp.ShortcutKeyDisplayString = "F1"
        Me.mnuQuickHelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuQuickHelp.Size = New System.Drawing.Size(221, 22)
        Me.mnuQuickHelp.Text = "Quick Help"
        '
        'mnuShortcuts
        '
        Me.mnuShortcuts.Name = "mnuShortcuts"
        Me.mnuShortcuts.Size = New System.Drawing.Size(221, 22)
        Me.mnuShortcuts.Text = "Shortcuts"
        '
        'mnuParameterInMessage
        '
        Me.mnuParameterInMessage.Name = "mnuParameterInMessage"
        Me.mnuParameterInMessage.Size = New System.Drawing.Size(221, 22)
        Me.mnuParameterInMessage.Text = "Parameter in Message"
        '
        'mnuUseMoveInstructions
        '
        Me.mnuUseMoveInstructions.Name = "mnuUseMoveInstructions"
        Me.mnuUseMoveInstructions.Size = New System.Drawing.Size(221, 22)
        Me.mnuUseMoveInstructions.Text = "UseMoveInstructions"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(218, 6)
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(221, 22)
        Me.mnuAbout.Text = "About"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Enabled = True
        Me.tmrRefresh.Interval = 1000
        '
        'famfam
        '
        Me.famfam.ImageStream = CType(resources.GetObject("famfam.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.famfam.TransparentColor = System.Drawing.Color.Transparent
        Me.famfam.Images.SetKeyName(0, "accept")
        Me.famfam.Images.SetKeyName(1, "add")
        Me.famfam.Images.SetKeyName(2, "anchor")
        Me.famfam.Images.SetKeyName(3, "asterisk")
        Me.famfam.Images.SetKeyName(4, "attach")
        Me.famfam.Images.SetKeyName(5, "bullet_error")
        Me.famfam.Images.SetKeyName(6, "cancel")
        Me.famfam.Images.SetKeyName(7, "cog")
        Me.famfam.Images.SetKeyName(8, "cog_add")
        Me.famfam.Images.SetKeyName(9, "cog_delete")
        Me.famfam.Images.SetKeyName(10, "cog_edit")
        Me.famfam.Images.SetKeyName(11, "cog_error")
        Me.famfam.Images.SetKeyName(12, "cog_go.png")
        Me.famfam.Images.SetKeyName(13, "color_wheel.png")
        Me.famfam.Images.SetKeyName(14, "comment.png")
        Me.famfam.Images.SetKeyName(15, "comment_add.png")
        Me.famfam.Images.SetKeyName(16, "comment_delete.png")
        Me.famfam.Images.SetKeyName(17, "comment_edit.png")
        Me.famfam.Images.SetKeyName(18, "comments.png")
        Me.famfam.Images.SetKeyName(19, "comments_add.png")
        Me.famfam.Images.SetKeyName(20, "comments_delete.png")
        Me.famfam.Images.SetKeyName(21, "cut.png")
        Me.famfam.Images.SetKeyName(22, "disk.png")
        Me.famfam.Images.SetKeyName(23, "help.png")
        Me.famfam.Images.SetKeyName(24, "house.png")
        Me.famfam.Images.SetKeyName(25, "lightbulb")
        Me.famfam.Images.SetKeyName(26, "lightbulb_add")
        Me.famfam.Images.SetKeyName(27, "lightbulb_delete")
        Me.famfam.Images.SetKeyName(28, "lightbulb_off")
        Me.famfam.Images.SetKeyName(29, "note")
        Me.famfam.Images.SetKeyName(30, "note_add")
        Me.famfam.Images.SetKeyName(31, "note_delete")
        Me.famfam.Images.SetKeyName(32, "note_edit")
        Me.famfam.Images.SetKeyName(33, "note_error")
        Me.famfam.Images.SetKeyName(34, "note_go")
        Me.famfam.Images.SetKeyName(35, "page_white")
        Me.famfam.Images.SetKeyName(36, "pencil")
        Me.famfam.Images.SetKeyName(37, "rainbow")
        '
        'ToolBar
        '
        Me.ToolBar.BackColor = System.Drawing.Color.White
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel2, Me.cmdNew, Me.cmdOpen, Me.cmdClose, Me.cmdSave, Me.cmdProgramListing, Me.ToolStripSeparator3, Me.NavigateLabel, Me.BackButton, Me.ForwardButton, Me.sepUndoRedo, Me.ToolStripLabel6, Me.cmdLock, Me.cmdNewRev, Me.ToolStripSeparator5, Me.ToolStripLabel1, Me.cmdUndo, Me.cmdHistory, Me.cmdRedo, Me.ToolStripSeparator1, Me.ToolStripLabel3, Me.cmdUSBstatus, Me.cmdPC_PRG, Me.cmdPRG_PC, Me.cmdToggle, Me.ToolStripSeparator6, Me.ToolStripLabel4, Me.cmdImport, Me.cmdCompare, Me.ToolStripSeparator8, Me.ToolStripLabel5, Me.cmdFind, Me.cmdPrg66, Me.cmdFlagsSummary, Me.cmdIOs, Me.cmdQuickHelp})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Margin = New System.Windows.Forms.Padding(0, 0, 0, 100)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Padding = New System.Windows.Forms.Padding(0, 0, 1, 5)
        Me.ToolBar.Size = New System.Drawing.Size(1135, 77)
        Me.ToolBar.TabIndex = 6
        Me.ToolBar.Text = "ToolStrip1"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(13, 69)
        Me.ToolStripLabel2.Text = "File"
        Me.ToolStripLabel2.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'cmdNew
        '
        Me.cmdNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdNew.Image = CType(resources.GetObject("cmdNew.Image"), System.Drawing.Image)
        Me.cmdNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(36, 69)
        Me.cmdNew.ToolTipText = "Ctrl+N"
        '
        'cmdOpen
        '
        Me.cmdOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdOpen.Image = CType(resources.GetObject("cmdOpen.Image"), System.Drawing.Image)
        Me.cmdOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(36, 69)
        Me.cmdOpen.Text = "ToolStripButton1"
        Me.cmdOpen.ToolTipText = "Ctrl+O"
        '
        'cmdClose
        '
        Me.cmdClose.AutoToolTip = False
        Me.cmdClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"), System.Drawing.Image)
        Me.cmdClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(36, 69)
        Me.cmdClose.ToolTipText = "Alt+C"
        '
        'cmdSave
        '
        Me.cmdSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(36, 69)
        Me.cmdSave.Text = "ToolStripButton1"
        Me.cmdSave.ToolTipText = "Ctrl+S"
        '
        'cmdProgramListing
        '
        Me.cmdProgramListing.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdProgramListing.Image = CType(resources.GetObject("cmdProgramListing.Image"), System.Drawing.Image)
        Me.cmdProgramListing.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdProgramListing.Name = "cmdProgramListing"
        Me.cmdProgramListing.Size = New System.Drawing.Size(36, 69)
        Me.cmdProgramListing.Text = "ToolStripButton1"
        Me.cmdProgramListing.ToolTipText = "Ctrl+L"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Margin = New System.Windows.Forms.Padding(11, 0, 11, 0)
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 72)
        '
        'NavigateLabel
        '
        Me.NavigateLabel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NavigateLabel.Name = "NavigateLabel"
        Me.NavigateLabel.Size = New System.Drawing.Size(13, 69)
        Me.NavigateLabel.Text = "Navigation"
        Me.NavigateLabel.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'BackButton
        '
        Me.BackButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BackButton.Image = CType(resources.GetObject("BackButton.Image"), System.Drawing.Image)
        Me.BackButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(36, 69)
        Me.BackButton.Text = "ToolStripButton1"
        '
        'ForwardButton
        '
        Me.ForwardButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ForwardButton.Image = CType(resources.GetObject("ForwardButton.Image"), System.Drawing.Image)
        Me.ForwardButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ForwardButton.Name = "ForwardButton"
        Me.ForwardButton.Size = New System.Drawing.Size(36, 69)
        Me.ForwardButton.Text = "ToolStripButton1"
        '
        'sepUndoRedo
        '
        Me.sepUndoRedo.Margin = New System.Windows.Forms.Padding(11, 0, 11, 0)
        Me.sepUndoRedo.Name = "sepUndoRedo"
        Me.sepUndoRedo.Size = New System.Drawing.Size(6, 72)
        '
        'ToolStripLabel6
        '
        Me.ToolStripLabel6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel6.Name = "ToolStripLabel6"
        Me.ToolStripLabel6.Size = New System.Drawing.Size(13, 69)
        Me.ToolStripLabel6.Text = "Lock Rev"
        Me.ToolStripLabel6.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'cmdLock
        '
        Me.cmdLock.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdLock.Image = CType(resources.GetObject("cmdLock.Image"), System.Drawing.Image)
        Me.cmdLock.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdLock.Name = "cmdLock"
        Me.cmdLock.Size = New System.Drawing.Size(36, 69)
        '
        'cmdNewRev
        '
        Me.cmdNewRev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdNewRev.Image = CType(resources.GetObject("cmdNewRev.Image"), System.Drawing.Image)
        Me.cmdNewRev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdNewRev.Name = "cmdNewRev"
        Me.cmdNewRev.Size = New System.Drawing.Size(36, 69)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Margin = New System.Windows.Forms.Padding(11, 0, 11, 0)
        Me.ToolStripSeparator5.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 72)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(13, 69)
        Me.ToolStripLabel1.Text = "Undo Redo"
        Me.ToolStripLabel1.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'cmdUndo
        '
        Me.cmdUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdUndo.Image = CType(resources.GetObject("cmdUndo.Image"), System.Drawing.Image)
        Me.cmdUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdUndo.Name = "cmdUndo"
        Me.cmdUndo.Size = New System.Drawing.Size(36, 69)
        '
        'cmdHistory
        '
        Me.cmdHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdHistory.Image = CType(resources.GetObject("cmdHistory.Image"), System.Drawing.Image)
        Me.cmdHistory.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdHistory.Name = "cmdHistory"
        Me.cmdHistory.Size = New System.Drawing.Size(36, 69)
        '
        'cmdRedo
        '
        Me.cmdRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdRedo.Image = CType(resources.GetObject("cmdRedo.Image"), System.Drawing.Image)
        Me.cmdRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdRedo.Name = "cmdRedo"
        Me.cmdRedo.Size = New System.Drawing.Size(36, 69)
        Me.cmdRedo.Text = "ToolStripButton2"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(11, 0, 11, 0)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 72)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(13, 69)
        Me.ToolStripLabel3.Text = "Transfer"
        Me.ToolStripLabel3.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'cmdUSBstatus
        '
        Me.cmdUSBstatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdUSBstatus.Image = CType(resources.GetObject("cmdUSBstatus.Image"), System.Drawing.Image)
        Me.cmdUSBstatus.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdUSBstatus.Name = "cmdUSBstatus"
        Me.cmdUSBstatus.Size = New System.Drawing.Size(36, 69)
        '
        'cmdPC_PRG
        '
        Me.cmdPC_PRG.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdPC_PRG.Image = CType(resources.GetObject("cmdPC_PRG.Image"), System.Drawing.Image)
        Me.cmdPC_PRG.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPC_PRG.Name = "cmdPC_PRG"
        Me.cmdPC_PRG.Size = New System.Drawing.Size(36, 69)
        Me.cmdPC_PRG.Text = "ToolStripButton1"
        Me.cmdPC_PRG.ToolTipText = "Ctrl+T"
        '
        'cmdPRG_PC
        '
        Me.cmdPRG_PC.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdPRG_PC.Image = CType(resources.GetObject("cmdPRG_PC.Image"), System.Drawing.Image)
        Me.cmdPRG_PC.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPRG_PC.Name = "cmdPRG_PC"
        Me.cmdPRG_PC.Size = New System.Drawing.Size(36, 69)
        Me.cmdPRG_PC.Text = "ToolStripButton1"
        Me.cmdPRG_PC.ToolTipText = "Ctrl+R"
        '
        'cmdToggle
        '
        Me.cmdToggle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdToggle.Image = CType(resources.GetObject("cmdToggle.Image"), System.Drawing.Image)
        Me.cmdToggle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdToggle.Name = "cmdToggle"
        Me.cmdToggle.Size = New System.Drawing.Size(36, 69)
        Me.cmdToggle.Text = "ToolStripButton1"
        Me.cmdToggle.ToolTipText = "Ctrl+Y"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Margin = New System.Windows.Forms.Padding(11, 0, 11, 0)
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 72)
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(13, 69)
        Me.ToolStripLabel4.Text = "Import"
        Me.ToolStripLabel4.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'cmdImport
        '
        Me.cmdImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdImport.Image = CType(resources.GetObject("cmdImport.Image"), System.Drawing.Image)
        Me.cmdImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(36, 69)
        Me.cmdImport.Text = "ToolStripButton1"
        Me.cmdImport.ToolTipText = "Ctrl+I"
        '
        'cmdCompare
        '
        Me.cmdCompare.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdCompare.Image = CType(resources.GetObject("cmdCompare.Image"), System.Drawing.Image)
        Me.cmdCompare.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCompare.Name = "cmdCompare"
        Me.cmdCompare.Size = New System.Drawing.Size(36, 69)
        Me.cmdCompare.ToolTipText = "Ctrl+F2"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Margin = New System.Windows.Forms.Padding(11, 0, 11, 0)
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 72)
        '
        'ToolStripLabel5
        '
        Me.ToolStripLabel5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        Me.ToolStripLabel5.Size = New System.Drawing.Size(13, 69)
        Me.ToolStripLabel5.Text = "Tools"
        Me.ToolStripLabel5.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'cmdFind
        '
        Me.cmdFind.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdFind.Image = CType(resources.GetObject("cmdFind.Image"), System.Drawing.Image)
        Me.cmdFind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.Size = New System.Drawing.Size(36, 69)
        Me.cmdFind.ToolTipText = "Ctrl+F"
        '
        'cmdPrg66
        '
        Me.cmdPrg66.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdPrg66.Image = CType(resources.GetObject("cmdPrg66.Image"), System.Drawing.Image)
        Me.cmdPrg66.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPrg66.Name = "cmdPrg66"
        Me.cmdPrg66.Size = New System.Drawing.Size(36, 69)
        Me.cmdPrg66.Text = "ToolStripButton1"
        '
        'cmdFlagsSummary
        '
        Me.cmdFlagsSummary.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdFlagsSummary.Image = CType(resources.GetObject("cmdFlagsSummary.Image"), System.Drawing.Image)
        Me.cmdFlagsSummary.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdFlagsSummary.Name = "cmdFlagsSummary"
        Me.cmdFlagsSummary.Size = New System.Drawing.Size(36, 69)
        Me.cmdFlagsSummary.Text = "Flags Summary"
        '
        'cmdIOs
        '
        Me.cmdIOs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdIOs.Image = CType(resources.GetObject("cmdIOs.Image"), System.Drawing.Image)
        Me.cmdIOs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdIOs.Name = "cmdIOs"
        Me.cmdIOs.Size = New System.Drawing.Size(36, 69)
        Me.cmdIOs.Text = "ToolStripButton1"
        '
        'cmdQuickHelp
        '
        Me.cmdQuickHelp.AutoSize = False
        Me.cmdQuickHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdQuickHelp.Image = CType(resources.GetObject("cmdQuickHelp.Image"), System.Drawing.Image)
        Me.cmdQuickHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdQuickHelp.Name = "cmdQuickHelp"
        Me.cmdQuickHelp.Size = New System.Drawing.Size(36, 36)
        Me.cmdQuickHelp.ToolTipText = "F1"
        '
        'tmrUSBdevice
        '
        Me.tmrUSBdevice.Interval = 5000
        '
        'bgdWorker
        '
        Me.bgdWorker.WorkerSupportsCancellation = True
        '
        'toolTip
        '
        Me.toolTip.IsBalloon = True
        '
        'img32Box
        '
        Me.img32Box.ImageStream = CType(resources.GetObject("img32Box.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img32Box.TransparentColor = System.Drawing.Color.Transparent
        Me.img32Box.Images.SetKeyName(0, "USB_OFF32")
        Me.img32Box.Images.SetKeyName(1, "USB_CHECK32")
        Me.img32Box.Images.SetKeyName(2, "USB_ON32")
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1135, 613)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.MenuBar)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuBar
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmMain"
        Me.Text = "frmMain"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.MenuBar.ResumeLayout(False)
        Me.MenuBar.PerformLayout()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
