' Reads a cumulative XML description of programming-unit versions, turns it into a Version object,
' and renders that object as a plain-text report or as an HTML reference page. Each Version node
' in the file lists only what changes. ReadPUVersion walks the nodes in document order, applying
' obsolete and new configurations, arguments and instructions to one growing Version until it
' reaches the node whose Ver equals the requested version, so the file must list versions oldest
' first. Arguments are read before instructions because instructions look their arguments up by
' name. Each ReadPUVersion call rebuilds the shared MaskToDisplay and DisplayToMask dictionaries
' and then checks placeholder counts, warning through a message box. Reading a version or listing
' the available ones reloads the file through TryToLoad each time; a failed load shows the error
' and yields Nothing, False or an empty string.
Option Strict On
Option Explicit On

Imports System.Text
Imports System.Xml

Module XMLPUVersions
    ''' <summary>
    ''' Maps an instruction's mask to its display text. ReadPUVersion replaces it with a new
    ''' dictionary on every call, so code elsewhere should read this field afresh rather than keep
    ''' an old reference. It is filled with Add, which throws on a duplicate key, so masks must be
    ''' unique within the assembled version.
    ''' </summary>
    Public MaskToDisplay As New Dictionary(Of String, String)
    ''' <summary>
    ''' Reverse lookup from display text to mask, rebuilt together with MaskToDisplay. Because it is
    ''' filled with Add, two instructions with the same display text make ReadPUVersion throw.
    ''' </summary>
    Public DisplayToMask As New Dictionary(Of String, String)
    ''' <summary>
    ''' Only used as the caption of the load-error message box in TryToLoad.
    ''' </summary>
    Dim PUVersionsFile As String = ""

#Region "Public Methods"
    '=======================================================================

    Friend Function isVersionValid(ByVal Ver As String) As Boolean
        'Will test whether or not a version number follows the rules
        'Rules: ## 2 digits where the value: Ver >= 00.01 and Ver <= 99.99

        If (Ver Like "##.##") Then
            'check in the XML file
            Dim AvailableVersions As Dictionary(Of Integer, String) = GetAvailablePUVersions()
            ' A failed load has already shown its own message in TryToLoad, so returning here adds
            ' no second box.
            If AvailableVersions Is Nothing Then Return False
            ' In a VB Like pattern each # matches exactly one digit, so "3.1" or "03.1a" already
            ' failed above. A well-formed value must also equal a Ver attribute in the file
            ' exactly: "03.10" passes the shape test but is rejected if the file lists only
            ' "03.01" and "04.00".
            For Each InstructionVersion In AvailableVersions.Values
                If InstructionVersion = Ver Then Return True
            Next
            ' Falling out of the loop means no match. The function then ends without a Return and
            ' yields the Boolean default False, as it also does after the format message below.
            MsgBox("Not a valid version: " & Ver & vbCrLf &
                    "Check menu " & "Versionss" & " for available versions",
                    MsgBoxStyle.Exclamation)
        Else
            MsgBox("Not a valid version: " & Ver & vbCrLf &
                    "Should be like: ##.##",
                    MsgBoxStyle.Exclamation)
        End If

    End Function

    ''' <summary>
    ''' Mask is declared ByRef but is only read, so the caller's string is never changed. The first
    ''' character survives untouched even if it is a digit or a special character; only the rest is
    ''' reduced. Example: "P##,##" and "P0##" both reduce to "P", so different masks can yield the
    ''' same key.
    ''' </summary>
    Friend Function MakeKey(ByRef Mask As String, Optional ByVal Instruction As Boolean = False) As String
        ' Builds the key of an instruction from its mask:
        ' the first character is kept, special characters, zeros and the negative sign are removed

        Dim FirstChar As String = ""
        Dim rest As String = ""
        FirstChar = Left(Mask, 1)
        rest = Mid(Mask, 2)

        ' Callers in this module use the default False, so digits other than zero stay in the key.
        ' Example: "X12#" becomes "X" with True but "X12" with False.
        If Instruction Then
            ' removes all numbers (0...9) (MUST be done before removing other special chars!)
            For i As Integer = 1 To rest.Length
                If IsNumeric(Mid(rest, i, 1)) Then
                    ' The Mid statement overwrites one character in place, so rest keeps its
                    ' length and the loop bound stays valid while each digit turns into # for
                    ' removal below.
                    Mid(rest, i, 1) = "#"
                End If
            Next i
        End If

        ' remove any special characters
        rest = Replace(rest, "#", "")
        ' Apostrophes, double quotes and commas are stripped before the c00 test, so "Ac,00" is
        ' tested as "c00" and keeps its zeros, giving "Ac00".
        rest = Replace(rest, "'", "")
        rest = Replace(rest, Chr(34), "")
        rest = Replace(rest, ",", "")

        ' The test looks only at the last three characters after stripping. Because the minus sign
        ' is removed afterwards, "Xc00-" ends in "00-", loses its zeros and becomes "Xc".
        If Right(rest, 3) <> "c00" Then
            'Key for all instructions, except if it ends with c00, always remove zero's 
            rest = Replace(rest, "0", "")
        End If

        ' remove the negative sign
        rest = Replace(rest, "-", "")

        MakeKey = FirstChar & rest

    End Function

    ''' <summary>
    ''' Returns the Ver attribute of each Version node, keyed 0, 1, 2 in document order, or Nothing
    ''' when the file cannot be loaded. An empty dictionary means the file loaded but lists no
    ''' versions.
    ''' </summary>
    Friend Function GetAvailablePUVersions() As Dictionary(Of Integer, String)

        Dim Doc As XmlDocument
        Dim VerNode As XmlNode
        Dim PUVersions As New Dictionary(Of Integer, String)

        Doc = TryToLoad()
        If Doc Is Nothing Then Return Nothing

        For Each VerNode In Doc.SelectNodes("/*/Version")
            PUVersions.Add(PUVersions.Count, VerNode.Attributes("Ver").Value)
        Next

        Return PUVersions

    End Function

    ''' <summary>
    ''' Builds the requested version by replaying Version nodes from the top of the file. Only the
    ''' first five characters of Ver are compared, so "03.10b" selects node "03.10". If no node
    ''' matches, every node is applied, and Ver, Year and Month keep whatever defaults a new Version
    ''' has.
    ''' </summary>
    Friend Function ReadPUVersion(ByVal Ver As String) As Version

        Dim Ins As Instruction
        Dim VerNode As XmlNode
        Dim Att As XmlAttribute
        Dim RootNode As XmlNode
        Dim PUVersions As XmlNodeList
        Dim PUVersion As New Version
        Dim PU As XmlNode
        Dim Doc As XmlDocument

        Doc = TryToLoad()
        If Doc Is Nothing Then Return Nothing

        ' First find the root node (to find all subsequent versions)
        RootNode = Doc.SelectSingleNode("/*")
        PUVersions = Doc.SelectNodes("/*/Version")

        ' Each node's changes are applied before its Ver is compared. The matching version
        ' therefore includes its own changes, and Exit For keeps out everything from later nodes.
        For Each PU In PUVersions
            ' Order matters: ReadPUInstructions resolves each argument name through v.Arguments,
            ' so an argument must already be present when an instruction of the same node refers
            ' to it.
            ReadPUConfigurations(PUVersion, PU)
            ReadPUArguments(PUVersion, PU)
            ReadPUInstructions(PUVersion, PU)
            If Left(Ver, 5) = PU.Attributes("Ver").Value Then
                ' The current PU is the one requested. Use attributes from this PU
                For Each Att In PU.Attributes
                    ' Ver, Year and Month come only from the matching node; attributes of earlier
                    ' nodes are never copied. CInt throws if Year or Month is not numeric.
                    If Att.Name = "Ver" Then PUVersion.Ver = Att.Value
                    If Att.Name = "Year" Then PUVersion.Year = CInt(Att.Value)
                    If Att.Name = "Month" Then PUVersion.Month = CInt(Att.Value)
                Next Att
                Exit For
            End If
        Next

        ' Build the Display to Mask and revers dictionary
        MaskToDisplay = New Dictionary(Of String, String)
        ' Rebuilt from scratch after all nodes are applied, so instructions removed as obsolete
        ' never remain in the maps.
        DisplayToMask = New Dictionary(Of String, String)
        For Each Ins In PUVersion.Instructions.Values
            MaskToDisplay.Add(Ins.Mask, Ins.Display)
            DisplayToMask.Add(Ins.Display, Ins.Mask)
        Next

        ' Only warns; the version is returned whether or not the check passes.
        CheckInstructionArguments(PUVersion)

        Return PUVersion

    End Function

    ''' <summary>
    ''' Produces a plain-text report of a version already built by ReadPUVersion, in sections for
    ''' configurations, arguments, instructions, grouping and quick help.
    ''' </summary>
    Friend Function ListVersionContents(ByVal v As Version) As String

        Dim MonthNames, TempYear As String
        Dim FormatType As String = ""
        Dim FormatType_Char As String = ""
        Dim ArgText As String = ""
        Dim Instr As Instruction
        Dim Conf As Configuration
        Dim Param As Argument
        Dim Group, InstructionGroupname As String
        Dim Quickhelp As Instruction

        Dim strbOutput As New Text.StringBuilder

        TempYear = ""
        MonthNames = "jan feb mar apr may jun jul aug sep oct nov dec"
        ' The nine zeros act as a pool of format digits. Taking as many zeros as Max has digits
        ' zero-pads Min to Max's width: Min 1 and Max 255 give the format "000" and print
        ' "001-255".
        FormatType = "000000000"
        If v.Year > 0 Then TempYear = v.Year.ToString Else TempYear = ""
        ' Month is a 1-based index into twelve abbreviations, so it must be 1 to 12 when positive;
        ' Month 3 appends " mar". With neither Year nor Month set, no parenthesised suffix is
        ' added.
        If v.Month > 0 Then TempYear &= " " & Split(MonthNames, " ")(v.Month - 1)
        If TempYear.Length > 0 Then TempYear = " (" & TempYear & ")"

        strbOutput.Append("Dralalia " & TRI("Programming Unit") & " " & TRI("Version") & " " & v.Ver & TempYear)

        strbOutput.Append(vbCrLf & vbCrLf & TRI("Configurations"))
        For Each Conf In v.Configurations.Values
            FormatType_Char = Mid(FormatType, 1, Conf.Max.ToString.Length)
            strbOutput.Append(vbCrLf & Conf.Mask & " " & Conf.Name & " " & Conf.Min.ToString(FormatType_Char) &
                "-" & Conf.Max.ToString(FormatType_Char))
        Next

        strbOutput.Append(vbCrLf & vbCrLf & TRI("Arguments"))
        For Each Param In v.Arguments.Values
            FormatType_Char = Mid(FormatType, 1, Param.Max.ToString.Length)
            strbOutput.Append(vbCrLf & Param.Name & " " & Param.Min.ToString(FormatType_Char) &
                "-" & Param.Max.ToString(FormatType_Char))
        Next

        strbOutput.Append(vbCrLf & vbCrLf & TRI("Instructions"))
        For Each Instr In v.Instructions.Values
            strbOutput.Append(vbCrLf & Instr.Mask & " " & Instr.Display & " " & Instr.Key & vbCrLf & Instr.Description)
            For Each Param In Instr.Arguments.Values
                FormatType_Char = Mid(FormatType, 1, Param.Max.ToString.Length)
                strbOutput.Append(vbCrLf & vbTab & Param.Name & " " & Param.Min.ToString(FormatType_Char) &
                    "-" & Param.Max.ToString(FormatType_Char))
            Next
        Next

        strbOutput.Append(vbCrLf & vbCrLf & TRI("Grouping"))
        ' Nested scan: for every known group name, all instructions and all their groups are
        ' checked, so an instruction listed under several groups appears under each of them.
        For Each InstructionGroupname In v.Groups.Values
            strbOutput.Append(vbCrLf & InstructionGroupname)
            For Each Instr In v.Instructions.Values
                For Each Group In Instr.Groups.Values
                    ' The mask "§" marks the empty instruction, which is shown by a fixed label
                    ' instead of its display text.
                    If Instr.Mask = "§" Then ' Empty Instruction
                        ArgText = TRI("Empty Instruction")
                    Else
                        ArgText = Instr.Display
                    End If
                    If Group = InstructionGroupname Then
                        strbOutput.Append(vbCrLf & vbTab & ArgText)
                    End If
                Next
            Next
        Next

        strbOutput.Append(vbCrLf & vbCrLf & TRI("Quick Help"))
        ' Every instruction gets a quick-help entry, even one whose Help is empty. Help pieces are
        ' separated by vbCr characters, as assembled in ReadPUInstructions.
        For Each Quickhelp In v.Instructions.Values
            strbOutput.Append(vbCrLf & Quickhelp.Display & vbCrLf &
                Quickhelp.Help &
                vbCrLf & "-----------------------------------------------------------------------------")
        Next

        Return strbOutput.ToString

    End Function

    ''' <summary>
    ''' Builds a complete XHTML page for one version. L contributes only its first three letters,
    ''' upper-cased, to the title. Returns an empty string when the version cannot be built.
    ''' </summary>
    Friend Function HTMLByVersionAndLanguage(
 ByVal ver As String, ByVal L As String) As String

        Dim Times As Integer
        Dim FormatType As String = ""
        Dim FormatType_Char As String = ""
        Dim ArgText, DisplayNameLink, HelpLink As String
        Dim GroupOfInstructions As Collection
        Dim Instr As Instruction
        Dim Conf As Configuration
        Dim Param As Argument
        Dim Group, InstructionGroupname As String
        Dim Title As String
        Dim Year As String
        Dim Text As String
        Dim TextBreak As String
        Dim Subtitle As String
        Dim ObjForConversion As Object
        Dim QuickHelpIDs As String

        ' make a object of type StringBuilder
        Dim strbOutput As New StringBuilder

        TextBreak = "<br/>"
        ' Title is only a CRLF placed before each appended fragment to keep the generated HTML
        ' source readable.
        Title = vbCrLf

        Dim AllGroupedInstructions As New Dictionary(Of String, Collection)
        Dim PUVer As Version = ReadPUVersion(ver)
        If PUVer Is Nothing Then Return ""
        ' Instructions with identical, non-empty Help text are collected under that text, so they
        ' later share a single quick-help paragraph. Instructions without help are left out of
        ' that section.
        For Each Instr In PUVer.Instructions.Values
            If Instr.Help.Length > 0 Then
                If Not AllGroupedInstructions.ContainsKey(Instr.Help) Then
                    AllGroupedInstructions.Add(Instr.Help, New Collection)
                End If
                AllGroupedInstructions.Item(Instr.Help).Add(Instr)
            End If
        Next

        ' This will be the header of HTML
        strbOutput.Append(
            "<!DOCTYPE html PUBLIC '-//W3C//DTD XHTML 1.0 Transitional//EN' 'http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd'>")
        strbOutput.Append(Title & "<html xmlns='http://www.w3.org/1999/xhtml' >")
        If PUVer.Year > 0 Then Year = PUVer.Year.ToString Else Year = ""
        ' Same 1-based month lookup as in ListVersionContents, so Month must again be 1 to 12 when
        ' positive.
        If PUVer.Month > 0 Then Year &= " " & Split("jan feb mar apr may jun jul aug sep oct nov dec", " ")(PUVer.Month - 1)
        If Year.Length > 0 Then Year = " (" & Year & ")"

        Text = "Dralalia " & TRI("Programming Unit") & " " & TRI("Version") & " " & PUVer.Ver & " " & Mid(L, 1, 3).ToUpper & Year

        strbOutput.Append(Title & "<head><title>" & Text & "</title></head>")
        strbOutput.Append(Title & "<body style='font-family:Verdana; font-size:10pt; margin:10pt'>")

        strbOutput.Append(Title & "<h3>" & Text & "</h3>")

        strbOutput.Append(Title & TRI("See the manual for complete documentation."))
        strbOutput.Append(Title & "<p/><a href='#Config'>" & TRI("Configuration") & "</a>")
        strbOutput.Append(Title & "<br/><a href='#All'>" & TRI("All Instructions") & "</a>")
        strbOutput.Append(Title & "<br/><a href='#Group'>" & TRI("Instructions by Group") & "</a>")

        ' output to the HTML the configuration
        strbOutput.Append(Title & "<h4><a name='Config'>" & TRI("Configuration") & "</a></h4>")
        Subtitle = ""
        ' TextBreak starts empty and becomes <br/> after the first entry, so breaks appear only
        ' between configurations, not before the first one.
        TextBreak = ""
        FormatType = "000000000"
        For Each Conf In PUVer.Configurations.Values
            FormatType_Char = Mid(FormatType, 1, Conf.Max.ToString.Length)
            Subtitle = Subtitle & Title & TextBreak & TRI(Conf.Name) &
                              " (" & Conf.Min.ToString(FormatType_Char) & " - " & Conf.Max.ToString(FormatType_Char) & ")"
            TextBreak = "<br/>"
        Next
        strbOutput.Append(Subtitle)

        strbOutput.Append(Title & "<h4><a name='All'>" & TRI("All Instructions") & "</a></h4>")

        strbOutput.Append(Title & "<table border='1' cellspacing='0' cellpadding='5'>")
        strbOutput.Append(Title & "<tr><td width='60%'><strong>" & TRI("Instruction") & "</strong>")
        strbOutput.Append(Title & "<td><strong><font color='red'>" & TRI("Key/s") & "</font> - " & TRI("Arguments") & "</strong></td></tr>")

        For Each Instr In PUVer.Instructions.Values
            Subtitle = ""
            TextBreak = "<br/>"
            QuickHelpIDs = ""
            If Instr.Help.Length > 0 Then
                ' Help links point at the escaped mask, which is the anchor name written in the
                ' quick-help section. Definition rows use "BL" plus the same escaped mask.
                QuickHelpIDs = "<a href ='#" & ReplaceReservedCharacters(Instr.Mask) & "'>" & TRI("Help") & "</a>"
            End If
            If Instr.Mask = "§" Then ' Empty Instruction
                ArgText = TRI("Empty Instruction")
            Else
                ArgText = ReplaceReservedCharacters(Instr.Display)
            End If
            Subtitle = "<a name='BL" & ReplaceReservedCharacters(Instr.Mask) & "'><strong>" & ArgText & "</strong></a>"
            Subtitle = Subtitle & TextBreak & "(ASCII = " & Instr.Mask & ")<br/>" & TRI(Instr.Description) & " " & QuickHelpIDs
            ' Add the Type of instruction
            For Each Group In Instr.Groups.Values
                Subtitle = Subtitle & TextBreak & TRI("Type") & ": <a href='#" & Group & "'>" & TRI(Group) & "</a>"
            Next

            DisplayNameLink = "<font color='red'>" & Instr.Key & "</font>"

            TextBreak = ""
            Times = 0
            ' Arguments are numbered from 1 in the order stored in Instr.Arguments. The first
            ' argument gets a line break only when a key was printed above it, so key "K" with two
            ' arguments shows K, then "1: ...", then "2: ..." on separate lines.
            If Instr.Key.Length > 0 Then TextBreak = "<br/>"
            For Each Param In Instr.Arguments.Values
                FormatType_Char = Mid(FormatType, 1, Param.Max.ToString.Length)
                Times += 1
                DisplayNameLink &= TextBreak & Times & ": " & TRI(Param.Name) &
                    " (" & Param.Min.ToString(FormatType_Char) & " - " & Param.Max.ToString(FormatType_Char) & ")"
                TextBreak = "<br/>"
            Next

            ' "&nbsp;" keeps the cell from being empty when there is neither a key nor an
            ' argument.
            If Instr.Key.Length = 0 And Instr.Arguments.Count = 0 Then DisplayNameLink = "&nbsp;"

            strbOutput.Append(Title & "<tr><td valign='top'>" & Subtitle & "</td>")
            strbOutput.Append(Title & "<td valign='top'>" & DisplayNameLink & "</td></tr>")
        Next Instr

        strbOutput.Append(Title & "</table>")

        ' now list by instruction groupname
        strbOutput.Append(Title & "<h4><a name='Group'>" & TRI("Instructions by Group") & "</a></h4>")
        ' Each group heading carries an anchor named after the group, which is what the Type links
        ' in the table point to.
        For Each InstructionGroupname In PUVer.Groups.Values
            strbOutput.Append(Title & "<p/><strong><a name='" & InstructionGroupname & "'>" & TRI(InstructionGroupname) & "</a></strong>")
            For Each Instr In PUVer.Instructions.Values
                For Each Group In Instr.Groups.Values
                    If Instr.Mask = "§" Then ' Empty Instruction
                        ArgText = TRI("Empty Instruction")
                    Else
                        ArgText = ReplaceReservedCharacters(Instr.Display)
                    End If
                    ' The description is escaped because it sits inside a title attribute quoted
                    ' with apostrophes.
                    DisplayNameLink = "<a href='#BL" & ReplaceReservedCharacters(Instr.Mask) & "' title='" & ReplaceReservedCharacters(TRI(Instr.Description)) & "'> " & TRI("Definition") & "</a>"
                    HelpLink = "<a href ='#" & ReplaceReservedCharacters(Instr.Mask) & "'>" & TRI("Help") & "</a>"
                    If Group = InstructionGroupname Then
                        strbOutput.Append(Title & "<br/>" & ArgText & " " & DisplayNameLink & " " & HelpLink)
                    End If
                Next
            Next
        Next

        ' add the quick help paragraphs
        strbOutput.Append(Title & "<h4>" & TRI("Quick Help") & "</h4>")
        ' Writes one paragraph per distinct Help text. The headers of all instructions sharing
        ' that text are stacked first, then the help text appears once, escaped, followed by a
        ' rule.
        For Each ParagraphName In AllGroupedInstructions.Keys
            TextBreak = ""
            Text = ""
            GroupOfInstructions = AllGroupedInstructions.Item(ParagraphName)
            For Each ObjForConversion In GroupOfInstructions
                Instr = CType(ObjForConversion, Instruction)
                DisplayNameLink = ReplaceReservedCharacters(Instr.Mask)
                If Instr.Mask = "§" Then ' Empty Instruction
                    ArgText = TRI("Empty Instruction")
                Else
                    ArgText = ReplaceReservedCharacters(Instr.Display)
                End If
                ' Text carries the headers built so far. Subtitle only holds the open title
                ' attribute until the description is appended.
                Subtitle = Text & Title & TextBreak & "<strong><a name='" & DisplayNameLink & "'>" &
                           ArgText & "</a> <a href='#BL" & DisplayNameLink & "' title='"
                Text = Subtitle & ReplaceReservedCharacters(TRI(Instr.Description)) & "'> " & TRI("Definition") & "</a></strong>"
                TextBreak = "<br/>"
            Next
            Text = Text & Title & "<br/>" & ReplaceReservedCharacters(ParagraphName) & "<hr/>"
            strbOutput.Append(Text)
        Next

        ' All done, add the final tags
        strbOutput.Append(Title & "</body></html>")

        Return strbOutput.ToString

    End Function

