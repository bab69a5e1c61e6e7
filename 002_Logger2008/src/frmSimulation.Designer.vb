<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSimulation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSimulation))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip
        Me.ProgramStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.tvwBox = New System.Windows.Forms.TreeView
        Me.popupMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NodeToolMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.ShowCurrentInstructionMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.StartContinueMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToggleStopLineMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.SetNextInstructionMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.StepIntoMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.StepOverMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.RunToSelectedLineMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.ExecuteImmediateInstructionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.HistoryStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.tvwHistory = New System.Windows.Forms.TreeView
        Me.lstBox = New System.Windows.Forms.ListView
        Me.MessagesButton = New System.Windows.Forms.Button
        Me.CellsButton = New System.Windows.Forms.Button
        Me.FlagsButton = New System.Windows.Forms.Button
        Me.OutputsButton = New System.Windows.Forms.Button
        Me.InputsButton = New System.Windows.Forms.Button
        Me.EditButton = New System.Windows.Forms.Button
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.LedLabel = New System.Windows.Forms.Label
        Me.CurrentIPUCombo = New System.Windows.Forms.ComboBox
        Me.ProgramButton = New System.Windows.Forms.Button
        Me.StopButton = New System.Windows.Forms.Button
        Me.StepButton = New System.Windows.Forms.Button
        Me.StartButton = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SimReportCheck = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.StartAllButton = New System.Windows.Forms.Button
        Me.StopAllButton = New System.Windows.Forms.Button
        Me.Label27 = New System.Windows.Forms.Label
        Me.DropListFactor = New System.Windows.Forms.ComboBox
        Me.StopSimButton = New System.Windows.Forms.Button
        Me.TimeStampsCheck = New System.Windows.Forms.CheckBox
        Me.HistoryButton = New System.Windows.Forms.Button
        Me.SavedCyclesCombo = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.UpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.IOsListView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.CellsListView = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.MessagesListView = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.BlinkNodeTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        Me.popupMenu.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.MessagesButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.CellsButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.FlagsButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.OutputsButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.InputsButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.EditButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.StatusLabel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LedLabel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.CurrentIPUCombo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ProgramButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.StopButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.StepButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.StartButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1031, 697)
        Me.SplitContainer1.SplitterDistance = 561
        Me.SplitContainer1.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.StatusStrip2)
        Me.SplitContainer2.Panel1.Controls.Add(Me.tvwBox)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.StatusStrip1)
        Me.SplitContainer2.Panel2.Controls.Add(Me.tvwHistory)
        Me.SplitContainer2.Panel2.Controls.Add(Me.lstBox)
        Me.SplitContainer2.Size = New System.Drawing.Size(1031, 561)
        Me.SplitContainer2.SplitterDistance = 519
        Me.SplitContainer2.TabIndex = 0
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgramStatusLabel})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 539)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(519, 22)
        Me.StatusStrip2.TabIndex = 1
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'ProgramStatusLabel
        '
        Me.ProgramStatusLabel.Name = "ProgramStatusLabel"
        Me.ProgramStatusLabel.Size = New System.Drawing.Size(39, 17)
        Me.ProgramStatusLabel.Text = "Status"
        '
        'tvwBox
        '
        Me.tvwBox.ContextMenuStrip = Me.popupMenu
        Me.tvwBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwBox.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwBox.HideSelection = False
        Me.tvwBox.Location = New System.Drawing.Point(0, 0)
        Me.tvwBox.Name = "tvwBox"
        Me.tvwBox.Size = New System.Drawing.Size(519, 561)
        Me.tvwBox.TabIndex = 0
        '
        'popupMenu
        '
        Me.popupMenu.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.popupMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NodeToolMenu, Me.ToolStripMenuItem1, Me.ShowCurrentInstructionMenu, Me.ToolStripMenuItem2, Me.StartContinueMenu, Me.ToggleStopLineMenu, Me.SetNextInstructionMenu, Me.StepIntoMenu, Me.StepOverMenu, Me.RunToSelectedLineMenu, Me.ToolStripMenuItem3, Me.ExecuteImmediateInstructionToolStripMenuItem})
        Me.popupMenu.Name = "popupMenu"
        Me.popupMenu.Size = New System.Drawing.Size(340, 242)
        '
        'NodeToolMenu
        '
        Me.NodeToolMenu.Name = "NodeToolMenu"
        Me.NodeToolMenu.Size = New System.Drawing.Size(339, 22)
        Me.NodeToolMenu.Text = "Node"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(336, 6)
        '
        'ShowCurrentInstructionMenu
        '
        Me.ShowCurrentInstructionMenu.Name = "ShowCurrentInstructionMenu"
        Me.ShowCurrentInstructionMenu.ShortcutKeyDisplayString = "Ctrl+Shift+F2"
        Me.ShowCurrentInstructionMenu.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.F2), System.Windows.Forms.Keys)
        Me.ShowCurrentInstructionMenu.Size = New System.Drawing.Size(339, 22)
        Me.ShowCurrentInstructionMenu.Text = "Show Current Instruction"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(336, 6)
        '
        'StartContinueMenu
        '
        Me.StartContinueMenu.Name = "StartContinueMenu"
        Me.StartContinueMenu.ShortcutKeyDisplayString = "F5"
        Me.StartContinueMenu.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.StartContinueMenu.Size = New System.Drawing.Size(339, 22)
        Me.StartContinueMenu.Text = "Start/Continue"
        '
        'ToggleStopLineMenu
        '
        Me.ToggleStopLineMenu.Name = "ToggleStopLineMenu"
        Me.ToggleStopLineMenu.ShortcutKeyDisplayString = "F9"
        Me.ToggleStopLineMenu.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.ToggleStopLineMenu.Size = New System.Drawing.Size(339, 22)
        Me.ToggleStopLineMenu.Text = "Toggle Stop Line"
        '
        'SetNextInstructionMenu
        '
        Me.SetNextInstructionMenu.Name = "SetNextInstructionMenu"
        Me.SetNextInstructionMenu.ShortcutKeyDisplayString = "Ctrl+F9"
        Me.SetNextInstructionMenu.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F9), System.Windows.Forms.Keys)
        Me.SetNextInstructionMenu.Size = New System.Drawing.Size(339, 22)
        Me.SetNextInstructionMenu.Text = "Set Next Instruction"
        '
        'StepIntoMenu
        '
        Me.StepIntoMenu.Name = "StepIntoMenu"
        Me.StepIntoMenu.ShortcutKeyDisplayString = "F8"
        Me.StepIntoMenu.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.StepIntoMenu.Size = New System.Drawing.Size(339, 22)
        Me.StepIntoMenu.Text = "Step Into"
        '
        'StepOverMenu
        '
        Me.StepOverMenu.Name = "StepOverMenu"
        Me.StepOverMenu.ShortcutKeyDisplayString = "Shift+F8"
        Me.StepOverMenu.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F8), System.Windows.Forms.Keys)
        Me.StepOverMenu.Size = New System.Drawing.Size(339, 22)
        Me.StepOverMenu.Text = "Step Over"
        '
        'RunToSelectedLineMenu
        '
        Me.RunToSelectedLineMenu.Name = "RunToSelectedLineMenu"
        Me.RunToSelectedLineMenu.ShortcutKeyDisplayString = "Ctrl+F8"
        Me.RunToSelectedLineMenu.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F8), System.Windows.Forms.Keys)
        Me.RunToSelectedLineMenu.Size = New System.Drawing.Size(339, 22)
        Me.RunToSelectedLineMenu.Text = "Run to Selected Line"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(336, 6)
        '
        'ExecuteImmediateInstructionToolStripMenuItem
        '
        Me.ExecuteImmediateInstructionToolStripMenuItem.Name = "ExecuteImmediateInstructionToolStripMenuItem"
        Me.ExecuteImmediateInstructionToolStripMenuItem.Size = New System.Drawing.Size(339, 22)
        Me.ExecuteImmediateInstructionToolStripMenuItem.Text = "Execute Immediate Instruction"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HistoryStatusLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 539)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(508, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'HistoryStatusLabel
        '
        Me.HistoryStatusLabel.Name = "HistoryStatusLabel"
        Me.HistoryStatusLabel.Size = New System.Drawing.Size(39, 17)
        Me.HistoryStatusLabel.Text = "Status"
        '
        'tvwHistory
        '
        Me.tvwHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwHistory.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwHistory.HideSelection = False
        Me.tvwHistory.Location = New System.Drawing.Point(0, 0)
        Me.tvwHistory.Name = "tvwHistory"
        Me.tvwHistory.Size = New System.Drawing.Size(508, 561)
        Me.tvwHistory.TabIndex = 1
        '
        'lstBox
        '
        Me.lstBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBox.Location = New System.Drawing.Point(0, 0)
        Me.lstBox.Name = "lstBox"
        Me.lstBox.Size = New System.Drawing.Size(508, 561)
        Me.lstBox.TabIndex = 0
        Me.lstBox.UseCompatibleStateImageBehavior = False
        Me.lstBox.View = System.Windows.Forms.View.Details
        '
        'MessagesButton
        '
        Me.MessagesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MessagesButton.Location = New System.Drawing.Point(419, 48)
        Me.MessagesButton.Name = "MessagesButton"
        Me.MessagesButton.Size = New System.Drawing.Size(86, 27)
        Me.MessagesButton.TabIndex = 74
        Me.MessagesButton.Text = "Messages"
        Me.MessagesButton.UseVisualStyleBackColor = True
        '
        'CellsButton
        '
        Me.CellsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CellsButton.Location = New System.Drawing.Point(321, 48)
        Me.CellsButton.Name = "CellsButton"
        Me.CellsButton.Size = New System.Drawing.Size(86, 27)
        Me.CellsButton.TabIndex = 73
        Me.CellsButton.Text = "Cells"
        Me.CellsButton.UseVisualStyleBackColor = True
        '
        'FlagsButton
        '
        Me.FlagsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FlagsButton.Location = New System.Drawing.Point(219, 48)
        Me.FlagsButton.Name = "FlagsButton"
        Me.FlagsButton.Size = New System.Drawing.Size(86, 27)
        Me.FlagsButton.TabIndex = 72
        Me.FlagsButton.Text = "Flags"
        Me.FlagsButton.UseVisualStyleBackColor = True
        '
        'OutputsButton
        '
        Me.OutputsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OutputsButton.Location = New System.Drawing.Point(117, 48)
        Me.OutputsButton.Name = "OutputsButton"
        Me.OutputsButton.Size = New System.Drawing.Size(86, 27)
        Me.OutputsButton.TabIndex = 71
        Me.OutputsButton.Text = "Outputs"
        Me.OutputsButton.UseVisualStyleBackColor = True
        '
        'InputsButton
        '
        Me.InputsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.InputsButton.Location = New System.Drawing.Point(15, 48)
        Me.InputsButton.Name = "InputsButton"
        Me.InputsButton.Size = New System.Drawing.Size(86, 27)
        Me.InputsButton.TabIndex = 70
        Me.InputsButton.Text = "Inputs"
        Me.InputsButton.UseVisualStyleBackColor = True
        '
        'EditButton
        '
        Me.EditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EditButton.AutoSize = True
        Me.EditButton.BackColor = System.Drawing.Color.SlateGray
        Me.EditButton.Location = New System.Drawing.Point(13, 100)
        Me.EditButton.Margin = New System.Windows.Forms.Padding(4)
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(63, 28)
        Me.EditButton.TabIndex = 60
        Me.EditButton.Text = "EDIT"
        Me.EditButton.UseVisualStyleBackColor = False
        '
        'StatusLabel
        '
        Me.StatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(12, 84)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(155, 16)
        Me.StatusLabel.TabIndex = 53
        Me.StatusLabel.Text = "CP=23  NP=34  CC=12"
        '
        'LedLabel
        '
        Me.LedLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LedLabel.BackColor = System.Drawing.Color.Red
        Me.LedLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LedLabel.Location = New System.Drawing.Point(316, 81)
        Me.LedLabel.Name = "LedLabel"
        Me.LedLabel.Size = New System.Drawing.Size(39, 13)
        Me.LedLabel.TabIndex = 52
        '
        'CurrentIPUCombo
        '
        Me.CurrentIPUCombo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CurrentIPUCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CurrentIPUCombo.DropDownWidth = 200
        Me.CurrentIPUCombo.FormattingEnabled = True
        Me.CurrentIPUCombo.Location = New System.Drawing.Point(15, 11)
        Me.CurrentIPUCombo.Name = "CurrentIPUCombo"
        Me.CurrentIPUCombo.Size = New System.Drawing.Size(189, 24)
        Me.CurrentIPUCombo.TabIndex = 51
        '
        'ProgramButton
        '
        Me.ProgramButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgramButton.AutoSize = True
        Me.ProgramButton.BackColor = System.Drawing.Color.RoyalBlue
        Me.ProgramButton.Location = New System.Drawing.Point(85, 100)
        Me.ProgramButton.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgramButton.Name = "ProgramButton"
        Me.ProgramButton.Size = New System.Drawing.Size(63, 28)
        Me.ProgramButton.TabIndex = 48
        Me.ProgramButton.Text = "CODE"
        Me.ProgramButton.UseVisualStyleBackColor = False
        '
        'StopButton
        '
        Me.StopButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StopButton.AutoSize = True
        Me.StopButton.BackColor = System.Drawing.Color.Red
        Me.StopButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.StopButton.Location = New System.Drawing.Point(304, 100)
        Me.StopButton.Margin = New System.Windows.Forms.Padding(4)
        Me.StopButton.Name = "StopButton"
        Me.StopButton.Size = New System.Drawing.Size(63, 28)
        Me.StopButton.TabIndex = 47
        Me.StopButton.Text = "STOP"
        Me.StopButton.UseVisualStyleBackColor = False
        '
        'StepButton
        '
        Me.StepButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StepButton.AutoSize = True
        Me.StepButton.BackColor = System.Drawing.Color.DarkKhaki
        Me.StepButton.Location = New System.Drawing.Point(231, 100)
        Me.StepButton.Margin = New System.Windows.Forms.Padding(4)
        Me.StepButton.Name = "StepButton"
        Me.StepButton.Size = New System.Drawing.Size(63, 28)
        Me.StepButton.TabIndex = 46
        Me.StepButton.Text = "STEP"
        Me.StepButton.UseVisualStyleBackColor = False
        '
        'StartButton
        '
        Me.StartButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StartButton.AutoSize = True
        Me.StartButton.BackColor = System.Drawing.Color.DarkOliveGreen
        Me.StartButton.Location = New System.Drawing.Point(158, 100)
        Me.StartButton.Margin = New System.Windows.Forms.Padding(4)
        Me.StartButton.Name = "StartButton"
        Me.StartButton.Size = New System.Drawing.Size(63, 28)
        Me.StartButton.TabIndex = 45
        Me.StartButton.Text = "START"
        Me.StartButton.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel1.Controls.Add(Me.SimReportCheck)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.StartAllButton)
        Me.Panel1.Controls.Add(Me.StopAllButton)
        Me.Panel1.Controls.Add(Me.Label27)
        Me.Panel1.Controls.Add(Me.DropListFactor)
        Me.Panel1.Controls.Add(Me.StopSimButton)
        Me.Panel1.Controls.Add(Me.TimeStampsCheck)
        Me.Panel1.Controls.Add(Me.HistoryButton)
        Me.Panel1.Controls.Add(Me.SavedCyclesCombo)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(604, -14)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(448, 165)
        Me.Panel1.TabIndex = 69
        '
        'SimReportCheck
        '
        Me.SimReportCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SimReportCheck.AutoSize = True
        Me.SimReportCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SimReportCheck.Checked = True
        Me.SimReportCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SimReportCheck.Location = New System.Drawing.Point(80, 69)
        Me.SimReportCheck.Name = "SimReportCheck"
        Me.SimReportCheck.Size = New System.Drawing.Size(142, 20)
        Me.SimReportCheck.TabIndex = 62
        Me.SimReportCheck.Text = "Simulation Report"
        Me.SimReportCheck.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 16)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "All IPUs"
        '
        'StartAllButton
        '
        Me.StartAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StartAllButton.AutoSize = True
        Me.StartAllButton.BackColor = System.Drawing.Color.DarkOliveGreen
        Me.StartAllButton.Location = New System.Drawing.Point(18, 92)
        Me.StartAllButton.Margin = New System.Windows.Forms.Padding(4)
        Me.StartAllButton.Name = "StartAllButton"
        Me.StartAllButton.Size = New System.Drawing.Size(54, 45)
        Me.StartAllButton.TabIndex = 54
        Me.StartAllButton.UseVisualStyleBackColor = False
        '
        'StopAllButton
        '
        Me.StopAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StopAllButton.AutoSize = True
        Me.StopAllButton.BackColor = System.Drawing.Color.Red
        Me.StopAllButton.Location = New System.Drawing.Point(80, 92)
        Me.StopAllButton.Margin = New System.Windows.Forms.Padding(4)
        Me.StopAllButton.Name = "StopAllButton"
        Me.StopAllButton.Size = New System.Drawing.Size(55, 45)
        Me.StopAllButton.TabIndex = 55
        Me.StopAllButton.UseVisualStyleBackColor = False
        '
        'Label27
        '
        Me.Label27.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(118, 17)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(90, 16)
        Me.Label27.TabIndex = 50
        Me.Label27.Text = "Acceleration"
        '
        'DropListFactor
        '
        Me.DropListFactor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DropListFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DropListFactor.DropDownWidth = 300
        Me.DropListFactor.FormattingEnabled = True
        Me.DropListFactor.Items.AddRange(New Object() {"0.001"})
        Me.DropListFactor.Location = New System.Drawing.Point(121, 39)
        Me.DropListFactor.Name = "DropListFactor"
        Me.DropListFactor.Size = New System.Drawing.Size(119, 24)
        Me.DropListFactor.TabIndex = 49
        '
        'StopSimButton
        '
        Me.StopSimButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StopSimButton.Location = New System.Drawing.Point(261, 111)
        Me.StopSimButton.Name = "StopSimButton"
        Me.StopSimButton.Size = New System.Drawing.Size(155, 27)
        Me.StopSimButton.TabIndex = 1
        Me.StopSimButton.Text = "Stop simulation"
        Me.StopSimButton.UseVisualStyleBackColor = True
        '
        'TimeStampsCheck
        '
        Me.TimeStampsCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TimeStampsCheck.AutoSize = True
        Me.TimeStampsCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TimeStampsCheck.Checked = True
        Me.TimeStampsCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TimeStampsCheck.Location = New System.Drawing.Point(261, 69)
        Me.TimeStampsCheck.Name = "TimeStampsCheck"
        Me.TimeStampsCheck.Size = New System.Drawing.Size(148, 20)
        Me.TimeStampsCheck.TabIndex = 61
        Me.TimeStampsCheck.Text = "Show time stamps"
        Me.TimeStampsCheck.UseVisualStyleBackColor = False
        '
        'HistoryButton
        '
        Me.HistoryButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HistoryButton.Location = New System.Drawing.Point(330, 39)
        Me.HistoryButton.Name = "HistoryButton"
        Me.HistoryButton.Size = New System.Drawing.Size(86, 27)
        Me.HistoryButton.TabIndex = 57
        Me.HistoryButton.Text = "History"
        Me.HistoryButton.UseVisualStyleBackColor = True
        '
        'SavedCyclesCombo
        '
        Me.SavedCyclesCombo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SavedCyclesCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SavedCyclesCombo.FormattingEnabled = True
        Me.SavedCyclesCombo.Items.AddRange(New Object() {"0.001"})
        Me.SavedCyclesCombo.Location = New System.Drawing.Point(261, 39)
        Me.SavedCyclesCombo.Name = "SavedCyclesCombo"
        Me.SavedCyclesCombo.Size = New System.Drawing.Size(63, 24)
        Me.SavedCyclesCombo.TabIndex = 58
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(258, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 16)
        Me.Label2.TabIndex = 59
        Me.Label2.Text = "Save Cycles"
        '
        'UpdateTimer
        '
        Me.UpdateTimer.Interval = 1000
        '
        'IOsListView
        '
        Me.IOsListView.CheckBoxes = True
        Me.IOsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.IOsListView.HideSelection = False
        ListViewItem1.StateImageIndex = 0
        Me.IOsListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.IOsListView.Location = New System.Drawing.Point(48, 108)
        Me.IOsListView.MultiSelect = False
        Me.IOsListView.Name = "IOsListView"
        Me.IOsListView.Size = New System.Drawing.Size(420, 222)
        Me.IOsListView.TabIndex = 70
        Me.IOsListView.UseCompatibleStateImageBehavior = False
        Me.IOsListView.View = System.Windows.Forms.View.Details
        Me.IOsListView.Visible = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 349
        '
        'CellsListView
        '
        Me.CellsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.CellsListView.HideSelection = False
        ListViewItem2.StateImageIndex = 0
        Me.CellsListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem2})
        Me.CellsListView.Location = New System.Drawing.Point(85, 165)
        Me.CellsListView.MultiSelect = False
        Me.CellsListView.Name = "CellsListView"
        Me.CellsListView.Size = New System.Drawing.Size(420, 222)
        Me.CellsListView.TabIndex = 71
        Me.CellsListView.UseCompatibleStateImageBehavior = False
        Me.CellsListView.View = System.Windows.Forms.View.Details
        Me.CellsListView.Visible = False
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Width = 349
        '
        'MessagesListView
        '
        Me.MessagesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.MessagesListView.HideSelection = False
        ListViewItem3.StateImageIndex = 0
        Me.MessagesListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem3})
        Me.MessagesListView.Location = New System.Drawing.Point(122, 224)
        Me.MessagesListView.MultiSelect = False
        Me.MessagesListView.Name = "MessagesListView"
        Me.MessagesListView.Size = New System.Drawing.Size(420, 222)
        Me.MessagesListView.TabIndex = 72
        Me.MessagesListView.UseCompatibleStateImageBehavior = False
        Me.MessagesListView.View = System.Windows.Forms.View.Details
        Me.MessagesListView.Visible = False
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Width = 349
        '
        'BlinkNodeTimer
        '
        Me.BlinkNodeTimer.Interval = 200
        '
        'frmSimulation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.StopButton
        Me.ClientSize = New System.Drawing.Size(1031, 697)
        Me.Controls.Add(Me.MessagesListView)
        Me.Controls.Add(Me.CellsListView)
        Me.Controls.Add(Me.IOsListView)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimizeBox = False
        Me.Name = "frmSimulation"
        Me.Text = "Simulator"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.popupMenu.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents StopSimButton As System.Windows.Forms.Button
    Friend WithEvents tvwBox As System.Windows.Forms.TreeView
    Friend WithEvents lstBox As System.Windows.Forms.ListView
    Friend WithEvents popupMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents DropListFactor As System.Windows.Forms.ComboBox
    Friend WithEvents ProgramButton As System.Windows.Forms.Button
    Friend WithEvents StopButton As System.Windows.Forms.Button
    Friend WithEvents StepButton As System.Windows.Forms.Button
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents CurrentIPUCombo As System.Windows.Forms.ComboBox
    Friend WithEvents LedLabel As System.Windows.Forms.Label
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents StopAllButton As System.Windows.Forms.Button
    Friend WithEvents StartAllButton As System.Windows.Forms.Button
    Friend WithEvents UpdateTimer As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HistoryButton As System.Windows.Forms.Button
    Friend WithEvents tvwHistory As System.Windows.Forms.TreeView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SavedCyclesCombo As System.Windows.Forms.ComboBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents HistoryStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    Friend WithEvents ProgramStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents TimeStampsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents FlagsButton As System.Windows.Forms.Button
    Friend WithEvents OutputsButton As System.Windows.Forms.Button
    Friend WithEvents InputsButton As System.Windows.Forms.Button
    Friend WithEvents IOsListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CellsButton As System.Windows.Forms.Button
    Friend WithEvents CellsListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MessagesButton As System.Windows.Forms.Button
    Friend WithEvents MessagesListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents NodeToolMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowCurrentInstructionMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StartContinueMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToggleStopLineMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetNextInstructionMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StepIntoMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StepOverMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunToSelectedLineMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExecuteImmediateInstructionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SimReportCheck As System.Windows.Forms.CheckBox
    Friend WithEvents BlinkNodeTimer As System.Windows.Forms.Timer
End Class
