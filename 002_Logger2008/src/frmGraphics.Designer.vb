<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGraphics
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
        Me.components = New System.ComponentModel.Container()
        Me.lblLatestBarcode = New System.Windows.Forms.Label()
        Me.pnlLine = New System.Windows.Forms.Panel()
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lblLatestBarcode
        '
        Me.lblLatestBarcode.BackColor = System.Drawing.Color.Yellow
        Me.lblLatestBarcode.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLatestBarcode.Font = New System.Drawing.Font("Verdana", 36.0!, System.Drawing.FontStyle.Bold)
        Me.lblLatestBarcode.Name = "lblLatestBarcode"
        Me.lblLatestBarcode.Size = New System.Drawing.Size(800, 70)
        Me.lblLatestBarcode.TabIndex = 0
        Me.lblLatestBarcode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblLatestBarcode.Visible = False
        '
        'pnlLine
        '
        Me.pnlLine.AutoScroll = True
        Me.pnlLine.BackColor = System.Drawing.Color.White
        Me.pnlLine.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLine.Name = "pnlLine"
        Me.pnlLine.TabIndex = 1
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 1000
        '
        'frmGraphics
        '
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.pnlLine)
        Me.Controls.Add(Me.lblLatestBarcode)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Name = "frmGraphics"
        Me.Text = "Graphics"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents lblLatestBarcode As System.Windows.Forms.Label
    Friend WithEvents pnlLine As System.Windows.Forms.Panel
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
End Class
