' Keeps the logger's options in LogSettings.xml in the application folder, and lets the user edit
' each value within its declared rule. CreateSettingsFile builds the current default tree, where
' each setting element carries Value, a values rule and a desc prompt. At startup,
' UpdateLogSettings loads the saved file and builds a fresh default tree. checkValues then walks
' both trees in parallel and copies each stored value that still passes the rule into the fresh
' tree. The fresh tree is saved and becomes LogSettings, so new settings appear with defaults and
' renamed or removed ones drop out. GetValidValue prompts for one element and returns the accepted
' string.
Imports System.Xml
Imports System.Xml.Linq

Module basLogSettings

    ''' <summary>
    ''' The live settings tree that other code reads. During UpdateLogSettings it briefly holds the
    ''' file as loaded, which is the old tree that checkValues reads from.
    ''' </summary>
    Public LogSettings As XDocument = Nothing
    ''' <summary>
    ''' The freshly built default tree that checkValues writes into. checkValues compares against
    ''' its root to detect the top of the recursion.
    ''' </summary>
    Private latestDoc As XDocument

    ''' <summary>
    ''' Must run before LogSettings is read, because LogSettings is Nothing until UpdateLogSettings
    ''' assigns it.
    ''' </summary>
    Public Sub Initialize()
        ' If there's no config file then create one
        Dim fPath As String = gAppPath & "\LogSettings.xml"
        ' On the first run no file exists, so the defaults are written first. This way the
        ' XDocument.Load in UpdateLogSettings always has a file to read.
        If Not System.IO.File.Exists(fPath) Then
            Dim doc As XDocument = CreateSettingsFile()
            doc.Save(fPath)
        End If
        ' Even a freshly written file goes through the merge. The result is then the same default
        ' tree, saved a second time.
        UpdateLogSettings()

    End Sub

    ''' <summary>
    ''' The order matters: LogSettings must hold the loaded file before checkValues runs, because
    ''' checkValues reads old values from LogSettings.Root while writing into latestDoc. A load
    ''' failure is not caught here and reaches the caller.
    ''' </summary>
    Public Sub UpdateLogSettings()

        ' Load the settings file
        LogSettings = XDocument.Load(gAppPath & "\LogSettings.xml")
        ' Get the latest version
        latestDoc = CreateSettingsFile()
        ' Only the merge and the save are guarded. If either fails, the rest of the method still
        ' runs.
        Try
            ' Check all values
            checkValues(latestDoc.Root, Nothing)
            ' Save the corrected values
            latestDoc.Save(gAppPath & "\LogSettings.xml")
        Catch ex As Exception
            ' Stop breaks into the debugger only when gExec is False; otherwise the error is
            ' passed over silently.
            If Not gExec Then Stop
        End Try
        ' The template becomes the live tree even if the merge failed part way. Any elements not
        ' yet visited then keep their default values.
        LogSettings = latestDoc

        ' The transmission of parameters finished before the definition of Exclude: Parameter_Take_Put, 
        ' let's simulate the __ARRIVALIST__ message
        If TransMissionOngoing Then
            ' Runs only while TransMissionOngoing is True, after the new settings are in place.
            ' PopulateMissedMessagesAndSteps can therefore see the freshly applied options.
            PopulateMissedMessagesAndSteps()
        End If


    End Sub

    ''' <summary>
    ''' Discards every stored value and overwrites the file with the defaults. No merge takes place.
    ''' </summary>
    Friend Sub RestoreDefaultSettings()
        LogSettings = CreateSettingsFile()
        LogSettings.Save(gAppPath & "\LogSettings.xml")
    End Sub


    ' Return the validated value of x
    Friend Function GetValidValue(ByVal x As XElement) As String
        ' The returned string is the new Value for x. Returning x.@Value means the setting stays
        ' as it was. An empty string is returned after an unexpected rule or an error in the
        ' numeric branch. The caller decides whether to store the result.
        Dim validatedValue As String = ""
        ' The element name with underscores turned into spaces becomes the dialog title, e.g.
        ' Save_Frequency_Bytes becomes "Save Frequency Bytes".
        Dim h As String = Replace(x.Name.LocalName, "_", " ")
        Dim values As String = x.@values
        Dim curval As String = x.@Value
        Dim inputbox_mesg As String = gTR("Not a valid value")
        Dim msg As String
        Dim fi As String
        Select Case values
            ' The text-like rules get a free-form InputBox that shows desc as the prompt and the
            ' current value as the default text.
            Case "filename", "filepath", "userstring", "?"
                ' The user must enter a string or choose Cancel
                fi = InputBox(x.@desc, h, x.@Value)
                ' An empty reply keeps the current value; Cancel also gives an empty reply.
                If fi.Length = 0 Then
                    Return x.@Value
                ElseIf fi.Trim.Length = 0 Then
                    Return ""
                Else
                    Select Case values
                        Case "?"
                            ' The "?" rule accepts exactly one character, as used by the oven
                            ' PosID entries. The reply is not trimmed, so " A" has length 2 and is
                            ' rejected, which keeps the old value.
                            If fi.Length <> 1 Then
                                Return x.@Value
                            End If
                        Case "filename"
                            ' An exception raised while checking the name against the application
                            ' folder keeps the old value.
                            Try
                                If System.IO.File.Exists(gAppPath & "\" & fi) Then

                                End If
                            Catch ex As Exception
                                Return x.@Value
                            End Try
                        Case "pathname"

                    End Select
                    ' Any other accepted reply is returned exactly as typed, without trimming.
                    Return fi
                End If
            Case Else
                ' "4-55,5"
                If values Like "#*-#*,#*" Then
                    Dim ss() As String
                    Dim [step] As Integer = 1
                    Dim startVal As Integer
                    Dim stopVal As Integer
                    Dim value As Integer
                    Dim appendix As String
                    Try
                        ' Splitting "100-10000,100" first on the comma gives step 100. Splitting
                        ' "100-10000" on the dash then gives ss(0) = "100" and ss(1) = "10000".
                        ss = Split(values, ",")
                        [step] = CInt(ss(1))
                        ss = Split(ss(0), "-")
                        If curval.Length > 0 Then
                            If curval > ss(1) OrElse curval < ss(0) Then
                                ' Do nothing gets default value
                            ElseIf (Val(curval) Mod [step] = 0) Then
                                validatedValue = curval
                            End If
                        End If
                        ' Val reads the leading number of each bound, giving 100 and 10000 here.
                        ' These bounds are handed to GetUserIntegerInput.
                        startVal = Val(ss(0))
                        stopVal = Val(ss(1))
                        appendix = ""
                        ' The step is mentioned in the prompt only when it is not 1. With
                        ' "100-10000,100" the desc gains a new line reading "in steps of 100".
                        If [step] > 1 Then appendix = vbCrLf & gTR("in steps of") & " " & [step]
                        Do
                            ' Repeats until a multiple of the step is accepted or the user gives
                            ' up.
                            value = GetUserIntegerInput(startVal, stopVal, x.@Value, x.@desc & appendix, h)
                            ' A result below the lower bound is taken as the user backing out, and
                            ' the current value is kept.
                            If value < startVal Then
                                Return x.@Value
                            ElseIf value Mod [step] = 0 Then
                                Return value.ToString
                            Else
                                ' The rejected number is shown in the message. Answering No keeps
                                ' the old value; Yes prompts again.
                                msg = inputbox_mesg & "'" & value & "'" & vbCrLf & gTR("Try again?")
                                If MsgBox(msg, MsgBoxStyle.YesNo + MsgBoxStyle.Question, h) = MsgBoxResult.No Then Return x.@Value
                            End If
                        Loop
                    Catch ex As Exception
                        ' Any failure while splitting or converting the rule ends the loop. The
                        ' method then falls through to return an empty string.
                        If Not gExec Then Stop
                    End Try
                Else
                    ' A rule that is neither text-like nor a numeric range also ends with an empty
                    ' string.
                    If Not gExec Then Stop
                End If
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' x is an element of the fresh default tree and xop is the matching parent element of the
    ''' loaded tree. The root call passes Nothing because the two roots are paired directly. Only
    ''' the Value attribute is carried over, so values, desc and the element layout always come from
    ''' the template.
    ''' </summary>
    Private Sub checkValues(ByVal x As XElement, ByVal xop As XElement)
        Dim y As XElement = Nothing
        ' The roots are paired without comparing their names.
        If x Is latestDoc.Root Then
            y = LogSettings.Root
        Else
            Dim n As String = x.Name.LocalName
            ' Elements are matched by local name under the matching parent. Element checks only
            ' the first child of that name, so a renamed setting finds no match.
            y = xop.Element(n)
            ' The setting is absent from the old file, so x keeps its default, and so does
            ' everything below it.
            If y Is Nothing Then Exit Sub
            ' Without the multiple attribute, the template holds exactly one such element, and its
            ' value is checked here.
            If x.@multiple Is Nothing Then
                Dim s() As String
                Dim [step] As Integer = 1
                Dim newvalue As String = x.@Value
                Dim values As String = x.@values
                Dim curval As String = y.@Value
                ' When the template has no values rule or the old element has no Value, such as
                ' container elements like Include, nothing is copied. The method goes straight on
                ' to the children.
                If Not (values Is Nothing OrElse curval Is Nothing) Then

                    Select Case values
                        Case "?", "filename", "filepath", "userstring"
                            ' Text-like settings copy the stored string as-is, including an empty
                            ' one, because the file cannot be checked further without asking the
                            ' user.
                            If curval.Length > 0 Then newvalue = curval Else newvalue = ""

                        Case Else
                            ' Numeric ranges use the same rule syntax as GetValidValue. A stored
                            ' value that breaks the rule leaves newvalue at the template default.
                            If values Like "#*-#*,#*" Then
                                Dim cval As Integer
                                Try
                                    s = Split(values, ",")
                                    [step] = CInt(s(1))
                                    s = Split(s(0), "-")
                                    If curval.Length > 0 Then
                                        ' A stored value that is not a number makes CInt throw.
                                        ' The catch leaves newvalue at the default, so such a
                                        ' value is replaced.
                                        cval = CInt(curval)
                                        ' Here the bounds are compared as integers. For
                                        ' Max_Size_kB ("1000-10000,100"), a stored 2500 is kept,
                                        ' while 50 (below range) and 1050 (not a multiple of 100)
                                        ' both fall back to "1000". A default outside its own
                                        ' range, like Step_Executed's -1, is simply what an
                                        ' invalid stored value becomes.
                                        If cval > CInt(s(1)) OrElse cval < CInt(s(0)) Then
                                            ' Do nothing get default value
                                        ElseIf cval Mod [step] = 0 Then
                                            newvalue = curval
                                        End If
                                    End If
                                Catch ex As Exception
                                    If Not gExec Then Stop
                                End Try
                            Else
                                If Not gExec Then Stop
                            End If
                    End Select
                    ' Always written when both attributes existed, either the surviving stored
                    ' value or the default.
                    x.@Value = newvalue
                End If
            Else
                ' Repeatable entries such as the logic wire Number: the template's single sample
                ' is replaced by every stored element of that name. The parent is captured first
                ' because x loses it when removed.
                Dim xparent As XElement = x.Parent
                Dim descAttributeValue As String = x.@desc
                x.Remove()
                ' y.Parent is xop, so this enumerates every same-named sibling in the old file.
                ' There is at least one, since y was found.
                For Each xel As XElement In y.Parent.Elements(n)
                    ' Serializing and re-parsing makes a deep, detached copy, so the old tree is
                    ' left untouched. The stored Value is copied without checking it against the
                    ' values rule.
                    Dim newNode As XElement = XElement.Parse(xel.ToString)
                    xparent.Add(newNode)
                    ' The template's description replaces the stored one, so desc text changes
                    ' still reach repeatable entries.
                    If Not descAttributeValue Is Nothing Then newNode.@desc = descAttributeValue
                Next
                ' The copies are not descended into; their contents come over exactly as stored.
                Exit Sub
            End If
        End If
        If Not y Is Nothing Then
            ' The children are taken as a snapshot list. The multiple branch removes and adds
            ' children of x while this loop runs, and the newly added copies are not visited
            ' again.
            Dim lc As List(Of XElement) = x.Elements.ToList
            For Each xel As XElement In lc
                checkValues(xel, y)
            Next
        End If
    End Sub


#Region "CreateSettingsFile"
    ''' <summary>
    ''' Builds the complete default tree in memory. Element names are the keys that checkValues uses
    ''' to find stored values, so renaming an element here discards that setting's saved value. The
    ''' values attribute is the rule read by GetValidValue and checkValues. The multiple attribute
    ''' marks an entry that may repeat.
    ''' </summary>
    Private Function CreateSettingsFile() As System.Xml.Linq.XDocument
        Dim xdec As XDeclaration = New XDeclaration("1.0", "utf-8", Nothing)
        ' The Nothing passed as content adds nothing, so the document starts with only the
        ' declaration.
        Dim xdoc As XDocument = New XDocument(xdec, Nothing)

        With xdoc
            ' The root desc is user-facing text only. No code in this module replaces characters
            ' in names.
            Dim eNode As XElement = New XElement("Log_Settings")
            eNode.Add(New XAttribute("desc", "NB! Invalid characters in file names or paths will be replaced by _ (underscore)"))
            With eNode
                Dim xpar As XElement = New XElement("Create_Log")
                ' A "0-1,1" rule makes a flag: only 0 or 1 pass, since every integer is a multiple
                ' of 1.
                xpar.Add(New XAttribute("Value", "1"))
                xpar.Add(New XAttribute("values", "0-1,1"))
                xpar.Add(New XAttribute("desc", "0, no log will be written"))
                .Add(xpar)
                xpar = New XElement("Save_Frequency_Bytes")
                xpar.Add(New XAttribute("Value", "100"))
                ' The step of 100 means the value can only change in hundreds, e.g. 100, 200 up to
                ' 10000.
                xpar.Add(New XAttribute("values", "100-10000,100"))
                xpar.Add(New XAttribute("desc", "The memory stream will be appended to the file on disk whenever it's size exceeds this value and then cleared"))
                .Add(xpar)
                xpar = New XElement("Max_Size_kB")
                xpar.Add(New XAttribute("Value", "1000"))
                xpar.Add(New XAttribute("values", "1000-10000,100"))
                xpar.Add(New XAttribute("desc", "The log will be saved appending a consecutive counter, eg Log2.txt and a new Log.txt will be started"))
                .Add(xpar)
                xpar = New XElement("File_Name")
                xpar.Add(New XAttribute("Value", "Log.txt"))
                xpar.Add(New XAttribute("values", "filename"))
                xpar.Add(New XAttribute("desc", "File_Name, you can give any valid name to the log file"))
                .Add(xpar)
                xpar = New XElement("Include")
                With xpar
                    Dim xparsec As XElement = New XElement("Timestamp")
                    xparsec.Add(New XAttribute("Value", "1"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "Prepends each line with time including milliseconds."))
                    .Add(xparsec)
                    xparsec = New XElement("Arrived_Parameter_Messages")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "All messages with parameter are logged."))
                    .Add(xparsec)
                    xparsec = New XElement("Recovered_Parameter_Messages")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "Logs a line whenever an attempt of recovery of a lost message succeeds."))
                    .Add(xparsec)
                    xparsec = New XElement("Removed_Basket")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "Obstructing basket must sometimes be removed when recovery of lost messages is impossible"))
                    .Add(xparsec)
                    xparsec = New XElement("Created_Ghost")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "Ghost baskets must sometimes be created when recovery of lost messages is impossible"))
                    .Add(xparsec)
                    xparsec = New XElement("Missed_Instruction")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "By inspecting the consecutive 'ticket' we can detect if an instruction from an IPU was missed"))
                    .Add(xparsec)
                    xparsec = New XElement("Sent_Flag_For_Bad_Basket")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "Logger sends flag for bad basket to the IPU if the basket has an alarm when being taken from a position"))
                    .Add(xparsec)

                    xparsec = New XElement("Increase_Of_Position_Index_In_Oven")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "This line will be added whenever an [Sx] message arrives, see Functions-Oven below."))
                    .Add(xparsec)
                    xparsec = New XElement("Received_Cells")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "Time for reception of cells from IPU will be logged"))
                    .Add(xparsec)

                    xparsec = New XElement("Instrument_Values_Count")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "Logs the number of instrument values arrived"))
                    ' Nested settings like Frequency are matched by checkValues under their own
                    ' parent. Instrument_Values_Count/Frequency and Polling_Debug_Info/Frequency
                    ' are therefore kept apart despite sharing a name.
                    Dim xparChild As XElement = New XElement("Frequency")
                    xparChild.Add(New XAttribute("Value", "1000"))
                    xparChild.Add(New XAttribute("values", "100-2000,100"))
                    xparChild.Add(New XAttribute("desc", "The frequency with which the count is logged"))
                    xparsec.Add(xparChild)
                    .Add(xparsec)

                    xparsec = New XElement("Polling_Debug_Info")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "A long line of different counters"))
                    xparChild = New XElement("Frequency")
                    xparChild.Add(New XAttribute("Value", "1000"))
                    xparChild.Add(New XAttribute("values", "100-2000,100"))
                    xparChild.Add(New XAttribute("desc", "The frequency with which the count is logged"))
                    xparsec.Add(xparChild)
                    .Add(xparsec)

                    xparsec = New XElement("One_Poll_Exceeding")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "The polling loop is very fast (less than one millisecond) but due to OS interrupts it can sometimes take a while"))
                    xparChild = New XElement("Milliseconds")
                    xparChild.Add(New XAttribute("Value", "20"))
                    xparChild.Add(New XAttribute("values", "10-100,10"))
                    xparChild.Add(New XAttribute("desc", "The event is logged if a loop exceeds this value"))
                    xparsec.Add(xparChild)
                    .Add(xparsec)
                End With
                .Add(xpar)

                xpar = New XElement("Exclude")
                xpar.Add(New XAttribute("desc", ""))
                With xpar
                    Dim xparsec As XElement = New XElement("Parameter_Take_Put")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "Take and Put messages are excluded (only relevant if Arrived_Parameter_Messages has been selected)"))
                    .Add(xparsec)
                End With
                .Add(xpar)
                xpar = New XElement("Functions")
                xpar.Add(New XAttribute("desc", "Miscellaneous items"))
                With xpar
                    Dim xparsec As XElement = New XElement("Recover_Messages")
                    xparsec.Add(New XAttribute("Value", "1"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "Recovery of lost messages will be attemped by inspection destination and orign tables"))
                    .Add(xparsec)
                    xparsec = New XElement("Generate_Missing_Messages")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "Generates random missing messages from the defined list with a certain probability"))
                    Dim xparChild As XElement = New XElement("Missing")
                    ' An empty text default stays empty until the user enters a list through the
                    ' userstring prompt.
                    xparChild.Add(New XAttribute("Value", ""))
                    xparChild.Add(New XAttribute("values", "userstring"))
                    xparChild.Add(New XAttribute("desc", "A list of space separated two-character messages (excluding the square brackets) eg 'T3 P8 C1'"))
                    xparsec.Add(xparChild)
                    xparChild = New XElement("Probability")
                    xparChild.Add(New XAttribute("Value", "50"))
                    xparChild.Add(New XAttribute("values", "0-100,1"))
                    xparChild.Add(New XAttribute("desc", "Probability in percent for this event"))
                    xparsec.Add(xparChild)
                    .Add(xparsec)
                    xparsec = New XElement("Generate_Accessory_Failure")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "Generates random accessory failuras with the defined probability"))
                    xparChild = New XElement("Probability")
                    xparChild.Add(New XAttribute("Value", "5"))
                    xparChild.Add(New XAttribute("values", "0-100,1"))
                    xparChild.Add(New XAttribute("desc", "Probability in percent for this event"))
                    xparsec.Add(xparChild)
                    .Add(xparsec)

                    xparsec = New XElement("Oven1")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "serves to advance baskets in corresponding PosIDs [Sx] messages are not interpreted"))
                    xparChild = New XElement("PosID")
                    xparChild.Add(New XAttribute("Value", ""))
                    ' The "?" rule limits PosID to a single character when edited through
                    ' GetValidValue.
                    xparChild.Add(New XAttribute("values", "?"))
                    xparChild.Add(New XAttribute("desc", "The one character ID corresponding to the oven in question"))
                    xparsec.Add(xparChild)
                    xparChild = New XElement("Interval")
                    xparChild.Add(New XAttribute("Value", "0"))
                    xparChild.Add(New XAttribute("values", "1-1000,1"))
                    xparChild.Add(New XAttribute("desc", "Average interval in seconds for stepping the oven chain"))
                    xparsec.Add(xparChild)
                    .Add(xparsec)

                    xparsec = New XElement("Oven2")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "serves to advance baskets in corresponding PosIDs [Sx] messages are not interpreted"))
                    xparChild = New XElement("PosID")
                    xparChild.Add(New XAttribute("Value", ""))
                    xparChild.Add(New XAttribute("values", "?"))
                    xparChild.Add(New XAttribute("desc", "The one character ID corresponding to the oven in question"))
                    xparsec.Add(xparChild)
                    xparChild = New XElement("Interval")
                    xparChild.Add(New XAttribute("Value", "0"))
                    xparChild.Add(New XAttribute("values", "1-1000,1"))
                    xparChild.Add(New XAttribute("desc", "Average interval in seconds for stepping the oven chain"))
                    xparsec.Add(xparChild)
                    .Add(xparsec)

                    xparsec = New XElement("Oven3")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "serves to advance baskets in corresponding PosIDs [Sx] messages are not interpreted"))
                    xparChild = New XElement("PosID")
                    xparChild.Add(New XAttribute("Value", ""))
                    xparChild.Add(New XAttribute("values", "?"))
                    xparChild.Add(New XAttribute("desc", "The one character ID corresponding to the oven in question"))
                    xparsec.Add(xparChild)
                    xparChild = New XElement("Interval")
                    xparChild.Add(New XAttribute("Value", "0"))
                    xparChild.Add(New XAttribute("values", "1-1000,1"))
                    xparChild.Add(New XAttribute("desc", "Average interval in seconds for stepping the oven chain"))
                    xparsec.Add(xparChild)
                    .Add(xparsec)

                    ' The Oven_Wires entries carry no desc, so the prompt for them has no
                    ' description text.
                    xparsec = New XElement("Oven_Wires")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    Dim xparOut As XElement
                    xparChild = New XElement("PosID")
                    xparChild.Add(New XAttribute("Value", ""))
                    xparChild.Add(New XAttribute("values", "?"))
                    xparsec.Add(xparChild)

                    xparChild = New XElement("Step_Executed")
                    xparChild.Add(New XAttribute("Value", "-1"))
                    xparChild.Add(New XAttribute("values", "1-65000,1"))

                    xparsec.Add(xparChild)
                    xparOut = New XElement("Baskets_In_Oven")
                    xparOut.Add(New XAttribute("Value", "-1"))
                    xparOut.Add(New XAttribute("values", "0-1000,1"))
                    xparsec.Add(xparOut)
                    xparOut = New XElement("Oven_Not_Empty")
                    xparOut.Add(New XAttribute("Value", "-1"))
                    xparOut.Add(New XAttribute("values", "0-1000,1"))
                    xparsec.Add(xparOut)

                    .Add(xparsec)
                    xparsec = New XElement("Logic_Wires")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "Right-click on a Number item to show Add / Remove menus"))

                    xparChild = New XElement("Number")
                    xparChild.Add(New XAttribute("Value", "0"))
                    xparChild.Add(New XAttribute("values", "1-65000,1"))
                    ' The multiple marker is tested only for presence; its empty value is
                    ' irrelevant. Stored Number entries replace this sample, which stays only when
                    ' the old file has none.
                    xparChild.Add(New XAttribute("multiple", ""))
                    xparChild.Add(New XAttribute("desc", "The number of the logic wire to include"))
                    xparsec.Add(xparChild)
                    .Add(xparsec)
                End With
                .Add(xpar)

                xpar = New XElement("Backup")
                xpar.Add(New XAttribute("desc", ""))
                ' An empty XML comment node; checkValues walks only elements, so it takes no part
                ' in the merge.
                xpar.Add(New XComment(""))
                With xpar
                    Dim xparsec As XElement = New XElement("Database")
                    xparsec.Add(New XAttribute("Value", "0"))
                    xparsec.Add(New XAttribute("values", "0-1,1"))
                    xparsec.Add(New XAttribute("desc", "If a valid path is found the a copy of the database will be created in this path whenever the application is closed."))

                    Dim xparChild As XElement = New XElement("Path")
                    xparChild.Add(New XAttribute("Value", ""))
                    xparChild.Add(New XAttribute("values", "filepath"))
                    xparChild.Add(New XAttribute("desc", "If a valid path is found the a copy of the database will be created in this path whenever the application is closed."))

                    xparsec.Add(xparChild)
                    .Add(xparsec)
                End With
                .Add(xpar)
            End With
            ' The root is added last, after every branch has been filled in.
            .Add(eNode)
        End With
        Return xdoc
    End Function
#End Region ' CreateSettingsFile
End Module
