<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInstruments
    Inherits System.Windows.Forms.Form

    'Du skal overskrive Dispose-metoden på formularen til at rydde op efter komponentlisten.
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

    'Krævet af Windows Form Designeren
    Private components As System.ComponentModel.IContainer

    'BEMÆRK: Den følgende procedure er påkrævet af Windows Form Designeren
    'Det kan ændres ved hjælp af Windows Form Designeren.  
    'Brug ikke kodeeditoren til at ændre det.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInstruments))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lstBox = New System.Windows.Forms.ListView()
        Me.Progress = New System.Windows.Forms.ProgressBar()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.zg1 = New ZedGraph.ZedGraphControl()
        Me.ComboBoxPeriods = New System.Windows.Forms.ComboBox()
        Me.CheckBoxAuto = New System.Windows.Forms.CheckBox()
        Me.ButtonStop = New System.Windows.Forms.Button()
        Me.LabelValues = New System.Windows.Forms.Label()
        Me.ComboBoxTrim = New System.Windows.Forms.ComboBox()
        Me.CheckBoxSetPoint = New System.Windows.Forms.CheckBox()
        Me.ComboBoxInt = New System.Windows.Forms.ComboBox()
        Me.ButtonNoZoom = New System.Windows.Forms.Button()
        Me.ButtonRefresh = New System.Windows.Forms.Button()
        Me.ComboBoxMaxValues = New System.Windows.Forms.ComboBox()
        Me.CheckBoxMinorY = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMajorY = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMinorX = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMajorX = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.CheckBoxApplyScale = New System.Windows.Forms.CheckBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboScales = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pickTo = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pickFrom = New System.Windows.Forms.DateTimePicker()
        Me.CheckBoxTrim = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFilter = New System.Windows.Forms.CheckBox()
        Me.CheckBoxInt = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMean = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAlarms = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.JpgToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BmpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GifToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PngToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TiffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WmfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EmfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUndoZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuShowTooltip = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSymbols = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToggleAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.tmrGraph = New System.Windows.Forms.Timer(Me.components)
        Me.Tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pickColor = New System.Windows.Forms.ColorDialog()
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrAuto = New System.Windows.Forms.Timer(Me.components)
        Me.TimerHideProgress = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstBox)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Progress)
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ToolStrip1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.MenuStrip1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1260, 666)
        Me.SplitContainer1.SplitterDistance = 325
        Me.SplitContainer1.TabIndex = 1
        '
        'lstBox
        '
        Me.lstBox.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lstBox.CheckBoxes = True
        Me.lstBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBox.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstBox.HideSelection = False
        Me.lstBox.Location = New System.Drawing.Point(0, 0)
        Me.lstBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.lstBox.Name = "lstBox"
        Me.lstBox.Size = New System.Drawing.Size(325, 666)
        Me.lstBox.TabIndex = 1
        Me.lstBox.UseCompatibleStateImageBehavior = False
        Me.lstBox.View = System.Windows.Forms.View.Details
        '
        'Progress
        '
        Me.Progress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Progress.Location = New System.Drawing.Point(617, 3)
        Me.Progress.Name = "Progress"
        Me.Progress.Size = New System.Drawing.Size(314, 21)
        Me.Progress.TabIndex = 4
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.zg1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.ComboBoxPeriods)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBoxAuto)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ButtonStop)
        Me.SplitContainer2.Panel2.Controls.Add(Me.LabelValues)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ComboBoxTrim)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBoxSetPoint)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ComboBoxInt)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ButtonNoZoom)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ButtonRefresh)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ComboBoxMaxValues)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBoxMinorY)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBoxMajorY)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBoxMinorX)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBoxMajorX)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label8)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBoxApplyScale)
        Me.SplitContainer2.Panel2.Controls.Add(Me.TextBox4)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label7)
        Me.SplitContainer2.Panel2.Controls.Add(Me.TextBox3)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label6)
        Me.SplitContainer2.Panel2.Controls.Add(Me.TextBox2)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label5)
        Me.SplitContainer2.Panel2.Controls.Add(Me.TextBox1)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label4)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ComboScales)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer2.Panel2.Controls.Add(Me.pickTo)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer2.Panel2.Controls.Add(Me.pickFrom)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBoxTrim)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBoxFilter)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBoxInt)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBoxMean)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CheckBoxAlarms)
        Me.SplitContainer2.Size = New System.Drawing.Size(931, 642)
        Me.SplitContainer2.SplitterDistance = 500
        Me.SplitContainer2.TabIndex = 6
        '
        'zg1
        '
        Me.zg1.AutoScroll = True
        Me.zg1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.zg1.EditButtons = System.Windows.Forms.MouseButtons.Left
        Me.zg1.Location = New System.Drawing.Point(0, 0)
        Me.zg1.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.zg1.Name = "zg1"
        Me.zg1.PanModifierKeys = System.Windows.Forms.Keys.Shift
        Me.zg1.ScrollGrace = 0.0R
        Me.zg1.ScrollMaxX = 0.0R
        Me.zg1.ScrollMaxY = 0.0R
        Me.zg1.ScrollMaxY2 = 0.0R
        Me.zg1.ScrollMinX = 0.0R
        Me.zg1.ScrollMinY = 0.0R
        Me.zg1.ScrollMinY2 = 0.0R
        Me.zg1.Size = New System.Drawing.Size(931, 500)
        Me.zg1.TabIndex = 3
        '
        'ComboBoxPeriods
        '
        Me.ComboBoxPeriods.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxPeriods.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPeriods.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.ComboBoxPeriods.FormattingEnabled = True
        Me.ComboBoxPeriods.Location = New System.Drawing.Point(203, 53)
        Me.ComboBoxPeriods.Name = "ComboBoxPeriods"
        Me.ComboBoxPeriods.Size = New System.Drawing.Size(153, 21)
        Me.ComboBoxPeriods.TabIndex = 37
        '
        'CheckBoxAuto
        '
        Me.CheckBoxAuto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxAuto.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxAuto.Location = New System.Drawing.Point(13, 0)
        Me.CheckBoxAuto.Name = "CheckBoxAuto"
        Me.CheckBoxAuto.Size = New System.Drawing.Size(96, 22)
        Me.CheckBoxAuto.TabIndex = 36
        Me.CheckBoxAuto.Text = "Autorefresh"
        Me.CheckBoxAuto.UseVisualStyleBackColor = True
        '
        'ButtonStop
        '
        Me.ButtonStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonStop.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonStop.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonStop.Location = New System.Drawing.Point(371, 106)
        Me.ButtonStop.Name = "ButtonStop"
        Me.ButtonStop.Size = New System.Drawing.Size(109, 22)
        Me.ButtonStop.TabIndex = 35
        Me.ButtonStop.Text = "Stop"
        Me.ButtonStop.UseVisualStyleBackColor = False
        '
        'LabelValues
        '
        Me.LabelValues.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelValues.AutoSize = True
        Me.LabelValues.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelValues.Location = New System.Drawing.Point(483, 90)
        Me.LabelValues.Name = "LabelValues"
        Me.LabelValues.Size = New System.Drawing.Size(45, 13)
        Me.LabelValues.TabIndex = 34
        Me.LabelValues.Text = "Values"
        '
        'ComboBoxTrim
        '
        Me.ComboBoxTrim.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxTrim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTrim.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.ComboBoxTrim.FormattingEnabled = True
        Me.ComboBoxTrim.Location = New System.Drawing.Point(115, 79)
        Me.ComboBoxTrim.Name = "ComboBoxTrim"
        Me.ComboBoxTrim.Size = New System.Drawing.Size(47, 21)
        Me.ComboBoxTrim.TabIndex = 33
        Me.ComboBoxTrim.Visible = False
        '
        'CheckBoxSetPoint
        '
        Me.CheckBoxSetPoint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxSetPoint.Checked = True
        Me.CheckBoxSetPoint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSetPoint.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxSetPoint.Location = New System.Drawing.Point(13, 27)
        Me.CheckBoxSetPoint.Name = "CheckBoxSetPoint"
        Me.CheckBoxSetPoint.Size = New System.Drawing.Size(96, 22)
        Me.CheckBoxSetPoint.TabIndex = 30
        Me.CheckBoxSetPoint.Text = "Set Point"
        Me.CheckBoxSetPoint.UseVisualStyleBackColor = True
        '
        'ComboBoxInt
        '
        Me.ComboBoxInt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxInt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxInt.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.ComboBoxInt.FormattingEnabled = True
        Me.ComboBoxInt.Location = New System.Drawing.Point(115, 104)
        Me.ComboBoxInt.Name = "ComboBoxInt"
        Me.ComboBoxInt.Size = New System.Drawing.Size(55, 21)
        Me.ComboBoxInt.TabIndex = 28
        Me.ComboBoxInt.Visible = False
        '
        'ButtonNoZoom
        '
        Me.ButtonNoZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonNoZoom.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonNoZoom.Location = New System.Drawing.Point(590, 106)
        Me.ButtonNoZoom.Name = "ButtonNoZoom"
        Me.ButtonNoZoom.Size = New System.Drawing.Size(98, 22)
        Me.ButtonNoZoom.TabIndex = 0
        Me.ButtonNoZoom.Text = "Undo Zoom"
        Me.ButtonNoZoom.UseVisualStyleBackColor = True
        '
        'ButtonRefresh
        '
        Me.ButtonRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonRefresh.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonRefresh.Location = New System.Drawing.Point(486, 106)
        Me.ButtonRefresh.Name = "ButtonRefresh"
        Me.ButtonRefresh.Size = New System.Drawing.Size(98, 22)
        Me.ButtonRefresh.TabIndex = 1
        Me.ButtonRefresh.Text = "Refresh"
        Me.ButtonRefresh.UseVisualStyleBackColor = True
        '
        'ComboBoxMaxValues
        '
        Me.ComboBoxMaxValues.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxMaxValues.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxMaxValues.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.ComboBoxMaxValues.FormattingEnabled = True
        Me.ComboBoxMaxValues.Location = New System.Drawing.Point(115, 54)
        Me.ComboBoxMaxValues.Name = "ComboBoxMaxValues"
        Me.ComboBoxMaxValues.Size = New System.Drawing.Size(57, 21)
        Me.ComboBoxMaxValues.TabIndex = 26
        Me.ComboBoxMaxValues.Visible = False
        '
        'CheckBoxMinorY
        '
        Me.CheckBoxMinorY.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxMinorY.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxMinorY.Location = New System.Drawing.Point(703, 118)
        Me.CheckBoxMinorY.Name = "CheckBoxMinorY"
        Me.CheckBoxMinorY.Size = New System.Drawing.Size(78, 17)
        Me.CheckBoxMinorY.TabIndex = 25
        Me.CheckBoxMinorY.Text = "Minor Y"
        Me.CheckBoxMinorY.UseVisualStyleBackColor = True
        '
        'CheckBoxMajorY
        '
        Me.CheckBoxMajorY.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxMajorY.Checked = True
        Me.CheckBoxMajorY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMajorY.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxMajorY.Location = New System.Drawing.Point(703, 73)
        Me.CheckBoxMajorY.Name = "CheckBoxMajorY"
        Me.CheckBoxMajorY.Size = New System.Drawing.Size(99, 17)
        Me.CheckBoxMajorY.TabIndex = 24
        Me.CheckBoxMajorY.Text = "Major Y"
        Me.CheckBoxMajorY.UseVisualStyleBackColor = True
        '
        'CheckBoxMinorX
        '
        Me.CheckBoxMinorX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxMinorX.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxMinorX.Location = New System.Drawing.Point(703, 96)
        Me.CheckBoxMinorX.Name = "CheckBoxMinorX"
        Me.CheckBoxMinorX.Size = New System.Drawing.Size(78, 17)
        Me.CheckBoxMinorX.TabIndex = 23
        Me.CheckBoxMinorX.Text = "Minor X"
        Me.CheckBoxMinorX.UseVisualStyleBackColor = True
        '
        'CheckBoxMajorX
        '
        Me.CheckBoxMajorX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxMajorX.Checked = True
        Me.CheckBoxMajorX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMajorX.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxMajorX.Location = New System.Drawing.Point(703, 45)
        Me.CheckBoxMajorX.Name = "CheckBoxMajorX"
        Me.CheckBoxMajorX.Size = New System.Drawing.Size(99, 22)
        Me.CheckBoxMajorX.TabIndex = 22
        Me.CheckBoxMajorX.Text = "Major X"
        Me.CheckBoxMajorX.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(700, 29)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(57, 13)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Gridlines"
        '
        'CheckBoxApplyScale
        '
        Me.CheckBoxApplyScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxApplyScale.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxApplyScale.Location = New System.Drawing.Point(486, 26)
        Me.CheckBoxApplyScale.Name = "CheckBoxApplyScale"
        Me.CheckBoxApplyScale.Size = New System.Drawing.Size(125, 22)
        Me.CheckBoxApplyScale.TabIndex = 19
        Me.CheckBoxApplyScale.Text = "Apply Scale"
        Me.CheckBoxApplyScale.UseVisualStyleBackColor = True
        '
        'TextBox4
        '
        Me.TextBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox4.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.TextBox4.Location = New System.Drawing.Point(604, 63)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(51, 20)
        Me.TextBox4.TabIndex = 17
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(601, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Minor"
        '
        'TextBox3
        '
        Me.TextBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox3.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.TextBox3.Location = New System.Drawing.Point(533, 63)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(51, 20)
        Me.TextBox3.TabIndex = 15
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(530, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(39, 13)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Major"
        '
        'TextBox2
        '
        Me.TextBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox2.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.TextBox2.Location = New System.Drawing.Point(466, 63)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(51, 20)
        Me.TextBox2.TabIndex = 13
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(463, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(30, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Max"
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.TextBox1.Location = New System.Drawing.Point(398, 63)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(51, 20)
        Me.TextBox1.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(395, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(26, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Min"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(395, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Scales"
        '
        'ComboScales
        '
        Me.ComboScales.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboScales.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboScales.DropDownWidth = 200
        Me.ComboScales.Font = New System.Drawing.Font("Verdana", 8.0!)
        Me.ComboScales.FormattingEnabled = True
        Me.ComboScales.Location = New System.Drawing.Point(398, 26)
        Me.ComboScales.Name = "ComboScales"
        Me.ComboScales.Size = New System.Drawing.Size(74, 21)
        Me.ComboScales.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(176, 107)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(21, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "To"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pickTo
        '
        Me.pickTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pickTo.CustomFormat = "yyyy MMM dd HH:mm"
        Me.pickTo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pickTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickTo.Location = New System.Drawing.Point(203, 107)
        Me.pickTo.Name = "pickTo"
        Me.pickTo.Size = New System.Drawing.Size(153, 21)
        Me.pickTo.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(161, 82)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "From"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pickFrom
        '
        Me.pickFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pickFrom.CustomFormat = "yyyy MMM dd HH:mm"
        Me.pickFrom.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pickFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickFrom.Location = New System.Drawing.Point(203, 80)
        Me.pickFrom.Name = "pickFrom"
        Me.pickFrom.Size = New System.Drawing.Size(153, 21)
        Me.pickFrom.TabIndex = 3
        '
        'CheckBoxTrim
        '
        Me.CheckBoxTrim.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxTrim.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxTrim.Location = New System.Drawing.Point(13, 79)
        Me.CheckBoxTrim.Name = "CheckBoxTrim"
        Me.CheckBoxTrim.Size = New System.Drawing.Size(96, 22)
        Me.CheckBoxTrim.TabIndex = 27
        Me.CheckBoxTrim.Text = "Trim"
        Me.CheckBoxTrim.UseVisualStyleBackColor = True
        '
        'CheckBoxFilter
        '
        Me.CheckBoxFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxFilter.Checked = True
        Me.CheckBoxFilter.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxFilter.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxFilter.Location = New System.Drawing.Point(13, 53)
        Me.CheckBoxFilter.Name = "CheckBoxFilter"
        Me.CheckBoxFilter.Size = New System.Drawing.Size(124, 22)
        Me.CheckBoxFilter.TabIndex = 2
        Me.CheckBoxFilter.Text = "Filter Values"
        Me.CheckBoxFilter.UseVisualStyleBackColor = True
        '
        'CheckBoxInt
        '
        Me.CheckBoxInt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxInt.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxInt.Location = New System.Drawing.Point(13, 106)
        Me.CheckBoxInt.Name = "CheckBoxInt"
        Me.CheckBoxInt.Size = New System.Drawing.Size(107, 22)
        Me.CheckBoxInt.TabIndex = 29
        Me.CheckBoxInt.Text = "Integrate"
        Me.CheckBoxInt.UseVisualStyleBackColor = True
        '
        'CheckBoxMean
        '
        Me.CheckBoxMean.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxMean.AutoSize = True
        Me.CheckBoxMean.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxMean.Location = New System.Drawing.Point(116, 3)
        Me.CheckBoxMean.Name = "CheckBoxMean"
        Me.CheckBoxMean.Size = New System.Drawing.Size(56, 17)
        Me.CheckBoxMean.TabIndex = 32
        Me.CheckBoxMean.Text = "Mean"
        Me.CheckBoxMean.UseVisualStyleBackColor = True
        '
        'CheckBoxAlarms
        '
        Me.CheckBoxAlarms.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxAlarms.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxAlarms.Location = New System.Drawing.Point(115, 27)
        Me.CheckBoxAlarms.Name = "CheckBoxAlarms"
        Me.CheckBoxAlarms.Size = New System.Drawing.Size(92, 22)
        Me.CheckBoxAlarms.TabIndex = 31
        Me.CheckBoxAlarms.Text = "Alarms"
        Me.CheckBoxAlarms.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 641)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(931, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        Me.ToolStrip1.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuView, Me.mnuToggleAll})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(931, 24)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSaveAs, Me.mnuExport})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "File"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.JpgToolStripMenuItem, Me.BmpToolStripMenuItem, Me.GifToolStripMenuItem, Me.PngToolStripMenuItem, Me.TiffToolStripMenuItem, Me.WmfToolStripMenuItem, Me.EmfToolStripMenuItem})
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Size = New System.Drawing.Size(144, 22)
        Me.mnuSaveAs.Text = "Save As"
        '
        'JpgToolStripMenuItem
        '
        Me.JpgToolStripMenuItem.Name = "JpgToolStripMenuItem"
        Me.JpgToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.JpgToolStripMenuItem.Text = "jpg"
        '
        'BmpToolStripMenuItem
        '
        Me.BmpToolStripMenuItem.Name = "BmpToolStripMenuItem"
        Me.BmpToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.BmpToolStripMenuItem.Text = "bmp"
        '
        'GifToolStripMenuItem
        '
        Me.GifToolStripMenuItem.Name = "GifToolStripMenuItem"
        Me.GifToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.GifToolStripMenuItem.Text = "gif"
        '
        'PngToolStripMenuItem
        '
        Me.PngToolStripMenuItem.Name = "PngToolStripMenuItem"
        Me.PngToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.PngToolStripMenuItem.Text = "png"
        '
        'TiffToolStripMenuItem
        '
        Me.TiffToolStripMenuItem.Name = "TiffToolStripMenuItem"
        Me.TiffToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.TiffToolStripMenuItem.Text = "tiff"
        '
        'WmfToolStripMenuItem
        '
        Me.WmfToolStripMenuItem.Name = "WmfToolStripMenuItem"
        Me.WmfToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.WmfToolStripMenuItem.Text = "wmf"
        '
        'EmfToolStripMenuItem
        '
        Me.EmfToolStripMenuItem.Name = "EmfToolStripMenuItem"
        Me.EmfToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.EmfToolStripMenuItem.Text = "emf"
        '
        'mnuExport
        '
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(144, 22)
        Me.mnuExport.Text = "Export Values"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUndoZoom, Me.mnuRefresh, Me.ToolStripMenuItem2, Me.mnuShowTooltip, Me.mnuSymbols})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(44, 20)
        Me.mnuView.Text = "View"
        '
        'mnuUndoZoom
        '
        Me.mnuUndoZoom.Name = "mnuUndoZoom"
        Me.mnuUndoZoom.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.mnuUndoZoom.Size = New System.Drawing.Size(195, 22)
        Me.mnuUndoZoom.Text = "Undo Zoom"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuRefresh.Size = New System.Drawing.Size(195, 22)
        Me.mnuRefresh.Text = "Refresh"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(192, 6)
        '
        'mnuShowTooltip
        '
        Me.mnuShowTooltip.Checked = True
        Me.mnuShowTooltip.CheckOnClick = True
        Me.mnuShowTooltip.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuShowTooltip.Name = "mnuShowTooltip"
        Me.mnuShowTooltip.Size = New System.Drawing.Size(195, 22)
        Me.mnuShowTooltip.Text = "Show Values as Tooltip"
        '
        'mnuSymbols
        '
        Me.mnuSymbols.Checked = True
        Me.mnuSymbols.CheckOnClick = True
        Me.mnuSymbols.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuSymbols.Name = "mnuSymbols"
        Me.mnuSymbols.Size = New System.Drawing.Size(195, 22)
        Me.mnuSymbols.Text = "Symbols"
        '
        'mnuToggleAll
        '
        Me.mnuToggleAll.Name = "mnuToggleAll"
        Me.mnuToggleAll.Size = New System.Drawing.Size(70, 20)
        Me.mnuToggleAll.Text = "ToggleAll"
        Me.mnuToggleAll.Visible = False
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 5000
        '
        'tmrGraph
        '
        Me.tmrGraph.Interval = 10000
        '
        'Tip
        '
        Me.Tip.StripAmpersands = True
        Me.Tip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'tmrAuto
        '
        Me.tmrAuto.Interval = 2000
        '
        'TimerHideProgress
        '
        Me.TimerHideProgress.Interval = 1000
        '
        'frmInstruments
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1260, 666)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "frmInstruments"
        Me.Text = "Register Instruments"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lstBox As System.Windows.Forms.ListView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUndoZoom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents JpgToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BmpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GifToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PngToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TiffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WmfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EmfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrGraph As System.Windows.Forms.Timer
    Friend WithEvents mnuShowTooltip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSymbols As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tip As System.Windows.Forms.ToolTip
    Friend WithEvents pickColor As System.Windows.Forms.ColorDialog
    Friend WithEvents mnuToggleAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents zg1 As ZedGraph.ZedGraphControl
    Friend WithEvents ButtonNoZoom As System.Windows.Forms.Button
    Friend WithEvents CheckBoxFilter As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonRefresh As System.Windows.Forms.Button
    Friend WithEvents pickFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pickTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboScales As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxApplyScale As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxMinorY As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMajorY As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMinorX As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMajorX As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxMaxValues As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxTrim As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxInt As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxInt As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents CheckBoxSetPoint As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAlarms As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMean As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxTrim As System.Windows.Forms.ComboBox
    Friend WithEvents LabelValues As System.Windows.Forms.Label
    Friend WithEvents ButtonStop As System.Windows.Forms.Button
    Friend WithEvents CheckBoxAuto As System.Windows.Forms.CheckBox
    Friend WithEvents tmrAuto As System.Windows.Forms.Timer
    Friend WithEvents ComboBoxPeriods As System.Windows.Forms.ComboBox
    Friend WithEvents Progress As System.Windows.Forms.ProgressBar
    Friend WithEvents TimerHideProgress As System.Windows.Forms.Timer

End Class
