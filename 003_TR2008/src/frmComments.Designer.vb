<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmComments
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmComments))
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.GoButton = New System.Windows.Forms.Button()
        Me.MessagesCheck = New System.Windows.Forms.CheckBox()
        Me.PrcNamesCheck = New System.Windows.Forms.CheckBox()
        Me.CaseSensitiveCheck = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FindTextBox = New System.Windows.Forms.TextBox()
        Me.ReplaceTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(232, 297)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 0
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'GoButton
        '
        Me.GoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GoButton.Location = New System.Drawing.Point(41, 297)
        Me.GoButton.Name = "GoButton"
        Me.GoButton.Size = New System.Drawing.Size(75, 23)
        Me.GoButton.TabIndex = 1
        Me.GoButton.Text = "Go"
        Me.GoButton.UseVisualStyleBackColor = True
        '
        'MessagesCheck
        '
        Me.MessagesCheck.AutoSize = True
        Me.MessagesCheck.Checked = True
        Me.MessagesCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MessagesCheck.Location = New System.Drawing.Point(44, 181)
        Me.MessagesCheck.Name = "MessagesCheck"
        Me.MessagesCheck.Size = New System.Drawing.Size(144, 20)
        Me.MessagesCheck.TabIndex = 2
        Me.MessagesCheck.Text = "Include Messages"
        Me.MessagesCheck.UseVisualStyleBackColor = True
        '
        'PrcNamesCheck
        '
        Me.PrcNamesCheck.AutoSize = True
        Me.PrcNamesCheck.Checked = True
        Me.PrcNamesCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PrcNamesCheck.Location = New System.Drawing.Point(44, 207)
        Me.PrcNamesCheck.Name = "PrcNamesCheck"
        Me.PrcNamesCheck.Size = New System.Drawing.Size(149, 20)
        Me.PrcNamesCheck.TabIndex = 3
        Me.PrcNamesCheck.Text = "Include Prc Names"
        Me.PrcNamesCheck.UseVisualStyleBackColor = True
        '
        'CaseSensitiveCheck
        '
        Me.CaseSensitiveCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CaseSensitiveCheck.AutoSize = True
        Me.CaseSensitiveCheck.Checked = True
        Me.CaseSensitiveCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CaseSensitiveCheck.Location = New System.Drawing.Point(235, 37)
        Me.CaseSensitiveCheck.Name = "CaseSensitiveCheck"
        Me.CaseSensitiveCheck.Size = New System.Drawing.Size(72, 20)
        Me.CaseSensitiveCheck.TabIndex = 4
        Me.CaseSensitiveCheck.Text = "A <> a"
        Me.CaseSensitiveCheck.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(41, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Find"
        '
        'FindTextBox
        '
        Me.FindTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FindTextBox.Location = New System.Drawing.Point(44, 56)
        Me.FindTextBox.Name = "FindTextBox"
        Me.FindTextBox.Size = New System.Drawing.Size(266, 23)
        Me.FindTextBox.TabIndex = 6
        '
        'ReplaceTextBox
        '
        Me.ReplaceTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReplaceTextBox.Location = New System.Drawing.Point(44, 124)
        Me.ReplaceTextBox.Name = "ReplaceTextBox"
        Me.ReplaceTextBox.Size = New System.Drawing.Size(266, 23)
        Me.ReplaceTextBox.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(41, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Replace with"
        '
        'frmComments
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(364, 344)
        Me.Controls.Add(Me.ReplaceTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FindTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CaseSensitiveCheck)
        Me.Controls.Add(Me.PrcNamesCheck)
        Me.Controls.Add(Me.MessagesCheck)
        Me.Controls.Add(Me.GoButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(380, 380)
        Me.Name = "frmComments"
        Me.Text = "Find / Replace in Comments"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents GoButton As System.Windows.Forms.Button
    Friend WithEvents MessagesCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PrcNamesCheck As System.Windows.Forms.CheckBox
    Friend WithEvents CaseSensitiveCheck As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FindTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReplaceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
