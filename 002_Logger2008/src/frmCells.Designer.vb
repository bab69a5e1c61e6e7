<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCells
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
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("group1", System.Windows.Forms.HorizontalAlignment.Center)
        Dim ListViewGroup2 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("group2", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("test")
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("test2")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCells))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.lstBox = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.tvwBox = New System.Windows.Forms.TreeView
        Me.EmptyCheck = New System.Windows.Forms.CheckBox
        Me.InfoLabel = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.CheckUser = New System.Windows.Forms.CheckBox
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvwBox)
        Me.SplitContainer1.Panel1.ForeColor = System.Drawing.Color.Black
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.CheckUser)
        Me.SplitContainer1.Panel2.Controls.Add(Me.EmptyCheck)
        Me.SplitContainer1.Panel2.Controls.Add(Me.InfoLabel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdClose)
        Me.SplitContainer1.Panel2.ForeColor = System.Drawing.Color.Black
        Me.SplitContainer1.Size = New System.Drawing.Size(711, 534)
        Me.SplitContainer1.SplitterDistance = 456
        Me.SplitContainer1.TabIndex = 0
        '
        'lstBox
        '
        Me.lstBox.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lstBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBox.GridLines = True
        ListViewGroup1.Header = "group1"
        ListViewGroup1.HeaderAlignment = System.Windows.Forms.HorizontalAlignment.Center
        ListViewGroup1.Name = "ListViewGroup1"
        ListViewGroup2.Header = "group2"
        ListViewGroup2.Name = "ListViewGroup2"
        Me.lstBox.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2})
        Me.lstBox.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstBox.HideSelection = False
        ListViewItem1.Group = ListViewGroup1
        ListViewItem2.Group = ListViewGroup2
        Me.lstBox.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
        Me.lstBox.Location = New System.Drawing.Point(0, 0)
        Me.lstBox.MultiSelect = False
        Me.lstBox.Name = "lstBox"
        Me.lstBox.Size = New System.Drawing.Size(711, 456)
        Me.lstBox.TabIndex = 0
        Me.lstBox.UseCompatibleStateImageBehavior = False
        Me.lstBox.View = System.Windows.Forms.View.Details
        '
        'tvwBox
        '
        Me.tvwBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwBox.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwBox.Location = New System.Drawing.Point(0, 0)
        Me.tvwBox.Name = "tvwBox"
        Me.tvwBox.Size = New System.Drawing.Size(711, 456)
        Me.tvwBox.TabIndex = 1
        '
        'EmptyCheck
        '
        Me.EmptyCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EmptyCheck.AutoSize = True
        Me.EmptyCheck.Location = New System.Drawing.Point(475, 3)
        Me.EmptyCheck.Name = "EmptyCheck"
        Me.EmptyCheck.Size = New System.Drawing.Size(118, 20)
        Me.EmptyCheck.TabIndex = 4
        Me.EmptyCheck.Text = "Show All Cells"
        Me.EmptyCheck.UseVisualStyleBackColor = True
        '
        'InfoLabel
        '
        Me.InfoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InfoLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.InfoLabel.Location = New System.Drawing.Point(3, 0)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(466, 74)
        Me.InfoLabel.TabIndex = 3
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.ForeColor = System.Drawing.Color.Black
        Me.cmdClose.Location = New System.Drawing.Point(593, 29)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(106, 33)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'tmrUpdate
        '
        Me.tmrUpdate.Interval = 5000
        '
        'CheckUser
        '
        Me.CheckUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckUser.AutoSize = True
        Me.CheckUser.Checked = True
        Me.CheckUser.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckUser.Location = New System.Drawing.Point(475, 29)
        Me.CheckUser.Name = "CheckUser"
        Me.CheckUser.Size = New System.Drawing.Size(112, 20)
        Me.CheckUser.TabIndex = 5
        Me.CheckUser.Text = "User Friendly"
        Me.CheckUser.UseVisualStyleBackColor = True
        '
        'frmCells
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(711, 534)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(600, 500)
        Me.Name = "frmCells"
        Me.Text = "Cells"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lstBox As System.Windows.Forms.ListView
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer
    Friend WithEvents tvwBox As System.Windows.Forms.TreeView
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents EmptyCheck As System.Windows.Forms.CheckBox
    Friend WithEvents CheckUser As System.Windows.Forms.CheckBox
End Class
