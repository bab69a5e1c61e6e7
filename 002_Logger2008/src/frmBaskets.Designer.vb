<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaskets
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaskets))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.lstBox = New System.Windows.Forms.ListView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.cmdLog = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkUseSession = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.DateTo = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboSession = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.DateFrom = New System.Windows.Forms.DateTimePicker
        Me.chkExcludeYellow = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.chkRemarks = New System.Windows.Forms.CheckBox
        Me.chkExclude = New System.Windows.Forms.CheckBox
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.lblBarcode = New System.Windows.Forms.Label
        Me.chkBarcodeCase = New System.Windows.Forms.CheckBox
        Me.txtBarcode = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.chkDescCase = New System.Windows.Forms.CheckBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.lstCode = New System.Windows.Forms.ListView
        Me.lstOperators = New System.Windows.Forms.ListView
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveListOfBasketsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lblBox = New System.Windows.Forms.ToolStripStatusLabel
        Me.mnuPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuName = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuVisits = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPrintout = New System.Windows.Forms.ToolStripMenuItem
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.mnuPopup.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstBox)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1146, 677)
        Me.SplitContainer1.SplitterDistance = 730
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 0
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
        Me.lstBox.Size = New System.Drawing.Size(730, 677)
        Me.lstBox.SmallImageList = Me.ImageList1
        Me.lstBox.TabIndex = 0
        Me.lstBox.UseCompatibleStateImageBehavior = False
        Me.lstBox.View = System.Windows.Forms.View.Details
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Basket")
        Me.ImageList1.Images.SetKeyName(1, "Basket with Remark")
        Me.ImageList1.Images.SetKeyName(2, "Basket without Code")
        Me.ImageList1.Images.SetKeyName(3, "ArrowDownGreen")
        Me.ImageList1.Images.SetKeyName(4, "ArrowUpGreen")
        Me.ImageList1.Images.SetKeyName(5, "ArrowDown")
        Me.ImageList1.Images.SetKeyName(6, "ArrowUp")
        Me.ImageList1.Images.SetKeyName(7, "Basket Simulated")
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdLog)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkUseSession)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer2.Panel1.Controls.Add(Me.DateTo)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cboSession)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer2.Panel1.Controls.Add(Me.DateFrom)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SplitContainer2.Panel2.Controls.Add(Me.chkExcludeYellow)
        Me.SplitContainer2.Panel2.Controls.Add(Me.cmdCancel)
        Me.SplitContainer2.Panel2.Controls.Add(Me.cmdSearch)
        Me.SplitContainer2.Panel2.Controls.Add(Me.chkRemarks)
        Me.SplitContainer2.Panel2.Controls.Add(Me.chkExclude)
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(411, 677)
        Me.SplitContainer2.SplitterDistance = 104
        Me.SplitContainer2.SplitterWidth = 5
        Me.SplitContainer2.TabIndex = 0
        '
        'cmdLog
        '
        Me.cmdLog.Location = New System.Drawing.Point(80, 27)
        Me.cmdLog.Name = "cmdLog"
        Me.cmdLog.Size = New System.Drawing.Size(53, 19)
        Me.cmdLog.TabIndex = 9
        Me.cmdLog.Text = "LOG"
        Me.cmdLog.UseVisualStyleBackColor = True
        Me.cmdLog.Visible = False
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label4.Location = New System.Drawing.Point(182, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label4.Size = New System.Drawing.Size(128, 18)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Search Criteria"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkUseSession
        '
        Me.chkUseSession.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUseSession.Checked = True
        Me.chkUseSession.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseSession.Location = New System.Drawing.Point(239, 75)
        Me.chkUseSession.Name = "chkUseSession"
        Me.chkUseSession.Size = New System.Drawing.Size(169, 21)
        Me.chkUseSession.TabIndex = 7
        Me.chkUseSession.Text = "Use Session"
        Me.chkUseSession.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(2, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "To Date and Time"
        Me.Label3.Visible = False
        '
        'DateTo
        '
        Me.DateTo.CausesValidation = False
        Me.DateTo.CustomFormat = "yyyy-MM-dd  HH:mm:ss"
        Me.DateTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTo.Location = New System.Drawing.Point(5, 75)
        Me.DateTo.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.DateTo.Name = "DateTo"
        Me.DateTo.Size = New System.Drawing.Size(175, 21)
        Me.DateTo.TabIndex = 5
        Me.DateTo.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(2, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "From Date and Time"
        Me.Label2.Visible = False
        '
        'cboSession
        '
        Me.cboSession.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSession.DropDownHeight = 300
        Me.cboSession.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSession.FormattingEnabled = True
        Me.cboSession.IntegralHeight = False
        Me.cboSession.Location = New System.Drawing.Point(5, 46)
        Me.cboSession.Name = "cboSession"
        Me.cboSession.Size = New System.Drawing.Size(403, 21)
        Me.cboSession.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Session"
        '
        'DateFrom
        '
        Me.DateFrom.CausesValidation = False
        Me.DateFrom.CustomFormat = "yyyy-MM-dd  HH:mm:ss"
        Me.DateFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateFrom.Location = New System.Drawing.Point(5, 27)
        Me.DateFrom.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.DateFrom.Name = "DateFrom"
        Me.DateFrom.Size = New System.Drawing.Size(175, 21)
        Me.DateFrom.TabIndex = 3
        Me.DateFrom.Visible = False
        '
        'chkExcludeYellow
        '
        Me.chkExcludeYellow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkExcludeYellow.AutoSize = True
        Me.chkExcludeYellow.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkExcludeYellow.Location = New System.Drawing.Point(8, 501)
        Me.chkExcludeYellow.Name = "chkExcludeYellow"
        Me.chkExcludeYellow.Size = New System.Drawing.Size(110, 17)
        Me.chkExcludeYellow.TabIndex = 17
        Me.chkExcludeYellow.Text = "Exclude Yellow"
        Me.chkExcludeYellow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcludeYellow.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(307, 529)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(91, 30)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdSearch.Location = New System.Drawing.Point(205, 529)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(96, 30)
        Me.cmdSearch.TabIndex = 5
        Me.cmdSearch.Text = "Search"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'chkRemarks
        '
        Me.chkRemarks.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkRemarks.AutoSize = True
        Me.chkRemarks.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkRemarks.Location = New System.Drawing.Point(8, 547)
        Me.chkRemarks.Name = "chkRemarks"
        Me.chkRemarks.Size = New System.Drawing.Size(107, 17)
        Me.chkRemarks.TabIndex = 15
        Me.chkRemarks.Text = "Only Remarks"
        Me.chkRemarks.UseVisualStyleBackColor = True
        '
        'chkExclude
        '
        Me.chkExclude.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkExclude.AutoSize = True
        Me.chkExclude.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkExclude.Location = New System.Drawing.Point(8, 524)
        Me.chkExclude.Name = "chkExclude"
        Me.chkExclude.Size = New System.Drawing.Size(125, 17)
        Me.chkExclude.TabIndex = 14
        Me.chkExclude.Text = "Exclude Remarks"
        Me.chkExclude.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExclude.UseVisualStyleBackColor = True
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer4.Location = New System.Drawing.Point(1, 424)
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SplitContainer4.Panel1.Controls.Add(Me.lblBarcode)
        Me.SplitContainer4.Panel1.Controls.Add(Me.chkBarcodeCase)
        Me.SplitContainer4.Panel1.Controls.Add(Me.txtBarcode)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SplitContainer4.Panel2.Controls.Add(Me.lblDescription)
        Me.SplitContainer4.Panel2.Controls.Add(Me.chkDescCase)
        Me.SplitContainer4.Panel2.Controls.Add(Me.txtDescription)
        Me.SplitContainer4.Size = New System.Drawing.Size(408, 72)
        Me.SplitContainer4.SplitterDistance = 194
        Me.SplitContainer4.SplitterWidth = 5
        Me.SplitContainer4.TabIndex = 13
        '
        'lblBarcode
        '
        Me.lblBarcode.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBarcode.AutoSize = True
        Me.lblBarcode.Location = New System.Drawing.Point(65, 17)
        Me.lblBarcode.Name = "lblBarcode"
        Me.lblBarcode.Size = New System.Drawing.Size(112, 13)
        Me.lblBarcode.TabIndex = 12
        Me.lblBarcode.Text = "Search in Barcode"
        '
        'chkBarcodeCase
        '
        Me.chkBarcodeCase.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkBarcodeCase.AutoSize = True
        Me.chkBarcodeCase.Checked = True
        Me.chkBarcodeCase.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBarcodeCase.Location = New System.Drawing.Point(3, 16)
        Me.chkBarcodeCase.Name = "chkBarcodeCase"
        Me.chkBarcodeCase.Size = New System.Drawing.Size(59, 17)
        Me.chkBarcodeCase.TabIndex = 14
        Me.chkBarcodeCase.Text = "A<>a"
        Me.chkBarcodeCase.UseVisualStyleBackColor = True
        '
        'txtBarcode
        '
        Me.txtBarcode.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBarcode.Location = New System.Drawing.Point(3, 36)
        Me.txtBarcode.Name = "txtBarcode"
        Me.txtBarcode.Size = New System.Drawing.Size(188, 21)
        Me.txtBarcode.TabIndex = 13
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(68, 17)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(129, 13)
        Me.lblDescription.TabIndex = 13
        Me.lblDescription.Text = "Search in Description"
        '
        'chkDescCase
        '
        Me.chkDescCase.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkDescCase.AutoSize = True
        Me.chkDescCase.Location = New System.Drawing.Point(3, 16)
        Me.chkDescCase.Name = "chkDescCase"
        Me.chkDescCase.Size = New System.Drawing.Size(59, 17)
        Me.chkDescCase.TabIndex = 15
        Me.chkDescCase.Text = "A<>a"
        Me.chkDescCase.UseVisualStyleBackColor = True
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(3, 36)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(197, 21)
        Me.txtDescription.TabIndex = 14
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.lstCode)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.lstOperators)
        Me.SplitContainer3.Size = New System.Drawing.Size(411, 418)
        Me.SplitContainer3.SplitterDistance = 197
        Me.SplitContainer3.SplitterWidth = 5
        Me.SplitContainer3.TabIndex = 6
        '
        'lstCode
        '
        Me.lstCode.CheckBoxes = True
        Me.lstCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCode.Location = New System.Drawing.Point(0, 0)
        Me.lstCode.Name = "lstCode"
        Me.lstCode.Size = New System.Drawing.Size(197, 418)
        Me.lstCode.TabIndex = 9
        Me.lstCode.UseCompatibleStateImageBehavior = False
        Me.lstCode.View = System.Windows.Forms.View.Details
        '
        'lstOperators
        '
        Me.lstOperators.CheckBoxes = True
        Me.lstOperators.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstOperators.Location = New System.Drawing.Point(0, 0)
        Me.lstOperators.Name = "lstOperators"
        Me.lstOperators.Size = New System.Drawing.Size(209, 418)
        Me.lstOperators.TabIndex = 10
        Me.lstOperators.UseCompatibleStateImageBehavior = False
        Me.lstOperators.View = System.Windows.Forms.View.Details
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1146, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileMenu
        '
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveListOfBasketsMenu})
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Size = New System.Drawing.Size(37, 20)
        Me.FileMenu.Text = "File"
        '
        'SaveListOfBasketsMenu
        '
        Me.SaveListOfBasketsMenu.Name = "SaveListOfBasketsMenu"
        Me.SaveListOfBasketsMenu.Size = New System.Drawing.Size(175, 22)
        Me.SaveListOfBasketsMenu.Text = "Save List of Baskets"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblBox})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 701)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1146, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblBox
        '
        Me.lblBox.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBox.Name = "lblBox"
        Me.lblBox.Size = New System.Drawing.Size(1131, 17)
        Me.lblBox.Spring = True
        Me.lblBox.Text = "Status"
        '
        'mnuPopup
        '
        Me.mnuPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuName, Me.ToolStripMenuItem1, Me.mnuVisits, Me.mnuPrintout})
        Me.mnuPopup.Name = "mnuPopup"
        Me.mnuPopup.Size = New System.Drawing.Size(118, 76)
        '
        'mnuName
        '
        Me.mnuName.Name = "mnuName"
        Me.mnuName.Size = New System.Drawing.Size(117, 22)
        Me.mnuName.Text = "Name"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(114, 6)
        '
        'mnuVisits
        '
        Me.mnuVisits.Name = "mnuVisits"
        Me.mnuVisits.Size = New System.Drawing.Size(117, 22)
        Me.mnuVisits.Text = "Visits"
        '
        'mnuPrintout
        '
        Me.mnuPrintout.Name = "mnuPrintout"
        Me.mnuPrintout.Size = New System.Drawing.Size(117, 22)
        Me.mnuPrintout.Text = "Printout"
        '
        'tmrRefresh
        '
        '
        'frmBaskets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(1146, 723)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmBaskets"
        Me.ShowIcon = False
        Me.Text = "Baskets Analyzer"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel1.PerformLayout()
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.Panel2.PerformLayout()
        Me.SplitContainer4.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.mnuPopup.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lstBox As System.Windows.Forms.ListView
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents cboSession As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents lblBox As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents DateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkUseSession As System.Windows.Forms.CheckBox
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents lstCode As System.Windows.Forms.ListView
    Friend WithEvents lstOperators As System.Windows.Forms.ListView
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblBarcode As System.Windows.Forms.Label
    Friend WithEvents chkBarcodeCase As System.Windows.Forms.CheckBox
    Friend WithEvents txtBarcode As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents chkDescCase As System.Windows.Forms.CheckBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkRemarks As System.Windows.Forms.CheckBox
    Friend WithEvents chkExclude As System.Windows.Forms.CheckBox
    Friend WithEvents cmdLog As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents mnuPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuVisits As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FileMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveListOfBasketsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkExcludeYellow As System.Windows.Forms.CheckBox
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
End Class
