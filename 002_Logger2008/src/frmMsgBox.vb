''' <summary>
''' Shows a custom message box whose buttons, icon, text and title come from MsgBoxStyle flags.
''' Display hides the controls left from any previous use, then has AddButtons build the button
''' list, sets the default button, places the buttons at the bottom right, picks the icon and pads
''' the message text. It then shows the form modally, or modelessly when ProducingHelp is set, and
''' returns DialogResult. Button_Click turns a click into a DialogResult. When Display was given a
''' positive unload value, UnloadTimer fires once and clicks AcceptButton.
''' </summary>
Public Class frmMsgBox
    ''' <summary>
    ''' Translation list built once in Load; Display applies it through Translate on every call.
    ''' </summary>
    Dim Translates As List(Of Object)
    ''' <summary>
    ''' Help topic from the latest Display call, opened by the Help button.
    ''' </summary>
    Private currentHelp As String = ""

    Private Sub frmMsgBox_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' Refocuses the default button each time the form is activated, so Enter always picks it.
        If AcceptButton IsNot Nothing Then
            CType(AcceptButton, Button).Focus()
        End If
    End Sub

    Private Sub frmMsgBox_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stops the timer so it cannot simulate a click after the form has closed.
        UnloadTimer.Stop()
    End Sub

    Private Sub frmMsgBox_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Translates = PopulateTranslationTags(Me, Nothing, Nothing, Nothing, Nothing)
    End Sub

    Public Sub Translate()
        TagTranslator(Translates)
    End Sub

    Friend Function Display(ByVal msg As String, ByVal but As MsgBoxStyle, ByVal tit As String, ByVal remember As Boolean, ByVal help As String, ByVal pos As Point, ByVal siz As Point, ByVal unload As Integer) As DialogResult
        ' When gExec is set, runtime errors are skipped; otherwise they are raised to the caller.
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        Dim bb As List(Of Button)
        HideControls()
        bb = AddButtons(but, help)
        ' The DialogResult.None branch is reached only when AddButtons returns an empty list.
        If bb.Count > 0 Then
            SetButtonsPositionAndSize(but, bb, pos, siz)
            MoveButtons(bb)
            SetIcon(but)
            PlaceTextVerticalCenter(msg)
            Me.Text = tit
            RememberCheckBox.Visible = remember
            currentHelp = help
            ' Runs after all texts and visibility are set, so translation acts on the final
            ' controls.
            Translate()
            If unload > 0 Then
                UnloadTimer.Interval = unload
                UnloadTimer.Start()
            End If
            MyMsgBoxForm = Me
            If ProducingHelp Then
                ' A modeless form returns at once, so the DialogResult returned is whatever the
                ' form holds at that moment.
                Me.Show()
            Else
                Me.ShowDialog()
            End If
            Return Me.DialogResult
        Else
            Return DialogResult.None
        End If
    End Function

    Private Sub HideControls()
        For Each ctr As Control In Me.Controls
            ' Hides the buttons and checkbox left over from an earlier Display call; MoveButtons
            ' shows only the buttons now needed.
            If ctr.Name <> "txtBox" AndAlso ctr.Name <> "iconBox" Then ctr.Visible = False
        Next
    End Sub

    Private Sub PlaceTextVerticalCenter(ByVal msg As String)
        Dim margin As Single
        Dim height As Integer
        Dim extra As Integer
        Dim newtext As String
        Dim lines As Integer
        Dim width As Integer
        Dim missing As Integer

        Using g As Graphics = txtBox.CreateGraphics
            margin = g.MeasureString("1", txtBox.Font).Height
            height = txtBox.ClientSize.Height
            extra = height - g.MeasureString(msg, txtBox.Font).Height
        End Using
        newtext = ""
        ' margin is the height of one line. With a client height of 100, a message height of 20
        ' and a line height of 20, extra is 80, and 80/20/2 gives 2 leading newlines.
        If extra > margin Then
            For lines = 1 To extra / margin / 2
                newtext = newtext & vbNewLine
            Next
        ElseIf extra < 0 Then    ' Resize box
            ' A message taller than the box grows the form by the overflow.
            Me.Height -= extra
            ' Change icon location
            iconBox.Top = txtBox.Top + ((txtBox.Height - iconBox.Height) \ 2)
        End If
        txtBox.Text = newtext & msg
        ' Width of text
        Using g As Graphics = txtBox.CreateGraphics
            margin = g.MeasureString(msg, txtBox.Font).Width
        End Using
        missing = txtBox.ClientSize.Width - margin
        If missing < 0 Then
            width = -missing
            ' Growth is capped at half the working area. With a client width of 300 and a text
            ' width of 400, missing is -100 and the form widens by 110.
            If width > Screen.PrimaryScreen.WorkingArea.Width / 2 Then
                missing = 0 - (Screen.PrimaryScreen.WorkingArea.Width / 2)
            End If
            Me.Width -= missing - 10
        End If
    End Sub

    Private Sub SetButtonsPositionAndSize(ByVal but As MsgBoxStyle, ByVal bb As List(Of Button), ByVal pos As Point, ByVal siz As Point)
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        ' A zero point or size keeps the form's current location or size.
        If (pos.X <> 0) Or (pos.Y <> 0) Then
            Me.Location = pos
        End If
        If (siz.X <> 0) Or (siz.Y <> 0) Then
            Me.Size = New Size(siz.X, siz.Y)
        End If

        ' Set default buttons
        Dim indx As Integer = 0
        ' The Help button, when present, is first in the list, so the default index skips past it.
        ' With help and YesNoCancel plus DefaultButton2, the list is Help, Yes, No, Cancel and No
        ' becomes the default.
        If bb.Contains(HelpButton) Then indx = 1
        AcceptButton = bb.Item(0)
        If indx <= bb.Count - 1 Then
            AcceptButton = bb.Item(indx)
        End If
        If ((but And MsgBoxStyle.DefaultButton2) = MsgBoxStyle.DefaultButton2) AndAlso (1 + indx <= bb.Count - 1) Then
            AcceptButton = bb.Item(1 + indx)
        End If
        If ((but And MsgBoxStyle.DefaultButton3) = MsgBoxStyle.DefaultButton3) AndAlso (2 + indx <= bb.Count - 1) Then
            AcceptButton = bb.Item(2 + indx)
        End If
    End Sub

    Private Sub MoveButtons(ByVal bb As List(Of Button))
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        Dim MARGIN As Integer = 10
        ' Assumes every button has the first button's width.
        Dim WIDTH As Integer = bb.Item(0).Width
        Dim X As Integer
        Dim Y As Integer
        Dim btn As Button
        Dim Indx As Integer

        ' Move all buttons to bottom, right
        X = Me.ClientRectangle.Right - (bb.Count * (MARGIN + WIDTH))
        Y = Me.ClientRectangle.Bottom - MARGIN - bb.Item(0).Height
        For Indx = 0 To bb.Count - 1
            btn = bb.Item(Indx)
            btn.Visible = True
            btn.Location = New Point(X, Y)
            ' Anchoring keeps the row at the bottom right when the form is resized.
            btn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            X += WIDTH + MARGIN
        Next
    End Sub

    Private Function AddButtons(ByVal but As MsgBoxStyle, ByVal help As String) As List(Of Button)
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        Dim bb As New List(Of Button)

        If help.Length > 0 Then bb.Add(HelpButton)

        ' The checks are ordered because the flag bits overlap. RetryCancel (5) contains the bits
        ' of YesNo (4) and OKCancel (1), and YesNoCancel (3) contains AbortRetryIgnore (2). For an
        ' input of 3, the tests against 5 and 4 fail, so Yes, No and Cancel are added.
        If (but And vbRetryCancel) = vbRetryCancel Then
            bb.Add(RetryButton)
            bb.Add(CancelButton)
        ElseIf (but And vbYesNo) = vbYesNo Then
            bb.Add(YesButton)
            bb.Add(NoButton)
        ElseIf (but And vbYesNoCancel) = vbYesNoCancel Then
            bb.Add(YesButton)
            bb.Add(NoButton)
            bb.Add(CancelButton)
        ElseIf (but And vbAbortRetryIgnore) = vbAbortRetryIgnore Then
            bb.Add(AbortButton)
            bb.Add(RetryButton)
            bb.Add(IgnoreButton)
        ElseIf (but And vbOKCancel) = vbOKCancel Then
            bb.Add(OKButton)
            bb.Add(CancelButton)
        Else
            bb.Add(OKButton)
        End If
        Return bb
    End Function

    Private Sub SetIcon(ByVal but As MsgBoxStyle)
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        Dim ic As Icon = Nothing
        If (but And vbInformation) = vbInformation Then
            ic = SystemIcons.Information
        ElseIf (but And vbExclamation) = vbExclamation Then
            ic = SystemIcons.Exclamation
        ElseIf (but And vbQuestion) = vbQuestion Then
            ic = SystemIcons.Question
        ElseIf (but And vbCritical) = vbCritical Then
            ic = SystemIcons.Error
        Else
            ic = SystemIcons.Asterisk
        End If
        iconBox.Image = ic.ToBitmap
        Me.Icon = ic
    End Sub

    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click, YesButton.Click, CancelButton.Click, NoButton.Click, RetryButton.Click, AbortButton.Click, IgnoreButton.Click, HelpButton.Click
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        Dim btn As Button = CType(sender, Button)
        ' In a modal form, setting DialogResult closes the dialog, except None and Help, which
        ' leave it open. In the modeless case, any click just closes the form.
        If Me.Modal Then
            If btn Is HelpButton Then
                frmHelp.Show()
                If currentHelp.Length > 0 Then frmHelp.LoadHelp(currentHelp)
            ElseIf btn Is OKButton Then
                Me.DialogResult = DialogResult.OK
            ElseIf btn Is CancelButton Then
                Me.DialogResult = DialogResult.Cancel
            ElseIf btn Is YesButton Then
                Me.DialogResult = DialogResult.Yes
            ElseIf btn Is NoButton Then
                Me.DialogResult = DialogResult.No
            ElseIf btn Is RetryButton Then
                Me.DialogResult = DialogResult.Retry
            ElseIf btn Is AbortButton Then
                Me.DialogResult = DialogResult.Abort
            ElseIf btn Is IgnoreButton Then
                Me.DialogResult = DialogResult.Ignore
            Else
                Me.DialogResult = DialogResult.None
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub UnloadTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles UnloadTimer.Tick
        ' Stops first so the auto-close fires only once, then acts as a click on the default
        ' button.
        UnloadTimer.Stop()
        Button_Click(AcceptButton, Nothing)
    End Sub

End Class
