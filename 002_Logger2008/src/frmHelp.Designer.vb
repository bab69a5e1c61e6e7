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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHelp))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.tvwBox = New System.Windows.Forms.TreeView
        Me.wb = New System.Windows.Forms.WebBrowser
        Me.tmrFocus = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.LeftButton = New System.Windows.Forms.ToolStripButton
        Me.RightButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.BackButton = New System.Windows.Forms.ToolStripButton
        Me.ForwardButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.imgBox = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 39)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvwBox)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.wb)
        Me.SplitContainer1.Size = New System.Drawing.Size(604, 341)
        Me.SplitContainer1.SplitterDistance = 113
        Me.SplitContainer1.TabIndex = 0
        '
        'tvwBox
        '
        Me.tvwBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwBox.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwBox.HideSelection = False
        Me.tvwBox.Indent = 10
        Me.tvwBox.Location = New System.Drawing.Point(0, 0)
        Me.tvwBox.Name = "tvwBox"
        Me.tvwBox.Size = New System.Drawing.Size(113, 341)
        Me.tvwBox.TabIndex = 2
        '
        'wb
        '
        Me.wb.AllowWebBrowserDrop = False
        Me.wb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wb.Location = New System.Drawing.Point(0, 0)
        Me.wb.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wb.Name = "wb"
        Me.wb.ScriptErrorsSuppressed = True
        Me.wb.Size = New System.Drawing.Size(487, 341)
        Me.wb.TabIndex = 0
        '
        'tmrFocus
        '
        Me.tmrFocus.Enabled = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LeftButton, Me.RightButton, Me.ToolStripSeparator1, Me.BackButton, Me.ForwardButton, Me.ToolStripSeparator2})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(604, 39)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'LeftButton
        '
        Me.LeftButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LeftButton.Image = CType(resources.GetObject("LeftButton.Image"), System.Drawing.Image)
        Me.LeftButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.LeftButton.Name = "LeftButton"
        Me.LeftButton.Size = New System.Drawing.Size(36, 36)
        Me.LeftButton.Text = "Go back in history"
        '
        'RightButton
        '
        Me.RightButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RightButton.Image = CType(resources.GetObject("RightButton.Image"), System.Drawing.Image)
        Me.RightButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RightButton.Name = "RightButton"
        Me.RightButton.Size = New System.Drawing.Size(36, 36)
        Me.RightButton.Text = "ToolStripButton2"
        Me.RightButton.ToolTipText = "Go forward in history"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'BackButton
        '
        Me.BackButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BackButton.Image = CType(resources.GetObject("BackButton.Image"), System.Drawing.Image)
        Me.BackButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(36, 36)
        Me.BackButton.Text = "ToolStripButton1"
        Me.BackButton.ToolTipText = "Go back in contents"
        '
        'ForwardButton
        '
        Me.ForwardButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ForwardButton.Image = CType(resources.GetObject("ForwardButton.Image"), System.Drawing.Image)
        Me.ForwardButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ForwardButton.Name = "ForwardButton"
        Me.ForwardButton.Size = New System.Drawing.Size(36, 36)
        Me.ForwardButton.Text = "ToolStripButton2"
        Me.ForwardButton.ToolTipText = "Go forward in contents"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Margin = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'imgBox
        '
        Me.imgBox.ImageStream = CType(resources.GetObject("imgBox.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgBox.TransparentColor = System.Drawing.Color.Transparent
        Me.imgBox.Images.SetKeyName(0, "Icons")
        Me.imgBox.Images.SetKeyName(1, "Barcode Reader")
        Me.imgBox.Images.SetKeyName(2, "Intervention")
        Me.imgBox.Images.SetKeyName(3, "Maintenance")
        Me.imgBox.Images.SetKeyName(4, "SMS")
        Me.imgBox.Images.SetKeyName(5, "Check USB")
        Me.imgBox.Images.SetKeyName(6, "Printouts")
        Me.imgBox.Images.SetKeyName(7, "Simulation")
        Me.imgBox.Images.SetKeyName(8, "Settings")
        Me.imgBox.Images.SetKeyName(9, "Baskets in line")
        Me.imgBox.Images.SetKeyName(10, "Languages")
        Me.imgBox.Images.SetKeyName(11, "Start Logger")
        Me.imgBox.Images.SetKeyName(12, "Stop Logger")
        Me.imgBox.Images.SetKeyName(13, "Baskets Analyzer")
        Me.imgBox.Images.SetKeyName(14, "Alarms")
        Me.imgBox.Images.SetKeyName(15, "Instruments")
        '
        'frmHelp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(604, 380)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmHelp"
        Me.Text = "Dralalia Logger"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvwBox As System.Windows.Forms.TreeView
    Friend WithEvents wb As System.Windows.Forms.WebBrowser
    Friend WithEvents tmrFocus As System.Windows.Forms.Timer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents LeftButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RightButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BackButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ForwardButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents imgBox As System.Windows.Forms.ImageList
End Class
