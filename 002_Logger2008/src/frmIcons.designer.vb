<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIcons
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIcons))
        Me.tvwIcons = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        'tvwIcons
        '
        Me.tvwIcons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwIcons.Location = New System.Drawing.Point(0, 0)
        Me.tvwIcons.Name = "tvwIcons"
        Me.tvwIcons.Size = New System.Drawing.Size(744, 686)
        Me.tvwIcons.TabIndex = 0
        '
        'frmIcons
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(744, 686)
        Me.Controls.Add(Me.tvwIcons)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmIcons"
        Me.Text = "Icons in the Machine Tree"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvwIcons As System.Windows.Forms.TreeView
End Class
