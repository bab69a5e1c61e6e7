<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogSettings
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tvwSettings = New System.Windows.Forms.TreeView()
        Me.cmdRestore = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tvwSettings
        '
        Me.tvwSettings.Location = New System.Drawing.Point(12, 12)
        Me.tvwSettings.Name = "tvwSettings"
        Me.tvwSettings.Size = New System.Drawing.Size(560, 380)
        Me.tvwSettings.TabIndex = 0
        Me.tvwSettings.Anchor = CType(15, System.Windows.Forms.AnchorStyles)
        Me.tvwSettings.ShowNodeToolTips = True
        '
        'cmdRestore
        '
        Me.cmdRestore.Location = New System.Drawing.Point(12, 400)
        Me.cmdRestore.Name = "cmdRestore"
        Me.cmdRestore.Size = New System.Drawing.Size(150, 25)
        Me.cmdRestore.TabIndex = 1
        Me.cmdRestore.Text = "Restore Defaults"
        Me.cmdRestore.Anchor = CType(6, System.Windows.Forms.AnchorStyles)
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(497, 400)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 25)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "Close"
        Me.cmdClose.Anchor = CType(10, System.Windows.Forms.AnchorStyles)
        '
        'frmLogSettings
        '
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(584, 435)
        Me.Controls.Add(Me.tvwSettings)
        Me.Controls.Add(Me.cmdRestore)
        Me.Controls.Add(Me.cmdClose)
        Me.Name = "frmLogSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Log Settings"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents tvwSettings As System.Windows.Forms.TreeView
    Friend WithEvents cmdRestore As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
End Class
