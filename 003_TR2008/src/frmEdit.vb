' Edits one instruction element of an XML program tree as a row of text boxes on Main.Panel1,
' built from the instruction's display text and mask: fixed-text boxes, numeric argument boxes and
' a comment box. Every edit goes to a clone of the element, and only a validated close with
' EnterPressed set copies attributes A and C back. lstCode lists instructions that match the
' prefix typed in SeedBox, and lstArgs lists the allowed values for the focused argument box. The
' two lists take turns being visible. Focus moves through NextArgumentBox, and the flags
' NoRecursiveThankYou, InhibitEnterControl and the static Loading keep programmatic text and focus
' changes from re-entering the handlers.
Imports System.Xml
Public Class frmEdit

    ''' <summary>
    ''' The element being edited; it is written only in FormClosing on commit, or set to "Cancel" by
    ''' Escape on a new instruction.
    ''' </summary>
    Private mXMLElement As Xml.XmlElement
    ''' <summary>
    ''' Working copy that receives every intermediate change to attributes A and C.
    ''' </summary>
    Private mXMLCLone As Xml.XmlElement
    Private CurrentInstruction As Instruction
    Private CurrentInstructionItem As ListViewItem
    Private CurrentArgumentItem As ListViewItem
    ''' <summary>
    ''' Nearest ancestor named Robot or Liftout, or the element itself; it is the root for XPath
    ''' lookups and decides which instructions lstCode offers.
    ''' </summary>
    Private CurrentRobot As Xml.XmlElement
    ''' <summary>
    ''' Last box entered; EnterControl passes it to LeaveControl before switching, so the box being
    ''' left is validated first.
    ''' </summary>
    Private CurrentTextBox As TextBox
    Private CommentBox As TextBox
    ''' <summary>
    ''' Box whose text picks the instruction: an empty typing box for a new instruction, otherwise
    ''' the first fixed-text segment.
    ''' </summary>
    Private SeedBox As TextBox
    ''' <summary>
    ''' Ring of focus targets: each argument box and the comment box map to the next one, and the
    ''' last maps back to the first.
    ''' </summary>
    Private NextArgumentBox As New Dictionary(Of TextBox, TextBox)
    ''' <summary>
    ''' Set just before Close to ask FormClosing to validate and commit; without it, closing
    ''' discards the clone.
    ''' </summary>
    Private EnterPressed As Boolean
    Private NewInstruction As Boolean
    ''' <summary>
    ''' While True, TextChange returns at once, so text that the handlers set themselves does not
    ''' trigger them again.
    ''' </summary>
    Private NoRecursiveThankYou As Boolean
    ''' <summary>
    ''' One-shot flag: the next EnterControl call clears it and returns without doing anything.
    ''' </summary>
    Private InhibitEnterControl As Boolean
    ''' <summary>
    ''' True when the comment shown was the "..." placeholder; its negation goes to
    ''' GetDefaultCommentToInstruction.
    ''' </summary>
    Private CommentRejected As Boolean
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPosition(Me)
        Translator()
        NoRecursiveThankYou = False
    End Sub

