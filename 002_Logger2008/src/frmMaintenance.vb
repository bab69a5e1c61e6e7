''' <summary>
''' A form for editing one clsMaintenance object, which the caller assigns through Maintenance
''' before the form loads. On load it restores the window position, translates the captions, fills
''' the combo boxes, copies the object's values into the controls, and then sets Loaded and calls
''' EnableControls. After that, each change handler writes the edit back to the object (and to its
''' tree node's text and check state) and calls EnableControls, which shows the rows for active
''' criteria and refreshes their remaining values. While Loaded is False, the handlers ignore the
''' control changes that loading causes. While CodeActive is True, the check and combo handlers
''' ignore the writes EnableControls makes itself.
''' </summary>
Public Class frmMaintenance

    ''' <summary>
    ''' Holds the list returned by PopulateTranslationTags, which is later passed to both
    ''' TagTranslator and TagEnabler.
    ''' </summary>
    Private Translates As New List(Of Object)
    Friend mMaintenance As clsMaintenance = Nothing
    ''' <summary>
    ''' Passed to TagEnabler; when False, LoadValues explicitly re-enables the form, its split
    ''' panels and both buttons afterwards.
    ''' </summary>
    Friend Supervisor As Boolean
    ''' <summary>
    ''' Stays False until LoadValues has finished, so that filling the controls does not write the
    ''' same values back to the object.
    ''' </summary>
    Private Loaded As Boolean
    ''' <summary>
    ''' True only while EnableControls is writing to the controls.
    ''' </summary>
    Private CodeActive As Boolean

    ''' <summary>
    ''' Reads and writes the same field as mMaintenance; the handlers use the two names
    ''' interchangeably.
    ''' </summary>
    Friend Property Maintenance As clsMaintenance
        Get
            Return mMaintenance
        End Get
        Set(value As clsMaintenance)
            mMaintenance = value
        End Set
    End Property

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Close()
    End Sub

    Private Sub frmMaintenance_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Releases the form once closed, so a new instance is needed to show it again.
        Dispose()
    End Sub

    Private Sub frmMaintenance_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim sMessage As String = gTR("You must at least use one criteria for the maintenance")
        ' Pairs with SetPosition in the Load handler, so the form reopens where it was left.
        SavePosition(Me)
    End Sub

    Private Sub frmMaintenance_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The order matters: the combos must be filled before EnableControls selects their
        ' indices. Loaded must be set before EnableControls, which exits while Loaded is False.
        SetPosition(Me)
        Translates = PopulateTranslationTags(Me, Nothing, Nothing, Nothing, Nothing)
        TagTranslator(Translates)
        LoadControls()
        LoadValues()
        Loaded = True
        EnableControls()
    End Sub

    Private Sub GenerateAlarmCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateAlarmCheck.CheckedChanged
        If mMaintenance Is Nothing Then Exit Sub
        ' Keeps the tree node's check box in step with the alarm flag.
        mMaintenance.GeneratesAlarm = GenerateAlarmCheck.Checked
        mMaintenance.Node.Checked = mMaintenance.GeneratesAlarm
    End Sub

    Private Sub NameText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameText.TextChanged
        If mMaintenance Is Nothing Then Exit Sub
        ' The node caption follows the name as it is typed, while the form title is set only once,
        ' in LoadValues.
        mMaintenance.Node.Text = NameText.Text
    End Sub

    ''' <summary>
    ''' The item order is the encoding shared by EnableControls and SettingChanged5. PeriodCombo
    ''' index i means i+1 weeks, DayCombo index is a day offset from 0 (Monday) to 6, and TimeCombo
    ''' index is the hour.
    ''' </summary>
    Private Sub LoadControls()
        With PeriodCombo.Items
            .Clear()
            .Add(gTR("Weekly"))
            .Add(gTR("Every two weeks"))
            .Add(gTR("Every three weeks"))
            .Add(gTR("Every four weeks"))
            .Add(gTR("Every five weeks"))
            .Add(gTR("Every six weeks"))
            .Add(gTR("Every seven weeks"))
            .Add(gTR("Every eight weeks"))
            .Add(gTR("Every nine weeks"))
            .Add(gTR("Every ten weeks"))
            PeriodCombo.SelectedIndex = 0
        End With
        With DayCombo.Items
            .Clear()
            .Add(gTR("Monday"))
            .Add(gTR("Tuesday"))
            .Add(gTR("Wednesday"))
            .Add(gTR("Thursday"))
            .Add(gTR("Friday"))
            .Add(gTR("Saturday"))
            .Add(gTR("Sunday"))
            DayCombo.SelectedIndex = 0
        End With
        With TimeCombo.Items
            .Clear()
            ' There are 24 entries, 00:00 to 23:00, so the selected index equals the hour.
            For ix As Integer = 0 To 23
                .Add(ix.ToString("00") & ":00")
            Next
            TimeCombo.SelectedIndex = 0
        End With
    End Sub

    Private Sub LoadValues()
        ' When gExec is True, errors are skipped and execution continues at the next statement;
        ' otherwise they are raised normally.
        If gExec Then On Error Resume Next Else On Error GoTo 0

        Dim m As clsMaintenance = mMaintenance
        If m Is Nothing Then Exit Sub
        Me.Text = m.Node.Text
        NameText.Text = Me.Text

        TagEnabler(Translates, Supervisor)

        If Not Supervisor Then
            Me.Enabled = True
            SplitContainer1.Enabled = True
            SplitContainer1.Panel1.Enabled = True
            SplitContainer1.Panel2.Enabled = True
            DoneButton.Enabled = True
            OKButton.Enabled = True
        End If

        ' The criteria are numbered 1 to 5, matching the trailing digit of Check1 to Check5 that
        ' Check1_CheckedChanged reads back.
        Check1.Checked = m.Checked(1)
        Check2.Checked = m.Checked(2)
        Check3.Checked = m.Checked(3)
        Check4.Checked = m.Checked(4)
        Check5.Checked = m.Checked(5)
        MessageBox.Text = m.Message
        InstructionBox.Text = m.Instruction
        GenerateAlarmCheck.Checked = m.GeneratesAlarm

        ' Lists every Position node under gCleaningLine, checking those in this maintenance's
        ' AffectedPositions. A position is drawn in red when its node info has RegisterVisit
        ' False. Each item's Tag keeps its TreeNode for PositionsList_ItemChecked.
        Dim nInfo As clsNodeInfo = m.Node.Tag
        Dim ListNodes As List(Of TreeNode) = nInfo.AffectedPositions()
        Dim Li As ListViewItem
        Dim oNode As TreeNode
        For Each oNode In DescendantNodesOfXmlName("Position", gCleaningLine)
            Li = PositionsList.Items.Add(oNode.Text)
            Li.Tag = oNode
            Li.Checked = ListNodes.Contains(oNode)
            If Not CType(oNode.Tag, clsNodeInfo).RegisterVisit Then Li.ForeColor = System.Drawing.Color.Red
        Next
        ' Stretches the single column to the list's client width minus 5 pixels.
        PositionsList.Columns(0).Width = PositionsList.ClientSize.Width - 5

        LatestMaintenanceLabel.Text = m.Reset.ToString(basGlobal.DateFormat)
    End Sub

    ''' <summary>
    ''' Criterion n's rows are visible only while CheckN is checked, and only visible rows are
    ''' refreshed from the object.
    ''' </summary>
    Private Sub EnableControls()
        If gExec Then On Error Resume Next Else On Error GoTo 0

        If Not Loaded Then Exit Sub
        Dim m As clsMaintenance = mMaintenance
        If m Is Nothing Then Exit Sub

        ' Keeps SettingChanged4 and SettingChanged5 from storing the picker and combo values
        ' written below.
        CodeActive = True

        ' The list is zero-based, so criterion n reads dRemains(n - 1).
        Dim dRemains As List(Of Double) = m.Remains()

        Set1.Visible = Check1.Checked
        Pre1.Visible = Check1.Checked
        Rem1.Visible = Check1.Checked
        Set2.Visible = Check2.Checked
        Pre2.Visible = Check2.Checked
        Rem2.Visible = Check2.Checked
        Set3.Visible = Check3.Checked
        Pre3.Visible = Check3.Checked
        Rem3.Visible = Check3.Checked
        DateTimePicker1.Visible = Check4.Checked
        Pre4.Visible = Check4.Checked
        Rem4.Visible = Check4.Checked
        Pre5.Visible = Check5.Checked
        Rem5.Visible = Check5.Checked
        PeriodCombo.Visible = Check5.Checked
        DayCombo.Visible = Check5.Checked
        TimeCombo.Visible = Check5.Checked

        If Check1.Checked Then
            Set1.Text = m.BasketsHandledDef.ToString
            Pre1.Text = m.Prewarn(1).ToString
            ' Baskets are rounded to whole numbers, hours to two decimals, and the day counts
            ' below to whole or one decimal.
            Rem1.Text = Math.Round(dRemains(0)) & " " & gTR("baskets")
        End If
        If Check2.Checked Then
            Set2.Text = m.OperationTimeDef.ToString
            Pre2.Text = m.Prewarn(2).ToString
            Rem2.Text = Math.Round(dRemains(1), 2) & " " & gTR("hours")
        End If
        If Check3.Checked Then
            Set3.Text = m.CalendarIntervalDef.ToString
            Pre3.Text = m.Prewarn(3).ToString
            Rem3.Text = Math.Round(dRemains(2)) & " " & gTR("days")
        End If
        If Check4.Checked Then
            If m.CalendarDateDef.Year > 2009 Then DateTimePicker1.Value = m.CalendarDateDef
            Pre4.Text = m.Prewarn(4).ToString
            Rem4.Text = Math.Round(dRemains(3), 1) & " " & gTR("days")
        End If

        If Check5.Checked Then
            Pre5.Text = m.Prewarn(5).ToString
            Rem5.Text = Math.Round(dRemains(4), 1) & " " & gTR("days")
            Dim dPeriodicityRemains As Double
            dPeriodicityRemains = m.PeriodicityDef
            ' Decodes PeriodicityDef as weeks times 7, plus a day offset, plus a fraction of a
            ' day. For example, 15.5 floors to 15, giving 15 \ 7 - 1 = 1 ("Every two weeks") and
            ' 15 Mod 7 = 1 (Tuesday). The fraction 0.5 times 24 gives hour 12.
            PeriodCombo.SelectedIndex = CInt(Math.Floor(dPeriodicityRemains)) \ 7 - 1
            DayCombo.SelectedIndex = CInt(Math.Floor(dPeriodicityRemains)) Mod 7
            dPeriodicityRemains -= CInt(Math.Floor(dPeriodicityRemains))
            dPeriodicityRemains = 24 * dPeriodicityRemains
            dPeriodicityRemains = Math.Round(dPeriodicityRemains)
            ' Assigning text that equals an item's string selects that item.
            TimeCombo.Text = dPeriodicityRemains.ToString("00") & ":00"
        End If

        CodeActive = False
    End Sub

    Private Sub Check1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged, Check2.CheckedChanged, Check3.CheckedChanged, Check4.CheckedChanged, Check5.CheckedChanged
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If CodeActive Then Exit Sub
        If Not Loaded Then Exit Sub
        If mMaintenance Is Nothing Then Exit Sub

        Dim cbCheck As CheckBox = sender
        ' Takes the digit from the end of the name, so "Check3" gives 3.
        Dim nCheck As Integer = Val(Strings.Right(cbCheck.Name, 1))

        mMaintenance.Checked(nCheck) = cbCheck.Checked
        EnableControls()
    End Sub
    Private Sub SettingChanged5(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeCombo.SelectedIndexChanged, DayCombo.SelectedIndexChanged, PeriodCombo.SelectedIndexChanged
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If CodeActive Then Exit Sub
        If Not Loaded Then Exit Sub
        If Maintenance Is Nothing Then Exit Sub

        Dim dMaintenance As Double
        ' Encodes the inverse of the decoding in EnableControls. Period index 1, day 1 and hour 12
        ' give 14 + 1 + 0.5 = 15.5. Rounding to two decimals still decodes correctly, for example
        ' hour 7 becomes 0.29, and 0.29 times 24 is 6.96, which rounds to 7.
        dMaintenance = (PeriodCombo.SelectedIndex + 1) * 7
        dMaintenance += DayCombo.SelectedIndex
        dMaintenance += Math.Round(TimeCombo.SelectedIndex / 24, 2)

        Maintenance.PeriodicityDef = dMaintenance
        EnableControls()
    End Sub

    Private Sub SettingChanged4(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If CodeActive Then Exit Sub
        If Not Loaded Then Exit Sub
        If mMaintenance Is Nothing Then Exit Sub

        Dim newDate As Date
        newDate = DateTimePicker1.Value
        ' A past date only triggers a warning; it is still stored.
        If newDate < Now.Date Then
            MsgBox(gTR("This is a date in the past!"), MsgBoxStyle.Exclamation, Me.Text)
        End If
        Maintenance.CalendarDateDef = newDate.Date
        EnableControls()
    End Sub

    Private Sub SettingChanged123(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Set1.TextChanged, Set2.TextChanged, Set3.TextChanged
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If Not Loaded Then Exit Sub
        If mMaintenance Is Nothing Then Exit Sub

        Dim tbSetting As TextBox = sender
        Dim dMaint As clsMaintenance = Maintenance
        ' Text that is not numeric gives 0, so zero, negative or invalid input leaves the object
        ' unchanged. EnableControls then rewrites a visible setting box from the stored value.
        Dim dNewValue As Double = GetValidNumber(tbSetting.Text)

        If dNewValue > 0 Then
            Select Case tbSetting.Name
                Case "Set1" : dMaint.BasketsHandledDef = dNewValue
                Case "Set2" : dMaint.OperationTimeDef = dNewValue
                Case "Set3" : dMaint.CalendarIntervalDef = dNewValue
            End Select
        End If

        EnableControls()

    End Sub

    Private Function GetValidNumber(ByVal sText As String) As Double
        If gExec Then On Error Resume Next Else On Error GoTo 0

        ' Commas become dots because Val reads only a dot as the decimal separator, so "2,5" gives
        ' 2.5. When the text is not numeric, the function returns 0.
        If IsNumeric(sText) Then GetValidNumber = Val(Replace(sText, ",", "."))
    End Function

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MessageBox.TextChanged
        ' Copies the text into the object on every keystroke.
        mMaintenance.Message = MessageBox.Text
    End Sub

    Private Sub InstructionBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstructionBox.TextChanged
        mMaintenance.Instruction = InstructionBox.Text
    End Sub

    Private Sub Pre2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pre1.TextChanged, Pre2.TextChanged, Pre3.TextChanged, Pre4.TextChanged, Pre5.TextChanged
        If gExec Then On Error Resume Next Else On Error GoTo 0

        Dim tbPrewarn As TextBox = sender
        Dim s As String

        s = tbPrewarn.Text
        ' Commas become dots before the check, so "2,5" is accepted and stored as 2.5; text that
        ' is not numeric is ignored.
        s = Replace(s, ",", ".")
        If IsNumeric(s) Then
            ' The digit ending the name, as in "Pre4", selects which criterion's prewarning is
            ' set.
            Dim iPrewarn As Integer = Val(Strings.Right(tbPrewarn.Name, 1))
            mMaintenance.Prewarn(iPrewarn) = Val(s)
        End If
    End Sub

    Private Sub PositionsList_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles PositionsList.ItemChecked
        If gExec Then On Error Resume Next Else On Error GoTo 0

        If Not Loaded Then Exit Sub
        If mMaintenance Is Nothing Then Exit Sub

        With e.Item
            Dim xNode As TreeNode = .Tag 'node is not used for anything else than to get the index
            Dim sAdd As String
            ' InStr is one-based, so subtracting this offset numbers the first working position as
            ' 1. For example, with the first working position at character 5 and this PosID at
            ' character 8, the reference is 8 - 4 = 4.
            Dim iOffset As Integer = InStr(gASSP, AttributeValue("AutomaticProgram", "FirstWorkingPosition")) - 1
            Dim sHist As String = mMaintenance.PositionsString
            Dim nInfo As clsNodeInfo = Maintenance.Node.Tag
            Dim sRemove As String = ""
            sAdd = ""
            If Not gExec Then If nInfo.PositionsString <> sHist Then Stop
            Dim iReference As Integer = InStr(gASSP, CType(xNode.Tag, clsNodeInfo).PosID) - iOffset
            ' Checking an item adds its reference, and unchecking removes it.
            If .Checked Then : sAdd = iReference.ToString : Else : sRemove = iReference.ToString : End If
            sHist = nInfo.RemakePositionsString(sRemove, sAdd, False)
            ' The rebuilt string is stored in both the node info and the maintenance object so
            ' that they stay equal.
            nInfo.PositionsString = sHist
            Maintenance.PositionsString = sHist
        End With

    End Sub

    Private Sub DoneButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoneButton.Click
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If Not Loaded Then Exit Sub
        If mMaintenance Is Nothing Then Exit Sub

        Dim s As String
        s = gTR("This action will reset the maintenance!") & vbNewLine _
            & Me.Text & vbNewLine _
            & gTR("Are you sure?")
        ' No is the default button, so pressing Enter does not reset the maintenance.
        If MsgBox(s, vbQuestion Or vbYesNo Or vbDefaultButton2, Me.Text) = MsgBoxResult.Yes Then
            mMaintenance.MaintenanceDone()
            ' The label and the remaining values are refreshed because MaintenanceDone changes
            ' Reset.
            LatestMaintenanceLabel.Text = mMaintenance.Reset.ToString(basGlobal.DateFormat)
            EnableControls()
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub

End Class
