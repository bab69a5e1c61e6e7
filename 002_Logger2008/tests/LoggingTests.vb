''' <summary>
''' Logging on the example installation, started behind the licence check with what Start Logger
''' runs (TryStartLogger), over the stand-in board: replies.txt holds what the line sends.
''' </summary>
<Collection("gAppPath")>
Public Class LoggingTests
    ' The robot's two cell blocks, which the start asks for with ESC B.
    Private Shared ReadOnly Cells() As String = {"A0 1B 42 30 00 80 80 80 80", "A0 1B 42 31 80 80 80 80"}

    ' What Start Logger runs once the licence enables it, with the board attached.
    Private Shared Sub StartLogger(app As TempAppPath, frm As frmLogger)
        app.AttachBoard(Cells)
        TempAppPath.Run(frm, "TryStartLogger")
    End Sub

    ' A robot text packet: STX text CR, NUL and the robot's counter.
    Private Shared Function Robot(Text As String, Counter As Integer) As String
        Return "A0 02 """ & Text & """ 0D 00 " & Counter.ToString("X2")
    End Function

    ' Every row a query gives, its fields joined with "|".
    Private Shared Function Rows(Sql As String) As List(Of String)
        Dim r As DAO.Recordset = gDB.OpenRecordset(Sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        Rows = New List(Of String)
        Do While Not r.EOF
            Rows.Add(String.Join("|", r.Fields.Cast(Of DAO.Field).Select(Function(f) f.Value.ToString)))
            r.MoveNext()
        Loop
    End Function

    <Fact>
    Public Sub StartSubscribesAndTreatsWhatTheLineSends()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            StartLogger(app, frm)
            Assert.True(basLogger.TransMissionOngoing)
            Assert.Contains("C0 09 E0 03 02 1B 50", app.Sent)
            Assert.Contains("A0 09 E0 03 02 1B 50", app.Sent)
            Assert.Contains("10 0B E0 03 04 3F 63 00 01", app.Sent)
            ' Basket 1 is read with a label and code 5, loaded, and put in tank 1 (B), where a
            ' value and an alarm come in.
            app.Feed("A0 1B 47 52 00 01", "A0 1B 53 02 ""LBL001"" 00 02", Robot("l00-00", 3), Robot("|05", 4), Robot("[CA]", 5),
                     Robot("*01", 6), Robot("[TA]", 7), Robot("[PB]", 8), "10 21 63 00 00 01 00 00 00 CC 41", "C0 20 20 20 41 20 00 03 01 00")
            basValuesByID.SaveValues()
            Assert.Equal("Robot 1 (Basket loaded)", RobotAndLiftoutNodesByAddress(160).Text)
            Assert.Equal("Temperature tank 1 = 25.5 °C", NodesByBusId(1).Text)
            ' Basket 2 has a label but no code: the take replays its C, which keeps the label.
            app.Feed("C0 20 20 20 41 20 00 03 00 00", Robot("[TB]", 9), Robot("[PC]", 10), "A0 1B 53 02 ""LBL002"" 00 0B",
                     Robot("[CA]", 12), Robot("[TA]", 13), Robot("[PB]", 14), Robot("[TC]", 15), Robot("[PD]", 16), Robot("[UD]", 17))
            Assert.Equal("Latest Barcode = LBL002", frm.LatestBarcodeLabel.Text)
            Dim b As Basket = gBaskets.Single
            Assert.Equal({"Tank 1", "LBL002"}, {b.AtNode.Text, b.BarcodeLabel})
            Assert.Equal({"5|LBL001", "0|LBL002"}, Rows("SELECT Code, Barcode FROM Baskets ORDER BY Counter"))
            Assert.Equal({"1"}, Rows("SELECT Counter FROM Baskets WHERE Exited > 0"))
            Assert.Equal({"5", "6"}, Rows("SELECT Post FROM Visits WHERE BasketID = 1 ORDER BY Counter"))
            Assert.Equal({"Temperature tank 1|25.5", "Conductivity tank 2|"}, Rows("SELECT Instrument, Average FROM [Visit Values] ORDER BY VisitID"))
            Assert.Equal({"Level low tank 1"}, Rows("SELECT Name FROM Alarms WHERE ResTime > 0"))
            Assert.Equal({"1"}, Rows("SELECT Counter FROM Session WHERE [End] IS NULL"))
        End Using
    End Sub

    <Fact>
    Public Sub StopDrainsSavesAndClosesAndTheNextStartRestoresTheBaskets()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            StartLogger(app, frm)
            Dim Desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            Assert.True(IO.File.Exists(IO.Path.Combine(Desktop, "Logging.doNotRemove")))
            app.Feed("A0 1B 53 02 ""LBL002"" 00 01", Robot("[CA]", 2), Robot("[TA]", 3), Robot("[PB]", 4))
            ' Read but not treated when Stop is chosen: the take from tank 1 is drained first.
            app.Poll(Robot("[TB]", 5))
            Dim Before As Integer = app.Sent.Length
            app.Answer("Yes")
            app.Run(frm, "Stop_Logger", Nothing, EventArgs.Empty)
            Assert.False(basLogger.TransMissionOngoing)
            Assert.Contains("A0 09 E0 03 02 1B 70", app.Sent.Substring(Before))
            Assert.False(IO.File.Exists(IO.Path.Combine(Desktop, "Logging.doNotRemove")))
            Assert.Empty(Rows("SELECT Counter FROM Session WHERE [End] IS NULL"))
            Dim Saved As XElement = XDocument.Load(IO.Path.Combine(app.Folder, "SavedSituation.xml")).Root.<Basket>.Single
            Assert.Equal({"8", "LBL002"}, {Saved.@AtNode, Saved.@BarcodeLabel})

            app.Answer("Yes")
            StartLogger(app, frm)
            Assert.Equal({"Robot 1", "LBL002"}, {gBaskets.Single.AtNode.Text, gBaskets.Single.BarcodeLabel})
        End Using
    End Sub

    <Fact>
    Public Sub PausedPollingLeavesTheBoardAloneAndDralaliaModeCommandsReachTheRobots()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            IO.File.WriteAllText(IO.Path.Combine(app.Folder, "DralaliaMode.txt"), "")
            StartLogger(app, frm)
            Dim Before As Integer = app.Sent.Length
            app.Run(frm, "mnuPausePolling_Click", Nothing, EventArgs.Empty)
            Assert.Contains("A0 09 E0 03 02 1B 70", app.Sent.Substring(Before))
            app.AttachBoard(Robot("*01", 1))
            Threading.Thread.Sleep(300)
            Assert.NotEmpty(IO.File.ReadAllText(IO.Path.Combine(app.Folder, "replies.txt")))
            Before = app.Sent.Length
            app.Answer("OK")
            app.Run(frm, "mnuResumePolling_Click", Nothing, EventArgs.Empty)
            Assert.Contains("A0 09 E0 03 02 1B 50", app.Sent.Substring(Before))
            app.Feed()
            Assert.Equal("Robot 1 (Basket loaded)", RobotAndLiftoutNodesByAddress(160).Text)
            Before = app.Sent.Length
            frm.mnuRefreshSubscriptions.PerformClick()
            frm.mnuStepIPU.PerformClick()
            Assert.Contains("A0 09 E0 03 02 1B 50", app.Sent.Substring(Before))
            Assert.Contains("A0 0B E0 03 04 1B 01 47 0D", app.Sent.Substring(Before))
        End Using
    End Sub

    ''' <summary>Flag number 0 for Logger presence, set in Settings while logging, stops sending the flag.</summary>
    <Fact>
    Public Sub FlagNumberZeroForLoggerPresenceStopsItsTimerWhileLogging()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            Dim Change As Func(Of String, Action(Of Form)) =
                Function(Text) Sub(f)
                                   Dim s As frmSettings = CType(f, frmSettings)
                                   Dim n As TreeNode = TempAppPath.Node(s.tvwBox.Nodes, Text)
                                   TempAppPath.Run(s, "tvwBox_NodeMouseDoubleClick", s.tvwBox, New TreeNodeMouseClickEventArgs(n, MouseButtons.Left, 2, 0, 0))
                                   s.Close()
                               End Sub
            app.Answer(Change("Flag number for Logger presence = 0"), "5")
            frm.mnuSettings.PerformClick()
            StartLogger(app, frm)
            Assert.True(frm.tmrLoggerPresent.Enabled)
            app.Answer(Change("Flag number for Logger presence = 5"), "0")
            frm.mnuSettings.PerformClick()
            Assert.False(frm.tmrLoggerPresent.Enabled)
            Assert.Equal(0, app.Unanswered)
        End Using
    End Sub

    <Fact>
    Public Sub BasketsAnalyzerPrintsAndListsTheVisitsOfALoggedBasket()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            StartLogger(app, frm)
            app.Feed(Robot("[CA]", 1), Robot("[TA]", 2), Robot("[PB]", 3), Robot("[TB]", 4), Robot("[PC]", 5),
                     Robot("[TC]", 6), Robot("[PD]", 7), Robot("[UD]", 8))
            ' Both are in seconds: the first visit lasted 20 minutes, and the basket came an hour
            ' after the one before.
            Dim rs As DAO.Recordset = gDB.OpenRecordset("Visits", DAO.RecordsetTypeEnum.dbOpenDynaset)
            rs.Edit() : rs.Fields("Residence").Value = 1200 : rs.Update()
            rs = gDB.OpenRecordset("Baskets", DAO.RecordsetTypeEnum.dbOpenDynaset)
            rs.Edit() : rs.Fields("Difference").Value = 3600 : rs.Update()
            ' The first visit's instrument, with a Min and a Max that differ.
            rs = gDB.OpenRecordset("Visit Values", DAO.RecordsetTypeEnum.dbOpenDynaset)
            rs.Edit() : rs.Fields("Average").Value = 50 : rs.Fields("Min").Value = 40 : rs.Fields("Max").Value = 60 : rs.Update()
            ' A second instrument in that visit.
            Dim Ids As Object() = {rs.Fields("BasketID").Value, rs.Fields("VisitID").Value}
            rs.AddNew() : rs.Fields("BasketID").Value = Ids(0) : rs.Fields("VisitID").Value = Ids(1) : rs.Fields("InstrumentID").Value = 14 : rs.Update()
            Dim Analyzer As frmBaskets = Logger2008.My.MyProject.Forms.frmBaskets
            Try
                Analyzer.Show()
                Assert.Equal(#1:00:00 AM#.ToShortTimeString, Analyzer.lstBox.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Last.Text)
                Analyzer.lstBox.Items(0).Selected = True
                Analyzer.mnuPrintout.PerformClick()
                Dim Printout As String = IO.Directory.GetFiles(IO.Path.Combine(app.Folder, "Basket Reports")).Single
                Assert.Contains("Tank 2", IO.File.ReadAllText(Printout))
                Analyzer.mnuVisits.PerformClick()
                Dim Visits As ListView.ListViewItemCollection = Logger2008.My.MyProject.Forms.frmVisits.lstBox.Items
                Assert.Equal({"Tank 1", "", "Tank 2"}, Visits.Cast(Of ListViewItem).Select(Function(i) i.Text))
                Assert.Equal(#12:20:00 AM#.ToShortTimeString, Visits(0).SubItems(1).Text)
                Assert.Equal({"Temperature tank 1", "50", "40", "60"}, {3, 5, 6, 7}.Select(Function(i) Visits(0).SubItems(i).Text))
                Assert.Equal({"Conductivity tank 2", "µS/cm"}, {3, 4}.Select(Function(i) Visits(1).SubItems(i).Text))
            Finally
                Logger2008.My.MyProject.Forms.frmVisits.Close()
                Logger2008.My.MyProject.Forms.frmBrowser.Close()
                Analyzer.Close()
            End Try
        End Using
    End Sub
End Class
