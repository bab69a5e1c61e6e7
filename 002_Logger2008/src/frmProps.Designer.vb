<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProps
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProps))
        Me.Split = New System.Windows.Forms.SplitContainer
        Me.tvwbox = New System.Windows.Forms.TreeView
        Me.cmdClose = New System.Windows.Forms.Button
        Me.Split.Panel1.SuspendLayout()
        Me.Split.Panel2.SuspendLayout()
        Me.Split.SuspendLayout()
        Me.SuspendLayout()
        '
        'Split
        '
        Me.Split.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Split.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.Split.IsSplitterFixed = True
        Me.Split.Location = New System.Drawing.Point(0, 0)
        Me.Split.Name = "Split"
        Me.Split.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'Split.Panel1
        '
        Me.Split.Panel1.Controls.Add(Me.tvwbox)
        '
        'Split.Panel2
        '
        Me.Split.Panel2.Controls.Add(Me.cmdClose)
        Me.Split.Size = New System.Drawing.Size(697, 518)
        Me.Split.SplitterDistance = 455
        Me.Split.TabIndex = 0
        '
        'tvwbox
        '
        Me.tvwbox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwbox.HideSelection = False
        Me.tvwbox.Location = New System.Drawing.Point(0, 0)
        Me.tvwbox.Name = "tvwbox"
        Me.tvwbox.Size = New System.Drawing.Size(697, 455)
        Me.tvwbox.TabIndex = 0
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(579, 14)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(106, 33)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'frmProps
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(697, 518)
        Me.Controls.Add(Me.Split)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmProps"
        Me.Text = "Properties"
        Me.Split.Panel1.ResumeLayout(False)
        Me.Split.Panel2.ResumeLayout(False)
        Me.Split.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Split As System.Windows.Forms.SplitContainer
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents tvwbox As System.Windows.Forms.TreeView
End Class
