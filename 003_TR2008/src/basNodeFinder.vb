' Provides the lookups and tree searches that the editor uses on its XML machine document and its
' tree view. It converts instructions between their ASCII code and display text, builds default
' comments from the descriptions under the parent Robot or Liftout, finds callers and users of an
' index, and rewrites index values in instructions. Every instruction is found in
' PUversion.Instructions under a key that MakeKeyFromASCII builds, and each argument's value is
' cut out of the code at the position where its mask sits in the instruction mask. Several
' functions depend on module dictionaries being filled first: Initialize fills the routine-name
' tables, MakeDisplayASCCIdictionaries fills the display-to-mask table, and
' MakeInstructionsUsingArgument fills the per-argument instruction sets. Tree nodes and XML
' elements are linked through clsNodeInfo in TreeNode.Tag and through NodePerXML.
Option Explicit On
Imports System.Xml
Imports System.Windows.Forms
Imports TR2008.basGlobal

Friend Module basNodeFinder

    ''' <summary>
    ''' Instruction set for a single argument prefix, reassigned on each
    ''' AllInstructionsUsingArgument call from InstructionsUsingArgument.
    ''' </summary>
    Private InstructionsUsing As Dictionary(Of String, Instruction)
    ''' <summary>
    ''' Maps an instruction's Display template to its ASCII Mask; it is read only when converting
    ''' display text back to ASCII, and it stays Nothing until MakeDisplayASCCIdictionaries runs.
    ''' </summary>
    Private ASCCIperDisplay As Dictionary(Of String, String)

    ''' <summary>
    ''' Routine type name to the first character of that routine's header code, e.g. "Sub" to
    ''' "&lt;". GetDefaultCommentToInstruction uses it to find a called routine's header
    ''' instruction.
    ''' </summary>
    Public RoutinesCodeFromThreeLetterName As New Dictionary(Of String, String)
    Public RoutinesContainerToThreeLetterName As New Dictionary(Of String, String)
    Public RoutinesContainerFromThreeLetterName As New Dictionary(Of String, String)

    ''' <summary>
    ''' Argument name prefix (Message, Input, Flag and so on) to the instructions, keyed by mask,
    ''' that have an argument whose name starts with it.
    ''' </summary>
    Private InstructionsUsingArgument As New Dictionary(Of String, Dictionary(Of String, Instruction))

    ''' <summary>
    ''' Fills the routine-name tables. Call it once only, because Add throws on keys that are
    ''' already present.
    ''' </summary>
    Public Sub Initialize()
        Dim I As Integer
        Dim a() As String = Split("Prg Sub Prc Sbr Sbx SbR SbX", " ")
        Dim b() As String = Split("# < = ? > ? >", " ")

        ' Pairs a and b by position. "SbR" and "SbX" share the codes of "Sbr" and "Sbx", so these
        ' codes do not identify a single name.
        For I = 0 To UBound(a)
            RoutinesCodeFromThreeLetterName.Add(a(I), b(I))
        Next
        a = Split("Programs|Subroutines|Indirect Call Subroutines|Procedures|Reserved Subroutines", "|")
        b = Split("Prg Sub Sbx Prc Sbr", " ")
        For I = 0 To UBound(a)
            RoutinesContainerToThreeLetterName.Add(a(I), b(I))
            RoutinesContainerFromThreeLetterName.Add(b(I), a(I))
        Next
    End Sub

    ''' <summary>
    ''' Returns the lowest Number from 1 to 16 that no element of the same tag under the Machine
    ''' element uses. If all 16 are taken, the loop ends with n = 17, which is then returned.
    ''' Elements whose name is not found inside "Robot Liftout" get 0.
    ''' </summary>
    Public Function FirstAvailableNumber(xe As XmlElement) As Integer
        Dim G As Integer = 0
        If InStr("Robot Liftout", xe.Name) > 0 Then

            Dim t As String = ""
            Dim a As New Dictionary(Of Integer, Integer)
            Dim n As Integer
            ' The loop reuses xe as its variable. The tag name is read once, before the loop
            ' starts, so the search still uses the argument's name.
            For Each xe In gDoc("Machine").GetElementsByTagName(xe.Name)
                t = xe.GetAttribute("Number")
                If IsNumeric(t) Then
                    n = CInt(t)
                    ' The dictionary only serves as a set of used numbers. Non-numeric and
                    ' repeated Number values are ignored.
                    If Not a.ContainsKey(n) Then a.Add(n, n)
                End If
            Next
            ' Example: used numbers {1, 2, 4} stop the loop at n = 3.
            For n = 1 To 16
                If Not a.ContainsKey(n) Then Exit For
            Next
            G = n
        End If
        Return G
    End Function

    ''' <summary>
    ''' True as soon as any Descriptions, CoordinatesX or CoordinatesY element anywhere in gDoc has
    ''' a D descendant. False when no document is loaded.
    ''' </summary>
    Public Function FindAnyDescription() As Boolean
        Dim b As Boolean = False
        If gDoc IsNot Nothing Then
            Dim s As String = "Descriptions CoordinatesX CoordinatesY"
            Dim a() As String = Split(s, " ")
            Dim n As XmlNode
            Dim t As String
            For Each t In a
                For Each n In gDoc.SelectNodes("descendant::" & t)
                    If n.SelectSingleNode("descendant::D") IsNot Nothing Then
                        b = True
                        Exit For
                    End If
                Next
                ' The inner Exit For leaves only the node loop, so this test also ends the outer
                ' loop.
                If b Then Exit For
            Next
        End If
        Return b
    End Function

    Public Function IsBothAncestorsRobotOrLiftout(X1 As XmlElement, X2 As XmlElement) As Boolean
        ' Returns False when any of the elements does not have the needed ancestor.
        ' Returns True when both have the same ancestor type
        Dim p As XmlNode = X1
        Dim pp As XmlNode = X2
        ' The walk starts at the element itself, so a Robot or Liftout argument counts as its own
        ' ancestor.
        While p IsNot Nothing
            If p.NodeType = XmlNodeType.Element AndAlso (p.Name = "Robot" Or p.Name = "Liftout") Then Exit While
            p = p.ParentNode
        End While

        While pp IsNot Nothing
            If pp.NodeType = XmlNodeType.Element AndAlso (pp.Name = "Robot" Or pp.Name = "Liftout") Then Exit While
            pp = pp.ParentNode
        End While

        If p Is Nothing Or pp Is Nothing Then
            Return False ' The arguments does not have the needed ancestors
        End If

        ' Only the ancestor types are compared, so two different Robot elements still give True.
        Return p.Name = pp.Name
    End Function

    ''' <summary>
    ''' Walks up the parent chain from n, counting n itself as a descendant of itself. When the root
    ''' is passed without a match, the function ends with its default return value, False.
    ''' </summary>
    Public Function IsNodeDescendant(n As TreeNode, Ancestor As TreeNode) As Boolean
        While n IsNot Nothing
            If n Is Ancestor Then
                Return True
            End If
            n = n.Parent
        End While
    End Function

    ''' <summary>
    ''' Same upward walk over XML elements. It stops with False once the parent is not an element,
    ''' such as the document node, but the element is compared to Ancestor before that test.
    ''' </summary>
    Public Function IsXmlElementDescendant(xe As XmlElement, Ancestor As XmlElement) As Boolean
        While xe IsNot Nothing
            If xe Is Ancestor Then
                Return True
            ElseIf Not xe.ParentNode.NodeType = XmlNodeType.Element Then
                Return False
            End If
            xe = xe.ParentNode
        End While
    End Function

    ''' <summary>
    ''' Makes flags that share the selected flag's X index carry the same description. The flag at
    ''' xe is wrapped in clsFlag with its great-grandparent element, and Shares fills c with the
    ''' elements sharing the index and returns text lines for the message. Any matching Flags/D
    ''' whose D attribute differs from f.Desc is collected in g. After the user confirms, each of
    ''' those is set through frmMain.GetAndSetDescription on its tree node.
    ''' </summary>
    Public Sub RenameSharedFlags(xe As XmlElement)
        Dim c As List(Of XmlElement) ' List of flags sharing the same index (X)
        Dim s As List(Of String) ' List of flag descriptions sharing the same index (X)
        Dim g As List(Of XmlElement) ' List of flags having a different description than selected flag
        Try
            Dim f As New clsFlag(xe.ParentNode.ParentNode.ParentNode, xe.GetAttribute("X"))
            c = New List(Of XmlElement)
            s = f.Shares(c)
            g = New List(Of XmlElement)
            If c.Count > 0 Then
                Dim n As XmlNode
                For Each e As XmlElement In c
                    n = e.SelectSingleNode("descendant::Flags/D[@X='" & f.Index & "']")
                    If n IsNot Nothing Then
                        Dim b As XmlElement = CType(n, XmlElement)
                        If Not (b.GetAttribute("D") = f.Desc()) Then g.Add(b)
                    End If
                Next
                ' Now g contains the documents with the same flagindex but different description
                If g.Count > 0 Then
                    Dim t As New Text.StringBuilder
                    t.AppendLine(gTR("Shared flag with different descriptions"))
                    ' Only the first differing description is quoted. The lines returned by Shares
                    ' follow.
                    t.AppendLine(xe.GetAttribute("X") & ": " & g(0).GetAttribute("D") & " <> " & f.Desc)
                    For Each s1 As String In s
                        t.AppendLine(s1)
                    Next
                    t.AppendLine(gTR("Modify shared flags with different descriptions?"))
                    If MsgBox(t.ToString, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Cursor.Current = Cursors.WaitCursor
                        For Each xx As XmlElement In g
                            frmMain.GetAndSetDescription(NodePerXML(xx), f.Desc)
                        Next
                        Cursor.Current = Cursors.Default
                    End If
                End If

            End If
        Catch ex As Exception
            ' Any failure ends the sub. The message is shown only when gExec is False.
            If Not gExec Then MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The existing C attribute is returned unchanged unless it is empty or "...", or Force is set.
    ''' Otherwise each argument value is turned into text, and the parts are joined with " - ",
    ''' skipping any part already contained in the comment. Returns Nothing if xe has no Robot or
    ''' Liftout ancestor, "" if the code matches no instruction, and "..." if nothing could be
    ''' resolved.
    ''' </summary>
    Public Function GetDefaultCommentToInstruction(xe As XmlElement, Optional xr As XmlElement = Nothing,
            Optional Ask As Boolean = False, Optional Force As Boolean = False) As String
        ' Get the default Disassembled instruction string by replacing all values present in
        ' the instruction code by descriptions found in the parent robot/Liftout
        Dim C As String ' Comment
        Dim d As String
        Dim s As String
        Dim pre As String
        Dim Att As String
        Dim VV As String
        Dim Li As String
        Dim Ins As String ' Instruction Value Text
        Dim Is3 As Integer
        Dim Xl As XmlElement
        Dim nx As XmlNode
        ' Climbs until it finds a Robot or Liftout element; xr is the base for every lookup below.
        If xr Is Nothing Then
            xr = xe
            Do
                If xr.ParentNode Is Nothing Then
                    If gExec Then Stop
                    Return Nothing
                End If
                xr = xr.ParentNode
            Loop While Not (xr.Name = "Robot" Or xr.Name = "Liftout")
        End If

        C = xe.GetAttribute("C")
        If C = "..." Then C = ""
        d = ""
        s = ""
        Li = ""
        Att = ""
        VV = ""

        If C.Length = 0 Or Force Then
            If Force Then C = ""
            Ins = xe.GetAttribute("A")
            Dim i As Instruction = GetInstructionFromASCII(Ins)
            If i Is Nothing Then Return ""

            For Each a As Argument In i.Arguments.Values
                VV = GetArgumentValueFromASCII(Ins, i, a)
                Dim xb As XmlNode = xr
                Att = ""
                s = ""
                If VV.Length > 0 Then
                    Li = ""
                    pre = ""
                    ' Time arguments add nothing to the comment.
                    If InStr(" Minutes Seconds TenthsOfSecond ", " " & a.Name & " ") > 0 Then
                        Continue For
                    ElseIf a.Name = "Speed" Then
                        Is3 = CInt(VV)
                        ' Each step doubles the percentage: 1 gives 12.5 %, 2 gives 25 % and 4
                        ' gives 100 %.
                        s = (12.5 * 2 ^ (Is3 - 1)) & " % " & gTR("of maximum Speed")

                    ElseIf a.Name = "LiftoutSpeed" Then
                        Is3 = CInt(VV)
                        ' Indexes the RobotLiftoutSpeeds row chosen for the robot's T attribute
                        ' with the argument value.
                        Dim ab As Double() = RobotLiftoutSpeeds(GetMaxSpeedForLiftoutOfCurrentRobot(xr.GetAttribute("T")))
                        s = ab(Is3) & " mm/s"

                    ElseIf a.Heading.Length > 0 Then
                        Li = a.Heading & "/D[@X='" & VV & "']"
                        Att = "D"
                        ' Headings other than these four sit under Descriptions. For example,
                        ' heading "Inputs" with value "05" gives "Descriptions/Inputs/D[@X='05']".
                        If InStr("Messages PrcNames CoordinatesX CoordinatesY", a.Heading) = 0 Then Li = "Descriptions/" & Li

                    ElseIf a.Name = "ExtLiftout" Then
                        nx = xr.ParentNode.SelectSingleNode("Liftout[@Number='" & VV & "']")
                        If nx Is Nothing Then
                            s = ""
                        Else
                            s = gTR("Liftout") & " " & CType(nx, XmlElement).GetAttribute("N")
                        End If
                        Li = ""
                    ElseIf a.Name = "ExtLiftoutPrg" Then
                        Li = "Programs/R[@X='" & VV & "']/I"
                        Att = "C"
                    ElseIf RoutinesCodeFromThreeLetterName.ContainsKey(a.Name) Then
                        Li = "descendant::I[@A='" & RoutinesCodeFromThreeLetterName(a.Name) & VV & "']"
                        Att = "C"
                    ElseIf InStr("LiftoutOptional ExtLiftout", a.Name) > 0 Then
                        Li = "Liftout[@Number='" & VV & "']"
                        Att = "N"
                        pre = gTR("Liftout") & " "
                        ' The Liftout and Robot siblings are searched from the parent. xr stays at
                        ' the robot for the later arguments of this instruction.
                        xb = xr.ParentNode
                    ElseIf InStr(" Robot RobotOptional", a.Name) > 0 Then
                        Li = "Robot[@Number='" & VV & "']"
                        Att = "N"
                        pre = gTR("Robot") & " "
                        xb = xr.ParentNode
                    Else
                    End If
                    ' When no element matches, s stays empty and the argument adds nothing.
                    If Li.Length > 0 Then
                        nx = xb.SelectSingleNode(Li)
                        If nx IsNot Nothing Then
                            Xl = nx
                            s = pre & Xl.GetAttribute(Att) ' if found exact attribute value
                        End If
                    End If
                End If

                ' With Ask set, a missing description ("" or "...") is requested through
                ' AddMissingDescription, but never for the Number argument.
                If Ask AndAlso Att = "D" Then
                    If Not a.Name = "Number" Then
                        If s = "" Or s = "..." Then
                            s = AddMissingDescription(xr, a, VV, Li)
                        End If
                    End If
                End If
                If Not (s = "" Or s = "...") Then
                    ' The InStr test keeps repeated descriptions, and ones already in a kept
                    ' comment, from being added twice.
                    If InStr(C, s) = 0 Then
                        C = C & d & s
                        d = " - "
                    End If
                End If
            Next
            If C.Length = 0 Then
                If Ins = "*00" Then
                    C = gTR("Remove Message from Display")
                Else
                    C = "..."
                End If
            End If
        End If

        Return C
    End Function

    ''' <summary>
    ''' Applies the new A codes from GetAllInstructionsContaining to the XML and redraws each
    ''' changed node's caption. It can highlight the nodes, then reports the count. The tree update
    ''' is batched between BeginUpdate and EndUpdate.
    ''' </summary>
    Public Sub ModifyInstructionContaining(OldIndex As String, NewIndex As String, AttName As String,
                cc As Dictionary(Of TreeNode, String))
        If cc.Count = 0 Then
            MsgBox(gTR("No instructions were modified"), MsgBoxStyle.Information, gTR(AttName) & OldIndex & " > " & NewIndex)
        Else
            Dim W As TreeNode = Nothing
            Dim Xe As XmlElement
            frmMain.tvwBox.BeginUpdate()
            For Each W In cc.Keys
                Xe = CType(W.Tag, clsNodeInfo).XMLelement
                Xe.SetAttribute("A", cc(W))
                RenameNode(W, GetNodeCaption(W, Nothing, Nothing), True)
                If frmMain.mnuMarkAndEpandModifiedNodes.Checked Then
                    W.EnsureVisible()
                    W.BackColor = Color.Magenta
                End If
            Next
            frmMain.tvwBox.EndUpdate()
            ' W still holds the last key from the loop, which cc.Count > 0 guarantees. Its robot's
            ' text becomes the message title.
            Dim s As String = gTR(AttName) & " " & OldIndex & " > " & NewIndex & " (" & GetParentRobot(W).Text & ")"
            MsgBox(cc.Count & " " & gTR("instructions were modified"), MsgBoxStyle.Information, s)
        End If
    End Sub

    Public Function GetAllInstructionsContaining(Oldindex As String, NewIndex As String, AttName As String,
                n As TreeNode) As Dictionary(Of TreeNode, String)
        Dim R As New Dictionary(Of TreeNode, String)
        If n Is Nothing Then Return R
        Dim w As TreeNode = GetParentRobot(n)
        Dim xe As XmlElement = CType(w.Tag, clsNodeInfo).XMLelement
        Dim p As XmlNode
        Dim d As String = ""
        Dim Ix As Integer
        Dim xw As XmlElement
        Dim T As TreeNode = Nothing
        For Each p In xe.GetElementsByTagName("I")
            If Not p Is p.ParentNode.FirstChild Then ' Skip Hidden index
                xw = CType(p, XmlElement)
                d = xw.GetAttribute("A")
                Dim I As Instruction = GetInstructionFromASCII(d)
                If I IsNot Nothing Then
                    Ix = 1
                    For Each a As Argument In I.Arguments.Values
                        ' Ix as to be at first character of argument value
                        Ix = InStr(Ix + 1, I.Mask, a.Mask)
                        If Left(a.Name, AttName.Length) = AttName Then
                            If Mid(d, Ix, a.Mask.Length) = Oldindex Then
                                Mid(d, Ix, a.Mask.Length) = NewIndex
                                T = NodePerXML(xw)
                                If R.ContainsKey(T) Then
                                    ' Several matching arguments in one instruction all edit the
                                    ' same d, so the last stored string holds every replacement.
                                    R(T) = d
                                Else
                                    R.Add(T, d)
                                End If
                            End If
                        End If
                        ' Together with the +1 in the next InStr, this resumes the search just
                        ' after the current argument.
                        Ix += a.Mask.Length - 1
                    Next
                End If
            End If
        Next
        Return R
    End Function

    ''' <summary>
    ''' Builds the reverse lookup that the display-to-ASCII conversion needs. Display strings must
    ''' be unique, because Add throws on a repeat.
    ''' </summary>
    Public Sub MakeDisplayASCCIdictionaries()
        If PUversion Is Nothing Then Exit Sub

        ASCCIperDisplay = New Dictionary(Of String, String)
        For Each ii As Instruction In PUversion.Instructions.Values
            ASCCIperDisplay.Add(ii.Display, ii.Mask)
        Next
    End Sub

    Public Function DecodeEncodeInstruction(Instruction As String, ASCII As Boolean, ByRef Problem As Boolean) As String
        ' Decodes the ASCII to a display instruction if ASCII is true
        '                                    to an ASCII instruction if ASCII is falso
        Dim Inst As Instruction = Nothing
        Dim ASCII2 As String
        Dim Outp As String = ""
        Dim Key As String = ""
        Dim Mask2 As String = ""
        Dim BB As String
        Dim I1, I2 As Integer
        Dim VV As String
        Dim FF As Boolean

        ' ASCII to display: the key finds the instruction, the Display template becomes the
        ' output, and the code must be exactly as long as its mask.
        If ASCII Then ' 002 line
            Key = MakeKeyFromASCII(Instruction)
            If PUversion.Instructions.ContainsKey(Key) Then
                Inst = PUversion.Instructions(Key)
                Outp = Inst.Display
                Mask2 = Inst.Mask
                If Not Instruction.Length = Mask2.Length Then
                    Problem = True
                    Return Instruction
                End If
            Else
                Problem = True
                Return Instruction
            End If
        Else ' Display: E12000-002
            ' Display to ASCII: with digits replaced by "#", the text is looked up as a display
            ' template. Its ASCII mask becomes the output, and the key is built from that mask. If
            ' no template matches, Outp stays empty and "" is returned.
            Mask2 = Instruction ' E12000-040
            For I1 = 0 To 9
                Mask2 = Replace(Mask2, I1.ToString, "#")
            Next
            If ASCCIperDisplay.ContainsKey(Mask2) Then
                Outp = ASCCIperDisplay(Mask2) ' 'E12040-002
                ASCII2 = Outp
                Key = MakeKeyFromASCII(ASCII2)
            End If
        End If
        If Outp.Length > 0 Then
            If PUversion.Instructions.ContainsKey(Key) Then
                Inst = PUversion.Instructions(Key) ' 'E12040-002
                I1 = 1 ' Initialize character id for Argument.Mask or hidden value
                I2 = 1
                ' For each argument, I1 is where its mask lies in the source mask and I2 where it
                ' lies in the output template. The digits at I1 in the input are copied over the
                ' "#" at I2, so the same loop works in both directions.
                For Each a As Argument In Inst.Arguments.Values
                    I1 = InStr(I1 + 1, Mask2, a.Mask) ' Look for start of argument
                    I2 = InStr(I2 + 1, Outp, a.Mask)

                    If I1 = 0 Or I2 = 0 Then
                        Problem = True
                        Return Outp
                    End If
                    VV = Mid(Instruction, I1, a.Mask.Length)
                    If a.Name.EndsWith("Optional") Then ' Possibility of a hidden value
                        BB = Inst.Mask
                        ' For this mask, an optional value of "00" means the value is hidden, so
                        ' the output is cut to 7 characters and later arguments are dropped.
                        If BB = "E##-##" Then
                            If VV = "00" Then
                                Outp = Left(Outp, 7)
                                Exit For
                            End If
                        ElseIf BB = "D##-##" Then
                        ElseIf BB = "G##-##" Then
                        ElseIf BB = ".##-##" Then
                        ElseIf BB = ",##'##""##" Then


                        End If
                    ElseIf Key = "," Then
                        If VV = "00" Then
                            If a.Name = "Minutes" Then
                                FF = True
                            ElseIf a.Name = "Seconds" Then
                                If FF Then
                                    Outp = Left(Outp, 15)
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                    Dim ItemCode As Integer = -1
                    If IsNumeric(VV) Then
                        ItemCode = CInt(VV)
                    Else
                        Problem = True
                        Return Outp
                    End If
                    Mid(Outp, I2, a.Mask.Length) = Mid(Instruction, I1, a.Mask.Length)
                    ' The value has already been copied into Outp when the range check fails, so
                    ' the returned text still shows it.
                    If ItemCode > a.Max Or ItemCode < a.Min Then
                        Problem = True
                        Return Outp
                    End If

                    I1 += a.Mask.Length - 1
                    I2 += a.Mask.Length - 1 ' the same as I1 if there is no hidden code
                Next
            End If
        End If
        ' Removes character 22, the leading zero of the duty cycle: "PWM Out 05 DutyCycle 050%"
        ' becomes "PWM Out 05 DutyCycle 50%". mAllInstructionsLike puts it back before matching.
        If Key = "m" Then
            If Outp Like "PWM Out ## DutyCycle 0#0%" Then Outp = Left(Outp, 21) & Mid(Outp, 23)
        End If
        Return Outp
    End Function

    ''' <summary>
    ''' Builds the PUversion.Instructions key: the first character kept, then any other non-digit
    ''' characters except # ' " , - and, unless the code ends in "c00", 0. Example: "E12-34" becomes
    ''' "E##-##" and then the key "E".
    ''' </summary>
    Public Function MakeKeyFromASCII(ASCII As String) As String
        Dim Out, d As String
        Dim H As String = ""
        Dim i As Integer
        ' A "c00" ending is set aside before digits are masked, so its zeros survive. "K12c00"
        ' becomes "K##c00" and then the key "Kc00".
        If Right(ASCII, 3) = "c00" Then
            H = "c00"
            ASCII = Left(ASCII, 3)
        End If
        For i = 0 To 9
            ASCII = Replace(ASCII, CStr(i), "#")
        Next
        ASCII = ASCII & H
        Out = Left(ASCII, 1)
        d = Mid(ASCII, 2)
        d = Replace(d, "#", "")
        d = Replace(d, "'", "")
        d = Replace(d, """", "")
        d = Replace(d, ",", "")
        If Not (Right(d, 3) = "c00") Then
            d = Replace(d, "0", "")
        End If
        d = Replace(d, "-", "")
        Out = Out & d
        Return Out
    End Function

    ''' <summary>
    ''' Rebuilds InstructionsUsingArgument from scratch. An instruction is listed under every prefix
    ''' that one of its argument names starts with, once per mask.
    ''' </summary>
    Public Sub MakeInstructionsUsingArgument()
        If PUversion Is Nothing Then Exit Sub
        InstructionsUsingArgument = New Dictionary(Of String, Dictionary(Of String, Instruction))
        Dim Items As String = "Message Input Output Flag Cell Timer Number Case CoordinateX CoordinateY"
        Dim II2 As Dictionary(Of String, Instruction)
        Dim I3 As Instruction
        Dim Go1 As String
        Dim I As Integer
        ' Split without a delimiter splits on spaces.
        Dim ItemsArray As String() = Split(Items)
        For I = 0 To ItemsArray.Length - 1
            Go1 = ItemsArray(I)
            For Each I3 In PUversion.Instructions.Values
                For Each a As Argument In I3.Arguments.Values

                    If Left(a.Name, Go1.Length) = Go1 Then
                        If InstructionsUsingArgument.ContainsKey(Go1) Then
                            II2 = InstructionsUsingArgument(Go1)
                        Else
                            II2 = New Dictionary(Of String, Instruction)
                            InstructionsUsingArgument.Add(Go1, II2)
                        End If
                        If Not II2.ContainsKey(I3.Mask) Then
                            II2.Add(I3.Mask, I3)
                        End If
                    End If
                Next
            Next
        Next
    End Sub

    Public Function GetParentRobot(xe As XmlElement) As TreeNode
        Dim R As TreeNode

        ' Robots have only two leves as Schema values, so either I'm a robot or my parent is
        Dim xRobot As XmlNode = xe.SelectSingleNode("ancestor-or-self::Robot")
        If xRobot Is Nothing Then xRobot = xe.SelectSingleNode("ancestor-or-self::Liftout")
        Dim XX As XmlElement = Nothing
        R = Nothing
        If xRobot IsNot Nothing Then
            If TypeOf xRobot Is XmlElement Then
                XX = CType(xRobot, XmlElement)
                If NodePerXML.ContainsKey(XX) Then
                    R = NodePerXML(XX)
                End If
            Else
            End If
        End If
        Return R
    End Function

    Public Function GetParentRobot(n As TreeNode) As TreeNode
        ' This function returns the parent Robot/Liftout TreeNode (used to read Saves)
        If n Is Nothing Then Return Nothing
        Dim X As XmlElement = CType(n.Tag, clsNodeInfo).XMLelement
        If X.Name = "Machine" Then Return Nothing
        If X.Name = "Project" Then Return Nothing
        While n IsNot Nothing
            X = CType(n.Tag, clsNodeInfo).XMLelement
            If X.Name = "Robot" Or X.Name = "Liftout" Then Exit While
            n = n.Parent
        End While
        Return n
    End Function

    Public Function AllInstructionsCallingRoutine(xe As XmlElement) As List(Of TreeNode)
        Dim L As New List(Of TreeNode)
        Dim sCall As String = xe.GetAttribute("A")
        ' Routine could have made calls of all types to others routines
        Dim xParent As XmlElement = xe.ParentNode.ParentNode.ParentNode
        Dim c As String = Right(sCall, 2)
        Select Case Left(sCall, 1)
            Case "<"
                sCall = "c" & c
            Case "="
                sCall = "P" & c
            Case "?"
                sCall = "S" & c
            Case Else
                Return L
        End Select
        Dim s As String
        Dim n As XmlElement
        For Each n In xParent.GetElementsByTagName("I")
            s = n.GetAttribute("A")
            If s Like sCall Or s Like "[HK]##" & sCall Then
                L.Add(NodePerXML(n))
            End If
        Next
        Return L
    End Function

    Public Function AllInstructionsUsingArgument(p As TreeNode, Items As String, Ix As Integer) As List(Of TreeNode)
        ' Returns the instructions of the node p, using the argument beginning by Items,
        ' and which value has index Ix
        MakeInstructionsUsingArgument()
        Dim R As New List(Of TreeNode)
        If Not InstructionsUsingArgument.ContainsKey(Items) Then Return R
        InstructionsUsing = InstructionsUsingArgument(Items)
        Dim xP As XmlElement = CType(p.Tag, clsNodeInfo).XMLelement
        Dim X As XmlElement
        Dim D2 As String = Format(Ix, "00")
        Dim Liker As String
        Dim a As String
        Dim I1 As Integer
        For Each X In xP.GetElementsByTagName("I")
            Dim II As Instruction
            For Each s As String In InstructionsUsing.Keys
                Liker = s
                ' A leading # * or ? in a mask would be a Like wildcard, so it is bracketed to
                ' match literally. Later "#" still match any digit.
                If InStr("#*?", Left(s, 1)) > 0 Then Liker = "[" & Left(s, 1) & "]" & Mid(s, 2)
                a = X.GetAttribute("A")
                If a Like Liker Then
                    II = InstructionsUsing(s)
                    I1 = 1
                    For Each aa As Argument In II.Arguments.Values
                        I1 = InStr(I1 + 1, s, aa.Mask)
                        ' Leaves only the argument loop. The node may still be added again through
                        ' another matching mask key.
                        If I1 = 0 Then Exit For
                        If InStr(aa.Name, Items) > 0 Then
                            If Mid(a, I1, aa.Mask.Length) = D2 Then
                                R.Add(NodePerXML(X))
                                Exit For
                            End If
                        End If
                        I1 += aa.Mask.Length
                    Next
                End If
            Next
        Next
        Return R
    End Function

    ''' <summary>
    ''' Searches from every root in pp. AllNodes matches any node text, while the default matches
    ''' only decoded instruction leaves. Results are keyed by FullPath, so a node reached from two
    ''' roots appears once.
    ''' </summary>
    Public Function AllInstructionsLike(pp As Dictionary(Of String, TreeNode), Liker As String,
                    Optional AllNodes As Boolean = False) As Dictionary(Of String, TreeNode)
        Dim d As New Dictionary(Of String, TreeNode)
        For Each n As TreeNode In pp.Values
            If AllNodes Then
                mSearchAllNodes(d, n, Liker)
            Else
                mAllInstructionsLike(d, n, Liker)
            End If
        Next
        Return d
    End Function

    Public Function IsRemovable(n As TreeNode) As Boolean
        Dim X As clsNodeInfo = CType(n.Tag, clsNodeInfo)
        Dim xd As XSDNode = GetXSDnode(n)
        Dim xe As XmlElement = X.XMLelement
        If xd Is Nothing Then Return True
        Dim b As Boolean = n.Parent IsNot Nothing
        Dim xp As XmlElement
        If b Then
            xp = CType(n.Parent.Tag, clsNodeInfo).XMLelement
            ' GetElementsByTagName counts descendants at every depth, not only direct children.
            b = xp.GetElementsByTagName(xd.Name).Count > xd.Min
            If xe.Name = "I" Then
                If n Is n.Parent.FirstNode OrElse n Is n.Parent.LastNode Then b = False
            End If
        End If
        Return b
    End Function

    Public Function IsAddable(d As XSDNode, Parent As TreeNode) As Boolean
        Dim xe As XmlElement = CType(Parent.Tag, clsNodeInfo).XMLelement
        ' Adding is allowed while the count of same-named descendants stays below the schema
        ' maximum.
        Return xe.GetElementsByTagName(d.Name).Count < d.Max
    End Function

    Public Function GetXSDnode(n As TreeNode) As XSDNode
        Dim k As clsNodeInfo = CType(n.Tag, clsNodeInfo)
        Return ReadElementSchema(k.XMLelement.SchemaInfo)
    End Function

    ''' <summary>
    ''' Returns Nothing when the code's key matches no instruction.
    ''' </summary>
    Public Function GetInstructionFromASCII(A As String) As Instruction
        Dim I As Instruction = Nothing
        Dim k As String = MakeKeyFromASCII(A)
        If PUversion.Instructions.ContainsKey(k) Then
            I = PUversion.Instructions(k)
        End If
        Return I
    End Function

    ''' <summary>
    ''' Returns the characters of ASCII that lie where argument a's mask sits in the instruction
    ''' mask. The search starts at position 2, and each following search starts after the previous
    ''' mask.
    ''' </summary>
    Public Function GetArgumentValueFromASCII(ASCII As String, i As Instruction, a As Argument) As String
        Dim m As String = i.Mask
        Dim c As Integer = 1
        For Each aa As Argument In i.Arguments.Values
            c = InStr(c + 1, m, aa.Mask)
            If c = 0 Then Exit For
            If aa Is a Then
                m = Mid(ASCII, c, aa.Mask.Length)
                Exit For
            End If
            c += aa.Mask.Length
        Next
        Return m
    End Function

    ''' <summary>
    ''' Only top-level children of xRobot that contain some D element are walked. The result lists
    ''' every element in them, the child included, that has D children directly, in depth-first
    ''' document order.
    ''' </summary>
    Public Function GetAllParentXmlElementsWithDescriptionChildren(xRobot As XmlElement) As List(Of XmlElement)
        ' Returns all XmlElements which have children being D elements
        Dim outp As New List(Of XmlElement)
        Dim xChild As XmlNode = xRobot.FirstChild
        While xChild IsNot Nothing
            If TypeOf xChild Is XmlElement Then
                If xChild.SelectNodes("descendant::D").Count > 0 Then
                    mGetAllParentXmlElementsWithDescriptionChildren(CType(xChild, XmlElement), outp)
                End If
            End If
            xChild = xChild.NextSibling
        End While
        Return outp
    End Function

    Private Sub mGetAllParentXmlElementsWithDescriptionChildren(xe As XmlElement, ByRef tt As List(Of XmlElement))
        If xe.SelectNodes("child::D").Count > 0 Then tt.Add(xe)
        Dim xx As XmlNode = xe.FirstChild
        While xx IsNot Nothing
            If TypeOf xx Is XmlElement Then
                mGetAllParentXmlElementsWithDescriptionChildren(CType(xx, XmlElement), tt)
            End If
            xx = xx.NextSibling
        End While
    End Sub

    Private Sub mAllInstructionsLike(dd As Dictionary(Of String, TreeNode), n As TreeNode, Liker As String)
        Dim X As clsNodeInfo = CType(n.Tag, clsNodeInfo)
        Dim s As String = ""
        If n.Nodes.Count = 0 Then
            Dim xe As XmlElement = X.XMLelement
            If xe.Name = "I" Then
                Dim d As String = xe.GetAttribute("A")
                s = LCase(DecodeEncodeInstruction(d, True, Nothing))
                If Left(s, 3) = "pwm" Then
                    ' Undoes the zero removal in DecodeEncodeInstruction: "pwm out 05 dutycycle
                    ' 50%" (24 characters) becomes "pwm out 05 dutycycle 050%".
                    If s.Length < 25 Then
                        s = Left(s, 21) & "0" & Mid(s, 22)
                    End If
                End If
                If s Like LCase(Liker) Then
                    If Not dd.ContainsKey(n.FullPath) Then dd.Add(n.FullPath, n)
                End If
            End If
        Else
            Dim nn As TreeNode = n.FirstNode
            While nn IsNot Nothing
                X = CType(n.Tag, clsNodeInfo)
                If X.XMLelement.Name = "D" Then
                    Exit While
                End If
                mAllInstructionsLike(dd, nn, Liker)
                nn = nn.NextNode
            End While
        End If
    End Sub
    ''' <summary>
    ''' Matches node captions with Like down the whole subtree.
    ''' </summary>
    Private Sub mSearchAllNodes(ByRef dd As Dictionary(Of String, TreeNode), n As TreeNode, Liker As String)
        Dim s As String = n.Text
        Try
            If s Like Liker Then
                ' A FullPath already present is not added again.
                If Not dd.ContainsKey(n.FullPath) Then dd.Add(n.FullPath, n)
            End If
            ' Like throws on a malformed pattern, such as an unclosed "[". The Catch then ends the
            ' search for this subtree silently.
            For Each Nd As TreeNode In n.Nodes
                mSearchAllNodes(dd, Nd, Liker)
            Next
        Catch ex As Exception
        End Try

    End Sub

End Module
