''' <summary>
''' The jobs of the Reports, Tools and Help menus and the line view, clicked on the frmLogger that
''' holds the example installation, their dialogs answered as the user would.
''' </summary>
<Collection("gAppPath")>
Public Class ToolJobsTests
    Private Shared ReadOnly Forms As Logger2008.My.MyProject.MyForms = Logger2008.My.MyProject.Forms

    Private Shared Function Texts(ByVal Items As ListView.ListViewItemCollection) As List(Of String)
        Return Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToList
    End Function

    <Fact>
    Public Sub ReportsListTheAlarmsBasketsAndInstrumentsOfTheDatabase()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            TempAppPath.AddRow("Session", "Start", Now.AddHours(-3), "OperatorOpening", "Anna")
            TempAppPath.AddRow("Baskets", "SessionID", 1, "Name", "Basket 7", "Number", 7, "Code", 1, "Entered", Now.AddHours(-2), "Exited", Now.AddHours(-1))
            TempAppPath.AddRow("Alarms", "SessionID", 1, "Time", Now.AddHours(-2), "Type", "Alarm", "ObjectID", 15, "Description", "Level low in tank 1", "Resetted", True, "ResTime", Now.AddHours(-1))
            frm.mnuAlarms.PerformClick()
            Assert.Contains(Texts(Forms.frmAlarms.lstBox.Items), Function(s) s.Contains("Level low in tank 1|01:00:00"))
            Forms.frmAlarms.Close()
            frm.mnuDatabase.PerformClick()
            Forms.frmBaskets.cmdSearch.PerformClick()
            Assert.Contains(Texts(Forms.frmBaskets.lstBox.Items), Function(s) s.Contains("Anna"))
            Forms.frmBaskets.Close()
            frm.mnuInstruments.PerformClick()
            Assert.Contains(Texts(Forms.frmInstruments.lstBox.Items), Function(s) s.Contains("Temperature tank 1"))
            Forms.frmInstruments.Close()
        End Using
    End Sub

    <Fact>
    Public Sub GraphicsDrawsThePositionsAndTheRobot()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            frm.mnuGraphics.PerformClick()
            Dim g As frmGraphics = gGraphics
            Dim Colors As New HashSet(Of Integer)
            Using b As New Drawing.Bitmap(g.pnlLine.ClientSize.Width, g.pnlLine.ClientSize.Height), gr As Drawing.Graphics = Drawing.Graphics.FromImage(b)
                TempAppPath.Run(g, "pnlLine_Paint", g.pnlLine, New PaintEventArgs(gr, g.pnlLine.ClientRectangle))
                For x As Integer = 0 To b.Width - 1 Step 3
                    For y As Integer = 0 To b.Height - 1 Step 3
                        Colors.Add(b.GetPixel(x, y).ToArgb)
                    Next
                Next
            End Using
            Assert.Contains(Drawing.Color.Gainsboro.ToArgb, Colors)
            Assert.Contains(Drawing.Color.LightSteelBlue.ToArgb, Colors)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsToggleASettingOfTheDatabase()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            app.Answer(New Action(Of Form)(Sub(f)
                                               Dim s As frmSettings = CType(f, frmSettings)
                                               Dim n As TreeNode = TempAppPath.Node(s.tvwBox.Nodes, "Require Operator Login for Logger = 0")
                                               TempAppPath.Run(s, "tvwBox_NodeMouseDoubleClick", s.tvwBox, New TreeNodeMouseClickEventArgs(n, MouseButtons.Left, 2, 0, 0))
                                               s.Close()
                                           End Sub))
            frm.mnuSettings.PerformClick()
            ' The keys open Settings: no other menu item takes them.
            Dim Items As Func(Of ToolStripItemCollection, IEnumerable(Of ToolStripMenuItem)) = Nothing
            Items = Function(c) c.OfType(Of ToolStripMenuItem).SelectMany(Function(i) {i}.Concat(Items(i.DropDownItems)))
            Assert.Single(Items(frm.mnuStrip.Items), Function(i) i.ShortcutKeys = frm.mnuSettings.ShortcutKeys)
            Assert.Equal("1", TempAppPath.Query("SELECT Value FROM Settings WHERE Setting = 'Require Operator Login for Logger'"))
        End Using
    End Sub

    ''' <summary>OK in an instrument's SMS values keeps what its subscription says on high and on low.</summary>
    <Fact>
    Public Sub SmsValuesOkKeepsTheSmsOnHighAndLowOfTheSubscription()
        Using app As New TempAppPath
            app.OpenExample()
            Dim Mobile As XElement = <Mobile><Subscriptions><Subscription HighValue="30" LowValue="10" SMSonHigh="1" SMSonLow="0" Active="1" Group="Instrument Alarms"/></Subscriptions></Mobile>
            Dim Subscription As XElement = Mobile.<Subscriptions>.<Subscription>.Single
            Forms.frmSMSvalues.SetElements(GetNodeInfosOfXmlName("Instrument").First, Subscription)
            app.Answer(New Action(Of Form)(Sub(f) CType(f, frmSMSvalues).OKButton.PerformClick()))
            Forms.frmSMSvalues.ShowDialog()
            Assert.Equal({"1", "0"}, {Subscription.@SMSonHigh, Subscription.@SMSonLow})
        End Using
    End Sub

    <Fact>
    Public Sub LogSettingsSavesTheNewFileNameOfTheLog()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            ' Log Settings is shown in Dralalia mode, which the refresh of the controls reads.
            IO.File.WriteAllText(IO.Path.Combine(app.Folder, "DralaliaMode.txt"), "")
            frm.EnableControls()
            app.Answer(New Action(Of Form)(Sub(f)
                                               Dim s As frmLogSettings = CType(f, frmLogSettings)
                                               Dim n As TreeNode = TempAppPath.Node(s.tvwSettings.Nodes, "File Name = Log.txt")
                                               TempAppPath.Run(s, "tvwSettings_NodeMouseDoubleClick", s.tvwSettings, New TreeNodeMouseClickEventArgs(n, MouseButtons.Left, 2, 0, 0))
                                               s.Close()
                                           End Sub), "Line.txt")
            frm.mnuLogSettings.PerformClick()
            Assert.Equal("Line.txt", XDocument.Load(IO.Path.Combine(app.Folder, "LogSettings.xml")).Root.<File_Name>.@Value)
        End Using
    End Sub

    <Fact>
    Public Sub CellContentsIconsAndAboutShowWhatTheyDescribe()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            Dim Shown As New List(Of String)
            Dim Read As Action(Of Form) =
                Sub(f)
                    For Each c As Control In TempAppPath.Controls(f)
                        If TypeOf c Is ListView Then Shown.AddRange(Texts(CType(c, ListView).Items))
                        If TypeOf c Is TreeView AndAlso CType(c, TreeView).Nodes.Count > 0 Then Shown.AddRange(CType(c, TreeView).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                        If TypeOf c Is Label Then Shown.Add(c.Text)
                    Next
                    f.Close()
                End Sub
            app.Answer(Read)
            frm.mnuCellContents.PerformClick()
            Assert.Contains(Shown, Function(s) s.StartsWith("01|") AndAlso s.EndsWith("|Tank 1"))
            app.Answer(Read)
            frm.IconsToolStripMenuItem.PerformClick()
            Assert.Contains("Robot in run", Shown)
            app.Answer(Read)
            frm.mnuAbout.PerformClick()
            Assert.Contains(Shown, Function(s) s.Contains("The Dralalia Logger logs the production"))
        End Using
    End Sub
End Class
