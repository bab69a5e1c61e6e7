<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class frmLogin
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
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UsernameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Change As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UsernameLabel = New System.Windows.Forms.Label
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.UsernameTextBox = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.OK = New System.Windows.Forms.Button
        Me.Change = New System.Windows.Forms.Button
        Me.txtNew = New System.Windows.Forms.TextBox
        Me.lblNew = New System.Windows.Forms.Label
        Me.txtConfirm = New System.Windows.Forms.TextBox
        Me.lblConfirm = New System.Windows.Forms.Label
        Me.chkHidePassword = New System.Windows.Forms.CheckBox
        Me.cmdLogout = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'UsernameLabel
        '
        Me.UsernameLabel.Location = New System.Drawing.Point(19, 29)
        Me.UsernameLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(293, 28)
        Me.UsernameLabel.TabIndex = 0
        Me.UsernameLabel.Text = "User name"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PasswordLabel
        '
        Me.PasswordLabel.Location = New System.Drawing.Point(20, 83)
        Me.PasswordLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(293, 28)
        Me.PasswordLabel.TabIndex = 2
        Me.PasswordLabel.Text = "Password"
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsernameTextBox
        '
        Me.UsernameTextBox.Location = New System.Drawing.Point(22, 53)
        Me.UsernameTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.UsernameTextBox.Name = "UsernameTextBox"
        Me.UsernameTextBox.Size = New System.Drawing.Size(292, 23)
        Me.UsernameTextBox.TabIndex = 1
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(23, 107)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(292, 23)
        Me.txtPassword.TabIndex = 3
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(22, 295)
        Me.OK.Margin = New System.Windows.Forms.Padding(4)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(78, 28)
        Me.OK.TabIndex = 4
        Me.OK.Text = "OK"
        '
        'Change
        '
        Me.Change.Enabled = False
        Me.Change.Location = New System.Drawing.Point(125, 295)
        Me.Change.Margin = New System.Windows.Forms.Padding(4)
        Me.Change.Name = "Change"
        Me.Change.Size = New System.Drawing.Size(189, 28)
        Me.Change.TabIndex = 5
        Me.Change.Text = "Change Password"
        '
        'txtNew
        '
        Me.txtNew.Location = New System.Drawing.Point(26, 170)
        Me.txtNew.Margin = New System.Windows.Forms.Padding(4)
        Me.txtNew.Name = "txtNew"
        Me.txtNew.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNew.Size = New System.Drawing.Size(292, 23)
        Me.txtNew.TabIndex = 7
        Me.txtNew.Visible = False
        '
        'lblNew
        '
        Me.lblNew.Location = New System.Drawing.Point(23, 146)
        Me.lblNew.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNew.Name = "lblNew"
        Me.lblNew.Size = New System.Drawing.Size(293, 28)
        Me.lblNew.TabIndex = 6
        Me.lblNew.Text = "New Password"
        Me.lblNew.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNew.Visible = False
        '
        'txtConfirm
        '
        Me.txtConfirm.Location = New System.Drawing.Point(25, 231)
        Me.txtConfirm.Margin = New System.Windows.Forms.Padding(4)
        Me.txtConfirm.Name = "txtConfirm"
        Me.txtConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfirm.Size = New System.Drawing.Size(292, 23)
        Me.txtConfirm.TabIndex = 9
        Me.txtConfirm.Visible = False
        '
        'lblConfirm
        '
        Me.lblConfirm.Location = New System.Drawing.Point(22, 207)
        Me.lblConfirm.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblConfirm.Name = "lblConfirm"
        Me.lblConfirm.Size = New System.Drawing.Size(293, 28)
        Me.lblConfirm.TabIndex = 8
        Me.lblConfirm.Text = "Confirm Password"
        Me.lblConfirm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblConfirm.Visible = False
        '
        'chkHidePassword
        '
        Me.chkHidePassword.AutoSize = True
        Me.chkHidePassword.Checked = True
        Me.chkHidePassword.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHidePassword.Location = New System.Drawing.Point(26, 261)
        Me.chkHidePassword.Name = "chkHidePassword"
        Me.chkHidePassword.Size = New System.Drawing.Size(174, 20)
        Me.chkHidePassword.TabIndex = 10
        Me.chkHidePassword.Text = "Hide typed characters"
        Me.chkHidePassword.UseVisualStyleBackColor = True
        '
        'cmdLogout
        '
        Me.cmdLogout.Enabled = False
        Me.cmdLogout.Location = New System.Drawing.Point(213, 12)
        Me.cmdLogout.Name = "cmdLogout"
        Me.cmdLogout.Size = New System.Drawing.Size(102, 34)
        Me.cmdLogout.TabIndex = 11
        Me.cmdLogout.Text = "Log Out"
        Me.cmdLogout.UseVisualStyleBackColor = True
        '
        'frmLogin
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(341, 337)
        Me.Controls.Add(Me.cmdLogout)
        Me.Controls.Add(Me.chkHidePassword)
        Me.Controls.Add(Me.txtConfirm)
        Me.Controls.Add(Me.lblConfirm)
        Me.Controls.Add(Me.txtNew)
        Me.Controls.Add(Me.lblNew)
        Me.Controls.Add(Me.Change)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.UsernameTextBox)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Login"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtNew As System.Windows.Forms.TextBox
    Friend WithEvents lblNew As System.Windows.Forms.Label
    Friend WithEvents txtConfirm As System.Windows.Forms.TextBox
    Friend WithEvents lblConfirm As System.Windows.Forms.Label
    Friend WithEvents chkHidePassword As System.Windows.Forms.CheckBox
    Friend WithEvents cmdLogout As System.Windows.Forms.Button

End Class
