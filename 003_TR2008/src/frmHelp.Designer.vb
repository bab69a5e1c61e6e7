<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHelp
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
        Me.lstInstructions = New System.Windows.Forms.ListBox()
        Me.txtHelp = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lstInstructions
        '
        Me.lstInstructions.Dock = System.Windows.Forms.DockStyle.Left
        Me.lstInstructions.Name = "lstInstructions"
        Me.lstInstructions.Size = New System.Drawing.Size(240, 400)
        Me.lstInstructions.TabIndex = 0
        '
        'txtHelp
        '
        Me.txtHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtHelp.Multiline = True
        Me.txtHelp.Name = "txtHelp"
        Me.txtHelp.ReadOnly = True
        Me.txtHelp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtHelp.TabIndex = 1
        '
        'frmHelp
        '
        Me.ClientSize = New System.Drawing.Size(680, 400)
        Me.Controls.Add(Me.txtHelp)
        Me.Controls.Add(Me.lstInstructions)
        Me.Name = "frmHelp"
        Me.Text = "Quick Help"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents lstInstructions As System.Windows.Forms.ListBox
    Friend WithEvents txtHelp As System.Windows.Forms.TextBox
End Class
