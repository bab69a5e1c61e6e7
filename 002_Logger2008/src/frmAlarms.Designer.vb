<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAlarms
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAlarms))
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.lstBox = New System.Windows.Forms.ListView
        Me.CheckBoxHide = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pickFrom = New System.Windows.Forms.DateTimePicker
        Me.pickTo = New System.Windows.Forms.DateTimePicker
        Me.cmdMaintenanceDone = New System.Windows.Forms.Button
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Enabled = True
        Me.tmrRefresh.Interval = 10000
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstBox)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.CheckBoxHide)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pickFrom)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pickTo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdMaintenanceDone)
        Me.SplitContainer1.Size = New System.Drawing.Size(932, 579)
        Me.SplitContainer1.SplitterDistance = 520
        Me.SplitContainer1.TabIndex = 8
        '
        'lstBox
        '
        Me.lstBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBox.FullRowSelect = True
        Me.lstBox.GridLines = True
        Me.lstBox.HideSelection = False
        Me.lstBox.Location = New System.Drawing.Point(0, 0)
        Me.lstBox.MultiSelect = False
        Me.lstBox.Name = "lstBox"
        Me.lstBox.Size = New System.Drawing.Size(932, 520)
        Me.lstBox.TabIndex = 1
        Me.lstBox.UseCompatibleStateImageBehavior = False
        Me.lstBox.View = System.Windows.Forms.View.Details
        '
        'CheckBoxHide
        '
        Me.CheckBoxHide.AutoSize = True
        Me.CheckBoxHide.Location = New System.Drawing.Point(490, 17)
        Me.CheckBoxHide.Name = "CheckBoxHide"
        Me.CheckBoxHide.Size = New System.Drawing.Size(119, 20)
        Me.CheckBoxHide.TabIndex = 11
        Me.CheckBoxHide.Text = "Hide Resetted"
        Me.CheckBoxHide.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(266, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(25, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "To"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "From"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pickFrom
        '
        Me.pickFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pickFrom.CustomFormat = "yyyy MMM dd HH:mm"
        Me.pickFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickFrom.Location = New System.Drawing.Point(61, 16)
        Me.pickFrom.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.pickFrom.Name = "pickFrom"
        Me.pickFrom.Size = New System.Drawing.Size(165, 23)
        Me.pickFrom.TabIndex = 8
        '
        'pickTo
        '
        Me.pickTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pickTo.CustomFormat = "yyyy MMM dd HH:mm"
        Me.pickTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickTo.Location = New System.Drawing.Point(297, 16)
        Me.pickTo.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.pickTo.Name = "pickTo"
        Me.pickTo.Size = New System.Drawing.Size(170, 23)
        Me.pickTo.TabIndex = 7
        '
        'cmdMaintenanceDone
        '
        Me.cmdMaintenanceDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdMaintenanceDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdMaintenanceDone.Location = New System.Drawing.Point(736, 18)
        Me.cmdMaintenanceDone.Name = "cmdMaintenanceDone"
        Me.cmdMaintenanceDone.Size = New System.Drawing.Size(171, 23)
        Me.cmdMaintenanceDone.TabIndex = 3
        Me.cmdMaintenanceDone.Text = "Maintenance Done"
        Me.cmdMaintenanceDone.UseVisualStyleBackColor = True
        '
        'frmAlarms
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(932, 579)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmAlarms"
        Me.Text = "Alarms"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lstBox As System.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pickFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents pickTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmdMaintenanceDone As System.Windows.Forms.Button
    Friend WithEvents CheckBoxHide As System.Windows.Forms.CheckBox
End Class