#End Region

#Region "PRIVATE"
    '=======================================================================

    Private Function TRI(ByVal Phrase As String) As String
        ' Returns the phrase unchanged, so every label passed through it appears exactly as
        ' written.
        Return Phrase
    End Function

    ''' <summary>
    ''' Reads the whole file from disk on every call; nothing is cached between calls.
    ''' </summary>
    Private Function TryToLoad() As XmlDocument
        'loads the versions file. If problems happen, returns nothing

        Dim b As New XmlDocument
        Dim FileName As String

        FileName = gAppPath & "\PUVersions2008.cmsx"
        ' The file name depends on the main form's menu check state at the moment of loading, so
        ' toggling mnuShowILAs changes which definitions later reads return.
        If frmMain.mnuShowILAs.Checked = False Then
            FileName = gAppPath & "\PUVersions2008Alt.cmsx"
        End If

        ' Any load or parse error is shown to the user and turned into Nothing. Callers must check
        ' for Nothing rather than catch exceptions.
        Try
            b.Load(FileName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, PUVersionsFile)
            Return Nothing
        End Try

        TryToLoad = b

    End Function

    ''' <summary>
    ''' For each instruction, looks for one run of # per argument in both the mask and the display.
    ''' The run length is the number of digits in the argument's Max, capped at six. Each search
    ''' starts just after the previous hit, so placeholders must appear in argument order.
    ''' </summary>
    Private Function CheckInstructionArguments(ByVal v As Version) As Boolean
        Dim Search, Found As String
        Dim MaskLen As Integer
        Dim AllInstructions As New Dictionary(Of Integer, Instruction)
        Dim Ins As Instruction
        Dim Mask, Display As String
        Dim FoundMask, FoundDisplay As Integer
        ' verify that the arguments for each instruction have the same count in mask and display
        For Each Ins In v.Instructions.Values
            Mask = Ins.Mask
            Display = Ins.Display
            FoundDisplay = 0
            FoundMask = 0
            For Each Arg As Argument In Ins.Arguments.Values
                MaskLen = Arg.Max.ToString.Length
                ' Max 99 gives "##" and Max 255 gives "###". For display "Go ## to ###" with those
                ' two arguments, "##" is found at 4, and "###" is then searched from 5 onwards and
                ' found at 10.
                Search = Left("######", MaskLen)
                FoundDisplay = InStr(FoundDisplay + 1, Display, Search)
                FoundMask = InStr(FoundMask + 1, Mask, Search)
                ' An instruction is listed once, at its first missing placeholder. Instructions
                ' without arguments always pass.
                If FoundMask = 0 Or FoundDisplay = 0 Then
                    AllInstructions.Add(AllInstructions.Count, Ins)
                    Exit For
                End If
            Next
        Next

        Found = ""
        For Each Ins In AllInstructions.Values
            Found &= vbCrLf & Ins.Display
        Next

        If Found.Length > 0 Then
            Found = "The following instructions have unmatching arguments in Mask and Display:" & Found
            MsgBox(Found, MsgBoxStyle.Exclamation, "CheckInstructionArguments")
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Applies one Version node's argument changes. Obsolete names, taken from trimmed inner text,
    ''' are removed first; then each new Argument element creates or looks up the entry under its
    ''' trimmed Name, and only the attributes present on the element are assigned.
    ''' </summary>
    Private Sub ReadPUArguments(ByVal v As Version, ByVal n As XmlNode)

        Dim RemoveNodes As XmlNode
        Dim ChildNodes As XmlNode
        Dim ArgumentName As String
        Dim Argument As Argument
        Dim Att As XmlAttribute

        RemoveNodes = n.SelectSingleNode("ObsoleteArguments")
        If RemoveNodes IsNot Nothing Then
            For Each ChildNodes In RemoveNodes.SelectNodes("ObsoleteArgument")
                ' Removal runs before additions, so a single node can drop an argument and define
                ' it anew.
                If v.Arguments.ContainsKey(ChildNodes.InnerText.Trim) = True Then
                    v.Arguments.Remove(ChildNodes.InnerText.Trim)
                End If
            Next
        End If

        RemoveNodes = n.SelectSingleNode("NewArguments")
        If Not RemoveNodes Is Nothing Then
            ' filter the XML document by Argument
            For Each ChildNodes In RemoveNodes.SelectNodes("Argument")
                ' Add New Argument
                ArgumentName = ChildNodes.Attributes("Name").Value.Trim
                If Not v.Arguments.ContainsKey(ArgumentName) Then
                    Argument = New Argument
                    v.Arguments.Add(ArgumentName, Argument)
                End If
                Argument = v.Arguments.Item(ArgumentName)
                Argument.Name = ArgumentName
                ' Scan for attributes
                For Each Att In ChildNodes.Attributes
                    If Att.Name = "Max" Then Argument.Max = CInt(Att.Value)
                    If Att.Name = "Min" Then Argument.Min = CInt(Att.Value)
                    If Att.Name = "Heading" Then Argument.Heading = CStr(Att.Value)
                    ' CInt and CBool throw on text they cannot convert, which aborts the whole
                    ' read.
                    If Att.Name = "Optional" Then Argument.OptionalArg = CBool(Att.Value)
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Applies one Version node's instruction changes. Obsolete and new instructions are keyed by
    ''' MakeKey of their mask, so a new entry replaces any earlier instruction whose mask reduces to
    ''' the same key. Unlike arguments and configurations, a redefined instruction is rebuilt from a
    ''' fresh object, so nothing from its earlier definition carries over.
    ''' </summary>
    Private Sub ReadPUInstructions(ByVal v As Version, ByVal n As XmlNode)

        Dim Att As XmlAttribute
        Dim RemoveNodes As XmlNode
        Dim ChildNodes As XmlNode
        Dim ChildNode As XmlNode
        Dim InstructionName As String
        Dim Instruction As Instruction
        Dim QuickHelpParagraphName As String
        Dim QuickHelpParagraph As QuickHelpParagraph

        RemoveNodes = n.SelectSingleNode("ObsoleteInstructions")
        If Not RemoveNodes Is Nothing Then
            For Each ChildNodes In RemoveNodes.SelectNodes("ObsoleteInstruction")
                InstructionName = MakeKey(ChildNodes.InnerText.Trim)
                If v.Instructions.ContainsKey(InstructionName) Then
                    v.Instructions.Remove(InstructionName)
                End If
            Next
        End If

        RemoveNodes = n.SelectSingleNode("NewInstructions")
        If Not RemoveNodes Is Nothing Then

            ' create all the new paragraphs first
            For Each ChildNodes In RemoveNodes.SelectNodes("QuickHelpParagraph")
                ' Add New QuickHelpParagraph
                QuickHelpParagraphName = ChildNodes.Attributes("Name").Value.Trim
                ' Quick-help paragraphs are created or updated by name before the instructions of
                ' the same node are read.
                If Not v.QuickHelpParagraphs.ContainsKey(QuickHelpParagraphName) Then
                    QuickHelpParagraph = New QuickHelpParagraph
                    v.QuickHelpParagraphs.Add(QuickHelpParagraphName, QuickHelpParagraph)
                End If
                QuickHelpParagraph = v.QuickHelpParagraphs.Item(QuickHelpParagraphName)
                QuickHelpParagraph.Name = QuickHelpParagraphName
                QuickHelpParagraph.Text = ChildNodes.InnerText
            Next

            ' filter instructions
            For Each ChildNodes In RemoveNodes.SelectNodes("Instruction")
                ' Add New Instruction
                InstructionName = ChildNodes.Attributes("Mask").Value.Trim
                InstructionName = MakeKey(InstructionName)
                If v.Instructions.ContainsKey(InstructionName) Then
                    v.Instructions.Remove(InstructionName)
                End If
                ' Add to list
                Instruction = New Instruction
                v.Instructions.Add(InstructionName, Instruction)
                Instruction.Mask = ChildNodes.Attributes("Mask").Value.Trim
                ' Code is the first character of the trimmed mask, the same character MakeKey
                ' keeps at the front of the key.
                Instruction.Code = Left(Instruction.Mask, 1)
                ' Scan for attributes
                For Each Att In ChildNodes.Attributes
                    If Att.Name = "Display" Then Instruction.Display = Att.Value.Trim
                    If Att.Name = "Key" Then Instruction.Key = Att.Value
                    If Att.Name = "Use" Then Instruction.Use = CInt(Att.Value)
                Next
                ' scan for description node
                ' <Description> Description HERE. </Description>
                RemoveNodes = ChildNodes.SelectSingleNode("Description")
                ' Reassigning RemoveNodes here does not disturb the outer loop, because For Each
                ' evaluated the Instruction node list once, when the loop started.
                If RemoveNodes IsNot Nothing Then
                    Instruction.Description = RemoveNodes.InnerText.Trim
                End If
                ' scan for group node (example <Group>Calls</Group>)
                RemoveNodes = ChildNodes.SelectSingleNode("Group")
                If RemoveNodes IsNot Nothing Then
                    ' Group holds only the first Group element; the full list goes into Groups
                    ' below.
                    Instruction.Group = RemoveNodes.InnerText.Trim
                End If
                ' scan for argument node (example <Argument>Cms</Argument>)
                For Each ChildNode In ChildNodes.SelectNodes("Argument")
                    ' Argument names are looked up untrimmed and must already exist in v.Arguments
                    ' from this or an earlier node; otherwise Item throws KeyNotFoundException.
                    ' The integer keys 0, 1, 2 preserve document order, which the placeholder
                    ' check and the numbered HTML list rely on.
                    Instruction.Arguments.Add(Instruction.Arguments.Count, v.Arguments.Item(ChildNode.InnerText))
                Next
                ' Scan all groups: <Group>Calls</Group><Group>More...</Group>
                For Each ChildNode In ChildNodes.SelectNodes("Group")
                    InstructionName = ChildNode.InnerText.Trim
                    Instruction.Groups.Add(Instruction.Groups.Count, InstructionName)
                    If Not v.Groups.ContainsKey(InstructionName) Then
                        ' v.Groups collects every group name once, keyed by itself, and drives the
                        ' grouping sections of both reports.
                        v.Groups.Add(InstructionName, InstructionName)
                    End If
                Next
                ' Scan for the help, for example:
                ' <Help RefToQuickHelp="D00AL"> DE: explanation of the instruction </Help>
                ' <Help>DE: explanation of the instruction</Help>
                ' <Help>
                'Plan <IncludeQuickHelpParagraph>Plan_Define_Forget</IncludeQuickHelpParagraph> text for Plan
                '<Tip>Some stuff</Tip><Linefeed/>
                '</Help>

                RemoveNodes = ChildNodes.SelectSingleNode("Help")
                If RemoveNodes IsNot Nothing Then
                    ' Each piece of help is prefixed with vbCr, so a non-empty Help always starts
                    ' with vbCr. The RefToQuickHelp value comes before any text.
                    Instruction.Help = ""
                    For Each Att In RemoveNodes.Attributes
                        If Att.Name = "RefToQuickHelp" Then Instruction.Help &= vbCr & Att.Value
                    Next
                    ' Child nodes are visited in document order, and any node not named in the
                    ' cases below is skipped. An included quick-help paragraph contributes only
                    ' its name, not its text.
                    If RemoveNodes.ChildNodes.Count > 0 Then
                        For Each ChildNode In RemoveNodes.ChildNodes
                            Select Case ChildNode.Name
                                Case "Tip"
                                    Instruction.Help &= vbCr & "Tip: " & ChildNode.InnerText.Trim
                                Case "IncludeQuickHelpParagraph"
                                    Instruction.Help &= vbCr & ChildNode.InnerText.Trim
                                Case "Linefeed"
                                    Instruction.Help &= vbCr
                                Case "#text"
                                    Instruction.Help &= vbCr & ChildNode.InnerText.Trim
                            End Select
                        Next
                    Else
                        ' A Help element with no child nodes still adds a vbCr, so Help becomes
                        ' non-empty and the HTML page gives the instruction a quick-help entry.
                        Instruction.Help &= vbCr & RemoveNodes.InnerText.Trim
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Applies configuration changes keyed by the trimmed Mask attribute. Dictionary.Remove returns
    ''' False for a missing key, so obsolete names need no existence check.
    ''' </summary>
    Private Sub ReadPUConfigurations(ByVal v As Version, ByVal n As XmlNode)

        Dim RemoveNodes As XmlNode
        Dim ChildNodes As XmlNode
        Dim ConfigurationName As String
        Dim Configuration As Configuration
        Dim Att As XmlAttribute

        RemoveNodes = n.SelectSingleNode("ObsoleteConfigurations")
        If Not RemoveNodes Is Nothing Then
            For Each ChildNodes In RemoveNodes.SelectNodes("ObsoleteConfiguration")
                v.Configurations.Remove(ChildNodes.InnerText.Trim)
            Next
        End If
        RemoveNodes = n.SelectSingleNode("NewConfigurations")
        If Not RemoveNodes Is Nothing Then
            ' filter the XML document by Configuration
            For Each ChildNodes In RemoveNodes.SelectNodes("Configuration")
                ' Add New Configuration
                ConfigurationName = ChildNodes.Attributes("Mask").Value.Trim
                If Not v.Configurations.ContainsKey(ConfigurationName) Then
                    Configuration = New Configuration
                    v.Configurations.Add(ConfigurationName, Configuration)
                End If
                Configuration = v.Configurations.Item(ConfigurationName)
                Configuration.Mask = ConfigurationName
                ' Scan for attributes
                For Each Att In ChildNodes.Attributes
                    If Att.Name = "Name" Then Configuration.Name = Att.Value.Trim
                    If Att.Name = "Help" Then Configuration.Help = Att.Value
                    If Att.Name = "Min" Then Configuration.Min = CInt(Att.Value)
                    If Att.Name = "Max" Then Configuration.Max = CInt(Att.Value)
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Escapes angle brackets, apostrophes and double quotes as entities and turns CRLF pairs into
    ''' &lt;br/&gt;; for example, "a&lt;b" becomes "a&amp;lt;b". Lone vbCr characters, such as those
    ''' joining Help pieces, are left as they are.
    ''' </summary>
    Friend Function ReplaceReservedCharacters(ByVal s As String) As String

        Dim t As String
        t = s
        t = Replace(t, "<", "&lt;")
        t = Replace(t, ">", "&gt;")
        t = Replace(t, "'", "&#39;")
        t = Replace(t, Chr(34), "&quot;")
        t = Replace(t, vbCrLf, "<br/>")
        ReplaceReservedCharacters = t

    End Function

#End Region

End Module
