<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEdit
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
        Me.Main = New System.Windows.Forms.SplitContainer
        Me.lstCode = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.lstArgs = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuOK = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCancel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNewInstruction = New System.Windows.Forms.ToolStripMenuItem
        Me.Main.Panel2.SuspendLayout()
        Me.Main.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Main
        '
        Me.Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Main.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.Main.IsSplitterFixed = True
        Me.Main.Location = New System.Drawing.Point(0, 24)
        Me.Main.Name = "Main"
        Me.Main.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'Main.Panel2
        '
        Me.Main.Panel2.Controls.Add(Me.lstCode)
        Me.Main.Panel2.Controls.Add(Me.lstArgs)
        Me.Main.Size = New System.Drawing.Size(554, 295)
        Me.Main.SplitterDistance = 26
        Me.Main.TabIndex = 2
        '
        'lstCode
        '
        Me.lstCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(183, Byte), Integer))
        Me.lstCode.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader4})
        Me.lstCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCode.FullRowSelect = True
        Me.lstCode.GridLines = True
        Me.lstCode.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstCode.HideSelection = False
        Me.lstCode.LabelWrap = False
        Me.lstCode.Location = New System.Drawing.Point(0, 0)
        Me.lstCode.MultiSelect = False
        Me.lstCode.Name = "lstCode"
        Me.lstCode.ShowItemToolTips = True
        Me.lstCode.Size = New System.Drawing.Size(554, 265)
        Me.lstCode.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstCode.TabIndex = 3
        Me.lstCode.TabStop = False
        Me.lstCode.UseCompatibleStateImageBehavior = False
        Me.lstCode.View = System.Windows.Forms.View.List
        '
        'lstArgs
        '
        Me.lstArgs.BackColor = System.Drawing.Color.FromArgb(CType(CType(183, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lstArgs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lstArgs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstArgs.FullRowSelect = True
        Me.lstArgs.GridLines = True
        Me.lstArgs.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstArgs.HideSelection = False
        Me.lstArgs.Location = New System.Drawing.Point(0, 0)
        Me.lstArgs.Name = "lstArgs"
        Me.lstArgs.Size = New System.Drawing.Size(554, 265)
        Me.lstArgs.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstArgs.TabIndex = 4
        Me.lstArgs.TabStop = False
        Me.lstArgs.UseCompatibleStateImageBehavior = False
        Me.lstArgs.View = System.Windows.Forms.View.Details
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOK, Me.mnuCancel, Me.mnuNewInstruction})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(554, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuOK
        '
        Me.mnuOK.Name = "mnuOK"
        Me.mnuOK.Size = New System.Drawing.Size(35, 20)
        Me.mnuOK.Text = "OK"
        '
        'mnuCancel
        '
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.Size = New System.Drawing.Size(55, 20)
        Me.mnuCancel.Text = "Cancel"
        '
        'mnuNewInstruction
        '
        Me.mnuNewInstruction.Name = "mnuNewInstruction"
        Me.mnuNewInstruction.Size = New System.Drawing.Size(103, 20)
        Me.mnuNewInstruction.Text = "New Instruction"
        '
        'frmEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(554, 319)
        Me.Controls.Add(Me.Main)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmEdit"
        Me.Text = "frmEdit"
        Me.Main.Panel2.ResumeLayout(False)
        Me.Main.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Main As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lstCode As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents lstArgs As ListView
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuOK As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewInstruction As System.Windows.Forms.ToolStripMenuItem
End Class
