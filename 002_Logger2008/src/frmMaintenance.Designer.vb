<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMaintenance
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.LatestMaintenanceLabel = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Check1 = New System.Windows.Forms.CheckBox
        Me.Set1 = New System.Windows.Forms.TextBox
        Me.Pre1 = New System.Windows.Forms.TextBox
        Me.Rem1 = New System.Windows.Forms.Label
        Me.Check2 = New System.Windows.Forms.CheckBox
        Me.Set2 = New System.Windows.Forms.TextBox
        Me.Pre2 = New System.Windows.Forms.TextBox
        Me.Rem2 = New System.Windows.Forms.Label
        Me.Check3 = New System.Windows.Forms.CheckBox
        Me.Set3 = New System.Windows.Forms.TextBox
        Me.Pre3 = New System.Windows.Forms.TextBox
        Me.Rem3 = New System.Windows.Forms.Label
        Me.Check4 = New System.Windows.Forms.CheckBox
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
        Me.Pre4 = New System.Windows.Forms.TextBox
        Me.Rem4 = New System.Windows.Forms.Label
        Me.Check5 = New System.Windows.Forms.CheckBox
        Me.Pre5 = New System.Windows.Forms.TextBox
        Me.Rem5 = New System.Windows.Forms.Label
        Me.PeriodCombo = New System.Windows.Forms.ComboBox
        Me.DayCombo = New System.Windows.Forms.ComboBox
        Me.TimeCombo = New System.Windows.Forms.ComboBox
        Me.NameText = New System.Windows.Forms.TextBox
        Me.MessageBox = New System.Windows.Forms.TextBox
        Me.InstructionBox = New System.Windows.Forms.TextBox
        Me.PositionsList = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.GenerateAlarmCheck = New System.Windows.Forms.CheckBox
        Me.DoneButton = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.LatestMaintenanceLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label8)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Check1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Set1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Pre1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Rem1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Check2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Set2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Pre2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Rem2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Check3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Set3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Pre3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Rem3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Check4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DateTimePicker1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Pre4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Rem4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Check5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Pre5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Rem5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PeriodCombo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DayCombo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TimeCombo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.NameText)
        Me.SplitContainer1.Panel1.Controls.Add(Me.MessageBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.InstructionBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PositionsList)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label6)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label10)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label7)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GenerateAlarmCheck)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DoneButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.OKButton)
        Me.SplitContainer1.Size = New System.Drawing.Size(719, 654)
        Me.SplitContainer1.SplitterDistance = 598
        Me.SplitContainer1.TabIndex = 0
        '
        'LatestMaintenanceLabel
        '
        Me.LatestMaintenanceLabel.AutoSize = True
        Me.LatestMaintenanceLabel.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LatestMaintenanceLabel.Location = New System.Drawing.Point(12, 256)
        Me.LatestMaintenanceLabel.Name = "LatestMaintenanceLabel"
        Me.LatestMaintenanceLabel.Size = New System.Drawing.Size(0, 23)
        Me.LatestMaintenanceLabel.TabIndex = 40
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 236)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(131, 16)
        Me.Label8.TabIndex = 39
        Me.Label8.Text = "Last Maintenance:"
        '
        'Check1
        '
        Me.Check1.AutoSize = True
        Me.Check1.Location = New System.Drawing.Point(15, 40)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(207, 20)
        Me.Check1.TabIndex = 0
        Me.Check1.Text = "Number of Baskets Handled"
        Me.Check1.UseVisualStyleBackColor = True
        '
        'Set1
        '
        Me.Set1.Location = New System.Drawing.Point(281, 37)
        Me.Set1.Name = "Set1"
        Me.Set1.Size = New System.Drawing.Size(100, 23)
        Me.Set1.TabIndex = 1
        Me.Set1.Visible = False
        '
        'Pre1
        '
        Me.Pre1.Location = New System.Drawing.Point(456, 37)
        Me.Pre1.Name = "Pre1"
        Me.Pre1.Size = New System.Drawing.Size(66, 23)
        Me.Pre1.TabIndex = 2
        Me.Pre1.Visible = False
        '
        'Rem1
        '
        Me.Rem1.AutoSize = True
        Me.Rem1.Location = New System.Drawing.Point(558, 40)
        Me.Rem1.Name = "Rem1"
        Me.Rem1.Size = New System.Drawing.Size(40, 16)
        Me.Rem1.TabIndex = 15
        Me.Rem1.Text = "1000"
        Me.Rem1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Rem1.Visible = False
        '
        'Check2
        '
        Me.Check2.AutoSize = True
        Me.Check2.Location = New System.Drawing.Point(15, 78)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(149, 20)
        Me.Check2.TabIndex = 3
        Me.Check2.Text = "Hours in Operation"
        Me.Check2.UseVisualStyleBackColor = True
        '
        'Set2
        '
        Me.Set2.Location = New System.Drawing.Point(281, 75)
        Me.Set2.Name = "Set2"
        Me.Set2.Size = New System.Drawing.Size(100, 23)
        Me.Set2.TabIndex = 4
        Me.Set2.Visible = False
        '
        'Pre2
        '
        Me.Pre2.Location = New System.Drawing.Point(456, 75)
        Me.Pre2.Name = "Pre2"
        Me.Pre2.Size = New System.Drawing.Size(66, 23)
        Me.Pre2.TabIndex = 5
        Me.Pre2.Visible = False
        '
        'Rem2
        '
        Me.Rem2.AutoSize = True
        Me.Rem2.Location = New System.Drawing.Point(558, 78)
        Me.Rem2.Name = "Rem2"
        Me.Rem2.Size = New System.Drawing.Size(40, 16)
        Me.Rem2.TabIndex = 19
        Me.Rem2.Text = "1000"
        Me.Rem2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Rem2.Visible = False
        '
        'Check3
        '
        Me.Check3.AutoSize = True
        Me.Check3.Location = New System.Drawing.Point(15, 117)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(140, 20)
        Me.Check3.TabIndex = 6
        Me.Check3.Text = "Calendar Interval"
        Me.Check3.UseVisualStyleBackColor = True
        '
        'Set3
        '
        Me.Set3.Location = New System.Drawing.Point(281, 114)
        Me.Set3.Name = "Set3"
        Me.Set3.Size = New System.Drawing.Size(100, 23)
        Me.Set3.TabIndex = 7
        Me.Set3.Visible = False
        '
        'Pre3
        '
        Me.Pre3.Location = New System.Drawing.Point(456, 114)
        Me.Pre3.Name = "Pre3"
        Me.Pre3.Size = New System.Drawing.Size(66, 23)
        Me.Pre3.TabIndex = 8
        Me.Pre3.Visible = False
        '
        'Rem3
        '
        Me.Rem3.AutoSize = True
        Me.Rem3.Location = New System.Drawing.Point(558, 117)
        Me.Rem3.Name = "Rem3"
        Me.Rem3.Size = New System.Drawing.Size(40, 16)
        Me.Rem3.TabIndex = 23
        Me.Rem3.Text = "1000"
        Me.Rem3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Rem3.Visible = False
        '
        'Check4
        '
        Me.Check4.AutoSize = True
        Me.Check4.Location = New System.Drawing.Point(15, 156)
        Me.Check4.Name = "Check4"
        Me.Check4.Size = New System.Drawing.Size(120, 20)
        Me.Check4.TabIndex = 9
        Me.Check4.Text = "Calendar Date"
        Me.Check4.UseVisualStyleBackColor = True
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker1.Location = New System.Drawing.Point(281, 156)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(169, 23)
        Me.DateTimePicker1.TabIndex = 10
        Me.DateTimePicker1.Visible = False
        '
        'Pre4
        '
        Me.Pre4.Location = New System.Drawing.Point(456, 153)
        Me.Pre4.Name = "Pre4"
        Me.Pre4.Size = New System.Drawing.Size(66, 23)
        Me.Pre4.TabIndex = 11
        Me.Pre4.Visible = False
        '
        'Rem4
        '
        Me.Rem4.AutoSize = True
        Me.Rem4.Location = New System.Drawing.Point(558, 156)
        Me.Rem4.Name = "Rem4"
        Me.Rem4.Size = New System.Drawing.Size(40, 16)
        Me.Rem4.TabIndex = 27
        Me.Rem4.Text = "1000"
        Me.Rem4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Rem4.Visible = False
        '
        'Check5
        '
        Me.Check5.AutoSize = True
        Me.Check5.Location = New System.Drawing.Point(15, 196)
        Me.Check5.Name = "Check5"
        Me.Check5.Size = New System.Drawing.Size(147, 20)
        Me.Check5.TabIndex = 12
        Me.Check5.Text = "Weekly Periodicity"
        Me.Check5.UseVisualStyleBackColor = True
        '
        'Pre5
        '
        Me.Pre5.Location = New System.Drawing.Point(456, 193)
        Me.Pre5.Name = "Pre5"
        Me.Pre5.Size = New System.Drawing.Size(66, 23)
        Me.Pre5.TabIndex = 14
        Me.Pre5.Visible = False
        '
        'Rem5
        '
        Me.Rem5.AutoSize = True
        Me.Rem5.Location = New System.Drawing.Point(558, 196)
        Me.Rem5.Name = "Rem5"
        Me.Rem5.Size = New System.Drawing.Size(40, 16)
        Me.Rem5.TabIndex = 31
        Me.Rem5.Text = "1000"
        Me.Rem5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Rem5.Visible = False
        '
        'PeriodCombo
        '
        Me.PeriodCombo.DropDownWidth = 300
        Me.PeriodCombo.FormattingEnabled = True
        Me.PeriodCombo.Location = New System.Drawing.Point(281, 193)
        Me.PeriodCombo.Name = "PeriodCombo"
        Me.PeriodCombo.Size = New System.Drawing.Size(169, 24)
        Me.PeriodCombo.TabIndex = 13
        Me.PeriodCombo.Visible = False
        '
        'DayCombo
        '
        Me.DayCombo.FormattingEnabled = True
        Me.DayCombo.Location = New System.Drawing.Point(281, 223)
        Me.DayCombo.Name = "DayCombo"
        Me.DayCombo.Size = New System.Drawing.Size(100, 24)
        Me.DayCombo.TabIndex = 15
        Me.DayCombo.Visible = False
        '
        'TimeCombo
        '
        Me.TimeCombo.FormattingEnabled = True
        Me.TimeCombo.Location = New System.Drawing.Point(281, 253)
        Me.TimeCombo.Name = "TimeCombo"
        Me.TimeCombo.Size = New System.Drawing.Size(100, 24)
        Me.TimeCombo.TabIndex = 16
        Me.TimeCombo.Visible = False
        '
        'NameText
        '
        Me.NameText.Location = New System.Drawing.Point(15, 334)
        Me.NameText.Name = "NameText"
        Me.NameText.Size = New System.Drawing.Size(366, 23)
        Me.NameText.TabIndex = 17
        '
        'MessageBox
        '
        Me.MessageBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MessageBox.Location = New System.Drawing.Point(15, 391)
        Me.MessageBox.Multiline = True
        Me.MessageBox.Name = "MessageBox"
        Me.MessageBox.Size = New System.Drawing.Size(368, 58)
        Me.MessageBox.TabIndex = 18
        '
        'InstructionBox
        '
        Me.InstructionBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InstructionBox.Location = New System.Drawing.Point(15, 481)
        Me.InstructionBox.Multiline = True
        Me.InstructionBox.Name = "InstructionBox"
        Me.InstructionBox.Size = New System.Drawing.Size(368, 95)
        Me.InstructionBox.TabIndex = 19
        '
        'PositionsList
        '
        Me.PositionsList.CheckBoxes = True
        Me.PositionsList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.PositionsList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.PositionsList.HideSelection = False
        Me.PositionsList.Location = New System.Drawing.Point(409, 255)
        Me.PositionsList.MultiSelect = False
        Me.PositionsList.Name = "PositionsList"
        Me.PositionsList.Size = New System.Drawing.Size(289, 322)
        Me.PositionsList.TabIndex = 20
        Me.PositionsList.UseCompatibleStateImageBehavior = False
        Me.PositionsList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 295
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 16)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Criteria"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(278, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 16)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Value"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(453, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Prewarn"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(558, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Remains"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 310)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 16)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 371)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Message"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 462)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Instructions"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(408, 236)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(191, 16)
        Me.Label7.TabIndex = 38
        Me.Label7.Text = "Affects Baskets in Positions"
        '
        'GenerateAlarmCheck
        '
        Me.GenerateAlarmCheck.AutoSize = True
        Me.GenerateAlarmCheck.Checked = True
        Me.GenerateAlarmCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.GenerateAlarmCheck.Location = New System.Drawing.Point(15, 18)
        Me.GenerateAlarmCheck.Name = "GenerateAlarmCheck"
        Me.GenerateAlarmCheck.Size = New System.Drawing.Size(135, 20)
        Me.GenerateAlarmCheck.TabIndex = 21
        Me.GenerateAlarmCheck.Text = "Generates Alarm"
        Me.GenerateAlarmCheck.UseVisualStyleBackColor = True
        '
        'DoneButton
        '
        Me.DoneButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DoneButton.Location = New System.Drawing.Point(295, 11)
        Me.DoneButton.Name = "DoneButton"
        Me.DoneButton.Size = New System.Drawing.Size(227, 33)
        Me.DoneButton.TabIndex = 22
        Me.DoneButton.Text = "Maintenance Done"
        Me.DoneButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKButton.Location = New System.Drawing.Point(597, 9)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(101, 37)
        Me.OKButton.TabIndex = 23
        Me.OKButton.Text = "Close"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'frmMaintenance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.OKButton
        Me.ClientSize = New System.Drawing.Size(719, 654)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(725, 680)
        Me.Name = "frmMaintenance"
        Me.Text = "Maintenance"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents Rem5 As System.Windows.Forms.Label
    Friend WithEvents Pre5 As System.Windows.Forms.TextBox
    Friend WithEvents Check5 As System.Windows.Forms.CheckBox
    Friend WithEvents Rem4 As System.Windows.Forms.Label
    Friend WithEvents Pre4 As System.Windows.Forms.TextBox
    Friend WithEvents Check4 As System.Windows.Forms.CheckBox
    Friend WithEvents Rem3 As System.Windows.Forms.Label
    Friend WithEvents Pre3 As System.Windows.Forms.TextBox
    Friend WithEvents Set3 As System.Windows.Forms.TextBox
    Friend WithEvents Check3 As System.Windows.Forms.CheckBox
    Friend WithEvents Rem2 As System.Windows.Forms.Label
    Friend WithEvents Pre2 As System.Windows.Forms.TextBox
    Friend WithEvents Set2 As System.Windows.Forms.TextBox
    Friend WithEvents Check2 As System.Windows.Forms.CheckBox
    Friend WithEvents Rem1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Pre1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Set1 As System.Windows.Forms.TextBox
    Friend WithEvents Check1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GenerateAlarmCheck As System.Windows.Forms.CheckBox
    Friend WithEvents TimeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DayCombo As System.Windows.Forms.ComboBox
    Friend WithEvents PeriodCombo As System.Windows.Forms.ComboBox
    Friend WithEvents NameText As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents PositionsList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents InstructionBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MessageBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DoneButton As System.Windows.Forms.Button
    Friend WithEvents LatestMaintenanceLabel As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