#Region "XmlElement"
    Public Property XmlElement() As Xml.XmlElement
        Get
            Return mXMLElement
        End Get
        Set(ByVal Value As Xml.XmlElement)
            ' Walks up to the owning Robot or Liftout node; the element must have such an ancestor
            ' or be one itself.
            CurrentRobot = Value
            Do Until CurrentRobot.Name = "Robot" Or CurrentRobot.Name = "Liftout"
                CurrentRobot = CurrentRobot.ParentNode
            Loop
            mXMLElement = Value
            ' Edits go to the clone so the original stays untouched until a validated close.
            mXMLCLone = Value.Clone
            lstArgs.Items.Clear()

            LoadASCII(Value.GetAttribute("A"))
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Rebuilds the whole panel for the instruction text a, laying boxes left to right and linking
    ''' each Argument to its box.
    ''' </summary>
    Private Sub LoadASCII(ByVal a As String)
        CommentRejected = False
        Dim b As String
        Dim c As New List(Of TextBox)
        Dim Current As String
        Dim ThisInstruction As Instruction
        Dim Found As Integer
        Dim i As Integer
        Dim j As Integer
        Dim z As Point
        ' z starts at x=1 and is vertically centred: panel height 30 and text height 13 give
        ' y=(30-13)\2=8. AddTextBox moves z.X right after each box.
        Using g As Graphics = Main.Panel1.CreateGraphics
            z = New Point(1, (Main.Panel1.Height - CInt(g.MeasureString("A", Main.Panel1.Font).Height)) \ 2)
        End Using
        Dim Element As Control
        Dim NextBox As TextBox

        Main.Panel1.Controls.Clear()
        ' The Home key passes the same gTR("NewInstruction") value, so both routes start a blank
        ' instruction.
        NewInstruction = a = gTR("NewInstruction")

        ' New instruction: an empty seed box on the left half and the comment on the right half, A
        ' set to the "§" placeholder, then the full candidate list.
        If NewInstruction Then
            SeedBox = AddTextBox("", z)
            SeedBox.Select()
            SeedBox.Enabled = True
            mXMLCLone.SetAttribute("A", "§")
            CurrentInstruction = PUversion.Instructions("§")
            SeedBox.Width = (Main.Panel1.ClientRectangle.Width \ 2)
            CommentBox = AddTextBox("...", z)
            CommentBox.BackColor = Color.White
            CommentBox.Width = (Main.Panel1.ClientRectangle.Width \ 2)
            CommentBox.Left = (Main.Panel1.ClientRectangle.Width \ 2)
            SeedBox.Text = ""
            LoadInstructions()
        Else
            ThisInstruction = GetInstructionFromASCII(a)
            CurrentInstruction = ThisInstruction
            Current = ThisInstruction.Display
            b = ThisInstruction.Mask
            ' Keeps the leading character and turns "#" placeholders in the rest into zeros, so a
            ' bare mask shows its value fields as "0" digits.
            a = Strings.Left(a, 1) & Replace(Mid(a, 2), "#", "0")
            Found = 0
            ' Each pass cuts the fixed text before the argument from Display, then the argument's
            ' value from a at the same place in Mask. With Display "SPD ##", Mask "S##", argument
            ' mask "##" and a "S05", the result is the boxes "SPD " and "05".
            For Each Arg As Argument In ThisInstruction.Arguments.Values
                Found += 1

                ' The first search starts at position 2 so the leading character is never taken as
                ' the argument. Later searches start at 1 because the strings were already cut
                ' just past the previous argument.
                If Found = 1 Then i = 2 Else i = 1

                j = InStr(i, Current, Arg.Mask)

                Dim TB As TextBox
                TB = AddTextBox(Strings.Left(Current, j - 1), z)
                Current = Mid(Current, j + Arg.Mask.Length)
                ' Fixed-text boxes are disabled; only the first one stays enabled, as SeedBox, so
                ' the instruction can be retyped.
                TB.Enabled = False

                If Found = 1 Then
                    SeedBox = TB
                    TB.Enabled = True
                    TB.Name = "SeedBox"
                End If

                j = InStr(i, b, Arg.Mask)
                TB = AddTextBox(Mid(a, j, Arg.Mask.Length), z, Arg)
                a = Mid(a, j + Arg.Mask.Length)
                b = Mid(b, j + Arg.Mask.Length)
                TB.Name = "Arg " & Found.ToString

                If Found = 1 Then
                    ' The timer enters the first argument box once the form has finished loading.
                    Timer1.Tag = TB
                    Timer1.Enabled = True
                End If

                ' This link lets ValidateArgument and ReplaceArgumentInASCII reach the box from
                ' the Argument alone.
                Arg.TextBox = TB
                c.Add(TB)
            Next

            ' Text left after the last argument gets its own box. An instruction without arguments
            ' has only this box, and it becomes SeedBox.
            If Current.Length > 0 Then
                Dim Tbox As TextBox
                Tbox = AddTextBox(Current, z)
                Tbox.Enabled = (c.Count = 0)

                If c.Count = 0 Then SeedBox = Tbox
            End If

            If Not SeedBox Is Nothing Then SeedBox.TabStop = False

            Dim s As String = mXMLCLone.GetAttribute("C")

            ' An empty comment shows "..."; EnterControl later treats that placeholder as a
            ' rejected comment.
            If s.Length = 0 Then s = "..."
            CommentBox = AddTextBox(s, z)
            CommentBox.BackColor = Color.White
            CommentBox.Width = Main.Panel1.ClientRectangle.Width - CommentBox.Left
            c.Add(CommentBox)
            ' For c = [Arg 1, Arg 2, Comment] the ring is Arg 1→Arg 2, Arg 2→Comment, Comment→Arg
            ' 1. A lone comment box maps to itself.
            NextArgumentBox = New Dictionary(Of TextBox, TextBox)
            Found = 0

            For Each b1 As TextBox In c
                If Found = c.Count - 1 Then NextBox = c(0) Else NextBox = c(Found + 1)
                NextArgumentBox.Add(b1, NextBox)
                Found += 1
            Next

            ToolTip.SetToolTip(CommentBox, s)

            ' Colours each argument box red or black for its current value without moving the
            ' lstArgs highlight.
            For Each Arg As Argument In ThisInstruction.Arguments.Values
                ValidateArgument(Arg, False)
            Next

            For Each Element In Main.Panel1.Controls
                Element.ResumeLayout(False)
            Next

            Me.Text = DecodeEncodeInstruction(mXMLCLone.GetAttribute("A"), True, False) & " " & mXMLCLone.GetAttribute("C")
        End If
    End Sub

    ''' <summary>
    ''' Fills lstCode with instructions whose display text starts with SeedBox's text, then
    ''' auto-selects a single match or extends the prefix to what all matches share.
    ''' </summary>
    Private Sub LoadInstructions()
        Static Loading As Boolean
        ' Loading blocks re-entry when setting SeedBox.Text below raises TextChanged, which would
        ' call this method again.
        If Loading Then Exit Sub
        Dim Instruction As Instruction
        Dim Item As ListViewItem
        Dim Liftout As Boolean
        Dim NewItem As ListViewItem
        Dim s As String
        Dim Treeview As Xml.XmlElement
        Dim j As String
        Dim i As Integer

        s = SeedBox.Text.TrimStart.ToUpper
        lstCode.BeginUpdate()
        lstCode.View = View.Details
        lstArgs.Items.Clear()
        Liftout = CurrentRobot.Name = "Liftout"
        ' The element's grandparent name decides whether subroutine-only leaders are allowed.
        Treeview = mXMLElement.ParentNode.ParentNode

        With lstCode.Items
            .Clear()

            For Each Instruction In PUversion.Instructions.Values
                If Instruction.FirstChar(Liftout) Then
                    Dim c As Boolean

                    ' Masks starting with "_" are allowed only under Indirect_Call_Subroutines,
                    ' and "&" only under Reserved_Subroutines. Leaders # < = > ? J R are never
                    ' offered.
                    c = (Strings.Left(Instruction.Mask, 1) = "_" And Treeview.Name <> "Indirect_Call_Subroutines")
                    c = c Or (Strings.Left(Instruction.Mask, 1) = "&" And Treeview.Name <> "Reserved_Subroutines")

                    If Not (InStr("#<=>?JR", Strings.Left(Instruction.Mask, 1)) <> 0 OrElse c) Then
                        ' Case-insensitive prefix match; an empty prefix lists every allowed
                        ' instruction.
                        If s.Length = 0 OrElse (s.Length > 0 AndAlso Strings.Left(Instruction.Display.ToUpper, s.Length) = s) Then
                            NewItem = .Add(Instruction.Display)
                            NewItem.Tag = Instruction
                            NewItem.SubItems.Add(gTR(Instruction.Description))
                        End If
                    End If
                End If
            Next

            lstCode.Visible = True
            lstArgs.Visible = False

            ' With no match, the prefix is cleared and the list rebuilt, so the user sees the full
            ' list again.
            If .Count = 0 Then
                SeedBox.Text = ""
                LoadInstructions()
            End If

            ' A single match is chosen at once, which rebuilds the panel and may close the form.
            If .Count = 1 Then ChangeInstruction(.Item(0).Tag)

            If .Count > 1 Then
                If s.Length > 0 Then
                    i = s.Length + 1
                    j = ""

                    ' Advances i while every item has the same character at i. With s="M" and
                    ' items "MOVE" and "MOVL", positions 2 and 3 agree and position 4 differs, so
                    ' i ends at 4, SeedBox becomes "MOV" and the caret sits at 3.
                    Do
                        j = Mid(lstCode.Items(0).Text.ToUpper, i, 1)

                        For Each Item In lstCode.Items
                            If j <> Mid(Item.Text.ToUpper, i, 1) Then Exit Do
                        Next

                        i += 1
                    Loop

                    If i > s.Length Then
                        Loading = True
                        SeedBox.Text = Strings.Left(lstCode.Items(0).Text, i - 1)
                        SeedBox.SelectionStart = i - 1
                        Loading = False
                    End If
                End If
            End If
        End With

        lstCode.EndUpdate()
    End Sub

    Private Sub ChangeInstruction(ByVal i As Instruction)
        ' A gets the instruction's raw mask; LoadASCII turns its "#" digits into zeros when
        ' building the boxes.
        mXMLCLone.SetAttribute("A", i.Mask)
        Dim Operand As String = ""
        LoadASCII(mXMLCLone.GetAttribute("A"))

        ' With no arguments there is nothing left to fill in, so a valid instruction is committed
        ' and the form closes.
        If i.Arguments.Count = 0 Then
            If ValidateInstruction(CurrentInstruction) Then
                EnterPressed = True
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates one borderless box sized to its text. Location is ByRef and is advanced by the box
    ''' width so successive calls line up. Tag carries the Argument, or Nothing for fixed text and
    ''' the comment.
    ''' </summary>
    Private Function AddTextBox(ByVal Text As String, ByRef Location As Point, Optional ByVal a As Argument = Nothing) As TextBox
        Dim Tbox As New TextBox
        Tbox = New TextBox

        With Tbox
            Main.Panel1.Controls.Add(Tbox)
            .Text = Text
            .Tag = a
            .BorderStyle = BorderStyle.None
            .Location = Location
            .HideSelection = False

            If a Is Nothing Then
                .BackColor = lstCode.BackColor
            Else
                .BackColor = lstArgs.BackColor
                .TextAlign = HorizontalAlignment.Center
            End If

            ' Width is measured from the text so each box fits its content, keeping the row
            ' looking like one line of text.
            Using g As Graphics = .CreateGraphics
                .Width = g.MeasureString(.Text, .Font).Width
            End Using
            Location.X += .Width
            AddHandler Tbox.TextChanged, AddressOf TextChange
            AddHandler Tbox.Enter, AddressOf EnterControl
            AddHandler Tbox.Click, AddressOf BoxClick
            AddHandler Tbox.KeyPress, AddressOf KeyPresser
        End With

        Return Tbox
    End Function

    ''' <summary>
    ''' Selecting everything on click makes typing replace the whole value.
    ''' </summary>
    Private Sub BoxClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim c As TextBox = sender
        c.SelectAll()
    End Sub


    ''' <summary>
    ''' Runs whenever a box gets focus, and is also called directly to move focus. It validates the
    ''' box being left, refreshes the comment when the instruction is complete, and fills lstArgs
    ''' with the values allowed for the new box.
    ''' </summary>
    Private Sub EnterControl(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim Result As String
        Dim Node As Xml.XmlNode

        Dim i As Integer
        Dim Heading As String

        Dim Arg As String
        Dim Arg3 As String
        Dim Argument As Argument
        Dim SmallDescription As String

        Dim li As ListViewItem
        Dim c As TextBox = sender
        Result = ""

        ' Consumes the one-shot skip set by the Enter key in lstArgs.
        If InhibitEnterControl Then
            InhibitEnterControl = False
            Exit Sub
        End If

        Dim SubArgList As New Dictionary(Of String, String)
        Arg3 = ""
        Dim rNode As Xml.XmlNode = CurrentRobot

        If CurrentTextBox IsNot Nothing Then LeaveControl(CurrentTextBox, e)

        CurrentTextBox = c
        c.Focus()

        ' The comment is regenerated only when every argument is valid and an instruction has been
        ' chosen.
        If ValidateInstruction(CurrentInstruction) Then
            If Not mXMLCLone.GetAttribute("A") = "§" Then
                mXMLCLone.SetAttribute("C", "")
                Dim Leader As String = Strings.Left(CurrentInstruction.Mask, 1)
                Dim d As String = ""

                ' For leaders @, L and l the comment is cleared, and gets a fixed text only for
                ' the value "00-00".
                If InStr("@Ll", Leader) > 0 Then
                    Result = Mid(mXMLCLone.GetAttribute("A"), 2)

                    If Result = "00-00" Then
                        Select Case Leader
                            Case "l"
                                d = gTR("If Code is empty, Cell 0 assumes 'Next Program', otherwise 'Code'")
                            Case "L"
                                d = gTR("Shift with Cell 0 unchanged")
                            Case "@"
                                d = gTR("Next Program becomes Current Program")
                        End Select

                        mXMLCLone.SetAttribute("C", d)
                    End If
                Else
                    mXMLCLone.SetAttribute("C", GetDefaultCommentToInstruction(mXMLCLone, CurrentRobot, Not CommentRejected, False))
                End If

                CommentBox.Text = mXMLCLone.GetAttribute("C")
                CommentRejected = (CommentBox.Text = "...")
            End If
        End If

        ' Fixed-text and comment boxes have no value list.
        If c.Tag Is Nothing Then
            lstArgs.Items.Clear()
            Exit Sub
        End If

        Argument = c.Tag
        lstArgs.View = View.Details
        lstArgs.Tag = Argument
        lstArgs.BeginUpdate()

        With lstArgs.Items
            .Clear()
            Heading = ""
            Arg = ""
            SmallDescription = ""

            ' Speed value i shows 12.5·2^(i-1) percent: i=1 gives 12.5, i=4 gives 100.
            If Argument.Name = "Speed" Then
                For i = Argument.Min To Argument.Max
                    SubArgList.Add(Format(i, Argument.FormatString), (12.5 * 2 ^ (i - 1)).ToString & " % " & gTR("of maximum Speed"))
                Next
            ElseIf Argument.Name = "LiftoutSpeed" Then
                Dim s2() As Double

                ' The speed table is indexed by the value itself, so it needs at least Max+1
                ' entries.
                s2 = RobotLiftoutSpeeds(GetMaxSpeedForLiftoutOfCurrentRobot(CurrentRobot.GetAttribute("T")))

                For i = Argument.Min To Argument.Max
                    SubArgList.Add(Format(i, Argument.FormatString), Format(s2(i), "0.000") & " mm/s")
                Next
            ElseIf RoutinesCodeFromThreeLetterName.ContainsKey(Argument.Name) Then
                ' This is a subroutine
                Heading = "descendant::I[@A='" & RoutinesCodeFromThreeLetterName(Argument.Name) & "§']"
                Arg = "C"
            ElseIf Argument.Heading.Length > 0 Then
                ' Headings other than the listed ones sit under Descriptions. The check is a
                ' substring match, and the entry shown is the D attribute of the matching D
                ' element.
                Heading = Argument.Heading & "/D[@X='§']"
                Arg = "D"

                If InStr("Messages PrcNames CoordinatesX CoordinatesY", Argument.Heading) = 0 Then
                    Heading = "Descriptions/" & Heading
                End If
            ElseIf Argument.Name = "ExtLiftoutPrg" Then
                Heading = "Programs/R[@X='§']/I"
                Arg = "C"
            ElseIf InStr("LiftoutOptional ExtLiftout", Argument.Name) > 0 Then
                rNode = rNode.ParentNode
                Heading = "Liftout[@Number='§']"
                Arg = "N"
                SmallDescription = gTR("Liftout") & " "
            ElseIf InStr(" Robot RobotOptional", Argument.Name) > 0 Then
                rNode = rNode.ParentNode
                Heading = "Robot[@Number='§']"
                Arg = "N"
                SmallDescription = gTR("Robot") & " "
            Else
                ' Plain ranges list every value from Min to Max; PWMpercent appends a "0", so 5
                ' shows as "50".
                For i = Argument.Min To Argument.Max
                    Arg3 = Format(i, Argument.FormatString)
                    Result = ""

                    If Argument.Name = "PWMpercent" Then
                        Result = i.ToString & "0 " & gTR("Percent of max Power")
                    End If

                    SubArgList.Add(Format(i, Argument.FormatString), Result)
                Next
            End If


            ' One XPath query per value with "§" replaced by the formatted value; a missing node
            ' still lists the value, with an empty description.
            If Heading.Length > 0 Then
                For i = Argument.Min To Argument.Max

                    Arg3 = Format(i, Argument.FormatString)
                    Result = ""
                    Node = rNode.SelectSingleNode(Replace(Heading, "§", Arg3))

                    If Not Node Is Nothing Then
                        Result = SmallDescription & DirectCast(Node, Xml.XmlElement).GetAttribute(Arg)
                    End If

                    SubArgList.Add(Arg3, Result)
                Next
            End If

            Dim ItemToShow As ListViewItem = Nothing

            For Each Arg3 In SubArgList.Keys
                ' The key is the formatted value, which lets ReplaceArgumentInASCII find the item
                ' by value later.
                li = .Add(Arg3, Arg3, "")
                li.SubItems.Add(SubArgList(Arg3))

                ' Highlights the entry equal to the box's current text.
                If Arg3 = c.Text Then ItemToShow = li
            Next

            If Not ItemToShow Is Nothing Then
                RepositionSelectedArgument(ItemToShow)
            End If

        End With

        lstArgs.EndUpdate()
        lstArgs.Visible = True
        lstCode.Visible = False
        c.SelectAll()
    End Sub

    ''' <summary>
    ''' Clears any highlight and selection, then marks li in bold blue and scrolls to it; a Nothing
    ''' li only clears.
    ''' </summary>
    Private Sub RepositionSelectedArgument(ByVal li As ListViewItem)
        For Each Item As ListViewItem In lstArgs.Items
            Item.ForeColor = Color.Black
            Item.Font = New Font(lstArgs.Font, FontStyle.Regular)
            Item.Selected = False
        Next

        If Not li Is Nothing Then
            With li
                .ForeColor = Color.Blue
                .Font = New Font(lstArgs.Font, FontStyle.Bold)
                .EnsureVisible()
                .Selected = True
            End With
        End If
    End Sub

    Private Sub KeyPresser(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Keystrokes are swallowed while the form is hidden.
        If Not Visible Then
            e.Handled = True
            Exit Sub
        End If

        Dim b As TextBox = sender

        ' Argument boxes accept only digits and backspace (code 8); other characters become Chr(0)
        ' and beep. The seed and comment boxes take any text.
        If b IsNot CommentBox And b IsNot SeedBox Then
            If Asc(e.KeyChar) <> 8 Then
                If InStr("0123456789", e.KeyChar) = 0 Then
                    e.KeyChar = Chr(0)
                    Beep()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A box left with an invalid value takes focus back, so the user cannot move on without fixing
    ''' it.
    ''' </summary>
    Private Sub LeaveControl(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim c As TextBox = sender

        c.SelectionLength = 0

        If Not c.Tag Is Nothing Then
            Dim Arg As Argument = c.Tag

            If Not ValidateArgument(Arg, False) Then
                c.Select()
            End If
        End If
    End Sub

    Private Sub TextChange(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim c As TextBox = sender
        Dim b As Argument = Nothing

        ' Setting c.Text below raises this event again; the guard makes that nested call return.
        If NoRecursiveThankYou Then Exit Sub

        NoRecursiveThankYou = True

        If c Is CommentBox Then
            mXMLCLone.SetAttribute("C", c.Text)
        ElseIf c Is SeedBox Then
            LoadInstructions()
            Me.Text = DecodeEncodeInstruction(mXMLCLone.GetAttribute("A"), True, False) & " " & mXMLCLone.GetAttribute("C")
        Else
            ' The argument comes from lstArgs.Tag, set by the last EnterControl or the Down key,
            ' not from the box's own Tag.
            b = lstArgs.Tag

            ' Over-long input is cut to the mask length. A valid value that fills the mask moves
            ' on: with mask "##", typing "0" then "7" jumps to the next box.
            If c.Text.Length > b.Mask.Length Then
                c.Text = Strings.Left(c.Text, b.Mask.Length)
                Beep()
            Else
                If ValidateArgument(b, True) Then
                    If c.Text.Length = b.Mask.Length Then
                        EnterControl(NextArgumentBox(c), New System.EventArgs)
                    End If
                End If
            End If
        End If

        NoRecursiveThankYou = False
    End Sub

    ''' <summary>
    ''' True only when every argument passes and the @/L/l range rule holds. The comment stays red
    ''' until then, and the current comment text is copied into the clone first.
    ''' </summary>
    Private Function ValidateInstruction(ByVal i As Instruction, Optional ByVal Final As Boolean = False) As Boolean
        If i Is Nothing OrElse Not Visible Then Return False

        CommentBox.ForeColor = Color.Red
        mXMLCLone.SetAttribute("C", CommentBox.Text)

        For Each a As Argument In i.Arguments.Values
            If Not ValidateArgument(a, True, Final) Then Return False
        Next

        If InStr("@Ll", Strings.Left(i.Mask, 1)) > 0 Then
            Dim s As String = Mid(mXMLCLone.GetAttribute("A"), 2)

            ' For @, L and l the value after the leader is "aa-bb". "00-00" passes. Otherwise the
            ' pair must be two values in 01–06, or two equal values, and the first must not exceed
            ' the second. "02-05" and "07-07" pass; "05-02", "07-08" and "00-03" fail.
            If s <> "00-00" Then
                Dim t() As String = Split(s, "-")

                If Not s Like "0[1-6]-0[1-6]" Then
                    If t(0) <> t(1) Then
                        Return False
                    End If
                End If

                If t(0) > t(1) Then
                    Return False
                End If
            End If
        End If

        CommentBox.ForeColor = Color.Black

        Return True
    End Function

    ''' <summary>
    ''' Checks the box value lies in Min..Max and colours it. A Nothing argument returns False.
    ''' </summary>
    Private Function ValidateArgument(ByVal a As Argument, ByVal Reposition As Boolean, Optional ByVal Final As Boolean = False) As Boolean
        If a Is Nothing Then Exit Function
        Dim c As Color
        Dim TB As TextBox = a.TextBox
        Dim ok As Boolean = False
        Dim v As Integer

        If IsNumeric(TB.Text) Then
            v = Val(TB.Text)
            ok = v >= a.Min AndAlso v <= a.Max
        Else
            ok = False
        End If

        c = Color.Black

        If Not ok Then c = Color.Red
        TB.ForeColor = c

        If ok Then
            ' A valid value is written into A once the box is full, has lost focus, or on the
            ' final check. Format "00" turns an unfocused "7" into "07".
            If TB.Text.Length = a.Mask.Length Or Not TB.Focused Or Final Then
                ReplaceArgumentInASCII(a, Format(CInt(Val(TB.Text)), a.FormatString), Reposition)
            End If
        End If

        Return ok
    End Function

    ''' <summary>
    ''' One-shot: enters the first argument box after loading, then sizes the list columns.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False

        If Not Timer1.Tag Is Nothing Then
            Dim TB As TextBox = Timer1.Tag

            EnterControl(TB, e)
            frmEdit_Resize(Me, New System.EventArgs)
        End If

        Timer1.Enabled = False
    End Sub

    Private Sub lstCode_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstCode.MouseDown
        ' Remembers the item under the pointer, because the double-click handler acts on it.
        CurrentInstructionItem = lstCode.HitTest(e.Location).Item
    End Sub

    Private Sub lstCode_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstCode.MouseDoubleClick
        CodeChange()
    End Sub

    Private Sub CodeChange()
        If CurrentInstructionItem Is Nothing Then Exit Sub
        ChangeInstruction(CurrentInstructionItem.Tag)
    End Sub

    Private Sub lstArgs_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstArgs.MouseDoubleClick
        CurrentArgumentItem = lstArgs.HitTest(e.Location).Item
        ArgChange()
    End Sub

    ''' <summary>
    ''' Puts the chosen value into the argument box and into A, then moves focus to the next box in
    ''' the ring.
    ''' </summary>
    Private Sub ArgChange()
        If CurrentArgumentItem IsNot Nothing Then
            Dim i As Argument = lstArgs.Tag
            Dim z As TextBox = i.TextBox

            z.Text = CurrentArgumentItem.Text
            ReplaceArgumentInASCII(i, z.Text, False)
            z.ForeColor = Color.Black
            EnterControl(NextArgumentBox(z), New System.EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Finds where argument a sits in the mask by scanning the arguments in order, then overwrites
    ''' that span of A with Value. For mask "L##-##" the first argument sits at 2; the next search
    ''' starts past it and finds 5.
    ''' </summary>
    Private Sub ReplaceArgumentInASCII(ByVal a As Argument, ByVal Value As String, ByVal Reposition As Boolean)
        Dim s As String = mXMLCLone.GetAttribute("A")
        Dim Mask As String = CurrentInstruction.Mask
        Dim i As Integer = 1
        Dim s1 As String

        For Each Arg As Argument In CurrentInstruction.Arguments.Values
            i = InStr(i + 1, Mask, Arg.Mask)

            If i = 0 Then Exit For

            If Arg Is a Then
                Mid(s, i, Arg.Mask.Length) = Value
                mXMLCLone.SetAttribute("A", s)
                CommentBox.Text = mXMLCLone.GetAttribute("C")

                Dim Leader As String = Strings.Left(CurrentInstruction.Mask, 1)
                Dim Arg2 As Byte
                Dim Argu() As String
                Dim Arg3 As Byte

                ' s is A without its leader, e.g. "08-03".
                s = Mid(mXMLCLone.GetAttribute("A"), 2)
                s1 = s


                Try
                    If InStr("@Ll", Leader) > 0 Then
                        If Not s = "00-00" Then
                            Argu = Split(s, "-")
                            Arg2 = Val(Argu(0))
                            Arg3 = Val(Argu(1))

                            ' When a field exceeds 6, the other field is forced to match: "08-03"
                            ' becomes "08-08" and "00-09" becomes "09-09". Both the boxes and A
                            ' are updated.
                            If Arg2 > 0 Or Arg3 > 0 Then
                                If Arg2 > 6 Or Arg3 > 6 Then
                                    If Arg2 > 0 Then
                                        CurrentInstruction.Arguments(1).TextBox.Text = Arg2.ToString("00")
                                        Mid(s, 4, 2) = Arg2.ToString("00")
                                    Else
                                        CurrentInstruction.Arguments(0).TextBox.Text = Arg3.ToString("00")
                                        Mid(s, 1, 2) = Arg3.ToString("00")

                                    End If

                                    If Not s1 = s Then
                                        mXMLCLone.SetAttribute("A", Leader & s)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Errors from this adjustment are shown in a message box only when gExec is
                    ' False.
                    If Not gExec Then MsgBox(ex.Message)
                End Try


                ' Highlights the lstArgs item keyed by the new value; a missing key only clears
                ' the highlight.
                If Reposition Then RepositionSelectedArgument(lstArgs.Items.Item(Value))
                Exit For
            End If

            i += Arg.Mask.Length - 1
        Next
    End Sub

    Private Sub lstArgs_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstArgs.MouseDown
        CurrentArgumentItem = lstArgs.HitTest(e.Location).Item
    End Sub

    Private Sub mnuOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOK.Click
        ' Routes through FormClosing, which commits only if the final validation passes.
        EnterPressed = True
        Me.Close()
    End Sub

    Private Sub mnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click
        ' These menu items run the Escape and Home handling of the key handlers, so that it
        ' serves both paths (Mono's SendKeys does not reach the form from a menu click).
        Form_KeyPress(Me, New KeyPressEventArgs(Chr(27)))
    End Sub

    Private Sub mnuNewInstruction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewInstruction.Click
        frmEdit_KeyDown(Me, New KeyEventArgs(Keys.Home))
    End Sub

    ''' <summary>
    ''' Form-level keys: Enter or Space picks from whichever list has focus, otherwise Return
    ''' commits. Home starts a new instruction, and Up and Down move within the visible list.
    ''' </summary>
    Private Sub frmEdit_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter, Keys.Space
                If lstCode.Focused Then
                    If lstCode.SelectedItems.Count > 0 Then
                        CurrentInstructionItem = lstCode.SelectedItems(0)
                        CodeChange()
                    End If
                ElseIf lstArgs.Focused Then
                    If lstArgs.SelectedItems.Count > 0 Then
                        CurrentArgumentItem = lstArgs.SelectedItems(0)
                        ' The skip makes the first EnterControl call caused by writing the value
                        ' return early. It is set again afterwards so the next focus-driven call
                        ' is skipped too.
                        InhibitEnterControl = True
                        lstArgs.Visible = False
                        ArgChange()
                        InhibitEnterControl = True
                    End If
                Else
                    ' Keys.Enter and Keys.Return are the same value, so Space is what is excluded
                    ' here.
                    If e.KeyCode = Keys.Return Then
                        If ValidateInstruction(CurrentInstruction) Then
                            EnterPressed = True
                            e.Handled = True
                            Me.Close()
                        End If
                    End If
                End If

            Case Keys.Home
                LoadASCII(gTR("NewInstruction"))
                e.Handled = True

            Case Keys.Down
                If lstCode.Visible Then
                    If lstCode.Focused Then
                        SetSelection(lstCode, 1, e)
                    Else
                        lstCode.Focus()
                        If lstCode.SelectedItems.Count = 0 Then lstCode.Items(0).Selected = True
                    End If
                ElseIf lstArgs.Visible Then
                    If lstArgs.Focused Then
                        SetSelection(lstArgs, 1, e)
                    Else
                        ' Points lstArgs at the focused box's argument before focus moves to the
                        ' list, so a later choice goes to that box.
                        lstArgs.Tag = CurrentTextBox.Tag
                        lstArgs.Focus()
                        If lstArgs.SelectedItems.Count = 0 Then lstArgs.Items(0).Selected = True
                    End If
                End If

            Case Keys.Up
                If lstArgs.Visible Then
                    SetSelection(lstArgs, -1, e)
                ElseIf lstCode.Visible Then
                    SetSelection(lstCode, -1, e)
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Moves the single selection one step in Direction and stops at either end. With 3 items and
    ''' index 2 selected, Down does nothing. No selection also does nothing.
    ''' </summary>
    Private Sub SetSelection(ByVal List As ListView, ByVal Direction As Integer, ByVal e As KeyEventArgs)
        Dim Newset As Boolean
        Dim Selection As Integer

        If List.SelectedItems.Count > 0 Then
            Selection = List.SelectedItems.Item(0).Index

            Newset = Selection > 0

            If Direction = 1 Then Newset = Selection < List.Items.Count - 1

            If Newset Then
                With List
                    .Items.Item(Selection).Selected = False
                    .Items.Item(Selection + Direction).Selected = True
                    .Items.Item(Selection + Direction).EnsureVisible()
                    ' Suppressing the key keeps the ListView from moving the selection a second
                    ' time.
                    e.SuppressKeyPress = True
                End With
            End If
        End If
    End Sub

    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The edit boxes live on Main's panel, so they are removed when this form closes.
        Main.Panel1.Controls.Clear()
    End Sub

    Private Sub frmEdit_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SavePosition(Me)

        ' On a requested commit, a final validation either copies A and a regenerated comment to
        ' the original element or cancels the close. EnterPressed is reset in both cases, so a
        ' later close does not commit.
        If EnterPressed Then
            If ValidateInstruction(CurrentInstruction, True) Then
                mXMLElement.SetAttribute("A", mXMLCLone.GetAttribute("A"))
                mXMLCLone.SetAttribute("C", GetDefaultCommentToInstruction(mXMLCLone, CurrentRobot, Not CommentRejected, False))
                mXMLElement.SetAttribute("C", mXMLCLone.GetAttribute("C"))
            Else
                e.Cancel = True
            End If

            EnterPressed = False
        End If
    End Sub

    Private Sub Form_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            Case Chr(27)
                ' Escape on a new instruction marks the original's A as "Cancel"; existing
                ' instructions keep their values.
                If NewInstruction Then mXMLElement.SetAttribute("A", "Cancel")
                e.Handled = True
                Me.Close()

            Case Chr(13)
                e.Handled = True

        End Select
    End Sub

    Public Sub SetLabels()

    End Sub

    Public Sub Translator()
        mnuNewInstruction.Text = gTR("New Instruction")
        mnuCancel.Text = gTR("Cancel")
        mnuOK.Text = gTR("OK")
    End Sub

    ''' <summary>
    ''' Errors in any sizing step are skipped. Columns take fixed fractions of the width: for 500
    ''' pixels, lstArgs gets 50 and 400.
    ''' </summary>
    Private Sub frmEdit_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        lstCode.Columns(0).Width = lstCode.Width / 3
        lstCode.Columns(1).Width = lstCode.Width
        lstArgs.Columns(0).Width = lstArgs.Width / 10
        lstArgs.Columns(1).Width = (8 * lstArgs.Width) / 10

        If CommentBox IsNot Nothing Then CommentBox.Width = Main.Panel1.Width - CommentBox.Left
    End Sub

    Private Sub lstCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCode.SelectedIndexChanged

    End Sub

End Class
