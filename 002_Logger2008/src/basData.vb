' Keeps the logger's DAO (Jet .mdb) data layer: one working database per opened cmgx file, plus
' the application's template database, with module-wide recordsets that the session, basket,
' visit, alarm and instrument routines write through. OpenDatabase derives the .mdb path and
' creates the file from the template when it is missing. It then runs the schema upgrades in
' CheckWorkingDatabase and only after that opens the shared recordsets, so every save routine
' assumes OpenDatabase has succeeded. StartStopSession opens and closes the Session rows, and the
' writers tag their rows with CurrentSession; several of them do nothing while it is 0. Backups
' copy the working file to numbered files, and StartNewDatabase archives the file and restarts
' from the template when CheckDataBaseSize finds it too large.
Imports Scripting
Imports dao
Imports System.IO
Module basData
    ''' <summary>
    ''' Single DAO engine used by every OpenDatabase call in this module; ConnectFactoryMode changes
    ''' its SystemDB and default user only briefly.
    ''' </summary>
    Public dbe As DBEngine = New DBEngineClass
    ''' <summary>
    ''' Working database of the current cmgx file; Nothing until OpenDatabase succeeds, and replaced
    ''' each time OpenDatabase runs.
    ''' </summary>
    Public gDB As Database = Nothing
    ''' <summary>
    ''' Template database Logger2008.mdb from the application folder, opened on demand by
    ''' CheckWorkingDatabase; CheckOperatorsTable upgrades its Operators table.
    ''' </summary>
    Public gLDB As Database = Nothing
    ''' <summary>
    ''' Reset to 0 together with gBasketsCounter when a session starts and the Logger setting asks
    ''' for renumbering.
    ''' </summary>
    Public gGhostCounter As Integer = 0
    ''' <summary>
    ''' Dynaset over the whole Baskets table of gDB, reopened by OpenDatabase and StartStopSession;
    ''' SaveBasket, SaveBarcode and RemoveFalseBasket locate rows in it by Counter.
    ''' </summary>
    Private rBaskets As Recordset
    Private rVisits As Recordset
    ''' <summary>
    ''' rVisitValues and rExposures are written only by SaveVisitValues and SaveExposures, which
    ''' SaveVisit calls after its own row is stored.
    ''' </summary>
    Private rVisitValues As Recordset
    Private rExposures As Recordset
    ''' <summary>
    ''' Shared by both SaveInstrumentValue overloads and returned as it is by GetInstruments.
    ''' </summary>
    Private rInstruments As Recordset
    Private rObjects As Recordset
    ''' <summary>
    ''' Opened again by MakeSettingsTable on every CheckWorkingDatabase pass.
    ''' </summary>
    Public rSettings As Recordset
    ''' <summary>
    ''' Session rows are found by their Counter, which CurrentSession holds.
    ''' </summary>
    Public rSessions As Recordset
    ''' <summary>
    ''' OpenDatabase opens rAlarms over all alarms, and StartStopSession reopens it over the new
    ''' session's alarms only; GetAlarms(True) hands out whichever is current.
    ''' </summary>
    Public rAlarms As Recordset
    Public rInterventions As Recordset
    ''' <summary>
    ''' Appended as ";pwd=" when the working database and archived copies are opened.
    ''' </summary>
    Public pwd As String
    Public gBasketsCounter As Integer
    ''' <summary>
    ''' Counter of the open Session row; 0 means no session is running.
    ''' </summary>
    Public CurrentSession As Integer
    Public CurrentSessionStarted As Date
    ''' <summary>
    ''' Exit time of the last basket saved by SaveBasket, used for its Difference field; cleared
    ''' when a session starts.
    ''' </summary>
    Private PreviousUnloadedBasket As Date

    ''' <summary>
    ''' Tries the backup folder from LogSettings first when its Backup/Database value is "1", then
    ''' each folder listed in BackupDatabasePath.txt, stopping at the first copy that saveBackup
    ''' reports as done. The warning box appears only when the list file exists and no attempt
    ''' succeeded; single failures are logged by saveBackup or below.
    ''' </summary>
    Public Sub SaveBackupDatabase()
        Dim SwapPath As String = ""
        If Not fso.FileExists(SwapPath) Then
            If LogSettings...<Backup>.<Database>.@Value = "1" Then
                SwapPath = LogSettings...<Database>.<Path>.@Value
                If Directory.Exists(SwapPath) Then
                    Dim s As String = saveBackup(SwapPath)
                    If s.Length = 0 Then Exit Sub
                End If
            End If
        End If

        SwapPath = gAppPath & "\BackupDatabasePath.txt"
        If fso.FileExists(SwapPath) Then
            Dim ts As TextStream = fso.OpenTextFile(SwapPath, IOMode.ForReading)
            If ts.AtEndOfStream Then
                LogEvent("Backup of database failed: File '" & SwapPath & "' is empty.")
                ts.Close()
            Else
                Dim ss As String = ts.ReadAll
                ts.Close()
                ' Normalising CrLf to Cr lets one Split handle files written with either of these
                ' line endings.
                ss = Replace(ss, vbCrLf, vbCr)
                For Each s As String In Split(ss, vbCr)
                    s = s.Trim
                    If s.Length > 0 Then
                        ' Tabs are removed anywhere in the line, and only lines containing a
                        ' backslash are taken as folder paths; other lines are skipped silently.
                        Dim path As String = Replace(s, vbTab, "").Trim
                        If path Like "*\*" Then
                            If Not fso.FolderExists(path) Then
                                Try
                                    ' A folder that cannot be created is logged, and the line is
                                    ' then passed over by the FolderExists check below.
                                    fso.CreateFolder(path)
                                Catch ex As Exception
                                    LogEvent("Backup of database failed: Could not create folder '" & path & "'")
                                End Try
                            End If
                            If fso.FolderExists(path) Then
                                Dim sMsg As String = saveBackup(path)
                                ' saveBackup returns an empty string on success, so the first
                                ' folder that takes the copy ends the whole routine.
                                If sMsg.Length = 0 Then Exit Sub
                            End If
                        End If
                    End If
                Next
                ' Reached only when every listed line was skipped or its copy failed.
                LogEvent("Backup of database failed: Could not find a backup folder!")
            End If
            MsgBox("There were problems saving the backup of the database." & vbCrLf & _
                   "Please see Log.txt for details." & vbCrLf & _
                   "Contact  IT department.", MsgBoxStyle.OkOnly + vbExclamation)
        End If
    End Sub
    ''' <summary>
    ''' Copies the working database file gDB.Name into folder sp as &lt;base&gt;_NNNN.mdb and
    ''' returns "" on success or the logged error text on failure. The number starts one above the
    ''' LatestIndex value kept in the registry and rises past files that already exist. For example,
    ''' LatestIndex 3 with L1_0004.mdb present gives L1_0005.mdb, and 5 is saved as the new
    ''' LatestIndex.
    ''' </summary>
    Private Function saveBackup(ByVal sp As String) As String
        ' Dropping one trailing backslash keeps the joined path from holding a double separator.
        If sp.EndsWith("\") Then sp = Mid(sp, 1, sp.Length - 1)
        Dim BinFInd As Integer = CInt(Val(GetSetting(My.Application.Info.Title, "BackupDatabase", "LatestIndex", "0"))) + 1

        Dim Path As String = gDB.Name
        Dim SwapPath As String = sp & "\" & fso.GetBaseName(Path) & "_"

        Do While fso.FileExists(SwapPath & BinFInd.ToString("0000") & ".mdb")
            BinFInd += 1
        Loop
        SwapPath &= BinFInd.ToString("0000") & ".mdb"

        Try
            fso.CopyFile(Path, SwapPath)
            ' LatestIndex is advanced only after a successful copy, so a failed attempt leaves the
            ' stored index unchanged.
            SaveSetting(My.Application.Info.Title, "BackupDatabase", "LatestIndex", BinFInd.ToString)
            LogEvent("Backup of database succeeded '" & SwapPath & "'")
            Return ""
        Catch ex As Exception
            Dim s As String = "Backup of database failed: '" & SwapPath & "': " & ex.Message
            LogEvent(s)
            Return s
        End Try
    End Function
    ''' <summary>
    ''' Brings an opened working database up to the current schema before OpenDatabase opens its
    ''' recordsets. The template is opened first if needed, because CheckOperatorsTable also edits
    ''' it. Each step checks for itself whether its work is already done, through the table
    ''' definitions or a registry flag.
    ''' </summary>
    Private Sub CheckWorkingDatabase(ByVal path As String)
        If gLDB Is Nothing Then OpenLogger2008DataBase()
        CheckFields()
        MakeExposuresTable()
        MakeSettingsTable(gDB)
        MakeAlarmCheckmarksTable(gDB, path)
        CheckOperatorsTable()
        TranslateAlarmsDescription()
    End Sub
    ''' <summary>
    ''' Creates a field of the given type and appends it to td.Fields; allowNull False makes it
    ''' required. On a table already in the database the column is added at once.
    ''' </summary>
    Private Function AddField(ByVal Name As String, ByVal Type As DataTypeEnum, ByVal td As TableDef, ByVal allowNull As Boolean) As Field
        Dim f As Field = td.CreateField(Name, Type)
        f.Required = Not allowNull
        td.Fields.Append(f)
        Return f
    End Function
    ''' <summary>
    ''' Adds columns that older working databases lack. DAO raises an error for an unknown field
    ''' name, so each lookup is wrapped in an empty Try, and a Nothing result means the column is
    ''' missing.
    ''' </summary>
    Private Sub CheckFields()
        Dim tb As TableDef = gDB.TableDefs("Instruments")
        Dim f As Field = Nothing
        If Not tb Is Nothing Then
            Try : f = tb.Fields("SetPoint") : Catch ex As Exception : End Try
            If f Is Nothing Then f = AddField("SetPoint", DataTypeEnum.dbDouble, tb, True)
        End If

        tb = gDB.TableDefs("Baskets")
        f = Nothing
        Try : f = tb.Fields("Number") : Catch ex As Exception : End Try
        If f Is Nothing Then
            f = AddField("Number", DataTypeEnum.dbLong, tb, True)
            ' The new Number column is filled once. Rows are walked in recordset order and
            ' numbered 1, 2, … within each run of equal SessionID, so SessionID values 5, 5, 6, 5
            ' become 1, 2, 1, 1, because the count restarts whenever SessionID differs from the
            ' previous row.
            Dim rs As Recordset = gDB.OpenRecordset("Baskets", RecordsetTypeEnum.dbOpenDynaset)
            With rs
                If Not .EOF Then .MoveFirst()
                Dim counter As Integer = 0
                Dim Session As Integer = 0
                Dim jndex As Integer = 0
                Do While Not .EOF
                    jndex = CInt(GetNumericField("SessionID", rs))
                    If Not Session = jndex Then : Session = jndex : counter = 0 : End If
                    counter += 1
                    Try
                        .Edit()
                        .Fields("Number").Value = counter
                        .Update(1, False)
                    Catch ex As Exception
                        Stop
                    End Try
                    .MoveNext()
                Loop
            End With
        End If

        ' tb still refers to Baskets here; when its Barcodes column exists, its DefaultValue is
        ' set to an empty string.
        f = Nothing
        Try : f = tb.Fields("Barcodes") : Catch ex As Exception : End Try
        If Not f Is Nothing Then
            f.DefaultValue = ""
        End If
    End Sub
    ''' <summary>
    ''' Creates the Exposures table when gDB lacks it, with non-unique indexes on BasketID and
    ''' VisitID, an auto-increment Counter as primary key, and a cascading relation to Visits. The
    ''' table must exist before OpenDatabase opens rExposures on it.
    ''' </summary>
    Private Sub MakeExposuresTable()
        If Not gDB Is Nothing Then
            Dim ee As TableDef = Nothing
            Try : ee = gDB.TableDefs("Exposures") : Catch ex As Exception : End Try
            If ee Is Nothing Then
                ee = New TableDef
                ee.Name = "Exposures"
                Dim f As Field = AddField("BasketID", DataTypeEnum.dbLong, ee, False)
                Dim i As Index = ee.CreateIndex("BasketID")
                i.Unique = False
                i.Fields.Append(i.CreateField("BasketID", , ))
                ee.Indexes.Append(i)
                f = AddField("VisitID", DataTypeEnum.dbLong, ee, False)
                i = ee.CreateIndex("VisitID")
                i.Unique = False
                i.Fields.Append(i.CreateField("VisitID", , ))
                ee.Indexes.Append(i)
                Dim [iF] As IndexFields
                i = ee.CreateIndex("PrimaryKey")
                i.Primary = True
                i.Required = True
                f = AddField("Counter", DataTypeEnum.dbLong, ee, False)
                f.Attributes = FieldAttributeEnum.dbAutoIncrField
                [iF] = i.Fields : [iF].Append(i.CreateField("Counter", , ))
                ee.Indexes.Append(i)
                f = AddField("AccessoryID", DataTypeEnum.dbLong, ee, False)
                f = AddField("Total", DataTypeEnum.dbLong, ee, False)
                f = AddField("Values", DataTypeEnum.dbMemo, ee, True)
                f = AddField("Message", DataTypeEnum.dbMemo, ee, True)
                ' The relation below names Exposures, so the table is appended to the database
                ' first.
                gDB.TableDefs.Append(ee)

                ' The relation pairs Visits(BasketID, Counter) with Exposures(BasketID, VisitID),
                ' so deleting or renumbering a visit cascades to its exposure rows, and an
                ' exposure row can only be stored once its visit row exists.
                Dim r As Relation = gDB.CreateRelation("VisitsExposures", "Visits", "Exposures")
                r.Attributes = RelationAttributeEnum.dbRelationDeleteCascade + RelationAttributeEnum.dbRelationUpdateCascade
                f = r.CreateField("BasketID", DataTypeEnum.dbLong)
                f.Required = True
                r.Fields.Append(f)
                f = r.CreateField("Counter", DataTypeEnum.dbLong)
                f.Required = True
                r.Fields.Append(f)
                r.Fields("BasketID").ForeignName = "BasketID"
                r.Fields("Counter").ForeignName = "VisitID"

                gDB.Relations.Append(r)

                LogEvent("Created table Exposures and its relations")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs once per working database, tracked by a registry flag under its base name, and only
    ''' when CurrentLanguage occurs in the string of French, Spanish and Italian names. The flag is
    ''' saved only in that case, so other languages repeat the check each time. Alarm descriptions
    ''' that start with Exceeding, Insufficient or Failure get that word moved to the end in
    ''' translation. For example, "Exceeding Temperature" becomes " Temperature " plus
    ''' gTR("Exceeding"), keeping the space that followed the word.
    ''' </summary>
    Private Sub TranslateAlarmsDescription()
        If Not gDB Is Nothing Then
            If GetSetting(My.Application.Info.Title, fso.GetBaseName(gDB.Name), "TranslateAlarmsDescription", "0") = "0" Then
                If InStr("Fran" & ChrW(231) & "ais Espa" & ChrW(241) & "ol Italiano", CurrentLanguage) > 0 Then
                    Dim rst As Recordset = gDB.OpenRecordset("Alarms")
                    With rst
                        Do Until .EOF
                            Dim Description As String = .Fields("Description").Value.ToString
                            For Each word As String In New String() {"Exceeding", "Insufficient", "Failure"}
                                If Description.StartsWith(word) Then
                                    ' The rewritten text is what the later words in the list are
                                    ' tested against.
                                    Description = Mid(Description, word.Length + 1) & " " & gTR(word)
                                    .Edit()
                                    .Fields("Description").Value = Description
                                    .Update(1, False)
                                End If
                            Next
                            .MoveNext()
                        Loop
                    End With
                    SaveSetting(My.Application.Info.Title, fso.GetBaseName(gDB.Name), "TranslateAlarmsDescription", "1")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Renames and trims the Operators columns once in the working database, with a flag under its
    ''' base name, and once in the template, with a flag under Databasecheck. Inside each Try, the
    ''' first failing step, such as deleting a column already gone, skips the remaining steps
    ''' without a message.
    ''' </summary>
    Private Sub CheckOperatorsTable()
        If GetSetting(My.Application.Info.Title, fso.GetBaseName(gDB.Name), "Operators", "0") = "0" Then
            If Not gDB Is Nothing Then
                Dim db As TableDef = gDB.TableDefs("Operators")
                Try
                    db.Fields.Delete("Name2")
                    db.Fields.Delete("Last2")
                    db.Fields("Name1").Name = "First Name"
                    db.Fields("Last1").Name = "Last Name"
                    db.Fields("RequirePasswordChangePeriod").Name = "Pass Valid days"
                    db.Fields("Operator").Name = "Login Name"

                    db.Fields("Login name").ValidationRule = "Len([Login name]) > 3"
                Catch ex As Exception
                End Try
            End If
            SaveSetting(My.Application.Info.Title, fso.GetBaseName(gDB.Name), "Operators", "1")
        End If

        If GetSetting(My.Application.Info.Title, "Databasecheck", "Operators", "0") = "0" Then
            If Not gLDB Is Nothing Then
                Dim db As TableDef = gLDB.TableDefs("Operators")
                Try
                    db.Fields("Operator").Name = "Login Name"
                    db.Fields("Login name").ValidationRule = "Len([Login name]) > 3"

                    db.Fields.Delete("Name2")
                    db.Fields.Delete("Last2")
                    db.Fields("Name1").Name = "First Name"
                    db.Fields("Last1").Name = "Last Name"
                    db.Fields("RequirePasswordChangePeriod").Name = "Pass Valid days"
                Catch ex As Exception
                End Try
                ' If any template operator still has the password "test", every password in the
                ' table is replaced by the Base64 SHA-256 hash of the stored text with a fixed
                ' salt. The sub then returns before the Databasecheck flag is saved; the next run
                ' finds no "test" password and saves the flag.
                With gLDB.OpenRecordset("Operators", RecordsetTypeEnum.dbOpenDynaset)
                    Dim password As String
                    Do Until .EOF
                        password = .Fields("Password").Value.ToString
                        If password = "test" Then
                            ' The scan restarts from the first row so that rows before the
                            ' matching one are hashed too.
                            .MoveFirst()

                            Dim p As New Encryption.Hash(Encryption.Hash.Provider.SHA256)
                            Do Until .EOF
                                password = .Fields("Password").Value.ToString
                                .Edit()
                                p.Calculate(New Encryption.Data(password), _
                                            New Encryption.Data("<PASSWORD_SALT>"))
                                .Fields("Password").Value = p.Value.ToBase64
                                .Update(1, False)
                                .MoveNext()
                            Loop
                            Exit Sub
                        End If
                        .MoveNext()
                    Loop
                End With
                SaveSetting(My.Application.Info.Title, "Databasecheck", "Operators", "1")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds the AlarmCheckmarks table, with a long ID primary key, to db when it is missing. The
    ''' once-only registry flag is keyed by the base name of path and is saved even when the table
    ''' already existed, but not when db is Nothing.
    ''' </summary>
    Private Sub MakeAlarmCheckmarksTable(ByVal db As Database, ByVal path As String)
        If GetSetting(My.Application.Info.Title, fso.GetBaseName(path), "MakeAlarmCheckmarksTable", "0") = "0" Then
            If Not db Is Nothing Then
                Dim q As TableDef = Nothing
                Try : q = db.TableDefs("AlarmCheckmarks") : Catch ex As Exception : End Try
                If q Is Nothing Then
                    q = New TableDef
                    q.Name = "AlarmCheckmarks"
                    Dim f As Field = AddField("ID", DataTypeEnum.dbLong, q, False)
                    Dim i As Index = q.CreateIndex("PrimaryKey")
                    i.Primary = True
                    i.Required = True
                    Dim [iF] As IndexFields : [iF] = i.Fields : [iF].Append(i.CreateField("ID", , ))
                    q.Indexes.Append(i)

                    db.TableDefs.Append(q)
                End If
                SaveSetting(My.Application.Info.Title, fso.GetBaseName(path), "MakeAlarmCheckmarksTable", "1")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ensures db has a Settings table keyed on Setting plus Group, then opens rSettings over it.
    ''' PopulateSettingsRecordset is raised both when the table is created here and when it holds no
    ''' rows, and it is never lowered here.
    ''' </summary>
    Private Sub MakeSettingsTable(ByVal db As Database)
        Dim q As TableDef = Nothing
        Try
            q = db.TableDefs("Settings")
        Catch ex As Exception
        End Try
        If q Is Nothing Then
            q = New TableDef
            q.Name = "Settings"
            Dim f As Field = AddField("Setting", DataTypeEnum.dbText, q, False)
            f = AddField("Group", DataTypeEnum.dbText, q, False)
            f = AddField("Tip", DataTypeEnum.dbMemo, q, True)
            f = AddField("Value", DataTypeEnum.dbLong, q, True)
            f = AddField("Type", DataTypeEnum.dbText, q, False)
            f = AddField("Password", DataTypeEnum.dbBoolean, q, False)
            f = AddField("Min", DataTypeEnum.dbInteger, q, False)
            f = AddField("Max", DataTypeEnum.dbInteger, q, False)
            f = AddField("Unit", DataTypeEnum.dbText, q, True)
            db.TableDefs.Append(q)

            ' The index is built on the table definition that is already appended, so appending it
            ' to q.Indexes adds it to the database directly.
            Dim i As Index = q.CreateIndex("PrimaryKey")
            i.Primary = True
            i.Required = True
            Dim [iF] As IndexFields
            [iF] = i.Fields : [iF].Append(i.CreateField("Setting", , ))
            [iF].Append(i.CreateField("Group", , ))
            q.Indexes.Append(i)

            PopulateSettingsRecordset = True
        End If

        rSettings = db.OpenRecordset("Settings", RecordsetTypeEnum.dbOpenDynaset)
        ' A new recordset is checked anew, e.g. that of the empty database StartNewDatabase opens.
        SettingsChecked = False
        If rSettings.RecordCount = 0 Then PopulateSettingsRecordset = True
    End Sub
    ''' <summary>
    ''' Closes the running session, if any, and when Start is True opens a new Session row and
    ''' resets the per-session state. It raises an error when no XML document is loaded or the
    ''' working database cannot be reopened, and otherwise returns True. Outside a simulation, a
    ''' missing gDB, or one still pointing at the simulation database, is first replaced by the
    ''' database of CurrentPath.
    ''' </summary>
    Public Function StartStopSession(ByVal Start As Boolean, Optional ByVal Force As Boolean = False) As Boolean
        If basXML.gDoc Is Nothing Then Err.Raise(-2147220503, , "No file opened!")
        ' During a simulation, the currently open gDB is kept as it is.
        If SimulationOnGoing Then
        Else
            If gDB Is Nothing OrElse gDB.Name.ToLower = GetSimDataBasePath.ToLower Then
                If Not OpenDatabase(CurrentPath) Then Err.Raise(-2147220504, , "Could not open database!")
            End If
        End If
        With rSessions
            Dim sx As String = Nothing

            If Not Start Then
                ' Stopping first writes every basket still in the line with Remark set and
                ' BeforeDestroy, which gives unexited baskets an exit time and the incomplete
                ' note, then empties every node's basket list.
                For Each b As Basket In gBaskets
                    b.Remark = True
                    SaveBasket(b, True)
                Next b

                For Each n As TreeNode In RobotAndLiftoutNodesByAddress.Values
                    CType(n.Tag, clsNodeInfo).Baskets = New List(Of Basket)
                Next
                For Each ni As clsNodeInfo In NodeInfosByPosID.Values
                    ni.Baskets = New List(Of Basket)
                Next
                For Each ni As clsNodeInfo In GetNodeInfosOfXmlName("Cleaning_Line", Nothing, False, "")
                    ni.Baskets = New List(Of Basket)
                Next
                ShutDownAccessories()
            End If

            ' Closing comes before any new row is added: it stamps End, counts that session's
            ' baskets and records the closing operator unless the close is forced.
            If CurrentSession > 0 Then
                .FindFirst("Counter=" & CurrentSession)
                If Not .NoMatch Then
                    .Edit()
                    .Fields("End").Value = gNow.ToOADate
                    sx = "SELECT * FROM Baskets WHERE SessionID=" & CurrentSession
                    Dim rB As Recordset = gDB.OpenRecordset(sx, RecordsetTypeEnum.dbOpenDynaset)
                    ' MoveLast makes RecordCount cover the whole dynaset; before it, DAO counts
                    ' only the rows visited so far.
                    If Not rB.EOF Then rB.MoveLast()
                    .Fields("Baskets").Value = rB.RecordCount
                    If Not Force Then
                        If gOperator.Length > 0 Then .Fields("OperatorClosing").Value = gOperator
                    End If
                    .Update()
                End If
                ' AddToSessionLog needs CurrentSession, so the forced-close note is written before
                ' CurrentSession is set to 0.
                If Force Then AddToSessionLog(gTR("Forced closed due to communication failure"))
                LogEvent("Success stopping session = " & CurrentSession)
                CurrentSession = 0
            End If
            If Start Then
                .AddNew()
                CurrentSessionStarted = gNow()
                NotRespondingLCIs = New Dictionary(Of Byte, Integer)
                .Fields("Start").Value = CurrentSessionStarted.ToOADate
                ' Jet assigns the auto-number Counter at AddNew, so the new session id can be read
                ' before Update.
                CurrentSession = Val(.Fields("Counter").Value)
                If gOperator.Length > 0 Then .Fields("OperatorOpening").Value = gOperator
                .Update()
                ' Only when this Logger setting equals 1 do the basket and ghost counters restart
                ' at 0.
                If GetInixSetting("Logger", "Restart Basket Numbering on new Session") = 1 Then
                    gBasketsCounter = 0
                    gGhostCounter = 0
                End If
                PreviousUnloadedBasket = Nothing

                gActiveAlarms = New Dictionary(Of UInt16, Alarm)
                gSessionAlarms = New List(Of Alarm)

                ' The basket and visit recordsets are reopened, and rAlarms now holds only alarms
                ' of the new session, which is what GetAlarms(True) then returns.
                rBaskets = gDB.OpenRecordset("Baskets", RecordsetTypeEnum.dbOpenDynaset)
                rVisits = gDB.OpenRecordset("Visits", RecordsetTypeEnum.dbOpenDynaset)
                rAlarms = gDB.OpenRecordset("SELECT * FROM Alarms WHERE SessionID=" & CurrentSession, RecordsetTypeEnum.dbOpenDynaset)
                LogEvent("Success starting new session N° " & CurrentSession)
            End If
        End With
        Return True
    End Function
    ''' <summary>
    ''' Acts only when gExec is set. If the system database file exists, the engine is pointed at it
    ''' with its own default user just long enough to read the workspace count, then its SystemDB,
    ''' user and password are set back. A missing file or any error is shown in a message box.
    ''' </summary>
    Public Sub ConnectFactoryMode()
        If Not gExec Then Exit Sub
        Dim i As Long
        Try
            Const SystemPath As String = "\\fileserver.example\netapp\MSOFFICE\WORKDIR\SYSTEM.MDA"
            If fso.FileExists(SystemPath) Then
                dbe.SystemDB = SystemPath
                dbe.DefaultUser = "factoryuser"
                dbe.DefaultPassword = "<DB_PASSWORD>"
                i = dbe.Workspaces.Count
                dbe.SystemDB = ""
                dbe.DefaultUser = "admin"
                dbe.DefaultPassword = ""
            Else
                MsgBox("Not found" & vbCrLf & SystemPath, MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Appends s to the Log memo of the current Session row, prefixed with the long date and short
    ''' time of gNow and separated from earlier entries by a line break; without a session or a
    ''' matching row, nothing is written.
    ''' </summary>
    Public Sub AddToSessionLog(ByVal s As String)
        If CurrentSession > 0 Then
            rSessions.FindFirst("Counter=" & CurrentSession)
            If Not rSessions.NoMatch Then
                Dim Log As String = rSessions.Fields("Log").Value.ToString
                s = gNow.ToLongDateString & " " & gNow.ToShortTimeString & " - " & s
                If Log.Length > 0 Then
                    Log &= vbCrLf & s
                Else
                    Log = s
                End If
                rSessions.Edit()
                rSessions.Fields("Log").Value = Log
                rSessions.Update()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens into gDB the .mdb of the same name beside cmgxPath, or simPath when given, and opens
    ''' the module's recordsets on it; returns False when the name has no dot or the open fails. For
    ''' example, C:\Lines\L1.cmgx keeps everything up to its last dot and becomes C:\Lines\L1.mdb. A
    ''' previous gDB is closed first, and CheckDataBaseSize at the end can start a new database,
    ''' which reopens through this function.
    ''' </summary>
    Public Function OpenDatabase(ByVal cmgxPath As String, Optional ByVal simPath As String = "") As Boolean
        Dim dbPwd As String = basData.pwd
        Dim pd As String = basData.pwd
        Dim s As String = dbPwd

        Dim LastIndexOfPoint As Integer = InStrRev(cmgxPath, ".")
        If LastIndexOfPoint = 0 Then
            'If the cmgx file has no extension, nothing can be done!
            Return False
        End If
        Dim Path As String = simPath
        If Path.Length = 0 Then Path = Left(cmgxPath, LastIndexOfPoint) & "mdb"

        Dim dt As RecordsetTypeEnum
        Do
            If Not fso.FileExists(Path) Then
                If Not CreateNewDatabase(Path) Then Return False
            End If

            Dim f As Scripting.File = fso.GetFile(Path)
            ' CreateNewDatabase marks new files hidden and system (attributes 6); clearing the
            ' attributes before opening leaves a plain file.
            f.Attributes = 0
            f = Nothing

            If Not gDB Is Nothing Then
                ' The old database is dropped even if Close throws, so gDB stays Nothing unless
                ' the open below succeeds.
                Try : gDB.Close() : Catch ex As Exception : Finally : gDB = Nothing : End Try
            End If
            dt = RecordsetTypeEnum.dbOpenDynaset
            Try
                gDB = dbe.OpenDatabase(Path, False, False, ";pwd=" & s)
            Catch ex As Exception
                Dim Title As String = gTR("Open database")
                MsgBox(Title & vbCrLf & Path & vbCrLf & ex.Message, MsgBoxStyle.Critical, Title)
            End Try

            If Not gDB Is Nothing Then
                ' The schema upgrades run before the recordsets are opened, because Exposures may
                ' only now exist.
                CheckWorkingDatabase(gDB.Name)
                rSessions = gDB.OpenRecordset("Session", dt)
                rBaskets = gDB.OpenRecordset("Baskets", dt)
                rVisits = gDB.OpenRecordset("Visits", dt)
                rAlarms = gDB.OpenRecordset("Alarms", dt)
                rInterventions = gDB.OpenRecordset("Interventions", dt)
                rVisitValues = gDB.OpenRecordset("Visit Values", dt)
                rExposures = gDB.OpenRecordset("Exposures", dt)

                Dim newPath As String = IO.Path.GetDirectoryName(Path) & "\Saved_" & IO.Path.GetFileName(Path)
                If gDB Is Nothing Then
                    System.IO.File.Move(Path, newPath)
                    System.IO.File.Copy(gAppPath & "\Logger2008.mdb", Path)
                Else
                    Exit Do
                End If
            Else
                Return False
            End If
        Loop
        ' Instruments and Objects are opened only after the loop, once gDB is known to be open.
        rInstruments = gDB.OpenRecordset("Instruments", dt)
        rObjects = gDB.OpenRecordset("Objects", dt)
        CheckDataBaseSize()
        Return Not gDB Is Nothing
    End Function
    ''' <summary>
    ''' Opens the template database into gLDB with the password Encrypt returns, and makes sure it
    ''' has the AlarmCheckmarks table. A missing file ends the application; an open error leaves
    ''' gLDB as it was and is shown only when gExec is False.
    ''' </summary>
    Public Function OpenLogger2008DataBase() As Database
        Dim Path As String = gAppPath & "\Logger2008.mdb"
        Dim p As String = Encrypt("64656661756C74", True)
        Dim s As String = p

        If fso.FileExists(Path) Then
            Dim f As Scripting.File = fso.GetFile(Path)
            f.Attributes = 0
            f = Nothing

            Try
                gLDB = dbe.OpenDatabase(Path, False, False, ";pwd=" & s)
                ' The flag key is gLDB.Name, the template's full path, whose base name is
                ' Logger2008.
                MakeAlarmCheckmarksTable(gLDB, gLDB.Name)
            Catch ex As Exception
                If Not gExec Then
                    MsgBox(ex.Message, MsgBoxStyle.Information)
                End If
            End Try
        Else
            MsgBox(gTR("File not found") & vbCrLf & Path, MsgBoxStyle.Critical, gTR("Application will end!"))
            End
        End If
        Return gLDB
    End Function
    ''' <summary>
    ''' Returns "" when r has no current row or the field is Null. An error reading the field, such
    ''' as an unknown name, is shown only when gExec is False and also yields "".
    ''' </summary>
    Public Function GetTextField(ByVal Named As String, ByVal r As Recordset) As String
        GetTextField = ""
        If r.EOF Or r.BOF Then Exit Function
        Try
            If Not r.Fields(Named).Value Is DBNull.Value Then GetTextField = r.Fields(Named).Value.ToString
        Catch ex As Exception
            If Not gExec Then
                MsgBox(ex.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Same pattern for numbers: no current row, Null or a read error gives 0, and Val parses the
    ''' value, so text yields its leading numeric part.
    ''' </summary>
    Public Function GetNumericField(ByVal Named As String, ByVal r As Recordset) As Double
        GetNumericField = Nothing
        If r.EOF Or r.BOF Then Exit Function
        Dim SwapVal As Double
        Try
            If Not r.Fields(Named).Value Is DBNull.Value Then SwapVal = Val(r.Fields(Named).Value)
        Catch ex As Exception
            If Not gExec Then
                MsgBox(ex.Message)
            End If
        End Try
        GetNumericField = SwapVal
    End Function
    ''' <summary>
    ''' No current row, Null or a failed CDate gives the default date of year 1, which callers test
    ''' with .Year = 1 or .Year &gt; 1.
    ''' </summary>
    Public Function GetDateField(ByVal Named As String, ByVal r As Recordset) As Date
        GetDateField = Nothing
        If r.EOF Or r.BOF Then Exit Function
        Dim SwapVal As Date
        Try
            If Not r.Fields(Named).Value Is DBNull.Value Then SwapVal = CDate(r.Fields(Named).Value)
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message & vbCrLf & r.Fields(Named).Value.ToString)
        End Try
        GetDateField = SwapVal
    End Function
    ''' <summary>
    ''' Unlike the other getters there is no Try, so an unknown field name or a value CBool cannot
    ''' convert raises to the caller; no row or Null gives False.
    ''' </summary>
    Public Function GetBooleanField(ByVal Named As String, ByVal r As Recordset) As Boolean
        GetBooleanField = Nothing
        If r.EOF Or r.BOF Then Exit Function
        Dim SwapVal As Boolean
        If Not r.Fields(Named).Value Is DBNull.Value Then SwapVal = CBool(r.Fields(Named).Value)
        GetBooleanField = SwapVal
    End Function
    ''' <summary>
    ''' Checks only with a cmgx path, an open gDB and a loaded XML document. The limit is the Logger
    ''' setting Max Database Size MB times 1,000,000 bytes, so 200 gives 200,000,000. A larger file
    ''' is archived and replaced through StartNewDatabase after a message.
    ''' </summary>
    Public Sub CheckDataBaseSize()
        If Not CurrentPath.Length = 0 Then
            If Not gDB Is Nothing Then
                If Not gDoc Is Nothing Then
                    Dim SizeMB As Integer = GetInixSetting("Logger", "Max Database Size MB")
                    If CInt(fso.GetFile(gDB.Name).Size) > 1000000.0 * SizeMB Then
                        MsgBox(SizeMB & " MB" & vbCrLf & "Starting New Database")
                        StartNewDatabase()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Syncs the Objects table with the tree in frmLogger.tvwBox. The overload below adds a row for
    ''' every node whose ID has none, and then every stored row is checked against NodesByNodeID.
    ''' Nothing happens when the tree is empty.
    ''' </summary>
    Public Sub PopulateObjectsTable()
        If frmLogger.tvwBox.Nodes.Count = 0 Then Exit Sub
        PopulateObjectsTable(frmLogger.tvwBox.Nodes(0))
        With rObjects
            .MoveFirst()
            Do Until .EOF
                ' Rows whose IX is no longer in the tree get Removed set to today, unless a date is
                ' already stored.
                If Not NodesByNodeID.ContainsKey(.Fields("IX").Value) AndAlso GetDateField("Removed", rObjects).Year = 1 Then
                    'Object has been deleted
                    .Edit()
                    .Fields("Removed").Value = gNow.Date
                    .Update()
                End If
                .MoveNext()
            Loop
        End With
    End Sub
    ''' <summary>
    ''' Adds the node's own row first, then recurses into its children, so the whole subtree under
    ''' the root is covered. The recordset is requeried before every search.
    ''' </summary>
    Private Sub PopulateObjectsTable(ByVal n As TreeNode)
        Dim ni As clsNodeInfo = CType(n.Tag, clsNodeInfo)
        rObjects.Requery()
        With rObjects
            .FindFirst("IX=" & ni.ID)
            If .NoMatch Then
                .AddNew()
                .Fields("IX").Value = ni.ID
                ' An empty node info text is filled from the tree node's caption, and "No Name" is
                ' stored only when both are empty.
                If ni.Text.Length = 0 Then ni.Text = n.Text
                Dim ObjectName As String = ni.Text
                If ObjectName.Length = 0 Then ObjectName = "No Name"
                .Fields("Name").Value = ObjectName
                .Fields("Installed").Value = gNow.Date
                Try
                    .Update()
                    LogEvent("Successfully added new object with id " & ni.ID & " (" & ObjectName & ")")
                Catch ex As Exception
                    LogEvent("Could not add new object with id " & ni.ID & " (" & ObjectName & ")")
                    .CancelUpdate()
                End Try
            End If
        End With
        For Each o As TreeNode In n.Nodes
            PopulateObjectsTable(o)
        Next
    End Sub
    ''' <summary>
    ''' Archives the working database into a Databases folder beside the cmgx file and starts over
    ''' with a fresh copy of the template. Returns the archive path, or "" when nothing was archived
    ''' or a step failed. The archive name is the short date, hour, minute and second of gNow, then
    ''' the cmgx base name and .mdb, passed through ReplaceInvalidPathCharacters. Operators are
    ''' carried over from the archive into the new file.
    ''' </summary>
    Public Function StartNewDatabase() As String
        Dim Path As String = ""
        Dim SwapPath As String = CurrentPath()
        If SwapPath.Length > 0 Then
            If gDB Is Nothing Then
                If Not OpenDatabase(SwapPath) Then Return ""
            End If
            If Not gDB Is Nothing Then
                Dim f As String = fso.GetParentFolderName(SwapPath) & "\Databases"
                If Not fso.FolderExists(f) Then fso.CreateFolder(f)
                Dim NewPath As String = gNow.ToShortDateString & " " & _
                                        gNow.Hour.ToString("00") & " " & _
                                        gNow.Minute.ToString("00") & " " & _
                                        gNow.Second.ToString("00") & " " & _
                                        fso.GetBaseName(SwapPath) & _
                                        ".mdb"
                Path = f & "\" & ReplaceInvalidPathCharacters(NewPath)
                If fso.FileExists(Path) Then
                    ' File exists. 
                    MsgBox(gTR("The file already exists") & vbCrLf & Path, MsgBoxStyle.Information)
                Else
                    Cursor.Current = Cursors.WaitCursor
                    fso.CopyFile(gDB.Name, Path, True)
                    Try
                        Dim log As String = gDB.Name
                        ' Every recordset of gDB, including the module's shared ones, is closed so
                        ' that the file can be closed and deleted; OpenDatabase then finds no file
                        ' and creates it from the template.
                        Do While gDB.Recordsets.Count <> 0
                            gDB.Recordsets(0).Close()
                        Loop
                        gDB.Close()
                        gDB = Nothing
                        fso.DeleteFile(log)
                        If OpenDatabase(SwapPath) Then
                            ' The operators come from the archive, the full copy of the old file.
                            If CopyOperatorsTableFrom(Path) Then
                                Return Path
                            Else
                                If Not gExec Then Stop
                            End If
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    End Try
                    Cursor.Current = Cursors.Default
                End If
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Copies operators from the database file into gDB. Each row whose login is neither of the two
    ''' skipped names, and whose login and password pair is absent from gDB, is added with its
    ''' password, PasswordChanged and login. Returns False only when an insert fails, after closing
    ''' both recordsets and the file.
    ''' </summary>
    Public Function CopyOperatorsTableFrom(ByVal file As String) As Boolean
        CopyOperatorsTableFrom = False
        If Not gDB Is Nothing Then
            ' This local gLDB hides the module field, so the module's template database reference
            ' is not changed.
            Dim gLDB As Database = dbe.OpenDatabase(file, False, False, ";pwd=" & basData.pwd)
            Dim rNew As Recordset = gDB.OpenRecordset("SELECT * FROM Operators ORDER BY ID", RecordsetTypeEnum.dbOpenDynaset)
            Dim rLast As Recordset = gLDB.OpenRecordset("SELECT * FROM Operators ORDER BY ID", RecordsetTypeEnum.dbOpenDynaset)
            rNew.MoveFirst()
            rLast.MoveFirst()
            Do Until rLast.EOF
                Dim login As String = rLast.Fields("[Login name]").Value.ToString
                ' Only the logins "Operator Opening" and "Operator Closing" are skipped.
                ' SaveIntervention stores "Operator Opening" when nobody is logged in.
                If login <> "Operator Opening" AndAlso login <> "Operator Closing" Then
                    ' Single quotes are doubled so that logins or passwords containing one still
                    ' form a valid criteria string.
                    Dim s As String = "[Login Name] = '" & Replace(login, "'", "''") & _
                                      "' AND Password = '" & Replace(rLast.Fields("Password").Value.ToString(), "'", "''") & "'"
                    rNew.FindFirst(s)
                    If rNew.NoMatch Then
                        rNew.AddNew()
                        rNew.Fields("Password").Value = rLast.Fields("Password").Value
                        rNew.Fields("PasswordChanged").Value = rLast.Fields("PasswordChanged").Value
                        rNew.Fields("[Login name]").Value = rLast.Fields("[Login name]").Value
                        rNew.Fields("Password").Value = rLast.Fields("Password").Value
                        Try
                            rNew.Update()
                        Catch ex As Exception
                            rNew.Close()
                            rLast.Close()
                            gLDB.Close()
                            Return False
                        End Try
                    End If
                End If
                rLast.MoveNext()
            Loop
            gLDB.Close()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Copies the template to Path, overwriting any file there, and marks the copy hidden and
    ''' system. When the template is missing, the application ends, so the function only returns
    ''' after a copy and then returns True.
    ''' </summary>
    Public Function CreateNewDatabase(ByVal Path As String) As Boolean
        Dim orig As String = gAppPath & "\Logger2008.mdb"
        If fso.FileExists(orig) Then
            fso.CopyFile(orig, Path, True)
            Dim f As Scripting.File = fso.GetFile(Path)
            f.Attributes = 6
        Else
            MsgBox(gTR("File not found") & vbCrLf & orig, MsgBoxStyle.Critical, gTR("Application will end!"))
            End
        End If
        Return fso.FileExists(orig)
    End Function
    ''' <summary>
    ''' Writes only the barcode of an existing basket row; needs a running session and a BasketID of
    ''' 0 or more. When gExec is set, errors are ignored for the rest of the sub.
    ''' </summary>
    Public Sub SaveBarcode(ByVal b As Basket)
        If CurrentSession > 0 AndAlso b.BasketID > -1 Then
            If gExec Then On Error Resume Next Else On Error GoTo 0
            With rBaskets
                .FindFirst("Counter=" & b.BasketID)
                If Not .NoMatch Then
                    .Edit()
                    .Fields("Barcode").Value = b.BarcodeLabel
                    .Update()
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Deletes the basket row whose Counter equals b.BasketID; when there is no such row, nothing
    ''' happens.
    ''' </summary>
    Public Sub RemoveFalseBasket(ByVal b As Basket)
        With rBaskets
            .FindFirst("Counter=" & b.BasketID)
            If Not .NoMatch Then
                LogEvent("Removing basket id = " & b.BasketID & " from database")
                .Delete()
            End If
        End With
    End Sub
    Public Function LoadBasket(ByVal id As Long) As Basket
        Dim b As Basket = Nothing
        Return b
    End Function
    ''' <summary>
    ''' Returns baskets with this Number from every session, since the query has no SessionID
    ''' filter.
    ''' </summary>
    Friend Function FindBaskets(ByVal number As Integer) As Recordset
        Dim s As String = "SELECT * FROM Baskets WHERE Number = " & number
        Return gDB.OpenRecordset(s, RecordsetTypeEnum.dbOpenDynaset)
    End Function
    ''' <summary>
    ''' Inserts or updates the basket's row in the current session and writes the row's Counter back
    ''' into b.BasketID. With BeforeDestroy, a basket that never exited gets gNow as exit time, a
    ''' result note and the incomplete text; a negative Number also gets the incomplete text, added
    ''' at most once. Errors are ignored when gExec is set.
    ''' </summary>
    Public Sub SaveBasket(ByVal b As Basket, Optional ByVal BeforeDestroy As Boolean = False)
        If CurrentSession > 0 Then
            If gExec Then On Error Resume Next Else On Error GoTo 0
            With rBaskets
                ' -1, or an id not found by Counter, adds a new row; any other id edits the row
                ' found by Counter.
                If b.BasketID = -1 Then
                    .AddNew()
                Else
                    .FindFirst("Counter=" & b.BasketID)
                    If .NoMatch Then .AddNew() Else .Edit()
                End If

                Dim IncompleteBasket As String = gTR("Incomplete Basket")
                Dim swap As String = ""
                ' Exited.Year = 1 means the exit date was never set.
                If b.Exited.Year = 1 AndAlso BeforeDestroy Then
                    b.Exited = gNow()
                    .Fields("Result").Value = "Logger closed before unloading this basket!"
                    If b.Description.Length > 0 Then swap = vbCrLf
                    b.Description &= swap & IncompleteBasket
                End If

                ' Counter already holds the auto-number after AddNew, so b learns its id before
                ' Update.
                b.BasketID = CInt(Val(.Fields("Counter").Value))
                .Fields("SessionID").Value = CurrentSession
                .Fields("Name").Value = b.Number & vbCrLf & b.Code
                .Fields("Number").Value = b.Number
                .Fields("Code").Value = b.Code
                .Fields("Created").Value = b.Created
                .Fields("Entered").Value = b.Entered
                .Fields("Exited").Value = b.Exited
                .Fields("Barcode").Value = b.BarcodeLabel

                If b.Number < 0 AndAlso Not b.Description.Contains(IncompleteBasket) Then
                    swap = ""
                    If b.Description.Length > 0 Then swap = vbCrLf
                    b.Description &= swap & IncompleteBasket
                End If

                ' Piece barcodes are joined with line breaks and the leading break is cut: pieces
                ' A and B build vbCrLf A vbCrLf B, which is stored as A, line break, B.
                Dim pslpath As String = ""
                For Each p As Piece In b.Pieces
                    pslpath &= vbCrLf & p.Barcode
                Next

                If pslpath.Length > 0 Then pslpath = Mid(pslpath, 3)
                .Fields("Barcodes").Value = pslpath

                .Fields("Description").Value = b.Description
                ' TimeInLine, in seconds, is written only when both times are set.
                If b.Entered.Year > 1 AndAlso b.Exited.Year > 1 Then .Fields("TimeInLine").Value = (b.Exited - b.Entered).TotalSeconds
                .Fields("Remark").Value = b.Remark
                ' Difference is the gap in seconds to the previously saved basket's exit time,
                ' written only when both exits are known.
                If PreviousUnloadedBasket.Year > 1 AndAlso b.Exited.Year > 1 Then
                    .Fields("Difference").Value = (b.Exited - PreviousUnloadedBasket).TotalSeconds
                End If
                .Fields("AlarmsString").Value = b.AlarmsString
                If SimulationOnGoing Then
                    .Fields("Simulation").Value = 1
                    .Fields("SimFactor").Value = AccFactor
                End If
                .Update()
                ' Updated on every save, so a save without an exit time makes the next basket skip
                ' Difference.
                PreviousUnloadedBasket = b.Exited
            End With
        End If
    End Sub
    Public Sub Printout(ByVal BasketID As Long)
        Try
            frmPrintout.Printout(BasketID, False)
        Catch ex As Exception
            If Not gExec Then Stop
        End Try
    End Sub
    ''' <summary>
    ''' Adds one Visits row for the basket, then the visit's values and exposures under the new
    ''' row's Counter, which is read before Update. The visit row is stored first because the
    ''' VisitsExposures relation requires the parent visit.
    ''' </summary>
    Public Sub SaveVisit(ByVal v As Visit, ByVal BasketID As Integer, ByVal ba As Basket)
        If gExec Then On Error Resume Next Else On Error GoTo 0
        With rVisits
            .AddNew()
            .Fields("BasketID").Value = BasketID
            .Fields("Entered").Value = v.Entered.ToOADate
            Dim ni As clsNodeInfo = CType(v.Position.Tag, clsNodeInfo)
            .Fields("Post").Value = ni.ID
            .Fields("Exited").Value = v.Exited.ToOADate
            ' PostIndex is the zero-based position of PosID in gASSP, or -1 when absent; for
            ' example, gASSP "ABCD" and PosID "C" give 2.
            .Fields("PostIndex").Value = InStr(gASSP, ni.PosID) - 1
            ' Residence, in seconds, is written only when both times are set.
            If v.Exited.Year > 1 AndAlso v.Entered.Year > 1 Then .Fields("Residence").Value = (v.Exited - v.Entered).TotalSeconds
            Dim VisitID As Integer = .Fields("Counter").Value
            .Update()
            SaveVisitValues(v, VisitID, BasketID, ba)
            SaveExposures(v, VisitID, BasketID)
        End With
    End Sub
    ''' <summary>
    ''' Adds one Exposures row per accessory in the visit, with the elapsed time rounded to whole
    ''' seconds; accessories with ID 0 are skipped. Math.Round rounds halves to even, so 2.5 s is
    ''' stored as 2.
    ''' </summary>
    Public Sub SaveExposures(ByVal v As Visit, ByVal VisitID As Integer, ByVal BasketID As Integer)
        With rExposures
            For Each key As clsNodeInfo In v.VisitExposures.Keys
                Dim FValue As Double = Math.Round(v.VisitExposures(key).Elapsed.TotalSeconds)
                If Not key.ID = 0 Then
                    .AddNew()
                    .Fields("BasketID").Value = BasketID
                    .Fields("VisitID").Value = VisitID
                    .Fields("Total").Value = FValue
                    .Fields("AccessoryID").Value = key.ID
                    .Update()
                End If
            Next key
        End With
    End Sub
    ''' <summary>
    ''' Adds one Visit Values row per instrument ID in the visit, naming the instrument by the text
    ''' of its node in NodesByNodeID. Average, Max, Min and Values come from CalculateMinMaxAverage
    ''' and are left unset when the instrument recorded no values.
    ''' </summary>
    Public Sub SaveVisitValues(ByVal v As Visit, ByVal VisitID As Integer, ByVal BasketID As Integer, ByVal ba As Basket)
        With rVisitValues
            For Each iid As Integer In v.VisitValues.Keys
                .AddNew()
                .Fields("BasketID").value = BasketID
                .Fields("VisitID").value = VisitID
                .Fields("InstrumentID").value = iid
                .Fields("Instrument").value = CType(NodesByNodeID(iid).Tag, clsNodeInfo).Text
                Dim Max, Min, Average As Double
                Dim Values As String
                If v.VisitValues(iid).Count = 0 Then
                Else
                    Values = ""
                    v.CalculateMinMaxAverage(iid, Values, Min, Max, Average)
                    .Fields("Average").Value = Average
                    .Fields("Max").Value = Max
                    .Fields("Min").Value = Min
                    .Fields("Values").Value = Values
                End If
                .Update()
            Next iid
        End With
    End Sub
    ''' <summary>
    ''' Adds an Interventions row for node n with the comment, type, gNow and the operator name, or
    ''' "Operator Opening" when nobody is logged in. CurrentSession is stored as it is, which is 0
    ''' outside a session.
    ''' </summary>
    Public Sub SaveIntervention(ByVal Comment As String, ByVal n As TreeNode, ByVal Typ As Integer)
        With rInterventions
            Dim swap As String = ""

            Dim ni As clsNodeInfo = CType(n.Tag, clsNodeInfo)
            .AddNew()
            .Fields("SessionID").value = CurrentSession
            .Fields("Name").value = n.Text
            .Fields("Comment").value = Comment
            swap = gOperator
            If swap.Length = 0 Then swap = "Operator Opening"
            .Fields("Operator").Value = swap
            .Fields("Created").value = gNow()
            .Fields("Typ").value = Typ
            .Fields("IX").Value = ni.ID
            .Update()
        End With
    End Sub
    ''' <summary>
    ''' Adds an alarm row, or updates the row whose Counter is ID when ID is positive, and returns
    ''' that row's Counter. Returns 0 without a session or when ID is not found. The description is
    ''' gTR of the cause followed by the instrument node's info text.
    ''' </summary>
    Public Function SaveAlarm(ByVal a As Alarm, ByVal ID As Integer) As Integer
        If CurrentSession = 0 Then Exit Function
        With rAlarms
            If ID > 0 Then
                .FindFirst("Counter = " & ID)
                If .NoMatch Then : Return 0 : End If
                .Edit()
            Else
                .AddNew()
            End If
            .Fields("SessionID").Value = CurrentSession
            .Fields("Time").Value = a.Triggered
            .Fields("Type").Value = a.Cause
            Dim InstrumentNode As TreeNode = NodesByNodeID(a.NodeID)
            .Fields("Name").Value = InstrumentNode.Text
            .Fields("ObjectID").Value = a.NodeID
            .Fields("Description").Value = gTR(a.Cause) & " " & CType(InstrumentNode.Tag, clsNodeInfo).Text
            ' Resetted is True only for a reset time after 2007, so an unset date of year 1 counts
            ' as not reset.
            .Fields("Resetted").Value = a.ResettedTime.Year > 2007
            .Fields("ResTime").Value = a.ResettedTime
            SaveAlarm = .Fields("Counter").Value
            .Update()
        End With
    End Function
    ''' <summary>
    ''' Logs a reading at the current time without a set point.
    ''' </summary>
    Public Sub SaveInstrumentValue(ByVal NodeID As Integer, ByVal Value As Double)
        With rInstruments
            .AddNew()
            .Fields("InstrumentID").Value = NodeID
            .Fields("Value").Value = Value
            .Fields("Time").Value = gNow.ToOADate
            .Update()
        End With
    End Sub
    Public Sub SaveInstrumentValue(ByVal NodeID As Integer, ByVal Value As Double, ByVal Setpoint As Double)
        With rInstruments
            .AddNew()
            .Fields("InstrumentID").Value = NodeID
            ' Values of 1E-40 or less, zero and negatives included, leave Value Null, while the
            ' set point is still stored.
            If Value > 1.0E-40 Then .Fields("Value").Value = Value
            .Fields("Time").Value = gNow.ToOADate
            .Fields("SetPoint").Value = Setpoint
            .Update()
        End With
    End Sub
    ''' <summary>
    ''' With IncludeResetted False, opens a new recordset of the session's alarms not yet reset.
    ''' With True, returns the shared rAlarms, whose content depends on whether StartStopSession or
    ''' OpenDatabase opened it last. Any error yields Nothing.
    ''' </summary>
    Public Function GetAlarms(ByVal IncludeResetted As Boolean) As Recordset
        Dim s As String = "SELECT * FROM Alarms WHERE SessionID=" & CurrentSession & " AND Resetted=0"
        Try
            If Not IncludeResetted Then
                GetAlarms = gDB.OpenRecordset(s, RecordsetTypeEnum.dbOpenDynaset)
            Else
                GetAlarms = rAlarms
            End If
        Catch ex As Exception
            GetAlarms = Nothing
        End Try
    End Function
    Public Function GetInstruments() As Recordset
        Return rInstruments
    End Function
    ''' <summary>
    ''' Collects checked nodes depth-first, parent before children; the loop variable reuses n.
    ''' </summary>
    Private Sub ListCheckedNodes(ByVal n As TreeNode, ByRef List As List(Of TreeNode))
        If n.Checked Then List.Add(n)
        For Each n In n.Nodes
            ListCheckedNodes(n, List)
        Next
    End Sub
    ''' <summary>
    ''' Returns Nothing when gDB has no AlarmCheckmarks table or the open fails.
    ''' </summary>
    Public Function AlarmCheckmarksRecordset() As Recordset
        Dim rs As Recordset = Nothing
        Try
            rs = gDB.OpenRecordset("AlarmCheckmarks", RecordsetTypeEnum.dbOpenDynaset)
        Catch ex As Exception
        End Try
        Return rs
    End Function
    ''' <summary>
    ''' Replaces the stored check marks: all AlarmCheckmarks rows are deleted, then one row is added
    ''' per checked node, the tree root included. The elapsed milliseconds go to the debug output.
    ''' </summary>
    Public Sub SaveAlarmCheckMarks()
        Dim s As Stopwatch = Stopwatch.StartNew
        Dim rs As Recordset = Nothing
        Try
            rs = gDB.OpenRecordset("AlarmCheckmarks", RecordsetTypeEnum.dbOpenDynaset)
        Catch ex As Exception
        End Try
        If rs Is Nothing Then
            If Not gExec Then Stop
        Else
            Do Until rs.EOF
                rs.Delete()
                rs.MoveNext()
            Loop
            Dim l As New List(Of TreeNode)
            ListCheckedNodes(frmLogger.tvwBox.Nodes(0), l)
            For Each n As TreeNode In l
                Dim ni As clsNodeInfo = CType(n.Tag, clsNodeInfo)
                rs.AddNew()
                rs.Fields("ID").Value = ni.ID
                rs.Update()
            Next
            rs.Close()
        End If
        Debug.Print("SaveAlarmCheckMarks = " & s.ElapsedMilliseconds)
    End Sub
End Module
