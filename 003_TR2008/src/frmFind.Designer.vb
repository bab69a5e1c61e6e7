<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFind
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFind))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.lblCriteria = New System.Windows.Forms.Label
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.lstRobots = New System.Windows.Forms.ListBox
        Me.txtBox = New System.Windows.Forms.TextBox
        Me.cboBox = New System.Windows.Forms.ComboBox
        Me.cmdReplace = New System.Windows.Forms.Button
        Me.chkReplace = New System.Windows.Forms.CheckBox
        Me.chkRemove = New System.Windows.Forms.CheckBox
        Me.lblReplace = New System.Windows.Forms.Label
        Me.txtReplace = New System.Windows.Forms.TextBox
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdCheckAll = New System.Windows.Forms.Button
        Me.cmdGoto = New System.Windows.Forms.Button
        Me.lstResult = New System.Windows.Forms.ListView
        Me.lblFound = New System.Windows.Forms.Label
        Me.ToolTipStandard = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrEnable = New System.Windows.Forms.Timer(Me.components)
        Me.tmrFocus = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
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
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdDelete)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdCheckAll)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdGoto)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lstResult)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblFound)
        Me.SplitContainer1.Size = New System.Drawing.Size(841, 563)
        Me.SplitContainer1.SplitterDistance = 299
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
        Me.SplitContainer2.Panel1.Controls.Add(Me.lblCriteria)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdSearch)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lstRobots)
        Me.SplitContainer2.Panel1.Controls.Add(Me.txtBox)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cboBox)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.cmdReplace)
        Me.SplitContainer2.Panel2.Controls.Add(Me.chkReplace)
        Me.SplitContainer2.Panel2.Controls.Add(Me.chkRemove)
        Me.SplitContainer2.Panel2.Controls.Add(Me.lblReplace)
        Me.SplitContainer2.Panel2.Controls.Add(Me.txtReplace)
        Me.SplitContainer2.Size = New System.Drawing.Size(841, 299)
        Me.SplitContainer2.SplitterDistance = 401
        Me.SplitContainer2.TabIndex = 0
        '
        'lblCriteria
        '
        Me.lblCriteria.AutoSize = True
        Me.lblCriteria.Location = New System.Drawing.Point(12, 12)
        Me.lblCriteria.Name = "lblCriteria"
        Me.lblCriteria.Size = New System.Drawing.Size(106, 16)
        Me.lblCriteria.TabIndex = 4
        Me.lblCriteria.Text = "Search Criteria"
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.Location = New System.Drawing.Point(12, 254)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(150, 33)
        Me.cmdSearch.TabIndex = 3
        Me.cmdSearch.Text = "&Find"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'lstRobots
        '
        Me.lstRobots.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstRobots.FormattingEnabled = True
        Me.lstRobots.ItemHeight = 16
        Me.lstRobots.Location = New System.Drawing.Point(12, 96)
        Me.lstRobots.Name = "lstRobots"
        Me.lstRobots.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstRobots.Size = New System.Drawing.Size(375, 148)
        Me.lstRobots.TabIndex = 2
        '
        'txtBox
        '
        Me.txtBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBox.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBox.ForeColor = System.Drawing.Color.Blue
        Me.txtBox.Location = New System.Drawing.Point(11, 61)
        Me.txtBox.Name = "txtBox"
        Me.txtBox.Size = New System.Drawing.Size(376, 22)
        Me.txtBox.TabIndex = 1
        '
        'cboBox
        '
        Me.cboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBox.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboBox.ForeColor = System.Drawing.Color.Blue
        Me.cboBox.Location = New System.Drawing.Point(12, 31)
        Me.cboBox.MaxDropDownItems = 35
        Me.cboBox.Name = "cboBox"
        Me.cboBox.Size = New System.Drawing.Size(376, 24)
        Me.cboBox.Sorted = True
        Me.cboBox.TabIndex = 0
        '
        'cmdReplace
        '
        Me.cmdReplace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdReplace.Location = New System.Drawing.Point(250, 254)
        Me.cmdReplace.Name = "cmdReplace"
        Me.cmdReplace.Size = New System.Drawing.Size(174, 33)
        Me.cmdReplace.TabIndex = 6
        Me.cmdReplace.Text = "Replace"
        Me.cmdReplace.UseVisualStyleBackColor = True
        '
        'chkReplace
        '
        Me.chkReplace.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkReplace.AutoSize = True
        Me.chkReplace.Location = New System.Drawing.Point(15, 156)
        Me.chkReplace.Name = "chkReplace"
        Me.chkReplace.Size = New System.Drawing.Size(151, 20)
        Me.chkReplace.TabIndex = 5
        Me.chkReplace.Text = "Replace Comments"
        Me.chkReplace.UseVisualStyleBackColor = True
        '
        'chkRemove
        '
        Me.chkRemove.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRemove.AutoSize = True
        Me.chkRemove.Location = New System.Drawing.Point(15, 109)
        Me.chkRemove.Name = "chkRemove"
        Me.chkRemove.Size = New System.Drawing.Size(151, 20)
        Me.chkRemove.TabIndex = 4
        Me.chkRemove.Text = "Remove Comments"
        Me.chkRemove.UseVisualStyleBackColor = True
        '
        'lblReplace
        '
        Me.lblReplace.AutoSize = True
        Me.lblReplace.Location = New System.Drawing.Point(12, 12)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.Size = New System.Drawing.Size(59, 16)
        Me.lblReplace.TabIndex = 3
        Me.lblReplace.Text = "Replace"
        '
        'txtReplace
        '
        Me.txtReplace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReplace.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReplace.HideSelection = False
        Me.txtReplace.Location = New System.Drawing.Point(15, 32)
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.Size = New System.Drawing.Size(409, 22)
        Me.txtReplace.TabIndex = 2
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(526, 223)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(123, 33)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdCheckAll
        '
        Me.cmdCheckAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCheckAll.Location = New System.Drawing.Point(655, 224)
        Me.cmdCheckAll.Name = "cmdCheckAll"
        Me.cmdCheckAll.Size = New System.Drawing.Size(183, 33)
        Me.cmdCheckAll.TabIndex = 2
        Me.cmdCheckAll.Text = "Check All"
        Me.cmdCheckAll.UseVisualStyleBackColor = True
        '
        'cmdGoto
        '
        Me.cmdGoto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdGoto.Location = New System.Drawing.Point(3, 224)
        Me.cmdGoto.Name = "cmdGoto"
        Me.cmdGoto.Size = New System.Drawing.Size(274, 33)
        Me.cmdGoto.TabIndex = 1
        Me.cmdGoto.Text = "&Goto Selected Routine"
        Me.cmdGoto.UseVisualStyleBackColor = True
        '
        'lstResult
        '
        Me.lstResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstResult.CheckBoxes = True
        Me.lstResult.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstResult.FullRowSelect = True
        Me.lstResult.HideSelection = False
        Me.lstResult.Location = New System.Drawing.Point(3, 2)
        Me.lstResult.MultiSelect = False
        Me.lstResult.Name = "lstResult"
        Me.lstResult.Size = New System.Drawing.Size(835, 216)
        Me.lstResult.TabIndex = 0
        Me.lstResult.UseCompatibleStateImageBehavior = False
        Me.lstResult.View = System.Windows.Forms.View.Details
        '
        'lblFound
        '
        Me.lblFound.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFound.AutoSize = True
        Me.lblFound.Location = New System.Drawing.Point(292, 231)
        Me.lblFound.Name = "lblFound"
        Me.lblFound.Size = New System.Drawing.Size(0, 16)
        Me.lblFound.TabIndex = 3
        '
        'ToolTipStandard
        '
        Me.ToolTipStandard.IsBalloon = True
        '
        'tmrEnable
        '
        '
        'tmrFocus
        '
        Me.tmrFocus.Interval = 50
        '
        'frmFind
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(841, 563)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmFind"
        Me.Text = "Find specific instructions in the Program"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents cmdGoto As System.Windows.Forms.Button
    Friend WithEvents lstResult As System.Windows.Forms.ListView
    Friend WithEvents cmdCheckAll As System.Windows.Forms.Button
    Friend WithEvents lstRobots As System.Windows.Forms.ListBox
    Friend WithEvents txtBox As System.Windows.Forms.TextBox
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents chkRemove As System.Windows.Forms.CheckBox
    Friend WithEvents lblReplace As System.Windows.Forms.Label
    Friend WithEvents txtReplace As System.Windows.Forms.TextBox
    Friend WithEvents cmdReplace As System.Windows.Forms.Button
    Friend WithEvents chkReplace As System.Windows.Forms.CheckBox
    Friend WithEvents lblCriteria As System.Windows.Forms.Label
    Friend WithEvents ToolTipStandard As System.Windows.Forms.ToolTip
    Friend WithEvents cboBox As System.Windows.Forms.ComboBox
    Friend WithEvents lblFound As System.Windows.Forms.Label
    Friend WithEvents tmrEnable As System.Windows.Forms.Timer
    Friend WithEvents tmrFocus As System.Windows.Forms.Timer
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
End Class
