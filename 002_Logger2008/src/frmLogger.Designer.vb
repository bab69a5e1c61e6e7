Partial Class frmLogger
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogger))
        Me.cmdStartPolling = New System.Windows.Forms.Button
        Me.tmrTreat = New System.Windows.Forms.Timer(Me.components)
        Me.cmdStopPolling = New System.Windows.Forms.Button
        Me.bgWorker = New System.ComponentModel.BackgroundWorker
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.ToolStripMain = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.cmdOpen = New System.Windows.Forms.ToolStripButton
        Me.cmdClose = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.cmdUSBstatus = New System.Windows.Forms.ToolStripButton
        Me.cmdStart = New System.Windows.Forms.ToolStripButton
        Me.cmdPause = New System.Windows.Forms.ToolStripButton
        Me.cmdResume = New System.Windows.Forms.ToolStripButton
        Me.cmdStop = New System.Windows.Forms.ToolStripButton
        Me.cmdBarcodes = New System.Windows.Forms.ToolStripButton
        Me.cmdGraphics = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel
        Me.cmdAlarms = New System.Windows.Forms.ToolStripButton
        Me.cmdInstruments = New System.Windows.Forms.ToolStripButton
        Me.cmdDatabase = New System.Windows.Forms.ToolStripButton
        Me.cmdBaskets = New System.Windows.Forms.ToolStripButton
        Me.cmdPrintout = New System.Windows.Forms.ToolStripButton
        Me.cmdMaintenances = New System.Windows.Forms.ToolStripButton
        Me.cmdSMS = New System.Windows.Forms.ToolStripButton
        Me.cmdInterventions = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel
        Me.cmdSettings = New System.Windows.Forms.ToolStripButton
        Me.cmdLogSettings = New System.Windows.Forms.ToolStripButton
        Me.SimSep = New System.Windows.Forms.ToolStripSeparator
        Me.SimLabel = New System.Windows.Forms.ToolStripLabel
        Me.SimButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.HelpLabel = New System.Windows.Forms.ToolStripLabel
        Me.cmdHelp = New System.Windows.Forms.ToolStripButton
        Me.StaStrip = New System.Windows.Forms.StatusStrip
        Me.staDate = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusProgress = New System.Windows.Forms.ToolStripProgressBar
        Me.staLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblOperator = New System.Windows.Forms.ToolStripStatusLabel
        Me.LatestCodeLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.LatestBarcodeLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.mnuStrip = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLoginOperator = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOperators = New System.Windows.Forms.ToolStripMenuItem
        Me.SupervisorPasswordMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuClose = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuLanguages = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLogger = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEnableLicence = New System.Windows.Forms.ToolStripMenuItem
        Me.zmnuEnableLicence = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCheckUsb = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuStart = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStop = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPausePolling = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuResumePolling = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuInstruments = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGraphics = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExpand = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCollapse = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuToolbar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToggleText = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuReports = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAlarms = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDatabase = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBaskets = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPrintout = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMaintenances = New System.Windows.Forms.ToolStripMenuItem
        Me.InterventionsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.NodePropertiesMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSynchronizeWithFSAFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSynchronizeWithFSAFileSpacer = New System.Windows.Forms.ToolStripSeparator
        Me.mnuStartNewDB = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCheckMaintenances = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLogSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCellContents = New System.Windows.Forms.ToolStripMenuItem
        Me.SMSmenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuContents = New System.Windows.Forms.ToolStripMenuItem
        Me.IconsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator
        Me.RecreateHelpMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDralaliaMode = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStopIPU = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStepIPU = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStartIPU = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuIPU = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuPause = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuResume = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRefreshSubscriptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDebugList = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRefreshLogicWireSubscriptions = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FilterInstrumentsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLicence = New System.Windows.Forms.ToolStripMenuItem
        Me.SimulationMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.StartSimulationMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripSeparator
        Me.DimensionsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.CoordinatesMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.txttest = New System.Windows.Forms.TextBox
        Me.tvwBox = New System.Windows.Forms.TreeView
        Me.mnuPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuID = New System.Windows.Forms.ToolStripMenuItem
        Me.RegisterVisitMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MaxBasketsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBasket = New System.Windows.Forms.ToolStripMenuItem
        Me.Sep1 = New System.Windows.Forms.ToolStripSeparator
        Me.MaintenanceDoneMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.EditMaintenanceMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.AddMaintenanceMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveMaintenanceMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.Sep2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuIntervention = New System.Windows.Forms.ToolStripMenuItem
        Me.imgBox = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripTree = New System.Windows.Forms.ToolStrip
        Me.cmdCheck = New System.Windows.Forms.ToolStripButton
        Me.lstBaskets = New System.Windows.Forms.ListView
        Me.PositionIndex = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.lstLog = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ToolStripListBox = New System.Windows.Forms.ToolStrip
        Me.mnuAfterItems = New System.Windows.Forms.ToolStripDropDownButton
        Me.mnuClearNow = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuNever = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu10000 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu1000 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnu100 = New System.Windows.Forms.ToolStripMenuItem
        Me.txtBox = New System.Windows.Forms.RichTextBox
        Me.lstBox = New System.Windows.Forms.ListView
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.tmrCheck = New System.Windows.Forms.Timer(Me.components)
        Me._tmrRead = New System.Windows.Forms.Timer(Me.components)
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.tmrSimulate = New System.Windows.Forms.Timer(Me.components)
        Me.tmrSubscriptions = New System.Windows.Forms.Timer(Me.components)
        Me.imgUSB = New System.Windows.Forms.ImageList(Me.components)
        Me.tmrSaveValues = New System.Windows.Forms.Timer(Me.components)
        Me.tmrMaintenance = New System.Windows.Forms.Timer(Me.components)
        Me.tmrLoggerPresent = New System.Windows.Forms.Timer(Me.components)
        Me.tmrResidence = New System.Windows.Forms.Timer(Me.components)
        Me.img32 = New System.Windows.Forms.ImageList(Me.components)
        Me.tmrSetpoint = New System.Windows.Forms.Timer(Me.components)
        Me.ImageTimer = New System.Windows.Forms.Timer(Me.components)
        Me.tmrSMSObject = New System.Windows.Forms.Timer(Me.components)
        Me.tmrCells = New System.Windows.Forms.Timer(Me.components)
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.lblLatestBarcode = New System.Windows.Forms.Label
        Me.tmrBarcode = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStripMain.SuspendLayout()
        Me.StaStrip.SuspendLayout()
        Me.mnuStrip.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.mnuPopup.SuspendLayout()
        Me.ToolStripTree.SuspendLayout()
        Me.ToolStripListBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdStartPolling
        '
        Me.cmdStartPolling.Location = New System.Drawing.Point(134, 260)
        Me.cmdStartPolling.Name = "cmdStartPolling"
        Me.cmdStartPolling.Size = New System.Drawing.Size(247, 23)
        Me.cmdStartPolling.TabIndex = 2
        Me.cmdStartPolling.Text = "Start Polling"
        Me.cmdStartPolling.UseVisualStyleBackColor = True
        '
        'tmrTreat
        '
        Me.tmrTreat.Interval = 50
        '
        'cmdStopPolling
        '
        Me.cmdStopPolling.Location = New System.Drawing.Point(156, 333)
        Me.cmdStopPolling.Name = "cmdStopPolling"
        Me.cmdStopPolling.Size = New System.Drawing.Size(247, 23)
        Me.cmdStopPolling.TabIndex = 3
        Me.cmdStopPolling.Text = "&Stop Polling"
        Me.cmdStopPolling.UseVisualStyleBackColor = True
        '
        'grpOptions
        '
        Me.grpOptions.Location = New System.Drawing.Point(462, 353)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(233, 100)
        Me.grpOptions.TabIndex = 0
        Me.grpOptions.TabStop = False
        Me.grpOptions.Text = "Options"
        '
        'ToolStripMain
        '
        Me.ToolStripMain.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripMain.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel2, Me.cmdOpen, Me.cmdClose, Me.ToolStripSeparator1, Me.ToolStripLabel1, Me.cmdUSBstatus, Me.cmdStart, Me.cmdPause, Me.cmdResume, Me.cmdStop, Me.cmdBarcodes, Me.cmdGraphics, Me.ToolStripSeparator5, Me.ToolStripLabel3, Me.cmdAlarms, Me.cmdInstruments, Me.cmdDatabase, Me.cmdBaskets, Me.cmdPrintout, Me.cmdMaintenances, Me.cmdSMS, Me.cmdInterventions, Me.ToolStripSeparator3, Me.ToolStripLabel5, Me.cmdSettings, Me.cmdLogSettings, Me.SimSep, Me.SimLabel, Me.SimButton, Me.ToolStripSeparator4, Me.HelpLabel, Me.cmdHelp})
        Me.ToolStripMain.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripMain.Name = "ToolStripMain"
        Me.ToolStripMain.Padding = New System.Windows.Forms.Padding(0, 5, 1, 0)
        Me.ToolStripMain.Size = New System.Drawing.Size(1220, 75)
        Me.ToolStripMain.TabIndex = 5
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(13, 67)
        Me.ToolStripLabel2.Text = "File"
        Me.ToolStripLabel2.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'cmdOpen
        '
        Me.cmdOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdOpen.Image = CType(resources.GetObject("cmdOpen.Image"), System.Drawing.Image)
        Me.cmdOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(36, 67)
        Me.cmdOpen.Text = "Open cmgx"
        Me.cmdOpen.ToolTipText = "Ctrl+O"
        '
        'cmdClose
        '
        Me.cmdClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"), System.Drawing.Image)
        Me.cmdClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(36, 67)
        Me.cmdClose.Text = "Close"
        Me.cmdClose.ToolTipText = "Alt+C"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(11, 0, 11, 0)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 70)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(13, 67)
        Me.ToolStripLabel1.Text = "Logger"
        Me.ToolStripLabel1.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'cmdUSBstatus
        '
        Me.cmdUSBstatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdUSBstatus.Image = CType(resources.GetObject("cmdUSBstatus.Image"), System.Drawing.Image)
        Me.cmdUSBstatus.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdUSBstatus.Name = "cmdUSBstatus"
        Me.cmdUSBstatus.Size = New System.Drawing.Size(36, 67)
        Me.cmdUSBstatus.Text = "Check USB"
        '
        'cmdStart
        '
        Me.cmdStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdStart.Image = CType(resources.GetObject("cmdStart.Image"), System.Drawing.Image)
        Me.cmdStart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(36, 67)
        Me.cmdStart.Text = "Start Logger"
        Me.cmdStart.ToolTipText = "Ctrl+R"
        '
        'cmdPause
        '
        Me.cmdPause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdPause.Image = CType(resources.GetObject("cmdPause.Image"), System.Drawing.Image)
        Me.cmdPause.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPause.Name = "cmdPause"
        Me.cmdPause.Size = New System.Drawing.Size(36, 67)
        Me.cmdPause.Text = "Pause"
        Me.cmdPause.ToolTipText = "Ctrl+P"
        '
        'cmdResume
        '
        Me.cmdResume.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdResume.Image = CType(resources.GetObject("cmdResume.Image"), System.Drawing.Image)
        Me.cmdResume.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdResume.Name = "cmdResume"
        Me.cmdResume.Size = New System.Drawing.Size(36, 67)
        Me.cmdResume.Text = "Resume"
        Me.cmdResume.ToolTipText = "Ctrl+T"
        '
        'cmdStop
        '
        Me.cmdStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdStop.Image = CType(resources.GetObject("cmdStop.Image"), System.Drawing.Image)
        Me.cmdStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(36, 67)
        Me.cmdStop.Text = "Stop Logger"
        Me.cmdStop.ToolTipText = "Ctrl+E"
        '
        'cmdBarcodes
        '
        Me.cmdBarcodes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdBarcodes.Image = CType(resources.GetObject("cmdBarcodes.Image"), System.Drawing.Image)
        Me.cmdBarcodes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdBarcodes.Name = "cmdBarcodes"
        Me.cmdBarcodes.Size = New System.Drawing.Size(36, 67)
        Me.cmdBarcodes.Text = "Barcode queue"
        Me.cmdBarcodes.Visible = False
        '
        'cmdGraphics
        '
        Me.cmdGraphics.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdGraphics.Image = CType(resources.GetObject("cmdGraphics.Image"), System.Drawing.Image)
        Me.cmdGraphics.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdGraphics.Name = "cmdGraphics"
        Me.cmdGraphics.Size = New System.Drawing.Size(36, 67)
        Me.cmdGraphics.Text = "ToolStripButton1"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Margin = New System.Windows.Forms.Padding(11, 0, 11, 0)
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 70)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(13, 67)
        Me.ToolStripLabel3.Text = "Reports"
        Me.ToolStripLabel3.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'cmdAlarms
        '
        Me.cmdAlarms.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdAlarms.Image = CType(resources.GetObject("cmdAlarms.Image"), System.Drawing.Image)
        Me.cmdAlarms.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmdAlarms.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdAlarms.Name = "cmdAlarms"
        Me.cmdAlarms.Size = New System.Drawing.Size(36, 67)
        Me.cmdAlarms.Text = "Alarms"
        Me.cmdAlarms.ToolTipText = "Ctrl+Shift+A"
        '
        'cmdInstruments
        '
        Me.cmdInstruments.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdInstruments.Image = CType(resources.GetObject("cmdInstruments.Image"), System.Drawing.Image)
        Me.cmdInstruments.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdInstruments.Name = "cmdInstruments"
        Me.cmdInstruments.Size = New System.Drawing.Size(36, 67)
        Me.cmdInstruments.Text = "Instruments"
        Me.cmdInstruments.ToolTipText = "Ctrl+I"
        '
        'cmdDatabase
        '
        Me.cmdDatabase.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdDatabase.Image = CType(resources.GetObject("cmdDatabase.Image"), System.Drawing.Image)
        Me.cmdDatabase.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdDatabase.Name = "cmdDatabase"
        Me.cmdDatabase.Size = New System.Drawing.Size(36, 67)
        Me.cmdDatabase.Text = "Baskets Analyzer"
        Me.cmdDatabase.ToolTipText = "Baskets Analyzer"
        '
        'cmdBaskets
        '
        Me.cmdBaskets.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdBaskets.Image = CType(resources.GetObject("cmdBaskets.Image"), System.Drawing.Image)
        Me.cmdBaskets.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdBaskets.Name = "cmdBaskets"
        Me.cmdBaskets.Size = New System.Drawing.Size(36, 67)
        Me.cmdBaskets.Text = "Baskets in Line"
        Me.cmdBaskets.ToolTipText = "Baskets in Line"
        '
        'cmdPrintout
        '
        Me.cmdPrintout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdPrintout.Image = CType(resources.GetObject("cmdPrintout.Image"), System.Drawing.Image)
        Me.cmdPrintout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPrintout.Name = "cmdPrintout"
        Me.cmdPrintout.Size = New System.Drawing.Size(36, 67)
        Me.cmdPrintout.Text = "Printouts"
        '
        'cmdMaintenances
        '
        Me.cmdMaintenances.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdMaintenances.Image = CType(resources.GetObject("cmdMaintenances.Image"), System.Drawing.Image)
        Me.cmdMaintenances.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMaintenances.Name = "cmdMaintenances"
        Me.cmdMaintenances.Size = New System.Drawing.Size(36, 67)
        Me.cmdMaintenances.Text = "Maintenances"
        Me.cmdMaintenances.ToolTipText = "Maintenance"
        '
        'cmdSMS
        '
        Me.cmdSMS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdSMS.Image = CType(resources.GetObject("cmdSMS.Image"), System.Drawing.Image)
        Me.cmdSMS.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSMS.Name = "cmdSMS"
        Me.cmdSMS.Size = New System.Drawing.Size(36, 67)
        Me.cmdSMS.Text = "SMS"
        Me.cmdSMS.ToolTipText = "SMS"
        '
        'cmdInterventions
        '
        Me.cmdInterventions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdInterventions.Image = CType(resources.GetObject("cmdInterventions.Image"), System.Drawing.Image)
        Me.cmdInterventions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdInterventions.Name = "cmdInterventions"
        Me.cmdInterventions.Size = New System.Drawing.Size(36, 67)
        Me.cmdInterventions.Text = "Interventions"
        Me.cmdInterventions.ToolTipText = "Interventions"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Margin = New System.Windows.Forms.Padding(11, 0, 11, 0)
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 70)
        '
        'ToolStripLabel5
        '
        Me.ToolStripLabel5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        Me.ToolStripLabel5.Size = New System.Drawing.Size(13, 67)
        Me.ToolStripLabel5.Text = "Tools"
        Me.ToolStripLabel5.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'cmdSettings
        '
        Me.cmdSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdSettings.Image = CType(resources.GetObject("cmdSettings.Image"), System.Drawing.Image)
        Me.cmdSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(36, 67)
        Me.cmdSettings.Text = "Settings"
        Me.cmdSettings.ToolTipText = "Ctrl+S"
        '
        'cmdLogSettings
        '
        Me.cmdLogSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdLogSettings.Image = CType(resources.GetObject("cmdLogSettings.Image"), System.Drawing.Image)
        Me.cmdLogSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdLogSettings.Name = "cmdLogSettings"
        Me.cmdLogSettings.Size = New System.Drawing.Size(36, 67)
        Me.cmdLogSettings.Text = "Log Settings"
        '
        'SimSep
        '
        Me.SimSep.Margin = New System.Windows.Forms.Padding(11, 0, 11, 0)
        Me.SimSep.Name = "SimSep"
        Me.SimSep.Size = New System.Drawing.Size(6, 70)
        '
        'SimLabel
        '
        Me.SimLabel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimLabel.Name = "SimLabel"
        Me.SimLabel.Size = New System.Drawing.Size(13, 67)
        Me.SimLabel.Text = "Simulation"
        Me.SimLabel.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        '
        'SimButton
        '
        Me.SimButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SimButton.Image = CType(resources.GetObject("SimButton.Image"), System.Drawing.Image)
        Me.SimButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SimButton.Name = "SimButton"
        Me.SimButton.Size = New System.Drawing.Size(36, 67)
        Me.SimButton.Text = "Simulation"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 70)
        Me.ToolStripSeparator4.Visible = False
        '
        'HelpLabel
        '
        Me.HelpLabel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpLabel.Name = "HelpLabel"
        Me.HelpLabel.Size = New System.Drawing.Size(13, 67)
        Me.HelpLabel.Text = "Help"
        Me.HelpLabel.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical270
        Me.HelpLabel.Visible = False
        '
        'cmdHelp
        '
        Me.cmdHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdHelp.Image = CType(resources.GetObject("cmdHelp.Image"), System.Drawing.Image)
        Me.cmdHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(36, 67)
        Me.cmdHelp.Text = "Help Contents"
        Me.cmdHelp.Visible = False
        '
        'StaStrip
        '
        Me.StaStrip.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StaStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.staDate, Me.StatusProgress, Me.staLabel, Me.lblOperator, Me.LatestCodeLabel, Me.LatestBarcodeLabel})
        Me.StaStrip.Location = New System.Drawing.Point(0, 601)
        Me.StaStrip.Name = "StaStrip"
        Me.StaStrip.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StaStrip.Size = New System.Drawing.Size(1220, 22)
        Me.StaStrip.TabIndex = 6
        '
        'staDate
        '
        Me.staDate.Name = "staDate"
        Me.staDate.Size = New System.Drawing.Size(70, 17)
        Me.staDate.Text = "Date Time"
        '
        'StatusProgress
        '
        Me.StatusProgress.Margin = New System.Windows.Forms.Padding(11, 3, 1, 3)
        Me.StatusProgress.Name = "StatusProgress"
        Me.StatusProgress.Size = New System.Drawing.Size(233, 16)
        Me.StatusProgress.Visible = False
        '
        'staLabel
        '
        Me.staLabel.Margin = New System.Windows.Forms.Padding(11, 3, 0, 2)
        Me.staLabel.Name = "staLabel"
        Me.staLabel.Size = New System.Drawing.Size(63, 17)
        Me.staLabel.Text = "staLabel"
        '
        'lblOperator
        '
        Me.lblOperator.Margin = New System.Windows.Forms.Padding(10, 3, 0, 2)
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Size = New System.Drawing.Size(175, 17)
        Me.lblOperator.Tag = "No Operator is logged in"
        Me.lblOperator.Text = "No Operator is logged in"
        '
        'LatestCodeLabel
        '
        Me.LatestCodeLabel.Margin = New System.Windows.Forms.Padding(10, 3, 0, 2)
        Me.LatestCodeLabel.Name = "LatestCodeLabel"
        Me.LatestCodeLabel.Size = New System.Drawing.Size(84, 17)
        Me.LatestCodeLabel.Text = "Latest Code"
        '
        'LatestBarcodeLabel
        '
        Me.LatestBarcodeLabel.Margin = New System.Windows.Forms.Padding(10, 3, 0, 2)
        Me.LatestBarcodeLabel.Name = "LatestBarcodeLabel"
        Me.LatestBarcodeLabel.Size = New System.Drawing.Size(105, 17)
        Me.LatestBarcodeLabel.Text = "Latest Barcode"
        '
        'mnuStrip
        '
        Me.mnuStrip.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuLanguages, Me.mnuLogger, Me.mnuView, Me.mnuReports, Me.mnuTools, Me.mnuHelp, Me.mnuDralaliaMode, Me.mnuLicence, Me.SimulationMenu})
        Me.mnuStrip.Location = New System.Drawing.Point(0, 0)
        Me.mnuStrip.Name = "mnuStrip"
        Me.mnuStrip.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.mnuStrip.Size = New System.Drawing.Size(1220, 24)
        Me.mnuStrip.TabIndex = 7
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpen, Me.mnuLoginOperator, Me.ToolStripMenuItem15, Me.mnuOperators, Me.SupervisorPasswordMenu, Me.ToolStripMenuItem1, Me.mnuClose, Me.ToolStripMenuItem2, Me.mnuExit, Me.ToolStripMenuItem3})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(47, 20)
        Me.mnuFile.Text = "File"
        '
        'mnuOpen
        '
        Me.mnuOpen.Image = CType(resources.GetObject("mnuOpen.Image"), System.Drawing.Image)
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.ShortcutKeyDisplayString = "Ctrl+O"
        Me.mnuOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOpen.Size = New System.Drawing.Size(207, 22)
        Me.mnuOpen.Text = "Open cmgx"
        '
        'mnuLoginOperator
        '
        Me.mnuLoginOperator.Name = "mnuLoginOperator"
        Me.mnuLoginOperator.Size = New System.Drawing.Size(207, 22)
        Me.mnuLoginOperator.Text = "Login Operator"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(204, 6)
        '
        'mnuOperators
        '
        Me.mnuOperators.Name = "mnuOperators"
        Me.mnuOperators.Size = New System.Drawing.Size(207, 22)
        Me.mnuOperators.Text = "Operators"
        '
        'SupervisorPasswordMenu
        '
        Me.SupervisorPasswordMenu.Image = CType(resources.GetObject("SupervisorPasswordMenu.Image"), System.Drawing.Image)
        Me.SupervisorPasswordMenu.Name = "SupervisorPasswordMenu"
        Me.SupervisorPasswordMenu.Size = New System.Drawing.Size(207, 22)
        Me.SupervisorPasswordMenu.Text = "Supervisor Password"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(204, 6)
        '
        'mnuClose
        '
        Me.mnuClose.Image = CType(resources.GetObject("mnuClose.Image"), System.Drawing.Image)
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.ShortcutKeyDisplayString = "Alt+C"
        Me.mnuClose.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuClose.Size = New System.Drawing.Size(207, 22)
        Me.mnuClose.Text = "Close"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(204, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mnuExit.Size = New System.Drawing.Size(207, 22)
        Me.mnuExit.Text = "Exit"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(204, 6)
        '
        'mnuLanguages
        '
        Me.mnuLanguages.Name = "mnuLanguages"
        Me.mnuLanguages.Size = New System.Drawing.Size(82, 20)
        Me.mnuLanguages.Text = "Languages"
        '
        'mnuLogger
        '
        Me.mnuLogger.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEnableLicence, Me.zmnuEnableLicence, Me.mnuCheckUsb, Me.ToolStripMenuItem6, Me.mnuStart, Me.mnuStop, Me.mnuPausePolling, Me.mnuResumePolling, Me.ToolStripMenuItem4, Me.mnuRefresh, Me.ToolStripMenuItem8, Me.mnuInstruments, Me.mnuGraphics})
        Me.mnuLogger.Name = "mnuLogger"
        Me.mnuLogger.Size = New System.Drawing.Size(61, 20)
        Me.mnuLogger.Text = "Logger"
        '
        'mnuEnableLicence
        '
        Me.mnuEnableLicence.Image = CType(resources.GetObject("mnuEnableLicence.Image"), System.Drawing.Image)
        Me.mnuEnableLicence.Name = "mnuEnableLicence"
        Me.mnuEnableLicence.Size = New System.Drawing.Size(221, 22)
        Me.mnuEnableLicence.Text = "Enable Licence"
        '
        'zmnuEnableLicence
        '
        Me.zmnuEnableLicence.Name = "zmnuEnableLicence"
        Me.zmnuEnableLicence.Size = New System.Drawing.Size(218, 6)
        '
        'mnuCheckUsb
        '
        Me.mnuCheckUsb.Image = CType(resources.GetObject("mnuCheckUsb.Image"), System.Drawing.Image)
        Me.mnuCheckUsb.Name = "mnuCheckUsb"
        Me.mnuCheckUsb.Size = New System.Drawing.Size(221, 22)
        Me.mnuCheckUsb.Text = "Check USB"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(218, 6)
        '
        'mnuStart
        '
        Me.mnuStart.Image = CType(resources.GetObject("mnuStart.Image"), System.Drawing.Image)
        Me.mnuStart.Name = "mnuStart"
        Me.mnuStart.ShortcutKeyDisplayString = "Ctrl+R"
        Me.mnuStart.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuStart.Size = New System.Drawing.Size(221, 22)
        Me.mnuStart.Text = "Start Logger"
        '
        'mnuStop
        '
        Me.mnuStop.Image = CType(resources.GetObject("mnuStop.Image"), System.Drawing.Image)
        Me.mnuStop.Name = "mnuStop"
        Me.mnuStop.ShortcutKeyDisplayString = "Ctrl+E"
        Me.mnuStop.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuStop.Size = New System.Drawing.Size(221, 22)
        Me.mnuStop.Text = "Stop Logger"
        '
        'mnuPausePolling
        '
        Me.mnuPausePolling.Name = "mnuPausePolling"
        Me.mnuPausePolling.Size = New System.Drawing.Size(221, 22)
        Me.mnuPausePolling.Text = "Pause Polling"
        '
        'mnuResumePolling
        '
        Me.mnuResumePolling.Name = "mnuResumePolling"
        Me.mnuResumePolling.Size = New System.Drawing.Size(221, 22)
        Me.mnuResumePolling.Text = "Resume Polling"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(218, 6)
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Image = CType(resources.GetObject("mnuRefresh.Image"), System.Drawing.Image)
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(221, 22)
        Me.mnuRefresh.Text = "Refresh Subscriptions"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(218, 6)
        '
        'mnuInstruments
        '
        Me.mnuInstruments.Image = CType(resources.GetObject("mnuInstruments.Image"), System.Drawing.Image)
        Me.mnuInstruments.Name = "mnuInstruments"
        Me.mnuInstruments.ShortcutKeyDisplayString = "Ctrl+I"
        Me.mnuInstruments.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.mnuInstruments.Size = New System.Drawing.Size(221, 22)
        Me.mnuInstruments.Text = "Instruments"
        '
        'mnuGraphics
        '
        Me.mnuGraphics.Image = CType(resources.GetObject("mnuGraphics.Image"), System.Drawing.Image)
        Me.mnuGraphics.Name = "mnuGraphics"
        Me.mnuGraphics.ShortcutKeyDisplayString = "Ctrl+G"
        Me.mnuGraphics.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.mnuGraphics.Size = New System.Drawing.Size(221, 22)
        Me.mnuGraphics.Text = "Graphics"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExpand, Me.mnuCollapse, Me.ToolStripMenuItem7, Me.mnuToolbar, Me.mnuToggleText})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(47, 20)
        Me.mnuView.Text = "View"
        '
        'mnuExpand
        '
        Me.mnuExpand.Name = "mnuExpand"
        Me.mnuExpand.ShortcutKeyDisplayString = "Ctrl+A"
        Me.mnuExpand.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuExpand.Size = New System.Drawing.Size(207, 22)
        Me.mnuExpand.Text = "Expand All"
        '
        'mnuCollapse
        '
        Me.mnuCollapse.Name = "mnuCollapse"
        Me.mnuCollapse.ShortcutKeyDisplayString = "Ctrl+Q"
        Me.mnuCollapse.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.mnuCollapse.Size = New System.Drawing.Size(207, 22)
        Me.mnuCollapse.Text = "Collapse All"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(204, 6)
        '
        'mnuToolbar
        '
        Me.mnuToolbar.Checked = True
        Me.mnuToolbar.CheckOnClick = True
        Me.mnuToolbar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuToolbar.Name = "mnuToolbar"
        Me.mnuToolbar.ShortcutKeyDisplayString = "Ctrl+T"
        Me.mnuToolbar.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.mnuToolbar.Size = New System.Drawing.Size(207, 22)
        Me.mnuToolbar.Text = "Toolbar"
        '
        'mnuToggleText
        '
        Me.mnuToggleText.Checked = True
        Me.mnuToggleText.CheckOnClick = True
        Me.mnuToggleText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuToggleText.Name = "mnuToggleText"
        Me.mnuToggleText.Size = New System.Drawing.Size(207, 22)
        Me.mnuToggleText.Text = "Show Text"
        '
        'mnuReports
        '
        Me.mnuReports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAlarms, Me.mnuDatabase, Me.mnuBaskets, Me.mnuPrintout, Me.mnuMaintenances, Me.InterventionsMenu, Me.NodePropertiesMenu})
        Me.mnuReports.Name = "mnuReports"
        Me.mnuReports.ShortcutKeyDisplayString = ""
        Me.mnuReports.Size = New System.Drawing.Size(68, 20)
        Me.mnuReports.Text = "Reports"
        '
        'mnuAlarms
        '
        Me.mnuAlarms.Image = CType(resources.GetObject("mnuAlarms.Image"), System.Drawing.Image)
        Me.mnuAlarms.Name = "mnuAlarms"
        Me.mnuAlarms.ShortcutKeyDisplayString = "Ctrl+Shift+A"
        Me.mnuAlarms.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuAlarms.Size = New System.Drawing.Size(235, 22)
        Me.mnuAlarms.Text = "Alarms"
        '
        'mnuDatabase
        '
        Me.mnuDatabase.Image = My.Resources.Resources.Logger
        Me.mnuDatabase.Name = "mnuDatabase"
        Me.mnuDatabase.ShortcutKeyDisplayString = "Ctrl+D"
        Me.mnuDatabase.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mnuDatabase.Size = New System.Drawing.Size(235, 22)
        Me.mnuDatabase.Text = "Baskets Analyzer"
        '
        'mnuBaskets
        '
        Me.mnuBaskets.Image = My.Resources.Resources.BasketCyan
        Me.mnuBaskets.Name = "mnuBaskets"
        Me.mnuBaskets.ShortcutKeyDisplayString = "Ctrl+B"
        Me.mnuBaskets.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.mnuBaskets.Size = New System.Drawing.Size(235, 22)
        Me.mnuBaskets.Text = "Baskets in Line"
        '
        'mnuPrintout
        '
        Me.mnuPrintout.Image = My.Resources.Resources.Printer
        Me.mnuPrintout.Name = "mnuPrintout"
        Me.mnuPrintout.ShortcutKeyDisplayString = "Ctrl+P"
        Me.mnuPrintout.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuPrintout.Size = New System.Drawing.Size(235, 22)
        Me.mnuPrintout.Text = "Printouts"
        '
        'mnuMaintenances
        '
        Me.mnuMaintenances.Image = CType(resources.GetObject("mnuMaintenances.Image"), System.Drawing.Image)
        Me.mnuMaintenances.Name = "mnuMaintenances"
        Me.mnuMaintenances.ShortcutKeyDisplayString = "Ctrl+M"
        Me.mnuMaintenances.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.mnuMaintenances.Size = New System.Drawing.Size(235, 22)
        Me.mnuMaintenances.Text = "Maintenances"
        '
        'InterventionsMenu
        '
        Me.InterventionsMenu.Image = CType(resources.GetObject("InterventionsMenu.Image"), System.Drawing.Image)
        Me.InterventionsMenu.Name = "InterventionsMenu"
        Me.InterventionsMenu.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.InterventionsMenu.Size = New System.Drawing.Size(235, 22)
        Me.InterventionsMenu.Text = "Interventions"
        '
        'NodePropertiesMenu
        '
        Me.NodePropertiesMenu.Name = "NodePropertiesMenu"
        Me.NodePropertiesMenu.ShortcutKeyDisplayString = "Ctrl+N"
        Me.NodePropertiesMenu.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NodePropertiesMenu.Size = New System.Drawing.Size(235, 22)
        Me.NodePropertiesMenu.Text = "Node Properties"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSynchronizeWithFSAFile, Me.mnuSynchronizeWithFSAFileSpacer, Me.mnuStartNewDB, Me.ToolStripMenuItem9, Me.mnuCheckMaintenances, Me.ToolStripMenuItem12, Me.mnuSettings, Me.mnuLogSettings, Me.mnuCellContents, Me.SMSmenu})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(54, 20)
        Me.mnuTools.Text = "Tools"
        '
        'mnuSynchronizeWithFSAFile
        '
        Me.mnuSynchronizeWithFSAFile.Name = "mnuSynchronizeWithFSAFile"
        Me.mnuSynchronizeWithFSAFile.Size = New System.Drawing.Size(375, 22)
        Me.mnuSynchronizeWithFSAFile.Text = "Synchronize with .FSA file"
        '
        'mnuSynchronizeWithFSAFileSpacer
        '
        Me.mnuSynchronizeWithFSAFileSpacer.Name = "mnuSynchronizeWithFSAFileSpacer"
        Me.mnuSynchronizeWithFSAFileSpacer.Size = New System.Drawing.Size(372, 6)
        '
        'mnuStartNewDB
        '
        Me.mnuStartNewDB.Image = My.Resources.Resources.Logger
        Me.mnuStartNewDB.Name = "mnuStartNewDB"
        Me.mnuStartNewDB.Size = New System.Drawing.Size(375, 22)
        Me.mnuStartNewDB.Text = "Start New Database"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(372, 6)
        '
        'mnuCheckMaintenances
        '
        Me.mnuCheckMaintenances.Image = CType(resources.GetObject("mnuCheckMaintenances.Image"), System.Drawing.Image)
        Me.mnuCheckMaintenances.Name = "mnuCheckMaintenances"
        Me.mnuCheckMaintenances.Size = New System.Drawing.Size(375, 22)
        Me.mnuCheckMaintenances.Text = "Check Maintenances"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(372, 6)
        '
        'mnuSettings
        '
        Me.mnuSettings.Image = CType(resources.GetObject("mnuSettings.Image"), System.Drawing.Image)
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.ShortcutKeyDisplayString = "Ctrl+S"
        Me.mnuSettings.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSettings.Size = New System.Drawing.Size(375, 22)
        Me.mnuSettings.Text = "Settings"
        '
        'mnuLogSettings
        '
        Me.mnuLogSettings.Image = CType(resources.GetObject("mnuLogSettings.Image"), System.Drawing.Image)
        Me.mnuLogSettings.Name = "mnuLogSettings"
        Me.mnuLogSettings.Size = New System.Drawing.Size(375, 22)
        Me.mnuLogSettings.Text = "Log Settings"
        '
        'mnuCellContents
        '
        Me.mnuCellContents.Enabled = False
        Me.mnuCellContents.Image = CType(resources.GetObject("mnuCellContents.Image"), System.Drawing.Image)
        Me.mnuCellContents.Name = "mnuCellContents"
        Me.mnuCellContents.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuCellContents.Size = New System.Drawing.Size(375, 22)
        Me.mnuCellContents.Text = "Cell Contents and Descriptions"
        '
        'SMSmenu
        '
        Me.SMSmenu.Image = CType(resources.GetObject("SMSmenu.Image"), System.Drawing.Image)
        Me.SMSmenu.Name = "SMSmenu"
        Me.SMSmenu.Size = New System.Drawing.Size(375, 22)
        Me.SMSmenu.Text = "SMS"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuContents, Me.IconsToolStripMenuItem, Me.ToolStripMenuItem13, Me.RecreateHelpMenu, Me.ToolStripMenuItem14, Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(47, 20)
        Me.mnuHelp.Text = "Help"
        '
        'mnuContents
        '
        Me.mnuContents.Image = CType(resources.GetObject("mnuContents.Image"), System.Drawing.Image)
        Me.mnuContents.Name = "mnuContents"
        Me.mnuContents.ShortcutKeyDisplayString = "F1"
        Me.mnuContents.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuContents.Size = New System.Drawing.Size(186, 22)
        Me.mnuContents.Text = "Help Contents"
        Me.mnuContents.Visible = False
        '
        'IconsToolStripMenuItem
        '
        Me.IconsToolStripMenuItem.Image = CType(resources.GetObject("IconsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.IconsToolStripMenuItem.Name = "IconsToolStripMenuItem"
        Me.IconsToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.IconsToolStripMenuItem.Text = "Icons"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(183, 6)
        '
        'RecreateHelpMenu
        '
        Me.RecreateHelpMenu.Name = "RecreateHelpMenu"
        Me.RecreateHelpMenu.Size = New System.Drawing.Size(186, 22)
        Me.RecreateHelpMenu.Text = "Recreate Help"
        Me.RecreateHelpMenu.Visible = False
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(183, 6)
        Me.ToolStripMenuItem14.Visible = False
        '
        'mnuAbout
        '
        Me.mnuAbout.Image = CType(resources.GetObject("mnuAbout.Image"), System.Drawing.Image)
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(186, 22)
        Me.mnuAbout.Text = "About"
        '
        'mnuDralaliaMode
        '
        Me.mnuDralaliaMode.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuStopIPU, Me.mnuStepIPU, Me.mnuStartIPU, Me.mnuIPU, Me.ToolStripMenuItem10, Me.mnuPause, Me.mnuResume, Me.ToolStripMenuItem5, Me.mnuRefreshSubscriptions, Me.mnuDebugList, Me.mnuRefreshLogicWireSubscriptions, Me.SaveLogToolStripMenuItem, Me.FilterInstrumentsMenu})
        Me.mnuDralaliaMode.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.mnuDralaliaMode.Name = "mnuDralaliaMode"
        Me.mnuDralaliaMode.Overflow = System.Windows.Forms.ToolStripItemOverflow.AsNeeded
        Me.mnuDralaliaMode.Size = New System.Drawing.Size(82, 20)
        Me.mnuDralaliaMode.Text = "Dralalia Mode"
        '
        'mnuStopIPU
        '
        Me.mnuStopIPU.Name = "mnuStopIPU"
        Me.mnuStopIPU.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.mnuStopIPU.Size = New System.Drawing.Size(298, 22)
        Me.mnuStopIPU.Text = "Stop"
        '
        'mnuStepIPU
        '
        Me.mnuStepIPU.Name = "mnuStepIPU"
        Me.mnuStepIPU.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.mnuStepIPU.Size = New System.Drawing.Size(298, 22)
        Me.mnuStepIPU.Text = "Step"
        '
        'mnuStartIPU
        '
        Me.mnuStartIPU.Name = "mnuStartIPU"
        Me.mnuStartIPU.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.mnuStartIPU.Size = New System.Drawing.Size(298, 22)
        Me.mnuStartIPU.Text = "Start"
        '
        'mnuIPU
        '
        Me.mnuIPU.Name = "mnuIPU"
        Me.mnuIPU.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.mnuIPU.Size = New System.Drawing.Size(298, 22)
        Me.mnuIPU.Text = "Edit"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(295, 6)
        '
        'mnuPause
        '
        Me.mnuPause.Image = CType(resources.GetObject("mnuPause.Image"), System.Drawing.Image)
        Me.mnuPause.Name = "mnuPause"
        Me.mnuPause.Size = New System.Drawing.Size(298, 22)
        Me.mnuPause.Text = "Pause"
        '
        'mnuResume
        '
        Me.mnuResume.Image = CType(resources.GetObject("mnuResume.Image"), System.Drawing.Image)
        Me.mnuResume.Name = "mnuResume"
        Me.mnuResume.Size = New System.Drawing.Size(298, 22)
        Me.mnuResume.Text = "Resume"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(295, 6)
        '
        'mnuRefreshSubscriptions
        '
        Me.mnuRefreshSubscriptions.Name = "mnuRefreshSubscriptions"
        Me.mnuRefreshSubscriptions.Size = New System.Drawing.Size(298, 22)
        Me.mnuRefreshSubscriptions.Text = "Refresh Subscriptions"
        '
        'mnuDebugList
        '
        Me.mnuDebugList.CheckOnClick = True
        Me.mnuDebugList.Name = "mnuDebugList"
        Me.mnuDebugList.Size = New System.Drawing.Size(298, 22)
        Me.mnuDebugList.Text = "Debug List"
        '
        'mnuRefreshLogicWireSubscriptions
        '
        Me.mnuRefreshLogicWireSubscriptions.Name = "mnuRefreshLogicWireSubscriptions"
        Me.mnuRefreshLogicWireSubscriptions.Size = New System.Drawing.Size(298, 22)
        Me.mnuRefreshLogicWireSubscriptions.Text = "Refresh Logic Wire Subscriptions"
        '
        'SaveLogToolStripMenuItem
        '
        Me.SaveLogToolStripMenuItem.Name = "SaveLogToolStripMenuItem"
        Me.SaveLogToolStripMenuItem.Size = New System.Drawing.Size(298, 22)
        Me.SaveLogToolStripMenuItem.Text = "Save Log"
        '
        'FilterInstrumentsMenu
        '
        Me.FilterInstrumentsMenu.CheckOnClick = True
        Me.FilterInstrumentsMenu.Name = "FilterInstrumentsMenu"
        Me.FilterInstrumentsMenu.Size = New System.Drawing.Size(298, 22)
        Me.FilterInstrumentsMenu.Text = "Filter Instruments"
        '
        'mnuLicence
        '
        Me.mnuLicence.Name = "mnuLicence"
        Me.mnuLicence.Size = New System.Drawing.Size(117, 20)
        Me.mnuLicence.Text = "Logger Licence"
        '
        'SimulationMenu
        '
        Me.SimulationMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartSimulationMenu, Me.ToolStripMenuItem16, Me.DimensionsMenu, Me.CoordinatesMenu})
        Me.SimulationMenu.Name = "SimulationMenu"
        Me.SimulationMenu.Size = New System.Drawing.Size(89, 20)
        Me.SimulationMenu.Text = "Simulation"
        '
        'StartSimulationMenu
        '
        Me.StartSimulationMenu.Name = "StartSimulationMenu"
        Me.StartSimulationMenu.ShortcutKeyDisplayString = "Ctrl+Ins"
        Me.StartSimulationMenu.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Insert), System.Windows.Forms.Keys)
        Me.StartSimulationMenu.Size = New System.Drawing.Size(249, 22)
        Me.StartSimulationMenu.Text = "Start Simulation"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(246, 6)
        '
        'DimensionsMenu
        '
        Me.DimensionsMenu.Name = "DimensionsMenu"
        Me.DimensionsMenu.Size = New System.Drawing.Size(249, 22)
        Me.DimensionsMenu.Text = "Dimensions"
        '
        'CoordinatesMenu
        '
        Me.CoordinatesMenu.Name = "CoordinatesMenu"
        Me.CoordinatesMenu.Size = New System.Drawing.Size(249, 22)
        Me.CoordinatesMenu.Text = "Coordinates"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 99)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.txttest)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvwBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ToolStripTree)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lstBaskets)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lstLog)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ToolStripListBox)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtBox)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lstBox)
        Me.SplitContainer1.Size = New System.Drawing.Size(1220, 502)
        Me.SplitContainer1.SplitterDistance = 579
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 8
        '
        'txttest
        '
        Me.txttest.Location = New System.Drawing.Point(281, 51)
        Me.txttest.Name = "txttest"
        Me.txttest.Size = New System.Drawing.Size(222, 21)
        Me.txttest.TabIndex = 10
        Me.txttest.Text = "2,110,63,13"
        Me.txttest.Visible = False
        '
        'tvwBox
        '
        Me.tvwBox.CausesValidation = False
        Me.tvwBox.CheckBoxes = True
        Me.tvwBox.ContextMenuStrip = Me.mnuPopup
        Me.tvwBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwBox.HideSelection = False
        Me.tvwBox.ImageIndex = 0
        Me.tvwBox.ImageList = Me.imgBox
        Me.tvwBox.Location = New System.Drawing.Point(0, 25)
        Me.tvwBox.Name = "tvwBox"
        Me.tvwBox.SelectedImageIndex = 0
        Me.tvwBox.Size = New System.Drawing.Size(579, 477)
        Me.tvwBox.TabIndex = 2
        '
        'mnuPopup
        '
        Me.mnuPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuID, Me.RegisterVisitMenu, Me.MaxBasketsMenu, Me.mnuBasket, Me.Sep1, Me.MaintenanceDoneMenu, Me.EditMaintenanceMenu, Me.AddMaintenanceMenu, Me.RemoveMaintenanceMenu, Me.Sep2, Me.mnuIntervention})
        Me.mnuPopup.Name = "mnuPopup"
        Me.mnuPopup.Size = New System.Drawing.Size(190, 214)
        '
        'mnuID
        '
        Me.mnuID.Name = "mnuID"
        Me.mnuID.Size = New System.Drawing.Size(189, 22)
        Me.mnuID.Text = "Test"
        '
        'RegisterVisitMenu
        '
        Me.RegisterVisitMenu.CheckOnClick = True
        Me.RegisterVisitMenu.Name = "RegisterVisitMenu"
        Me.RegisterVisitMenu.Size = New System.Drawing.Size(189, 22)
        Me.RegisterVisitMenu.Text = "Register Visit"
        '
        'MaxBasketsMenu
        '
        Me.MaxBasketsMenu.Name = "MaxBasketsMenu"
        Me.MaxBasketsMenu.Size = New System.Drawing.Size(189, 22)
        Me.MaxBasketsMenu.Text = "Max Baskets"
        '
        'mnuBasket
        '
        Me.mnuBasket.Name = "mnuBasket"
        Me.mnuBasket.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.mnuBasket.Size = New System.Drawing.Size(189, 22)
        Me.mnuBasket.Text = "Basket"
        '
        'Sep1
        '
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(186, 6)
        '
        'MaintenanceDoneMenu
        '
        Me.MaintenanceDoneMenu.Name = "MaintenanceDoneMenu"
        Me.MaintenanceDoneMenu.Size = New System.Drawing.Size(189, 22)
        Me.MaintenanceDoneMenu.Text = "Maintenance Done"
        '
        'EditMaintenanceMenu
        '
        Me.EditMaintenanceMenu.Name = "EditMaintenanceMenu"
        Me.EditMaintenanceMenu.Size = New System.Drawing.Size(189, 22)
        Me.EditMaintenanceMenu.Text = "View Maintenance"
        '
        'AddMaintenanceMenu
        '
        Me.AddMaintenanceMenu.Name = "AddMaintenanceMenu"
        Me.AddMaintenanceMenu.Size = New System.Drawing.Size(189, 22)
        Me.AddMaintenanceMenu.Text = "Add Maintenance"
        '
        'RemoveMaintenanceMenu
        '
        Me.RemoveMaintenanceMenu.Name = "RemoveMaintenanceMenu"
        Me.RemoveMaintenanceMenu.Size = New System.Drawing.Size(189, 22)
        Me.RemoveMaintenanceMenu.Text = "Remove Maintenance"
        '
        'Sep2
        '
        Me.Sep2.Name = "Sep2"
        Me.Sep2.Size = New System.Drawing.Size(186, 6)
        '
        'mnuIntervention
        '
        Me.mnuIntervention.Name = "mnuIntervention"
        Me.mnuIntervention.Size = New System.Drawing.Size(189, 22)
        Me.mnuIntervention.Text = "Intervention"
        '
        'imgBox
        '
        Me.imgBox.ImageStream = CType(resources.GetObject("imgBox.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgBox.TransparentColor = System.Drawing.Color.Transparent
        Me.imgBox.Images.SetKeyName(0, "1 sensors")
        Me.imgBox.Images.SetKeyName(1, "2 sensors")
        Me.imgBox.Images.SetKeyName(2, "3 sensors")
        Me.imgBox.Images.SetKeyName(3, "4 sensors")
        Me.imgBox.Images.SetKeyName(4, "5 sensors")
        Me.imgBox.Images.SetKeyName(5, "6 sensors")
        Me.imgBox.Images.SetKeyName(6, "Accessory")
        Me.imgBox.Images.SetKeyName(7, "Activator")
        Me.imgBox.Images.SetKeyName(8, "Agitation")
        Me.imgBox.Images.SetKeyName(9, "Alarm")
        Me.imgBox.Images.SetKeyName(10, "Bar_Code_Reader")
        Me.imgBox.Images.SetKeyName(11, "Barcode1")
        Me.imgBox.Images.SetKeyName(12, "Barcode2")
        Me.imgBox.Images.SetKeyName(13, "Barcode Virtual")
        Me.imgBox.Images.SetKeyName(14, "BasketOnPosition")
        Me.imgBox.Images.SetKeyName(15, "Basket Remark")
        Me.imgBox.Images.SetKeyName(16, "Bell")
        Me.imgBox.Images.SetKeyName(17, "Bell2")
        Me.imgBox.Images.SetKeyName(18, "Blue Book")
        Me.imgBox.Images.SetKeyName(19, "Blue Motor")
        Me.imgBox.Images.SetKeyName(20, "Book_On_CD")
        Me.imgBox.Images.SetKeyName(21, "Brush")
        Me.imgBox.Images.SetKeyName(22, "Bus")
        Me.imgBox.Images.SetKeyName(23, "Cam")
        Me.imgBox.Images.SetKeyName(24, "Cam2")
        Me.imgBox.Images.SetKeyName(25, "Cart")
        Me.imgBox.Images.SetKeyName(26, "CD")
        Me.imgBox.Images.SetKeyName(27, "Chain Motor")
        Me.imgBox.Images.SetKeyName(28, "Check")
        Me.imgBox.Images.SetKeyName(29, "Check Air Flow")
        Me.imgBox.Images.SetKeyName(30, "Cleaning")
        Me.imgBox.Images.SetKeyName(31, "Clock")
        Me.imgBox.Images.SetKeyName(32, "CommX")
        Me.imgBox.Images.SetKeyName(33, "Compare")
        Me.imgBox.Images.SetKeyName(34, "Cone")
        Me.imgBox.Images.SetKeyName(35, "ConnectFilter")
        Me.imgBox.Images.SetKeyName(36, "Connection")
        Me.imgBox.Images.SetKeyName(37, "Cooling")
        Me.imgBox.Images.SetKeyName(38, "Cooling serpentine")
        Me.imgBox.Images.SetKeyName(39, "Coordinates")
        Me.imgBox.Images.SetKeyName(40, "CoordinateX")
        Me.imgBox.Images.SetKeyName(41, "CoordinateY")
        Me.imgBox.Images.SetKeyName(42, "CoordX")
        Me.imgBox.Images.SetKeyName(43, "CoordY")
        Me.imgBox.Images.SetKeyName(44, "Counter")
        Me.imgBox.Images.SetKeyName(45, "Cube")
        Me.imgBox.Images.SetKeyName(46, "cyan")
        Me.imgBox.Images.SetKeyName(47, "disabled")
        Me.imgBox.Images.SetKeyName(48, "Electrovalve")
        Me.imgBox.Images.SetKeyName(49, "Fan L-R")
        Me.imgBox.Images.SetKeyName(50, "Fan R-L")
        Me.imgBox.Images.SetKeyName(51, "Filter")
        Me.imgBox.Images.SetKeyName(52, "Filter D-U")
        Me.imgBox.Images.SetKeyName(53, "Filter L-R")
        Me.imgBox.Images.SetKeyName(54, "Filter R-L")
        Me.imgBox.Images.SetKeyName(55, "Filter U-D")
        Me.imgBox.Images.SetKeyName(56, "Find")
        Me.imgBox.Images.SetKeyName(57, "dralalia")
        Me.imgBox.Images.SetKeyName(58, "Installation")
        Me.imgBox.Images.SetKeyName(59, "Float BiLevel")
        Me.imgBox.Images.SetKeyName(60, "Float Max Level")
        Me.imgBox.Images.SetKeyName(61, "Float Min Level")
        Me.imgBox.Images.SetKeyName(62, "Float Normal Level")
        Me.imgBox.Images.SetKeyName(63, "Flow")
        Me.imgBox.Images.SetKeyName(64, "Font")
        Me.imgBox.Images.SetKeyName(65, "Free Graphic")
        Me.imgBox.Images.SetKeyName(66, "Free Graphical Object")
        Me.imgBox.Images.SetKeyName(67, "GeneratorPower")
        Me.imgBox.Images.SetKeyName(68, "Green Motor")
        Me.imgBox.Images.SetKeyName(69, "Heating")
        Me.imgBox.Images.SetKeyName(70, "Hot Air Dryer")
        Me.imgBox.Images.SetKeyName(71, "Indication")
        Me.imgBox.Images.SetKeyName(72, "Info")
        Me.imgBox.Images.SetKeyName(73, "Infrared Dryer")
        Me.imgBox.Images.SetKeyName(74, "Input Connector")
        Me.imgBox.Images.SetKeyName(75, "Instrument Disabled")
        Me.imgBox.Images.SetKeyName(76, "Instrument Icon")
        Me.imgBox.Images.SetKeyName(77, "IO Module")
        Me.imgBox.Images.SetKeyName(78, "Key")
        Me.imgBox.Images.SetKeyName(79, "Lamp")
        Me.imgBox.Images.SetKeyName(80, "Lamp3_OFF")
        Me.imgBox.Images.SetKeyName(81, "Lamp3_ON")
        Me.imgBox.Images.SetKeyName(82, "LampUV")
        Me.imgBox.Images.SetKeyName(83, "Lid")
        Me.imgBox.Images.SetKeyName(84, "Lock")
        Me.imgBox.Images.SetKeyName(85, "Locked")
        Me.imgBox.Images.SetKeyName(86, "Lockpad")
        Me.imgBox.Images.SetKeyName(87, "Logger")
        Me.imgBox.Images.SetKeyName(88, "Loudspeaker")
        Me.imgBox.Images.SetKeyName(89, "Manual")
        Me.imgBox.Images.SetKeyName(90, "Manual Basket")
        Me.imgBox.Images.SetKeyName(91, "Manual Valve")
        Me.imgBox.Images.SetKeyName(92, "Mixing point")
        Me.imgBox.Images.SetKeyName(93, "Modified")
        Me.imgBox.Images.SetKeyName(94, "Module")
        Me.imgBox.Images.SetKeyName(95, "Module C40")
        Me.imgBox.Images.SetKeyName(96, "Module VST")
        Me.imgBox.Images.SetKeyName(97, "NetPrinter")
        Me.imgBox.Images.SetKeyName(98, "NetServer")
        Me.imgBox.Images.SetKeyName(99, "No Image")
        Me.imgBox.Images.SetKeyName(100, "Oil")
        Me.imgBox.Images.SetKeyName(101, "ON OFF Switch")
        Me.imgBox.Images.SetKeyName(102, "OneWay")
        Me.imgBox.Images.SetKeyName(103, "Open")
        Me.imgBox.Images.SetKeyName(104, "Open Book")
        Me.imgBox.Images.SetKeyName(105, "Optical Basket Code Reader")
        Me.imgBox.Images.SetKeyName(106, "Optical Basket Code Reader x 1")
        Me.imgBox.Images.SetKeyName(107, "Optical Basket Code Reader x 2")
        Me.imgBox.Images.SetKeyName(108, "Optical Basket Code Reader x 3")
        Me.imgBox.Images.SetKeyName(109, "Optical Basket Code Reader x 4")
        Me.imgBox.Images.SetKeyName(110, "Optical Basket Code Reader x 5")
        Me.imgBox.Images.SetKeyName(111, "Optical Basket Code Reader x 6")
        Me.imgBox.Images.SetKeyName(112, "Other")
        Me.imgBox.Images.SetKeyName(113, "Outlet with valve")
        Me.imgBox.Images.SetKeyName(114, "Output Connector")
        Me.imgBox.Images.SetKeyName(115, "Oven")
        Me.imgBox.Images.SetKeyName(116, "Overhead 1 rail")
        Me.imgBox.Images.SetKeyName(117, "Overhead 2 rails")
        Me.imgBox.Images.SetKeyName(118, "Panel")
        Me.imgBox.Images.SetKeyName(119, "Phone")
        Me.imgBox.Images.SetKeyName(120, "Pneumatic")
        Me.imgBox.Images.SetKeyName(121, "Printer")
        Me.imgBox.Images.SetKeyName(122, "Programmer")
        Me.imgBox.Images.SetKeyName(123, "Pump")
        Me.imgBox.Images.SetKeyName(124, "Pump2")
        Me.imgBox.Images.SetKeyName(125, "PushButton")
        Me.imgBox.Images.SetKeyName(126, "Quadrasonic")
        Me.imgBox.Images.SetKeyName(127, "RealTree")
        Me.imgBox.Images.SetKeyName(128, "red")
        Me.imgBox.Images.SetKeyName(129, "Red Motor")
        Me.imgBox.Images.SetKeyName(130, "Refresh")
        Me.imgBox.Images.SetKeyName(131, "Report Options")
        Me.imgBox.Images.SetKeyName(132, "Screw")
        Me.imgBox.Images.SetKeyName(133, "Semaphore")
        Me.imgBox.Images.SetKeyName(134, "SemGreen")
        Me.imgBox.Images.SetKeyName(135, "SemRed")
        Me.imgBox.Images.SetKeyName(136, "SemYellow")
        Me.imgBox.Images.SetKeyName(137, "Sequence")
        Me.imgBox.Images.SetKeyName(138, "Setup")
        Me.imgBox.Images.SetKeyName(139, "Siren")
        Me.imgBox.Images.SetKeyName(140, "Special")
        Me.imgBox.Images.SetKeyName(141, "Spray Down")
        Me.imgBox.Images.SetKeyName(142, "Spray Left")
        Me.imgBox.Images.SetKeyName(143, "Spray Right")
        Me.imgBox.Images.SetKeyName(144, "Steam")
        Me.imgBox.Images.SetKeyName(145, "Stop")
        Me.imgBox.Images.SetKeyName(146, "Swords")
        Me.imgBox.Images.SetKeyName(147, "Tank")
        Me.imgBox.Images.SetKeyName(148, "Tank A")
        Me.imgBox.Images.SetKeyName(149, "Tank D")
        Me.imgBox.Images.SetKeyName(150, "Tank F")
        Me.imgBox.Images.SetKeyName(151, "Tank G")
        Me.imgBox.Images.SetKeyName(152, "Tank H")
        Me.imgBox.Images.SetKeyName(153, "Tank K")
        Me.imgBox.Images.SetKeyName(154, "Tank L")
        Me.imgBox.Images.SetKeyName(155, "Tank M")
        Me.imgBox.Images.SetKeyName(156, "Tank O")
        Me.imgBox.Images.SetKeyName(157, "Tank P")
        Me.imgBox.Images.SetKeyName(158, "Tank Q")
        Me.imgBox.Images.SetKeyName(159, "Tank R")
        Me.imgBox.Images.SetKeyName(160, "Tank U")
        Me.imgBox.Images.SetKeyName(161, "Tank W")
        Me.imgBox.Images.SetKeyName(162, "Tank Z")
        Me.imgBox.Images.SetKeyName(163, "Tap water")
        Me.imgBox.Images.SetKeyName(164, "Timer")
        Me.imgBox.Images.SetKeyName(165, "Tools")
        Me.imgBox.Images.SetKeyName(166, "Transducer")
        Me.imgBox.Images.SetKeyName(167, "Robot")
        Me.imgBox.Images.SetKeyName(168, "Ultrapure Water Tank")
        Me.imgBox.Images.SetKeyName(169, "Ultrasound")
        Me.imgBox.Images.SetKeyName(170, "Ultrasound Transducer")
        Me.imgBox.Images.SetKeyName(171, "Unlocked")
        Me.imgBox.Images.SetKeyName(172, "VacPump")
        Me.imgBox.Images.SetKeyName(173, "Vacuum Dryer")
        Me.imgBox.Images.SetKeyName(174, "Valve")
        Me.imgBox.Images.SetKeyName(175, "Varnish Cart")
        Me.imgBox.Images.SetKeyName(176, "World")
        Me.imgBox.Images.SetKeyName(177, "World2")
        Me.imgBox.Images.SetKeyName(178, "Wrench")
        Me.imgBox.Images.SetKeyName(179, "Yellow Book")
        Me.imgBox.Images.SetKeyName(180, "Yellow Motor")
        Me.imgBox.Images.SetKeyName(181, "USB_CHECK")
        Me.imgBox.Images.SetKeyName(182, "USB_OFF")
        Me.imgBox.Images.SetKeyName(183, "USB_ON")
        Me.imgBox.Images.SetKeyName(184, "Français")
        Me.imgBox.Images.SetKeyName(185, "Deutsch")
        Me.imgBox.Images.SetKeyName(186, "Italiano")
        Me.imgBox.Images.SetKeyName(187, "Español")
        Me.imgBox.Images.SetKeyName(188, "Svenska")
        Me.imgBox.Images.SetKeyName(189, "English")
        Me.imgBox.Images.SetKeyName(190, "Close")
        Me.imgBox.Images.SetKeyName(191, "RdCyan")
        Me.imgBox.Images.SetKeyName(192, "RdCyanGreen")
        Me.imgBox.Images.SetKeyName(193, "RdCyanRed")
        Me.imgBox.Images.SetKeyName(194, "RdCyanYellow")
        Me.imgBox.Images.SetKeyName(195, "RdGreen")
        Me.imgBox.Images.SetKeyName(196, "RdGreenGreen")
        Me.imgBox.Images.SetKeyName(197, "RdGreenRed")
        Me.imgBox.Images.SetKeyName(198, "RdGreenYellow")
        Me.imgBox.Images.SetKeyName(199, "RdYellow")
        Me.imgBox.Images.SetKeyName(200, "RdYellowGreen")
        Me.imgBox.Images.SetKeyName(201, "RdYellowRed")
        Me.imgBox.Images.SetKeyName(202, "RdYellowYellow")
        Me.imgBox.Images.SetKeyName(203, "RobotIdle")
        Me.imgBox.Images.SetKeyName(204, "RobotRun")
        Me.imgBox.Images.SetKeyName(205, "RobotRunBask")
        Me.imgBox.Images.SetKeyName(206, "RobotService")
        Me.imgBox.Images.SetKeyName(207, "RobotServiceBask")
        Me.imgBox.Images.SetKeyName(208, "RobotStep")
        Me.imgBox.Images.SetKeyName(209, "RobotStepBask")
        Me.imgBox.Images.SetKeyName(210, "RobotStopBask")
        Me.imgBox.Images.SetKeyName(211, "SqCyan")
        Me.imgBox.Images.SetKeyName(212, "SqCyanGreen")
        Me.imgBox.Images.SetKeyName(213, "SqCyanRed")
        Me.imgBox.Images.SetKeyName(214, "SqCyanYellow")
        Me.imgBox.Images.SetKeyName(215, "SqGreen")
        Me.imgBox.Images.SetKeyName(216, "SqGreenGreen")
        Me.imgBox.Images.SetKeyName(217, "SqGreenRed")
        Me.imgBox.Images.SetKeyName(218, "SqGreenYellow")
        Me.imgBox.Images.SetKeyName(219, "User_Object")
        Me.imgBox.Images.SetKeyName(220, "SqYellowGreen")
        Me.imgBox.Images.SetKeyName(221, "SqYellowRed")
        Me.imgBox.Images.SetKeyName(222, "SqYellowYellow")
        Me.imgBox.Images.SetKeyName(223, "Tank")
        Me.imgBox.Images.SetKeyName(224, "Acid")
        Me.imgBox.Images.SetKeyName(225, "Tank D")
        Me.imgBox.Images.SetKeyName(226, "Corrosion Inhibitor")
        Me.imgBox.Images.SetKeyName(227, "Tank G")
        Me.imgBox.Images.SetKeyName(228, "Acid Detergent")
        Me.imgBox.Images.SetKeyName(229, "Dewatering")
        Me.imgBox.Images.SetKeyName(230, "Alcaline Detergent")
        Me.imgBox.Images.SetKeyName(231, "Dip Coating Primer")
        Me.imgBox.Images.SetKeyName(232, "Emulsion of o-w")
        Me.imgBox.Images.SetKeyName(233, "Demineralized Water")
        Me.imgBox.Images.SetKeyName(234, "Neutral Detergent")
        Me.imgBox.Images.SetKeyName(235, "City Water")
        Me.imgBox.Images.SetKeyName(236, "Ultrapure Water")
        Me.imgBox.Images.SetKeyName(237, "Dip Coating Varnish")
        Me.imgBox.Images.SetKeyName(238, "User Defined Liquid")
        Me.imgBox.Images.SetKeyName(239, "Cleaning_Line")
        Me.imgBox.Images.SetKeyName(240, "Bar_Code_Reader2")
        Me.imgBox.Images.SetKeyName(241, "Master_Basket")
        Me.imgBox.Images.SetKeyName(242, "BasketGreen")
        Me.imgBox.Images.SetKeyName(243, "BasketRed")
        Me.imgBox.Images.SetKeyName(244, "BasketYellow")
        Me.imgBox.Images.SetKeyName(245, "RobotRunBaskRed")
        Me.imgBox.Images.SetKeyName(246, "RobotRunBaskYellow")
        Me.imgBox.Images.SetKeyName(247, "RobotIdleBask")
        Me.imgBox.Images.SetKeyName(248, "RobotIdleBaskGreen")
        Me.imgBox.Images.SetKeyName(249, "RobotIdleBaskRed")
        Me.imgBox.Images.SetKeyName(250, "RobotIdleBaskYellow")
        Me.imgBox.Images.SetKeyName(251, "RobotRunBaskGreen")
        Me.imgBox.Images.SetKeyName(252, "RobotServiceBaskGreen")
        Me.imgBox.Images.SetKeyName(253, "RobotServiceBaskRed")
        Me.imgBox.Images.SetKeyName(254, "RobotStepBaskGreen")
        Me.imgBox.Images.SetKeyName(255, "RobotStepBaskRed")
        Me.imgBox.Images.SetKeyName(256, "RobotStepBaskYellow")
        Me.imgBox.Images.SetKeyName(257, "RobotStopBaskGreen")
        Me.imgBox.Images.SetKeyName(258, "RobotStopBaskRed")
        Me.imgBox.Images.SetKeyName(259, "RobotStopBaskYellow")
        Me.imgBox.Images.SetKeyName(260, "RobotStop")
        Me.imgBox.Images.SetKeyName(261, "MaintenanceGreen")
        Me.imgBox.Images.SetKeyName(262, "MaintenanceRed")
        Me.imgBox.Images.SetKeyName(263, "MaintenanceYellow")
        Me.imgBox.Images.SetKeyName(264, "Master Baskets")
        Me.imgBox.Images.SetKeyName(265, "Control_Panel")
        Me.imgBox.Images.SetKeyName(266, "Alarm32red")
        Me.imgBox.Images.SetKeyName(267, "Digital_Alarm")
        Me.imgBox.Images.SetKeyName(268, "AlarmGreen")
        Me.imgBox.Images.SetKeyName(269, "AlarmRed")
        Me.imgBox.Images.SetKeyName(270, "AlarmYellow")
        Me.imgBox.Images.SetKeyName(271, "Liftout")
        Me.imgBox.Images.SetKeyName(272, "blank")
        Me.imgBox.Images.SetKeyName(273, "LW")
        Me.imgBox.Images.SetKeyName(274, "LW_Dig")
        Me.imgBox.Images.SetKeyName(275, "LogicWires")
        Me.imgBox.Images.SetKeyName(276, "Organic Solvent")
        Me.imgBox.Images.SetKeyName(277, "Graphics")
        '
        'ToolStripTree
        '
        Me.ToolStripTree.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdCheck})
        Me.ToolStripTree.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripTree.Name = "ToolStripTree"
        Me.ToolStripTree.Size = New System.Drawing.Size(579, 25)
        Me.ToolStripTree.TabIndex = 1
        '
        'cmdCheck
        '
        Me.cmdCheck.CheckOnClick = True
        Me.cmdCheck.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.cmdCheck.Image = CType(resources.GetObject("cmdCheck.Image"), System.Drawing.Image)
        Me.cmdCheck.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Size = New System.Drawing.Size(256, 22)
        Me.cmdCheck.Text = "Affect baskets: Check / Uncheck All"
        Me.cmdCheck.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'lstBaskets
        '
        Me.lstBaskets.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(254, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.lstBaskets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.PositionIndex, Me.ColumnHeader3})
        Me.lstBaskets.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstBaskets.GridLines = True
        Me.lstBaskets.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstBaskets.Location = New System.Drawing.Point(64, 25)
        Me.lstBaskets.Name = "lstBaskets"
        Me.lstBaskets.Size = New System.Drawing.Size(405, 453)
        Me.lstBaskets.TabIndex = 4
        Me.lstBaskets.UseCompatibleStateImageBehavior = False
        Me.lstBaskets.View = System.Windows.Forms.View.Details
        Me.lstBaskets.Visible = False
        '
        'PositionIndex
        '
        Me.PositionIndex.Text = "Index"
        Me.PositionIndex.Width = 50
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Basket"
        Me.ColumnHeader3.Width = 300
        '
        'lstLog
        '
        Me.lstLog.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lstLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstLog.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLog.GridLines = True
        Me.lstLog.Location = New System.Drawing.Point(0, 0)
        Me.lstLog.MultiSelect = False
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(636, 502)
        Me.lstLog.TabIndex = 3
        Me.lstLog.UseCompatibleStateImageBehavior = False
        Me.lstLog.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 128
        '
        'ToolStripListBox
        '
        Me.ToolStripListBox.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripListBox.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAfterItems})
        Me.ToolStripListBox.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripListBox.Name = "ToolStripListBox"
        Me.ToolStripListBox.Size = New System.Drawing.Size(516, 25)
        Me.ToolStripListBox.TabIndex = 2
        Me.ToolStripListBox.Visible = False
        '
        'mnuAfterItems
        '
        Me.mnuAfterItems.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuAfterItems.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuClearNow, Me.ToolStripMenuItem11, Me.mnuNever, Me.mnu10000, Me.mnu1000, Me.mnu100})
        Me.mnuAfterItems.Image = CType(resources.GetObject("mnuAfterItems.Image"), System.Drawing.Image)
        Me.mnuAfterItems.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuAfterItems.Name = "mnuAfterItems"
        Me.mnuAfterItems.Size = New System.Drawing.Size(174, 22)
        Me.mnuAfterItems.Text = "Clear List Automatically After"
        '
        'mnuClearNow
        '
        Me.mnuClearNow.Name = "mnuClearNow"
        Me.mnuClearNow.Size = New System.Drawing.Size(139, 22)
        Me.mnuClearNow.Text = "Clear Now"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(136, 6)
        '
        'mnuNever
        '
        Me.mnuNever.CheckOnClick = True
        Me.mnuNever.Name = "mnuNever"
        Me.mnuNever.Size = New System.Drawing.Size(139, 22)
        Me.mnuNever.Text = "Never"
        '
        'mnu10000
        '
        Me.mnu10000.CheckOnClick = True
        Me.mnu10000.Name = "mnu10000"
        Me.mnu10000.Size = New System.Drawing.Size(139, 22)
        Me.mnu10000.Text = "10 000 Items"
        '
        'mnu1000
        '
        Me.mnu1000.CheckOnClick = True
        Me.mnu1000.Name = "mnu1000"
        Me.mnu1000.Size = New System.Drawing.Size(139, 22)
        Me.mnu1000.Text = "1 000 Items"
        '
        'mnu100
        '
        Me.mnu100.CheckOnClick = True
        Me.mnu100.Name = "mnu100"
        Me.mnu100.Size = New System.Drawing.Size(139, 22)
        Me.mnu100.Text = "100 items"
        '
        'txtBox
        '
        Me.txtBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBox.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBox.Location = New System.Drawing.Point(0, 0)
        Me.txtBox.Name = "txtBox"
        Me.txtBox.Size = New System.Drawing.Size(636, 502)
        Me.txtBox.TabIndex = 0
        Me.txtBox.Text = ""
        '
        'lstBox
        '
        Me.lstBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBox.FullRowSelect = True
        Me.lstBox.GridLines = True
        Me.lstBox.HideSelection = False
        Me.lstBox.Location = New System.Drawing.Point(0, 0)
        Me.lstBox.MultiSelect = False
        Me.lstBox.Name = "lstBox"
        Me.lstBox.Size = New System.Drawing.Size(636, 502)
        Me.lstBox.SmallImageList = Me.imgBox
        Me.lstBox.TabIndex = 1
        Me.lstBox.UseCompatibleStateImageBehavior = False
        Me.lstBox.View = System.Windows.Forms.View.Details
        Me.lstBox.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'tmrCheck
        '
        Me.tmrCheck.Enabled = True
        Me.tmrCheck.Interval = 5000
        '
        '_tmrRead
        '
        Me._tmrRead.Interval = 50
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Enabled = True
        Me.tmrRefresh.Interval = 1000
        '
        'tmrSimulate
        '
        Me.tmrSimulate.Interval = 5
        '
        'tmrSubscriptions
        '
        Me.tmrSubscriptions.Enabled = True
        Me.tmrSubscriptions.Interval = 6000000
        '
        'imgUSB
        '
        Me.imgUSB.ImageStream = CType(resources.GetObject("imgUSB.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUSB.TransparentColor = System.Drawing.Color.Transparent
        Me.imgUSB.Images.SetKeyName(0, "USB_CHECK32")
        Me.imgUSB.Images.SetKeyName(1, "USB_OFF32")
        Me.imgUSB.Images.SetKeyName(2, "USB_ON32")
        '
        'tmrSaveValues
        '
        Me.tmrSaveValues.Interval = 10000
        '
        'tmrMaintenance
        '
        Me.tmrMaintenance.Interval = 60000
        '
        'tmrLoggerPresent
        '
        Me.tmrLoggerPresent.Interval = 10000
        '
        'tmrResidence
        '
        Me.tmrResidence.Interval = 1000
        '
        'img32
        '
        Me.img32.ImageStream = CType(resources.GetObject("img32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img32.TransparentColor = System.Drawing.Color.Transparent
        Me.img32.Images.SetKeyName(0, "Alarm32red")
        Me.img32.Images.SetKeyName(1, "Alarm32")
        Me.img32.Images.SetKeyName(2, "SimOFF")
        Me.img32.Images.SetKeyName(3, "SimON")
        Me.img32.Images.SetKeyName(4, "Code Reader x 1")
        Me.img32.Images.SetKeyName(5, "Code Reader x 2")
        Me.img32.Images.SetKeyName(6, "Code Reader x 3")
        Me.img32.Images.SetKeyName(7, "Code Reader x 4")
        Me.img32.Images.SetKeyName(8, "Code Reader x 5")
        Me.img32.Images.SetKeyName(9, "Code Reader x 6")
        '
        'tmrSetpoint
        '
        Me.tmrSetpoint.Interval = 60000
        '
        'ImageTimer
        '
        Me.ImageTimer.Interval = 200
        '
        'tmrSMSObject
        '
        Me.tmrSMSObject.Interval = 50
        '
        'tmrCells
        '
        Me.tmrCells.Interval = 10
        '
        'tmrUpdate
        '
        Me.tmrUpdate.Enabled = True
        Me.tmrUpdate.Interval = 1000
        '
        'lblLatestBarcode
        '
        Me.lblLatestBarcode.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lblLatestBarcode.AutoSize = True
        Me.lblLatestBarcode.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLatestBarcode.Font = New System.Drawing.Font("Verdana", 60.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLatestBarcode.ForeColor = System.Drawing.Color.Blue
        Me.lblLatestBarcode.Location = New System.Drawing.Point(274, 501)
        Me.lblLatestBarcode.Name = "lblLatestBarcode"
        Me.lblLatestBarcode.Size = New System.Drawing.Size(368, 97)
        Me.lblLatestBarcode.TabIndex = 9
        Me.lblLatestBarcode.Text = "Barcode"
        Me.lblLatestBarcode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblLatestBarcode.Visible = False
        '
        'tmrBarcode
        '
        Me.tmrBarcode.Interval = 30000
        '
        'frmLogger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(1220, 623)
        Me.Controls.Add(Me.lblLatestBarcode)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStripMain)
        Me.Controls.Add(Me.StaStrip)
        Me.Controls.Add(Me.mnuStrip)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.cmdStopPolling)
        Me.Controls.Add(Me.cmdStartPolling)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmLogger"
        Me.Text = "Logger"
        Me.ToolStripMain.ResumeLayout(False)
        Me.ToolStripMain.PerformLayout()
        Me.StaStrip.ResumeLayout(False)
        Me.StaStrip.PerformLayout()
        Me.mnuStrip.ResumeLayout(False)
        Me.mnuStrip.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.mnuPopup.ResumeLayout(False)
        Me.ToolStripTree.ResumeLayout(False)
        Me.ToolStripTree.PerformLayout()
        Me.ToolStripListBox.ResumeLayout(False)
        Me.ToolStripListBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
