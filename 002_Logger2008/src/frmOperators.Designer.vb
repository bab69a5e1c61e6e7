<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOperators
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOperators))
        Me.SplitCont = New System.Windows.Forms.SplitContainer()
        Me.dtaBox = New System.Windows.Forms.DataGridView()
        Me.lstBox = New System.Windows.Forms.ListView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdRem = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitCont.Panel1.SuspendLayout()
        Me.SplitCont.Panel2.SuspendLayout()
        Me.SplitCont.SuspendLayout()
        CType(Me.dtaBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitCont
        '
        Me.SplitCont.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitCont.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitCont.IsSplitterFixed = True
        Me.SplitCont.Location = New System.Drawing.Point(0, 0)
        Me.SplitCont.Name = "SplitCont"
        Me.SplitCont.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitCont.Panel1
        '
        Me.SplitCont.Panel1.Controls.Add(Me.dtaBox)
        Me.SplitCont.Panel1.Controls.Add(Me.lstBox)
        '
        'SplitCont.Panel2
        '
        Me.SplitCont.Panel2.Controls.Add(Me.Label1)
        Me.SplitCont.Panel2.Controls.Add(Me.cmdAdd)
        Me.SplitCont.Panel2.Controls.Add(Me.cmdRem)
        Me.SplitCont.Panel2.Controls.Add(Me.cmdClose)
        Me.SplitCont.Size = New System.Drawing.Size(840, 518)
        Me.SplitCont.SplitterDistance = 455
        Me.SplitCont.TabIndex = 0
        '
        'dtaBox
        '
        Me.dtaBox.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dtaBox.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dtaBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtaBox.Location = New System.Drawing.Point(0, 0)
        Me.dtaBox.MultiSelect = False
        Me.dtaBox.Name = "dtaBox"
        Me.dtaBox.Size = New System.Drawing.Size(840, 455)
        Me.dtaBox.TabIndex = 1
        '
        'lstBox
        '
        Me.lstBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBox.Location = New System.Drawing.Point(0, 0)
        Me.lstBox.Name = "lstBox"
        Me.lstBox.Size = New System.Drawing.Size(840, 455)
        Me.lstBox.TabIndex = 0
        Me.lstBox.UseCompatibleStateImageBehavior = False
        Me.lstBox.View = System.Windows.Forms.View.Details
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(417, 59)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Label1"
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Location = New System.Drawing.Point(438, 13)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(106, 33)
        Me.cmdAdd.TabIndex = 4
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdRem
        '
        Me.cmdRem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRem.Location = New System.Drawing.Point(582, 14)
        Me.cmdRem.Name = "cmdRem"
        Me.cmdRem.Size = New System.Drawing.Size(106, 33)
        Me.cmdRem.TabIndex = 3
        Me.cmdRem.Text = "Remove"
        Me.cmdRem.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(722, 14)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(106, 33)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'frmOperators
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(840, 518)
        Me.Controls.Add(Me.SplitCont)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(713, 554)
        Me.Name = "frmOperators"
        Me.Text = "Operators"
        Me.SplitCont.Panel1.ResumeLayout(False)
        Me.SplitCont.Panel2.ResumeLayout(False)
        Me.SplitCont.ResumeLayout(False)
        CType(Me.dtaBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitCont As System.Windows.Forms.SplitContainer
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lstBox As System.Windows.Forms.ListView
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRem As System.Windows.Forms.Button
    Friend WithEvents dtaBox As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
