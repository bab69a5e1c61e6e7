' Builds an HTML consistency report for every Robot and Liftout element in gDoc, writes it to a
' file and opens it with the shell. For each element, ListProgramCheckForRobot runs a fixed
' sequence of checks. Each check returns a dictionary that maps a category name to a
' space-separated list of numbers, compacted by CompactEnumeration. The checks share module state.
' FoundDescriptions is reset per element, filled by GetMissingDescriptions and read by
' GetUnusedDescriptions. AnsweredCalls is filled by GetUnansweredCalls and read by
' GetUnusedRoutines, so both pairs must keep their order.
Imports System.Text
Imports System.Xml
Module basCheckProgram
    ''' <summary>
    ''' Report HTML for all elements of one run; ListProgramCheck replaces it at the start and
    ''' writes it out at the end.
    ''' </summary>
    Dim sb As New StringBuilder
    ''' <summary>
    ''' Per routine type (Sub, Prc, SbR, SbX), the numbers of calls whose target R element exists,
    ''' stored as a space-separated string.
    ''' </summary>
    Dim AnsweredCalls As New Dictionary(Of String, String)
    ''' <summary>
    ''' Per description container name, the numbers that instructions reference and that have a
    ''' matching D entry.
    ''' </summary>
    Dim FoundDescriptions As New Dictionary(Of String, String)
    ''' <summary>
    ''' Entry point: assembles the whole report and shows it, restoring the default cursor when
    ''' done.
    ''' </summary>
    Sub ListProgramCheck()
        sb = New StringBuilder
        Cursor.Current = Cursors.WaitCursor
        sb.AppendLine(Starter("Check The Program"))
        sb.AppendLine("<h1>" & gTR("Check The Program") & "</h1>")
        sb.AppendLine(CurrentPath)

        Dim lNode As XmlNode, lElement As XmlElement
        ' All Robot sections are listed before any Liftout section, each in document order.
        For Each sSection As String In Split("Robot Liftout", " ")
            For Each lNode In gDoc.GetElementsByTagName(sSection)
                lElement = lNode
                ' The checks take the tree node and reach the XML again through its Tag, so every
                ' element needs a mapped node.
                ListProgramCheckForRobot(NodePerXML(lElement), lElement)
            Next
        Next
        sb.AppendLine("</body></html>")

        ' The report is written beside the current path, with " Check.html" appended to that path.
        Dim sPath As String = CurrentPath() & " Check.html"
        If Meridian Then
            sPath = gAppPath & "\Temp Meridian\Check.html"
        End If
        ' Write failures are shown in a message box; a failure to open the file in a viewer is
        ' ignored by the empty inner Catch.
        Try
            ' ForWriting with create set to True creates the file if needed and replaces earlier
            ' contents.
            Dim ts As Scripting.TextStream = fso.OpenTextFile(sPath, Scripting.IOMode.ForWriting, True)
            Try
                ts.Write(sb.ToString)
            Finally
                ts.Close()
            End Try
            Try
                Process.Start(sPath)
            Catch ex As Exception

            End Try
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Appends one element's section: a heading, then one block per check that found something. The
    ''' order of the calls below is required because of the shared dictionaries.
    ''' </summary>
    Private Sub ListProgramCheckForRobot(ByVal Robot As TreeNode, ByVal rx As XmlElement)
        sb.AppendLine("<h2>" & Robot.Text & "</h2>")
        Dim items As Dictionary(Of String, String)
        Dim Question As String, CloseQuestion As String, Space As String
        Dim sbItem As New StringBuilder

        Space = "&nbsp;&nbsp;&nbsp;&nbsp;"
        Question = "<span style='font-size:x-large'>"
        CloseQuestion = "</span>"

        ' Reset per element, so numbers found in one robot cannot hide unused descriptions in
        ' another.
        FoundDescriptions = New Dictionary(Of String, String)
        ' Seeds the keys: the four fixed names plus every element child of Descriptions. A child
        ' with one of the fixed names would make Add raise an exception for the duplicate key.
        Dim ThereOughtToBe As String = "Messages PrcNames CoordinatesX CoordinatesY"
        Dim n As XmlNode = rx.SelectSingleNode("Descriptions")
        For Each d As XmlNode In n.ChildNodes
            If d.NodeType = Xml.XmlNodeType.Element Then
                ThereOughtToBe &= " " & d.Name
            End If
        Next
        Dim e As String
        For Each e In Split(ThereOughtToBe, " ")
            FoundDescriptions.Add(e, "")
        Next

        ' Must run before GetUnusedDescriptions, because this call fills FoundDescriptions.
        items = GetMissingDescriptions(Robot)
        For Each j As String In items.Keys
            ' Only non-empty categories get a line, and the block heading appears only if at least
            ' one line was written.
            If items(j).Length > 0 Then
                sbItem.AppendLine(Space & gTR(j) & ": " & items(j) & "<br />")
            End If
        Next
        If sbItem.ToString.Length > 0 Then
            sb.AppendLine(Question & gTR("Missing Descriptions") & CloseQuestion & "<br />")
            sb.AppendLine(sbItem.ToString)
        End If

        items = GetUnusedDescriptions(Robot)
        sbItem = New StringBuilder
        For Each j As String In items.Keys
            If items(j).Length > 0 Then
                sbItem.AppendLine(Space & gTR(j) & ": " & items(j) & "<br />")
            End If
        Next
        If sbItem.ToString.Length > 0 Then
            sb.AppendLine(Question & gTR("Unused Descriptions") & CloseQuestion & "<br />")
            sb.AppendLine(sbItem.ToString)
        End If

        ' Cleared right before GetUnansweredCalls fills it; GetUnusedRoutines further down depends
        ' on the result.
        AnsweredCalls = New Dictionary(Of String, String)
        items = GetUnansweredCalls(Robot)
        sbItem = New StringBuilder
        For Each j As String In items.Keys
            If items(j).Length > 0 Then
                sbItem.AppendLine(Space & gTR(j) & ": " & items(j) & "<br />")
            End If
        Next
        If sbItem.ToString.Length > 0 Then
            sb.AppendLine(Question & gTR("Unanswered Calls") & CloseQuestion & "<br />")
            sb.AppendLine(sbItem.ToString)
        End If


        items = GetUnusedRoutines(Robot)
        sbItem = New StringBuilder
        For Each j As String In items.Keys
            If items(j).Length > 0 Then
                sbItem.AppendLine(Space & gTR(j) & ": " & items(j) & "<br />")
            End If
        Next
        If sbItem.ToString.Length > 0 Then
            sb.AppendLine(Question & gTR("Unused Routines") & CloseQuestion & "<br />")
            sb.AppendLine(sbItem.ToString)
        End If

        ' This check runs only for Robot elements. Its keys X and Y are printed without
        ' translation.
        If rx.Name = "Robot" Then
            items = CoordinatesNotFoundInPrg66(Robot)
            sbItem = New StringBuilder
            For Each j As String In items.Keys
                If items(j).Length > 0 Then
                    sbItem.AppendLine(Space & j & ": " & items(j) & "<br />")
                End If
            Next
            If sbItem.ToString.Length > 0 Then
                sb.AppendLine(Question & gTR("Coordinates Not in Prg66") & CloseQuestion & "<br />")
                sb.AppendLine(sbItem.ToString)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a new dictionary with the same keys. Each value is trimmed to drop the leading space
    ''' that the collectors add, then passed through CompactEnumerationString.
    ''' </summary>
    Private Function CompactEnumeration(ByVal dd As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim AllX As New Dictionary(Of String, String)
        For Each sKey As String In dd.Keys
            AllX.Add(sKey, CompactEnumerationString(dd(sKey).Trim))
        Next
        Return AllX
    End Function


    ''' <summary>
    ''' Collects the coordinate numbers used by X… and Y… instructions that have no identical
    ''' instruction in the container of the '#66' instruction. If there is no such container, it
    ''' lists every nonzero number and adds a translated note.
    ''' </summary>
    Private Function CoordinatesNotFoundInPrg66(ByVal Robot As TreeNode) As Dictionary(Of String, String)
        Dim SpelledOut As String
        Dim ItemsX As New Dictionary(Of String, String)
        ItemsX.Add("X", "")
        ItemsX.Add("Y", "")

        Dim sXY As String, Lokal As String, Loc66 As String
        Dim n As XmlElement
        n = XMLPerNode(Robot)
        Dim l66 As XmlNode, Ln66 As XmlElement
        l66 = n.SelectSingleNode("descendant::I[@A='#66']")
        Ln66 = Nothing
        If Not l66 Is Nothing Then
            Ln66 = l66.ParentNode
        End If

        For Each sXY In Split("X Y", " ")
            For Each l As XmlNode In n.SelectNodes("descendant::I")
                Lokal = CType(l, Xml.XmlElement).GetAttribute("A")
                ' Example: A = "X05…" gives the key X and the number "05". A number of "00" is
                ' never reported.
                If sXY = Left(Lokal, 1) Then
                    Loc66 = Mid(Lokal, 2, 2)
                    If Loc66 <> "00" Then 'Here we should stop...
                        If Ln66 Is Nothing Then
                            If InStr(ItemsX(sXY), Loc66) = 0 Then
                                ItemsX(sXY) &= " " & Loc66
                            End If
                        Else
                            ' The whole A string must match a direct child of the container, so an
                            ' entry with the same number but different trailing characters does
                            ' not count as found.
                            l66 = Ln66.SelectSingleNode("child::I[@A='" & Lokal & "']")
                            If l66 Is Nothing Then
                                If InStr(ItemsX(sXY), Loc66) = 0 Then
                                    ItemsX(sXY) &= " " & Loc66
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next
        ItemsX = CompactEnumeration(ItemsX)
        ' With no container, the note follows the list in parentheses if the list is non-empty;
        ' otherwise the note alone becomes the value.
        If Ln66 Is Nothing Then
            SpelledOut = gTR("Prg 66 not found")
            If ItemsX("X").Length > 0 Then
                Loc66 = " (" & SpelledOut & ")"
            Else
                Loc66 = SpelledOut
            End If
            ItemsX("X") &= Loc66
            If ItemsX("Y").Length > 0 Then
                Loc66 = " (" & SpelledOut & ")"
            Else
                Loc66 = SpelledOut
            End If
            ItemsX("Y") &= Loc66
        End If

        Return ItemsX
    End Function

#Region ""
    ''' <summary>
    ''' Lists the R entries in the three routine containers whose X number never appeared among the
    ''' answered calls of that routine type. It relies on GetUnansweredCalls having run first.
    ''' </summary>
    Private Function GetUnusedRoutines(ByVal Robot As TreeNode) As Dictionary(Of String, String)
        Dim ItemsX As New Dictionary(Of String, String)
        Dim Code As String, n As XmlElement, LastPart As String
        n = CType(Robot.Tag, clsNodeInfo).XMLelement
        Dim Sub3 As String, nn As XmlElement
        Dim R As XmlNode
        For Each Sub2 As String In Split("Subroutines Procedures Reserved_Subroutines", " ")
            ' Maps the container name, with the underscore turned into a space, to the
            ' three-letter type. "Sbr" becomes "SbR" to match the keys stored by
            ' GetUnansweredCalls.
            Sub3 = RoutinesContainerToThreeLetterName(Replace(Sub2, "_", " "))
            If Sub3 = "Sbr" Then Sub3 = "SbR"
            ' Only the first descendant container with this name is examined.
            R = n.SelectSingleNode("descendant::" & Sub2)
            If Not R Is Nothing Then
                nn = CType(R, Xml.XmlElement)
                If Not nn Is Nothing Then
                    For Each l As XmlElement In nn.GetElementsByTagName("R")
                        LastPart = l.GetAttribute("X")
                        ' An absent key is added as empty, so that routine type has no answered
                        ' calls and all its routines are reported.
                        If Not AnsweredCalls.ContainsKey(Sub3) Then AnsweredCalls.Add(Sub3, "")
                        If InStr(AnsweredCalls(Sub3), LastPart) = 0 Then

                            If Not ItemsX.ContainsKey(Sub3) Then ItemsX.Add(Sub3, "")
                            If InStr(ItemsX(Sub3), LastPart) = 0 Then
                                ItemsX(Sub3) &= " " & LastPart
                            End If
                        End If
                    Next
                End If
            End If
        Next

        Return CompactEnumeration(ItemsX)
    End Function
#End Region

#Region ""
    ''' <summary>
    ''' Finds call instructions whose target routine has no R entry, and records the ones that do
    ''' have an entry in AnsweredCalls. A Liftout always returns an empty result.
    ''' </summary>
    Private Function GetUnansweredCalls(ByVal Robot As TreeNode) As Dictionary(Of String, String)
        Dim ItemsX As New Dictionary(Of String, String)
        Dim Code As String, n As XmlElement, LastPart As String, j As Instruction, b As Argument
        Dim Sub3 As String, Exec As Boolean
        n = CType(Robot.Tag, clsNodeInfo).XMLelement
        If n.Name = "Liftout" Then Return ItemsX
        Dim Arg As Integer, nn As XmlNode
        For Each l As XmlElement In n.GetElementsByTagName("I")
            Code = l.GetAttribute("A")
            j = GetInstructionFromASCII(Code)
            If Left(j.Display, 4) = "Exec" Then
                Exec = True
            ElseIf Left(j.Display, 4) = "Call" OrElse Mid(j.Display, 6, 4) = "Call" Then
                Arg = 5
                If Left(j.Display, 4) = "Call" Then Arg = 2
                LastPart = Mid(Code, Arg, 2)
                If IsNumeric(LastPart) Then
                    Sub3 = ""
                    ' The first argument named Sub, Prc, Sbr or Sbx sets the routine type. If
                    ' there is none, Sub3 stays empty, and the lookup below searches for T=''.
                    For Each b In j.Arguments.Values
                        Select Case b.Name
                            Case "Sub", "Prc", "Sbr", "Sbx"
                                Sub3 = b.Name
                                If b.Name = "Sbr" Then Sub3 = "SbR"
                                If b.Name = "Sbx" Then Sub3 = "SbX"
                        End Select
                        If Sub3.Length = 3 Then Exit For
                    Next
                    ' A call counts as answered only if some descendant R has both the same X
                    ' number and the same type T.
                    nn = n.SelectSingleNode("descendant::R[@X='" & LastPart & "' and @T='" & Sub3 & "']")
                    If nn Is Nothing Then
                        If Not ItemsX.ContainsKey(Sub3) Then ItemsX.Add(Sub3, "")
                        If InStr(ItemsX(Sub3), LastPart) = 0 Then
                            ItemsX(Sub3) &= " " & LastPart
                        End If
                    Else
                        If Not AnsweredCalls.ContainsKey(Sub3) Then AnsweredCalls.Add(Sub3, "")
                        If InStr(AnsweredCalls(Sub3), LastPart) = 0 Then
                            AnsweredCalls(Sub3) &= " " & LastPart
                        End If
                    End If
                End If
            End If
        Next

        Return CompactEnumeration(ItemsX)
    End Function
#End Region

    ''' <summary>
    ''' For each container named in FoundDescriptions, except "Numbers", lists the D entries whose X
    ''' number no instruction referenced. The lookup finds the first descendant element with that
    ''' name.
    ''' </summary>
    Private Function GetUnusedDescriptions(ByVal Robot As TreeNode) As Dictionary(Of String, String)
        Dim Desc As String, n As XmlElement, LastPart As String, j As Instruction
        Dim ItemsX As New Dictionary(Of String, String)
        n = CType(Robot.Tag, clsNodeInfo).XMLelement
        Dim ThereOughtToBeDescriptions As String = "Messages PrcNames CoordinatesX CoordinatesY"
        Dim s As XmlNode = n.SelectSingleNode("Descriptions")
        For Each q As XmlNode In s.ChildNodes
            If q.NodeType = Xml.XmlNodeType.Element Then
                ThereOughtToBeDescriptions &= " " & q.Name
            End If
        Next
        Dim sNode As XmlElement
        For Each Desc In FoundDescriptions.Keys
            If Desc <> "Numbers" Then
                s = n.SelectSingleNode("descendant::" & Desc)
                If Not s Is Nothing Then
                    sNode = CType(s, Xml.XmlElement)
                    For Each l As XmlElement In sNode.GetElementsByTagName("D")
                        LastPart = l.GetAttribute("X")
                        ' The literal "Reserved" is compared case-sensitively, and its translation
                        ' case-insensitively.
                        If l.GetAttribute("D") = "Reserved" Or LCase(l.GetAttribute("D")) = LCase(gTR("Reserved")) Then
                            'Trouble maken we niet.
                        Else
                            If FoundDescriptions.ContainsKey(Desc) Then
                                ' A number counts as used when it appears inside the container's
                                ' found list.
                                If InStr(FoundDescriptions(Desc), LastPart) = 0 Then
                                    If Not ItemsX.ContainsKey(Desc) Then ItemsX.Add(Desc, "")
                                    If InStr(ItemsX(Desc), LastPart) = 0 Then
                                        ItemsX(Desc) &= " " & LastPart
                                    End If
                                End If
                            ElseIf Not gExec Then
                                Stop
                            End If
                        End If
                    Next
                End If
            End If
        Next
        Return CompactEnumeration(ItemsX)
    End Function

    ''' <summary>
    ''' Reports referenced numbers that lack a D entry in the container named by the argument
    ''' heading, and records the present ones in FoundDescriptions. Categories start with one empty
    ''' entry per parent element that has description children.
    ''' </summary>
    Private Function GetMissingDescriptions(ByVal Robot As TreeNode) As Dictionary(Of String, String)
        Dim ItemsX As New Dictionary(Of String, String)

        ' Seeding fixes the category order of the report; empty entries are skipped when printing.
        For Each f As XmlElement In GetAllParentXmlElementsWithDescriptionChildren(CType(Robot.Tag, clsNodeInfo).XMLelement)
            ItemsX.Add(f.Name, "")
        Next


        Dim n As XmlElement, XX As String, j As Instruction, b As Argument
        Dim Arg1 As String, DescriptionX As String, nn As XmlNode, Heading As String
        n = CType(Robot.Tag, clsNodeInfo).XMLelement
        For Each l As XmlElement In n.GetElementsByTagName("I")
            XX = l.GetAttribute("A")
            j = GetInstructionFromASCII(XX)
            ' For these instruction codes, A after its first character is a range "aa-bb", and
            ' each number in it is checked unless A ends in "00-00". Example: "~07-03" is split
            ' into 07 and 03, swapped to 3 to 7, and checks "03" through "07".
            If InStr("~l@L", j.Code) > 0 AndAlso Right(XX, 5) <> "00-00" Then
                Heading = j.Arguments(0).Heading
                Dim aa As String()
                aa = Split(Mid(XX, 2), "-")
                ' CByte raises an exception for text that is not a number in the range 0-255.
                Dim Arg2 As Byte = CByte(aa(0)), Arg3 As Byte = CByte(aa(1))
                If Arg3 < Arg2 Then
                    Arg2 = CByte(aa(1))
                    Arg3 = CByte(aa(0))
                End If
                For CountX As Byte = Arg2 To Arg3
                    Arg1 = CountX.ToString("00")
                    ' Matches a D child with exactly this two-digit X under any descendant element
                    ' named by the heading.
                    DescriptionX = "descendant::" & Heading & "/D[@X='" & Arg1 & "']"
                    nn = n.SelectSingleNode(DescriptionX)
                    If nn Is Nothing Then 'Nog steeds None.
                        If Not ItemsX.ContainsKey(Heading) Then ItemsX.Add(Heading, "")
                        If InStr(ItemsX(Heading), Arg1) = 0 Then
                            ItemsX(Heading) &= " " & Arg1
                        End If
                    Else
                        If Not FoundDescriptions.ContainsKey(Heading) Then FoundDescriptions.Add(Heading, "")
                        If InStr(FoundDescriptions(Heading), Arg1) = 0 Then
                            FoundDescriptions(Heading) &= " " & Arg1
                        End If
                    End If
                Next
            Else
                ' Other instructions check each argument that has a heading and is not named
                ' "Number". Only numeric values above zero are looked up, and the value is used
                ' exactly as returned, so it must equal the D entry's X text.
                For Each b In j.Arguments.Values
                    If b.Name <> "Number" Then
                        Arg1 = b.Heading
                        If Arg1.Length > 0 Then
                            Arg1 = GetArgumentValueFromASCII(XX, j, b)
                            If IsNumeric(Arg1) Then
                                If CInt(Arg1) > 0 Then
                                    DescriptionX = "descendant::" & b.Heading & "/D[@X='" & Arg1 & "']"
                                    nn = n.SelectSingleNode(DescriptionX)
                                    If nn Is Nothing Then
                                        If Not ItemsX.ContainsKey(b.Heading) Then ItemsX.Add(b.Heading, "")
                                        If InStr(ItemsX(b.Heading), Arg1) = 0 Then
                                            ItemsX(b.Heading) &= " " & Arg1
                                        End If
                                    Else
                                        If Not FoundDescriptions.ContainsKey(b.Heading) Then FoundDescriptions.Add(b.Heading, "")
                                        If InStr(FoundDescriptions(b.Heading), Arg1) = 0 Then
                                            FoundDescriptions(b.Heading) &= " " & Arg1
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            For Each r As XmlNode In n.SelectNodes("Procedures/R")
                If TypeOf (r) Is XmlElement Then
                    XX = CType(r, XmlElement).GetAttribute("X")
                    ' Looks only at a direct PrcNames child, unlike the descendant lookups above.
                    nn = n.SelectSingleNode("PrcNames/D[@X='" & XX & "']")
                    If nn Is Nothing Then
                        If Not ItemsX.ContainsKey("PrcNames") Then ItemsX.Add("PrcNames", "")
                        If InStr(ItemsX("PrcNames"), XX) = 0 Then
                            ItemsX("PrcNames") &= " " & XX
                        End If
                    Else
                        If Not FoundDescriptions.ContainsKey("PrcNames") Then FoundDescriptions.Add("PrcNames", "")
                        If InStr(FoundDescriptions("PrcNames"), XX) = 0 Then
                            FoundDescriptions("PrcNames") &= " " & XX
                        End If
                    End If
                End If
            Next
        Next


        Return CompactEnumeration(ItemsX)
    End Function
End Module
