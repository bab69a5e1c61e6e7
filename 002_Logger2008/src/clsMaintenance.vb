' Tracks when a tree node's equipment needs maintenance against five criteria: baskets handled,
' operating hours, days since the last reset, a fixed calendar date and a weekly recurring time.
' Remains turns the current counters into one remaining amount per criterion. CheckStatus compares
' those amounts to zero and to the Prewarn thresholds, sets AlarmStatus and Cause, raises or
' clears alarms and refreshes the node icon. ReadDataXML loads settings and counters from the
' node's XML element and SaveMaintenance writes them back, while MaintenanceDone restarts the
' counters, rechecks the status and saves the document. The instance and the node's clsNodeInfo
' refer to each other through Node.Tag.
Imports Logger2008.basXML

Class clsMaintenance

    Public BasketsHandledDef As Long
    Private mBasketsHandled As Long
    Public OperationTimeDef As Double
    Public CalendarIntervalDef As Double
    Public CalendarDateDef As New Date
    Public PeriodicityDef As Double 'Days of week to be repeated
    ''' <summary>
    ''' Time of the last maintenance; Remains measures the calendar interval from it.
    ''' </summary>
    Public Reset As Date
    ''' <summary>
    ''' Start of the current hour count; OperationHours adds the time elapsed since then to
    ''' AccOperationHours.
    ''' </summary>
    Private Started As Date
    Public AccOperationHours As Double
    ''' <summary>
    ''' Indexes 1 to 5 match entries 0 to 4 of Remains (baskets, hours, interval days, calendar
    ''' date, weekly period), and index 0 is not used. A value of 0 or less turns the prewarn off
    ''' for that criterion.
    ''' </summary>
    Public Prewarn(5) As Double
    ''' <summary>
    ''' Same indexing as Prewarn; a criterion counts in CheckStatus only when its flag is set.
    ''' </summary>
    Public Checked(5) As Boolean

    Public Description As String = ""
    Public Message As String
    Public Instruction As String
    Public PositionsString As String = ""
    Public Cause As String = "" 'Info about origin of the Prewarn/Due status
    Public AlarmStatus As dralaliaAlarmStatus
    Public Answer As String
    Public CurrentAlert As Alarm
    Public Node As TreeNode
    Public GeneratesAlarm As Boolean

    Private ni As clsNodeInfo 'NodeInfo in Node.Tag

#Region " Constructors "

    Sub New()
        ResetCriteria()
        Reset = gNow()
        Started = gNow()
        GeneratesAlarm = True
    End Sub

    ''' <summary>
    ''' Requires n.Tag to hold a clsNodeInfo, whose Maintenance is pointed back at this object so
    ''' the node and its maintenance data can reach each other.
    ''' </summary>
    Sub New(ByVal n As TreeNode)
        Me.new()
        Node = n
        ni = n.Tag
        ni.Maintenance = Me

    End Sub

#End Region

#Region " Properties "

    Public Property Basketshandled() As Long
        Get
            Return mBasketsHandled
        End Get
        Set(ByVal value As Long)
            mBasketsHandled = value
        End Set
    End Property

    Public ReadOnly Property OperationHours() As Double
        Get
            ' Counts wall-clock time, so 10 accumulated hours and a Started value 2.5 hours ago
            ' give 12.5.
            Return AccOperationHours + gNow().Subtract(Started).TotalHours
        End Get

    End Property

#End Region

    ''' <summary>
    ''' Defaults applied by the constructor; ReadDataXML overrides them only for attributes present
    ''' in the XML.
    ''' </summary>
    Public Sub ResetCriteria()

        BasketsHandledDef = 100
        OperationTimeDef = 100
        CalendarIntervalDef = 30
        CalendarDateDef = gNow.Date.AddDays(7)
        ' In DaysToNextPeriod, 7.5 means Monday at noon, recurring every week.
        PeriodicityDef = 7.5
        Prewarn(1) = 20
        Prewarn(2) = 10
        Prewarn(3) = 2
        Prewarn(4) = 0
        Prewarn(5) = 0

    End Sub

    Public Sub MaintenanceDone()

        ' Sets new basis for the maintenance calculations
        ' Params:   None
        ' Returns:  Nothing

        If gExec Then On Error Resume Next Else On Error GoTo errhnd

        Dim s As String

        ' Restarting both Reset and Started sets the interval and hour counts used by Remains back
        ' to zero.
        Reset = gNow()
        Basketshandled = 0
        AccOperationHours = 0
        Started = gNow()
        Cause = ""

        ' A fixed date that has already passed is cleared. Its year of 1 then fails the after-2009
        ' test in CheckStatus, so that criterion stops counting.
        If gNow() > CalendarDateDef Then
            CalendarDateDef = Nothing
        End If

        If Not gDoc Is Nothing Then
            If XmlByNode.ContainsKey(Node) Then
                With XmlByNode(Node)
                    ' Decimal commas are replaced so the XML holds a period, which Val in
                    ' ReadDataXML parses regardless of culture.
                    .SetAttribute("HourReset", Replace(Reset.ToOADate.ToString, ",", "."))
                    .SetAttribute("BasketsDone", Basketshandled.ToString)
                    .SetAttribute("AccOperation", Replace(AccOperationHours.ToString, ",", "."))
                    .SetAttribute("CalendarDate", CalendarDateDef.ToOADate.ToString)

                    s = CurrentPath()
                    ' Rechecking before the save lets a cleared due state send a message for the
                    ' active alarm.
                    CheckStatus()

                    gDoc.Save(s)
                End With
            End If
        End If

errhnd:
    ' Normal flow also arrives here and exits when no error is set; otherwise the error is shown
    ' unless gExec chose Resume Next.
    If gExec OrElse Err.Number <= 0 Then Exit Sub
    MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' A negative value means the criterion is overdue. Every entry is computed even when its
    ''' criterion is off, and CheckStatus filters them.
    ''' </summary>
    Public Function Remains() As List(Of Double)

        ' Returns the remaining amount before the next maintenance is due, one value per criterion.
        ' Returns:  List of remaining baskets, hours and days

        Dim l As New List(Of Double)
        Dim x As TimeSpan

        x = gNow.Subtract(Reset)
        l.Add(BasketsHandledDef - Basketshandled)
        l.Add(OperationTimeDef - OperationHours)
        l.Add(CalendarIntervalDef - x.TotalDays)
        ' Uses whole days from today's date, so the fixed date counts as reached at midnight.
        l.Add(CalendarDateDef.Subtract(gNow.Date).TotalDays)
        l.Add(DaysToNextPeriod())

        Return l
    End Function

    Private Function DaysToNextPeriod() As Double

        ' Returns the weekly recurring time when next maintenance is due
        ' No action if there is not enough information in the criteria parameters.

        Dim d As Double = 0
        Dim days As Double
        Dim periodicity As Double
        Dim nextDay As Double
        Dim hours As Integer
        Dim offset As Integer 'Starting day of the week depends on locale setup '0=Sunday

        If PeriodicityDef > 0 Then
            periodicity = PeriodicityDef
            offset = Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.FirstDayOfWeek
            offset = 0
            hours = Math.Floor(periodicity)
            ' The whole part of PeriodicityDef picks the weekday as (whole Mod 7) + 1, with 0
            ' meaning Sunday; the fraction is the time of day and whole \ 7 sets the week count.
            ' For 7.5, hours is 7 and nextDay is 1.5, which is Monday noon.
            nextDay = (hours Mod 7) + 1 + (periodicity - hours)
            days = gNow.DayOfWeek + gNow.TimeOfDay.TotalHours / 24
            d = nextDay - days

            ' Example: on Wednesday at noon, days is 3.5 and d is -2, so adding 7 gives 5. On
            ' Sunday at 06:00, days is 0.25 and d is 1.25, and the Else branch adds 7 - 7, leaving
            ' 1.25.
            If d < 0 Then
                d += 7 * (hours \ 7)
            Else
                d += 7 * (hours \ 7) - 7
            End If

        End If

        Return d
    End Function

    Public Function CheckStatus(Optional ByVal Answer As String = "") As Integer

        Dim t As List(Of Double)
        Dim ch As List(Of Boolean)
        Dim messages As New List(Of String)
        Dim i As Integer
        Dim s As UInt16

        ' Entries 0 to 4 describe remaining amounts and entries 5 to 9 overdue amounts, both in
        ' Remains order; the three date-based criteria share the days text.
        messages.Add(gTR("Maintenance due in number of baskets") & ": ")
        messages.Add(gTR("Maintenance due in number of hours") & ": ")
        messages.Add(gTR("Maintenance due in number of days") & ": ")
        messages.Add(messages(2))
        messages.Add(messages(2))

        messages.Add(gTR("Maintenance due number of baskets ago") & ": ")
        messages.Add(gTR("Maintenance due number of hours ago") & ": ")
        messages.Add(gTR("Maintenance due number of days ago") & ": ")
        messages.Add(messages(7))
        messages.Add(messages(7))

        t = Remains()

        ch = New List(Of Boolean)
        ' Tells whether each criterion has a usable setting; a calendar date counts only when its
        ' year is after 2009, so an empty date is ignored.
        ch.Add(BasketsHandledDef > 0)
        ch.Add(OperationTimeDef > 0)
        ch.Add(CalendarIntervalDef > 0)
        ch.Add(CalendarDateDef.Year > 2009)
        ch.Add(PeriodicityDef > 0)

        AlarmStatus = dralaliaAlarmStatus.dralalia_00_NoAlarm
        ' Due wins over prewarn. The first overdue criterion stops the loop and leaves i pointing
        ' at it for the Cause text.
        For i = 0 To t.Count - 1
            If Checked(i + 1) AndAlso ch(i) Then
                If t(i) <= 0 Then
                    AlarmStatus = dralaliaAlarmStatus.dralalia_07_MaintenanceDue
                    Exit For
                End If
            End If
        Next

        If AlarmStatus = dralaliaAlarmStatus.dralalia_00_NoAlarm Then
            For i = 0 To t.Count - 1
                ' For example, with Prewarn(2) = 10 and 8 hours left, the status becomes prewarn
                ' and i stays at 1.
                If Prewarn(i + 1) > 0 AndAlso Checked(i + 1) AndAlso ch(i) Then
                    If t(i) <= Prewarn(i + 1) Then
                        AlarmStatus = dralaliaAlarmStatus.dralalia_06_MaintenancePrewarn
                        Exit For
                    End If
                End If
            Next
        End If

        If Not Node.Tag Is Nothing Then
            ' The bus id is the key into the active alarms dictionary.
            s = CType(Node.Tag, clsNodeInfo).DralaliaBusId
            Select Case AlarmStatus
                Case dralaliaAlarmStatus.dralalia_06_MaintenancePrewarn
                    If GetInixSetting("Alarms", "Generate Maintenance Prewarn") = 1 Then
                        Cause = messages(i) & t(i).ToString
                        ' An alarm that is already active with the same status is not raised
                        ' again.
                        If PublicDictionariesListsObjects.gActiveAlarms.ContainsKey(s) AndAlso PublicDictionariesListsObjects.gActiveAlarms(s).AlarmStatus = 6 Then
                        Else
                            GenerateAlarmMessage(AlarmStatus, Node, s, 224, "")
                        End If
                    End If
                Case dralaliaAlarmStatus.dralalia_07_MaintenanceDue
                    If GetInixSetting("Alarms", "Generate Maintenance Due Alarms") = 1 Then
                        Cause = messages(5 + i) & t(i).ToString
                        If PublicDictionariesListsObjects.gActiveAlarms.ContainsKey(s) AndAlso PublicDictionariesListsObjects.gActiveAlarms(s).AlarmStatus = 7 Then
                        Else
                            ' Stamping the reset time on an active prewarn ends it before the due
                            ' alarm replaces it.
                            If PublicDictionariesListsObjects.gActiveAlarms.ContainsKey(s) AndAlso PublicDictionariesListsObjects.gActiveAlarms(s).AlarmStatus = 6 Then
                                PublicDictionariesListsObjects.gActiveAlarms(s).ResettedTime = Now
                            End If
                            GenerateAlarmMessage(AlarmStatus, Node, s, 224, "")
                        End If
                    End If
                Case dralaliaAlarmStatus.dralalia_00_NoAlarm
                    ' When nothing is pending, a message is sent only to clear an active alarm
                    ' that has a different status.
                    If Not PublicDictionariesListsObjects.gActiveAlarms.ContainsKey(s) OrElse PublicDictionariesListsObjects.gActiveAlarms(s).AlarmStatus = AlarmStatus Then
                    Else
                        GenerateAlarmMessage(AlarmStatus, Node, s, 224, "")
                    End If
            End Select

            SetNodeIcon(Node)

        End If

        ' The enum is returned as its integer value.
        Return AlarmStatus

    End Function

    ''' <summary>
    ''' A missing attribute gives an empty string, so each value is taken only when present and
    ''' otherwise keeps its default from ResetCriteria.
    ''' </summary>
    Public Function ReadDataXML(ByVal xn As Xml.XmlElement) As Boolean
        Dim s As String

        ' Basics are always in the Node information

        If gExec Then On Error Resume Next Else On Error GoTo errhnd

        With CType(Node.Tag, clsNodeInfo)

            Description = ReadDescriptionXML(xn)
            Node.Text = xn.GetAttribute("Text")
            .ID = xn.GetAttribute("ID")

            s = xn.GetAttribute("Message")
            ' Line breaks stored as <br /> are turned back into CR LF.
            If s.Length > 0 Then Message = Replace(s, "<br />", vbCrLf)
            s = xn.GetAttribute("Instructions")
            If s.Length > 0 Then Instruction = Replace(s, "<br />", vbCrLf)

            s = xn.GetAttribute("Prewarn1")
            If s.Length > 0 Then Prewarn(1) = Val(s)
            s = xn.GetAttribute("Prewarn2")
            If s.Length > 0 Then Prewarn(2) = Val(s)
            s = xn.GetAttribute("Prewarn3")
            If s.Length > 0 Then Prewarn(3) = Val(s)
            s = xn.GetAttribute("Prewarn4")
            If s.Length > 0 Then Prewarn(4) = Val(s)
            s = xn.GetAttribute("Prewarn5")
            If s.Length > 0 Then Prewarn(5) = Val(s)
            s = xn.GetAttribute("Checked1")
            ' Matches SaveMaintenance, which writes 1 or 0.
            If s.Length > 0 Then Checked(1) = Val(s) <> 0
            s = xn.GetAttribute("Checked2")
            If s.Length > 0 Then Checked(2) = Val(s) <> 0
            s = xn.GetAttribute("Checked3")
            If s.Length > 0 Then Checked(3) = Val(s) <> 0
            s = xn.GetAttribute("Checked4")
            If s.Length > 0 Then Checked(4) = Val(s) <> 0
            s = xn.GetAttribute("Checked5")
            If s.Length > 0 Then Checked(5) = Val(s) <> 0
            s = xn.GetAttribute("BasketsHandled")
            If s.Length > 0 Then BasketsHandledDef = Val(s)
            s = xn.GetAttribute("BasketsDone")
            If s.Length > 0 Then Basketshandled = Val(s)
            ' Commas are turned into periods before parsing, so values saved under a comma culture
            ' still read correctly.
            s = Replace(xn.GetAttribute("OperationTime"), ",", ".")
            If Not s Is Nothing Then If s.Length > 0 Then OperationTimeDef = s
            s = Replace(xn.GetAttribute("AccOperation"), ",", ".")
            If Not s Is Nothing Then If s.Length > 0 Then AccOperationHours = Val(s)

            s = xn.GetAttribute("CalendarInterval")
            If s.Length > 0 Then CalendarIntervalDef = s
            s = xn.GetAttribute("CalendarDate")
            ' The date is stored as an OLE Automation day number.
            If s.Length > 0 Then CalendarDateDef = Date.FromOADate(Val(s))

            s = xn.GetAttribute("GeneratesAlarm")
            ' Any non-empty value sets the flag to True.
            If s.Length > 0 Then GeneratesAlarm = True

            s = Replace(xn.GetAttribute("Periodicity"), ",", ".")
            If Not s Is Nothing Then If s.Length > 0 Then PeriodicityDef = Val(s)

            s = Replace(xn.GetAttribute("HourReset"), ",", ".")
            If Not s Is Nothing Then If s.Length > 0 Then Reset = CDate(Date.FromOADate(Val(s)))
            s = xn.GetAttribute("POSITIONS")
            If s.Length > 0 Then PositionsString = s
            s = xn.GetAttribute("DralaliaBusId")
            If s.Length > 0 Then .DralaliaBusId = Val(s)

        End With

errhnd:
        If gExec OrElse Err.Number <= 0 Then Exit Function
        MsgBox(Err.Description)

    End Function

    Private Function ReadDescriptionXML(ByVal xn As Xml.XmlElement) As String

        ' Reads the optional xml content of the description tag

        If gExec Then On Error Resume Next Else On Error GoTo errhnd

        Dim s As String
        s = ""

        ' Here <br /> becomes a lone CR. After an error, errhnd returns s as it stands, which is
        ' empty unless the assignment completed.
        If Not xn.GetAttribute("Description").Length = 0 Then s = Replace(xn.GetAttribute("Description"), "<br />", vbCr)

errhnd:
        Return s
    End Function


    Public Sub SaveMaintenance()

        ' Saves or creates the XML element containing the maintenance tags.

        If gExec Then On Error Resume Next Else On Error GoTo errhnd

        Dim xn As Xml.XmlElement
        Dim n As Xml.XmlNode
        Dim c As Xml.XmlElement

        ' Requires the node to be registered in XmlByNode. The document itself is not saved here,
        ' so the caller must do that.
        xn = XmlByNode(Node)

        With xn

            .SetAttribute("BasketsDone", Basketshandled.ToString)
            ' Writes the live hour total, including time since Started, as the accumulated value.
            .SetAttribute("AccOperation", Replace(OperationHours.ToString, ",", "."))
            .SetAttribute("Text", Node.Text)
            .SetAttribute("HourReset", Reset.ToOADate.ToString)

            .SetAttribute("Message", Message)
            .SetAttribute("Instructions", Instruction)

            .SetAttribute("Prewarn1", Prewarn(1).ToString)
            .SetAttribute("Prewarn2", Prewarn(2).ToString)
            .SetAttribute("Prewarn3", Prewarn(3).ToString)
            .SetAttribute("Prewarn4", Prewarn(4).ToString)
            .SetAttribute("Prewarn5", Prewarn(5).ToString)

            .SetAttribute("BasketsHandled", BasketsHandledDef.ToString)
            .SetAttribute("OperationTime", OperationTimeDef.ToString)
            .SetAttribute("CalendarInterval", CalendarIntervalDef.ToString)
            .SetAttribute("CalendarDate", CalendarDateDef.ToOADate.ToString)
            .SetAttribute("Periodicity", PeriodicityDef.ToString)

            ' CInt(True) is -1 in Visual Basic, so Math.Abs gives 1 or 0.
            .SetAttribute("Checked1", Math.Abs(CInt(Checked(1))).ToString)
            .SetAttribute("Checked2", Math.Abs(CInt(Checked(2))).ToString)
            .SetAttribute("Checked3", Math.Abs(CInt(Checked(3))).ToString)
            .SetAttribute("Checked4", Math.Abs(CInt(Checked(4))).ToString)
            .SetAttribute("Checked5", Math.Abs(CInt(Checked(5))).ToString)
            .SetAttribute("POSITIONS", PositionsString)

            ' A Control child with default geometry is created only when none exists, so an
            ' existing layout is kept.
            n = .SelectSingleNode("Control")
            If n Is Nothing Then
                c = gDoc.CreateElement("Control")
                c.SetAttribute("Left", "0")
                c.SetAttribute("Top", "0")
                c.SetAttribute("Width", "240")
                c.SetAttribute("Height", "240")
                c.SetAttribute("Backstyle", "0")
                c.SetAttribute("Backcolor", "-2147483643")
                .AppendChild(c)
            End If
        End With

errhnd:
        If gExec OrElse Err.Number <= 0 Then Exit Sub
        MsgBox(Err.Description)

    End Sub

End Class
