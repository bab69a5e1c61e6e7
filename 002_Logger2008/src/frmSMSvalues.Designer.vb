<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSMSvalues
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSMSvalues))
        Me.DescLabel = New System.Windows.Forms.Label
        Me.DescTextBox = New System.Windows.Forms.TextBox
        Me.SMSonHighCheck = New System.Windows.Forms.CheckBox
        Me.OKButton = New System.Windows.Forms.Button
        Me.LabelUnit = New System.Windows.Forms.Label
        Me.HighValue = New System.Windows.Forms.TextBox
        Me.LowValue = New System.Windows.Forms.TextBox
        Me.LabelUnit2 = New System.Windows.Forms.Label
        Me.SMSonLowCheck = New System.Windows.Forms.CheckBox
        Me.CancelButton = New System.Windows.Forms.Button
        Me.GroupLabel = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DescLabel
        '
        Me.DescLabel.AutoSize = True
        Me.DescLabel.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescLabel.Location = New System.Drawing.Point(10, 39)
        Me.DescLabel.Name = "DescLabel"
        Me.DescLabel.Size = New System.Drawing.Size(131, 16)
        Me.DescLabel.TabIndex = 0
        Me.DescLabel.Text = "Description in SMS"
        '
        'DescTextBox
        '
        Me.DescTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescTextBox.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescTextBox.Location = New System.Drawing.Point(12, 59)
        Me.DescTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DescTextBox.Name = "DescTextBox"
        Me.DescTextBox.Size = New System.Drawing.Size(359, 23)
        Me.DescTextBox.TabIndex = 1
        '
        'SMSonHighCheck
        '
        Me.SMSonHighCheck.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMSonHighCheck.Location = New System.Drawing.Point(12, 108)
        Me.SMSonHighCheck.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SMSonHighCheck.Name = "SMSonHighCheck"
        Me.SMSonHighCheck.Size = New System.Drawing.Size(305, 25)
        Me.SMSonHighCheck.TabIndex = 2
        Me.SMSonHighCheck.Text = "SMS on High"
        Me.SMSonHighCheck.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(308, 229)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 3
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'LabelUnit
        '
        Me.LabelUnit.AutoSize = True
        Me.LabelUnit.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUnit.Location = New System.Drawing.Point(102, 132)
        Me.LabelUnit.Name = "LabelUnit"
        Me.LabelUnit.Size = New System.Drawing.Size(34, 16)
        Me.LabelUnit.TabIndex = 4
        Me.LabelUnit.Text = "Unit"
        '
        'HighValue
        '
        Me.HighValue.CausesValidation = False
        Me.HighValue.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HighValue.Location = New System.Drawing.Point(32, 129)
        Me.HighValue.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.HighValue.Name = "HighValue"
        Me.HighValue.Size = New System.Drawing.Size(64, 23)
        Me.HighValue.TabIndex = 5
        Me.HighValue.Text = "0"
        Me.HighValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LowValue
        '
        Me.LowValue.CausesValidation = False
        Me.LowValue.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LowValue.Location = New System.Drawing.Point(32, 199)
        Me.LowValue.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LowValue.Name = "LowValue"
        Me.LowValue.Size = New System.Drawing.Size(64, 23)
        Me.LowValue.TabIndex = 8
        Me.LowValue.Text = "0"
        Me.LowValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelUnit2
        '
        Me.LabelUnit2.AutoSize = True
        Me.LabelUnit2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUnit2.Location = New System.Drawing.Point(102, 202)
        Me.LabelUnit2.Name = "LabelUnit2"
        Me.LabelUnit2.Size = New System.Drawing.Size(34, 16)
        Me.LabelUnit2.TabIndex = 7
        Me.LabelUnit2.Text = "Unit"
        '
        'SMSonLowCheck
        '
        Me.SMSonLowCheck.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMSonLowCheck.Location = New System.Drawing.Point(10, 178)
        Me.SMSonLowCheck.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SMSonLowCheck.Name = "SMSonLowCheck"
        Me.SMSonLowCheck.Size = New System.Drawing.Size(305, 25)
        Me.SMSonLowCheck.TabIndex = 6
        Me.SMSonLowCheck.Text = "SMS on High"
        Me.SMSonLowCheck.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(216, 229)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 9
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'GroupLabel
        '
        Me.GroupLabel.AutoSize = True
        Me.GroupLabel.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupLabel.Location = New System.Drawing.Point(12, 9)
        Me.GroupLabel.Name = "GroupLabel"
        Me.GroupLabel.Size = New System.Drawing.Size(69, 23)
        Me.GroupLabel.TabIndex = 10
        Me.GroupLabel.Text = "Group"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.RightToLeft = True
        '
        'frmSMSvalues
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(395, 264)
        Me.Controls.Add(Me.GroupLabel)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.LowValue)
        Me.Controls.Add(Me.LabelUnit2)
        Me.Controls.Add(Me.SMSonLowCheck)
        Me.Controls.Add(Me.HighValue)
        Me.Controls.Add(Me.LabelUnit)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.SMSonHighCheck)
        Me.Controls.Add(Me.DescTextBox)
        Me.Controls.Add(Me.DescLabel)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 100)
        Me.Name = "frmSMSvalues"
        Me.Text = "frmSMSvalues"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DescLabel As System.Windows.Forms.Label
    Friend WithEvents DescTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SMSonHighCheck As System.Windows.Forms.CheckBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents LabelUnit As System.Windows.Forms.Label
    Friend WithEvents HighValue As System.Windows.Forms.TextBox
    Friend WithEvents LowValue As System.Windows.Forms.TextBox
    Friend WithEvents LabelUnit2 As System.Windows.Forms.Label
    Friend WithEvents SMSonLowCheck As System.Windows.Forms.CheckBox
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents GroupLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
