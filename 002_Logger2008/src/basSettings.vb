' Keeps the program's settings in two places: a catalog in memory with the defaults, type, range,
' unit and tip of each setting, and a DAO recordset (rSettings) that holds the working values.
' CheckSettingsTable runs before the first read. It can copy values from an XML ".inix" file next
' to the database into the table and then delete the file. It then adds missing rows and removes
' rows not in the catalog. GetInixSetting reads values for EnableTimers and the help text. The
' SaveInixSetting overloads write values back to the current or matching row.
Imports System.xml
Module basSettings
    ''' <summary>
    ''' Set only once the table has been synchronized against a database; until then
    ''' CheckSettingsTable repeats its work on every read.
    ''' </summary>
    Public SettingsChecked As Boolean
    ''' <summary>
    ''' When True, the next CheckSettingsTable call copies the settings from the inix-file into the
    ''' table once; it is cleared before the file is read.
    ''' </summary>
    Friend PopulateSettingsRecordset As Boolean
    ''' <summary>
    ''' Keyed by setting name alone, so names must be unique across groups; Add would throw on a
    ''' repeated name.
    ''' </summary>
    Friend Settings As New Dictionary(Of String, Setting)

    ''' <summary>
    ''' Returns -1 when the setting is not found. Because of On Error Resume Next, a failed lookup
    ''' or conversion leaves the -1 in place rather than raising. Without a recordset, the value
    ''' comes from the dictionary and Group is ignored. With one, both Group and Setting must match
    ''' a row, with quotes doubled for the DAO filter.
    ''' </summary>
    Public Function GetInixSetting(ByVal Group As String, _
    ByVal Setting As String) As Integer

        ' Runs before On Error Resume Next, so errors raised while checking the table still reach
        ' the caller.
        CheckSettingsTable()
        On Error Resume Next
        GetInixSetting = -1
        If rSettings Is Nothing Then
            GetInixSetting = Settings(Setting).Value
        Else
            rSettings.FindFirst("Group = '" & Replace(Group, "'", "''") & "' AND Setting = '" & Replace(Setting, "'", "''") & "'")
            If Not rSettings.NoMatch Then
                GetInixSetting = rSettings.Fields("Value").Value
            End If
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the catalog from scratch, discarding any values loaded earlier. The constructor
    ''' arguments are group, name, default, type, min, max, unit, tip and password flag. "ZeroOrOne"
    ''' entries act as switches, and for several interval settings a value of 0 makes EnableTimers
    ''' leave the matching timer off.
    ''' </summary>
    Private Sub CreateSettingsDictionary()
        Dim key As String, group = ""

        Settings = New Dictionary(Of String, Setting)

        group = "Supervisor"
        key = "Enforce use of supervisor password"
        Settings.Add(key, New Setting(group, key, 1, "ZeroOrOne", 0, 1, "", "Critical operations / modifications will require supervisor password.", True))

        group = "Logger"
        key = "Flag number for Logger presence"
        Settings.Add(key, New Setting(group, key, 0, "Integer", 0, 64, "", "Robot will only load baskets in the machine if this flag is set", True))

        key = "Frequency for sending Flag for Logger presence"
        Settings.Add(key, New Setting(group, key, 60, "Integer", 10, 600, "second", "Flag number 0 disables sending the flag", True))

        key = "Max Database Size MB"
        Settings.Add(key, New Setting(group, key, 1000, "Integer", 100, 2000, "MB", "When the working database exceeds this size, the database will be saved in folder 'Databases' and a new database will started.", True))

        key = "Require Operator Login for Logger"
        Settings.Add(key, New Setting(group, key, 0, "ZeroOrOne", 0, 1, "", "Operator must login when starting and closing Logger.", True))

        key = "Restart Basket Numbering on new Session"
        Settings.Add(key, New Setting(group, key, 1, "ZeroOrOne", 0, 1, "", "", True))

        key = "Reading Interval"
        Settings.Add(key, New Setting(group, key, 100, "Integer", 10, 10000, "millisecond", "reading of poll buffer", True))

        key = "Check DaltaNor Device Interval"
        Settings.Add(key, New Setting(group, key, 5, "Integer", 1, 60, "second", "Frequency for checking presence of the DaltaNor device", True))

        key = "SMS Filter"
        Settings.Add(key, New Setting(group, key, 15, "Integer", 10, 120, "minute", "Do not send SMS for the same reason withing the defined interval.", True))

        key = "Register activation of Accessories"
        Settings.Add(key, New Setting(group, key, 0, "ZeroOrOne", 0, 1, "", "", True))

        group = "Barcode"
        key = "Physical Basket Number"
        Settings.Add(key, New Setting(group, key, 0, "ZeroOrOne", 0, 1, "", "", True))

        key = "Label Associations"
        Settings.Add(key, New Setting(group, key, 0, "ZeroOrOne", 0, 1, "", "Program numbers can be associated to barcode label keys in an external file.", True))

        key = "Show big label with latest good reading"
        Settings.Add(key, New Setting(group, key, 30, "Integer", 0, 60, "second", "", True))

        group = "Instruments"
        key = "Instruments Form Refresh Interval"
        Settings.Add(key, New Setting(group, key, 5, "Integer", 0, 60, "second", "", False))

        key = "Graph Refresh Interval"
        Settings.Add(key, New Setting(group, key, 10, "Integer", 0, 60, "second", "", False))

        key = "Save Value Interval"
        Settings.Add(key, New Setting(group, key, 10, "Integer", 1, 60, "second", "", True))

        key = "Request Setpoint every"
        Settings.Add(key, New Setting(group, key, 10, "Integer", 0, 60, "minute", "", False))

        key = "Filter instrument values"
        Settings.Add(key, New Setting(group, key, 15, "Integer", 0, 600, "second", "Instrument values arrive very frequently." & vbCrLf & "To reduce the Logger workload, set this value to an acceptable time for updating instrument values.", False))

        group = "Alarms"
        key = "Sound on Trigger and Reset"
        Settings.Add(key, New Setting(group, key, 1, "ZeroOrOne", 0, 1, "", "", True))

        key = "Mark baskets with Alarms"
        Settings.Add(key, New Setting(group, key, 1, "ZeroOrOne", 0, 1, "", "", True))

        key = "Generate Maintenance Due Alarms"
        Settings.Add(key, New Setting(group, key, 1, "ZeroOrOne", 0, 1, "", "", True))

        key = "Generate Maintenance Prewarn"
        Settings.Add(key, New Setting(group, key, 1, "ZeroOrOne", 0, 1, "", "", False))

        key = "Maintenance Alarm Check Interval"
        Settings.Add(key, New Setting(group, key, 10, "Integer", 0, 60, "second", "", False))

        key = "Alarms Form Refresh Interval"
        Settings.Add(key, New Setting(group, key, 10, "Integer", 0, 60, "second", "", False))

        key = "Open Alarms window when alarm is triggered"
        Settings.Add(key, New Setting(group, key, 1, "ZeroOrOne", 0, 1, "", "", False))

        group = "Basket Printouts"
        key = "Start Basket Printouts Silently"
        Settings.Add(key, New Setting(group, key, 0, "ZeroOrOne", 0, 1, "", "If 0, start Basket Printout Dialog with Ctrl+P or the Toolbar button", True))

        group = "Main Form"
        key = "Main Form Refresh Interval"
        Settings.Add(key, New Setting(group, key, 1, "Integer", 1, 60, "second", "Enabling of controls and updating of graphical interface", False))


        group = "Colors"
        key = "Tree background color"
        ' Colors are stored as a packed ARGB integer, so they fit the same Integer Value field;
        ' min and max are unused for this type.
        Settings.Add(key, New Setting(group, key, Color.FromArgb(220, 220, 255).ToArgb, "Color", 0, 0, "color", "", False))

    End Sub
    ''' <summary>
    ''' Walks the whole recordset and returns each group name once, in the order first met. The
    ''' cursor is left at EOF.
    ''' </summary>
    Public Function GetGroups() As List(Of String)
        Dim group As String

        rSettings.MoveFirst()
        GetGroups = New List(Of String)
        Do Until rSettings.EOF
            group = rSettings.Fields("Group").Value.ToString
            If Not GetGroups.Contains(group) Then
                GetGroups.Add(group)
            End If
            rSettings.MoveNext()
        Loop
    End Function
    ''' <summary>
    ''' Builds an HTML fragment for the record under the rSettings cursor, so the caller must
    ''' position it first. Type, Min, Max and Unit come from the table; the password flag, the value
    ''' shown as default and the tip come from the dictionary. The dictionary is rebuilt when the
    ''' name is missing; if the name is still absent, the lookup throws.
    ''' </summary>
    Private Function ProduceTextForHelp(ByVal r As DAO.Recordset) As String
        Dim setg As String
        Dim sett As Setting, Txt As String = ""
        Dim Tip As String
        Dim Typ, unt As String, x As String
        Dim splits() As String, i As Integer

        If Settings.Count = 0 Then
            CreateSettingsDictionary()
        End If
        setg = rSettings.Fields("Setting").Value.ToString
        If Not Settings.ContainsKey(setg) Then
            CreateSettingsDictionary()
        End If
        sett = Settings(setg)
        If sett.Password Then
            Txt = "Requires Password"
        End If
        unt = rSettings.Fields("Unit").Value.ToString
        Typ = rSettings.Fields("Type").Value.ToString
        Txt &= "<p>" & gTR("Type") & " = " & gTR(Typ)
        ' Switches have a fixed 0/1 range, so only other types show Min and Max.
        If Typ <> "ZeroOrOne" Then
            Txt &= "<br/>" & gTR("Min") & " = " & rSettings.Fields("Min").Value.ToString & _
                                "<br/>" & gTR("Max") & " = " & rSettings.Fields("Max").Value.ToString
        End If
        If unt.Length > 0 Then
            Txt &= "<br/>" & gTR("Unit") & " = " & gTR(unt)
        End If
        Txt &= "<br/>" & gTR("Default value") & " = " & sett.Value.ToString
        Txt &= "</p><p>"

        ' Line feeds are dropped and the tip is split on carriage returns, so each line is
        ' translated on its own. For example, the two-line "Filter instrument values" tip gives
        ' two translated sentences joined by spaces.
        Tip = Replace(sett.Tip, vbLf, "")
        splits = Split(Tip, vbCr)
        For i = 0 To splits.Length - 1
            x = splits(i)
            Txt &= gTR(x) & " "
        Next
        Return Txt & "</p>"
    End Function
    ''' <summary>
    ''' Returns the setting names of one group and fills desc with the matching help texts at the
    ''' same indexes. Help is produced before MoveNext because ProduceTextForHelp reads the current
    ''' record. For a group with no rows, x is -1 and both arrays come back empty.
    ''' </summary>
    Public Function GetSettingsAndDescriptionsPerGroup(ByVal Group As String, ByRef desc() As String) As String()
        Dim l As New List(Of String)
        Dim l2 As New List(Of String)
        Dim Items() As String
        Dim x As Integer

        rSettings.MoveFirst()
        Do Until rSettings.EOF
            If rSettings.Fields("Group").Value.ToString = Group Then
                l2.Add(rSettings.Fields("Setting").Value.ToString)
                l.Add(ProduceTextForHelp(rSettings))
            End If
            rSettings.MoveNext()
        Loop
        x = l2.Count - 1

        ReDim Items(x)
        ReDim desc(x)
        For n As Integer = 0 To l2.Count - 1
            Items(n) = l2(n)
            desc(n) = l(n)
        Next
        Return Items
    End Function
    ''' <summary>
    ''' Timers that talk to the device follow TransMissionOngoing. Most display and saving timers
    ''' also run during simulation. The setpoint request, treatment and subscription timers run only
    ''' while transmitting.
    ''' </summary>
    Public Sub EnableTimers()
        Dim ok As Boolean
        Dim ms As Integer

        ok = TransMissionOngoing
        'Check the flag number that indicates to Robot that Logger 2008 is functioning
        ms = GetInixSetting("Logger", "Flag number for Logger presence")
        ' Flag number 0 means the presence flag is not sent at all.
        If ms = 0 Then
            'Flag number 0, do not send the flag
            frmLogger.tmrLoggerPresent.Enabled = False
        Else
            frmLogger.tmrLoggerPresent.Enabled = ok
            ' Seconds become milliseconds, so a stored 60 gives an interval of 60000; a stored 0
            ' falls back to one minute.
            ms = 1000 * GetInixSetting("Logger", "Frequency for sending Flag for Logger presence")
            If ms = 0 Then ms = 60000
            frmLogger.tmrLoggerPresent.Interval = ms
        End If

        ms = 1000 * GetInixSetting("Instruments", "Save Value Interval")
        ' A stored 0 falls back to a ten-second save interval rather than disabling saving.
        If ms = 0 Then ms = 10000
        frmLogger.tmrSaveValues.Enabled = ok Or SimulationOnGoing
        frmLogger.tmrSaveValues.Interval = ms

        ms = 1000 * GetInixSetting("Instruments", "Instruments Form Refresh Interval")
        ' For the refresh timers, 0 disables the timer. The interval is assigned only when
        ' positive, so a disabled timer keeps its previous interval.
        If ms > 0 Then
            frmInstruments.tmrRefresh.Interval = ms
        End If
        frmInstruments.tmrRefresh.Enabled = (ok Or SimulationOnGoing) And ms > 0

        ms = 1000 * GetInixSetting("Instruments", "Graph Refresh Interval")
        If ms > 0 Then
            frmInstruments.tmrGraph.Interval = ms
        End If
        frmInstruments.tmrGraph.Enabled = (ok Or SimulationOnGoing) And ms > 0

        ' This setting is in minutes, so the default 10 becomes 600000 ms.
        ms = 60000 * GetInixSetting("Instruments", "Request Setpoint every")
        If ms > 0 Then
            frmLogger.tmrSetpoint.Interval = ms
        End If
        frmLogger.tmrSetpoint.Enabled = ok And ms > 0

        ms = 1000 * GetInixSetting("Alarms", "Maintenance Alarm Check Interval")
        If ms > 0 Then
            frmLogger.tmrMaintenance.Interval = ms
        End If
        frmLogger.tmrMaintenance.Enabled = (ok Or SimulationOnGoing) And ms > 0

        ms = 1000 * GetInixSetting("Alarms", "Alarms Form Refresh Interval")
        If ms > 0 Then
            frmAlarms.tmrRefresh.Interval = ms
        End If
        frmAlarms.tmrRefresh.Enabled = (ok Or SimulationOnGoing) And ms > 0

        ms = 1000 * GetInixSetting("Barcode", "Show big label with latest good reading")
        If ms > 0 Then
            frmLogger.tmrBarcode.Interval = ms
        End If
        frmLogger.tmrBarcode.Enabled = (ok Or SimulationOnGoing) And ms > 0

        frmLogger.tmrTreat.Enabled = ok
        frmLogger.tmrSubscriptions.Enabled = ok
        frmLogger.tmrResidence.Enabled = ok Or SimulationOnGoing
        frmLogger.tmrSimulate.Enabled = SimulationOnGoing

    End Sub

    ''' <summary>
    ''' Overwrites each catalog value with the value GetInixSetting returns for it, skipping -1. It
    ''' does nothing when no inix document was loaded.
    ''' </summary>
    Friend Sub PopulateInixFileValues()
        If IniDoc IsNot Nothing Then
            Dim root As xml.XmlElement
            Dim val As Integer

            root = IniDoc.DocumentElement
            For Each sett As Setting In Settings.Values
                val = GetInixSetting(sett.Group, sett.Key)
                If val <> -1 Then
                    sett.Value = val
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Migration, if requested, comes first. The catalog is then filled if empty, and the table is
    ''' made to hold exactly one row per catalog name. Rows are added for missing names, matched by
    ''' name only, and rows with unknown names are deleted.
    ''' </summary>
    Private Sub CheckSettingsTable()
        Dim b As Boolean, sett As Setting, ex As Exception, ss As String

        If SettingsChecked Then
            Exit Sub
        End If
        If PopulateSettingsRecordset Then
            'Move data from inix-file to database

            b = True
            ' Cleared before ReadInixFile, because reading file values calls GetInixSetting, which
            ' calls back into this method; the flag stops the migration from starting again.
            PopulateSettingsRecordset = False
            ' The file counts as unreadable only when it exists but did not load; a missing file
            ' does not block the migration.
            If ReadInixFile() Is Nothing AndAlso fso.FileExists(IniFilePath) Then b = False
            For Each sett In Settings.Values
                If Not AddSettingToTable(sett) Then
                    b = False
                End If
            Next
            Try
                ' The inix-file is deleted only when it was read and every setting was copied; a
                ' failed copy is logged and the file is kept.
                If b Then fso.DeleteFile(IniFilePath)
            Catch ex
            End Try

            If b Then
                LogEvent("Moved inix-file to database")
            Else
                LogEvent("Problems moving inix-file to database")
            End If
        End If
        If Settings.Count = 0 Then
            CreateSettingsDictionary()
        End If
        If gDB IsNot Nothing AndAlso rSettings IsNot Nothing Then
            For Each sett In Settings.Values
                rSettings.FindFirst("Setting = '" & Replace(sett.Key, "'", "''") & "'")
                If rSettings.NoMatch Then
                    If Not AddSettingToTable(sett) Then
                        ' Stop only breaks into the debugger when gExec is False; otherwise a
                        ' failed insert is passed over.
                        If Not gExec Then
                            Stop
                        End If
                    End If
                End If
            Next
            rSettings.MoveFirst()
            Do Until rSettings.EOF
                ss = rSettings.Fields("Setting").Value.ToString
                If Not Settings.ContainsKey(ss) Then
                    rSettings.Delete()
                End If
                rSettings.MoveNext()
            Loop
            ' Set only after a completed synchronization, so later reads skip all of this work.
            SettingsChecked = True
        End If
    End Sub 'CheckSettingsTable
    ''' <summary>
    ''' Appends one row from a catalog entry and returns False if the row could not be written. The
    ''' Value field has its own Try, so a failed value conversion is reported but the row is still
    ''' saved and the result stays True.
    ''' </summary>
    Private Function AddSettingToTable(ByVal s As Setting) As Boolean

        AddSettingToTable = True
        Try
            rSettings.AddNew()
            rSettings.Fields("Setting").Value = s.Key
            rSettings.Fields("Group").Value = s.Group
            rSettings.Fields("Password").Value = s.Password
            rSettings.Fields("Tip").Value = s.Tip
            rSettings.Fields("Max").Value = s.Max
            rSettings.Fields("Min").Value = s.Min
            Try
                rSettings.Fields("Value").Value = s.Value
            Catch ex As Exception
                If Not gExec Then
                    MsgBox(ex.Message)
                End If
            End Try

            rSettings.Fields("Type").Value = s.Type
            rSettings.Fields("Unit").Value = s.Unit
            rSettings.Update()

        Catch ex As Exception
            'Problem of conversion Booleantypes Access-SQL
            AddSettingToTable = False
            If Not gExec Then
                MsgBox(ex.Message)
            End If
        End Try

    End Function
    ''' <summary>
    ''' Loads the inix document only once and caches it in IniDoc. The catalog is rebuilt first so
    ''' that file values overwrite fresh defaults. A load failure leaves IniDoc as Nothing, which
    ''' the caller uses to tell an unreadable file from a missing one.
    ''' </summary>
    Private Function ReadInixFile() As XmlDocument
        Dim path As String

        path = IniFilePath()
        If path = "" Then
            Return Nothing
        End If

        If IniDoc Is Nothing Then
            CreateSettingsDictionary()
            Try
                IniDoc = New XmlDocument
                IniDoc.Load(path)
            Catch ex As Exception
                IniDoc = Nothing
            End Try
            PopulateInixFileValues()
        End If
        Return IniDoc
    End Function
    ''' <summary>
    ''' Writes value into the current record of r. Errors are shown only when gExec is False and are
    ''' otherwise swallowed.
    ''' </summary>
    Public Sub SaveInixSetting(ByVal value As Integer, ByVal r As DAO.Recordset)
        Try
            r.Edit()
            r.Fields("Value").Value = value
            r.Update()
        Catch ex As Exception
            If Not gExec Then
                MsgBox(ex.Message)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Finds the row by both group and name; when none matches, nothing is written and no error is
    ''' raised.
    ''' </summary>
    Public Sub SaveInixSetting(ByVal value As Integer, ByVal group As String, ByVal setting As String)
        Dim r As DAO.Recordset = rSettings

        Try
            r.FindFirst("Group = '" & Replace(group, "'", "''") & "' AND Setting = '" & Replace(setting, "'", "''") & "'")
            If Not r.NoMatch Then
                SaveInixSetting(value, r)
            End If
        Catch ex As Exception
            If Not gExec Then
                MsgBox(ex.Message)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Copies every catalog value into the table. When gExec is True, errors in the loop are
    ''' skipped; otherwise they are raised.
    ''' </summary>
    Public Sub SaveAllSettings()
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        For Each s As Setting In Settings.Values
            SaveInixSetting(s.Value, s.Group, s.Key)
        Next
    End Sub
    ''' <summary>
    ''' Puts the inix-file beside the file returned by CurrentPath, with the same base name:
    ''' "…\Logger.mdb" gives "…\Logger.inix". It returns "" when CurrentPath is empty.
    ''' </summary>
    Public Function IniFilePath() As String

        IniFilePath = CurrentPath()
        If IniFilePath.Length = 0 Then
            Return ""
        End If
        IniFilePath = fso.GetParentFolderName(IniFilePath) & "\" & fso.GetBaseName(IniFilePath) & ".inix"
    End Function

    ''' <summary>
    ''' One catalog entry. Value is the only field changed after construction, by the inix import.
    ''' Type is one of "ZeroOrOne", "Integer" or "Color", and Min and Max bound the value for the
    ''' non-switch types.
    ''' </summary>
    Public Class Setting
        Friend Group As String = "", Key As String = ""
        Friend Value As Integer
        Friend Type As String
        Friend Min As Integer, Max As Integer
        Friend Unit As String = "", Tip As String = ""
        Friend Password As Boolean
        Public Sub New(ByVal grp As String, ByVal ky As String, _
            ByVal val As Integer, ByVal typ As String, ByVal mini As Integer, _
            ByVal maxi As Integer, ByVal unt As String, Optional ByVal tp As String = "", _
            Optional ByVal p As Boolean = False)

            Group = grp
            Key = ky
            Value = val
            Type = typ
            Min = mini
            Max = maxi
            Unit = unt
            Tip = tp
            Password = p
        End Sub
    End Class
End Module
