''' <summary>
''' The six faults of the tools, operators and settings, each run on the example installation
''' through frmLogger's own menu handlers, with the dialogs answered as a person would.
''' </summary>
<Collection("gAppPath")>
Public Class ToolFaultsTests

    ''' <summary>
    ''' Start New Database: one archive in Databases, and the new working database has its Settings
    ''' rows (so the size check reads the limit and starts no other) and the operators carried over.
    ''' </summary>
    <Fact>
    Public Sub StartNewDatabaseArchivesOnceAndCarriesTheOperatorsOver()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            Dim r As DAO.Recordset = gDB.OpenRecordset("Operators", DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' "Opera" is part of "Operator Opening", whose rows are not carried over.
            For Each Name As String In {"Anna", "Opera"}
                r.AddNew()
                r.Fields("[Login name]").Value = Name
                r.Fields("Password").Value = "password"
                r.Update()
            Next
            app.Answer("Yes", "OK")
            frm.mnuStartNewDB.PerformClick()
            Assert.Single(IO.Directory.GetFiles(IO.Path.Combine(app.Folder, "Databases")))
            Assert.Equal(0, app.Unanswered)
            r = gDB.OpenRecordset("SELECT * FROM Settings WHERE Setting = 'Max Database Size MB'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            Assert.Equal(1000, CInt(r.Fields("Value").Value))
            Assert.Equal("Supervisor,Anna,Opera", TempAppPath.Query("SELECT [Login Name] FROM Operators ORDER BY Id"))
        End Using
    End Sub

    ''' <summary>
    ''' The supervisor and two operators added in Operators log in with "password", choose their
    ''' own (stored hashed) and are logged in, each opening a session.
    ''' </summary>
    <Fact>
    Public Sub TheSupervisorAndNewOperatorsLogInAndChooseTheirPassword()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            app.Answer(New Action(Of Form)(Sub(f)
                           Dim o As frmOperators = CType(f, frmOperators)
                           For Each Name As String In {"Anna", "Bert"}
                               o.cmdAdd.PerformClick()
                               Dim Row As Integer = o.dtaBox.Rows.Count - 1
                               o.dtaBox(0, Row).Value = Name
                               TempAppPath.Run(o, "dtaBox_CellEndEdit", o.dtaBox, New DataGridViewCellEventArgs(0, Row))
                           Next
                           o.cmdClose.PerformClick()
                       End Sub))
            frm.mnuOperators.PerformClick()
            ' The supervisor's password has also expired, which asks for the change as well.
            Dim s As DAO.Recordset = gDB.OpenRecordset("SELECT * FROM Operators WHERE [Login Name] = 'Supervisor'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            s.Edit() : s.Fields("[Pass Valid days]").Value = 30 : s.Fields("PasswordChanged").Value = #1/1/2020# : s.Update()
            For Each Name As String In {"Supervisor", "Anna", "Bert"}
                app.Answer(New Action(Of Form)(Sub(f)
                               Dim l As frmLogin = CType(f, frmLogin)
                               l.UsernameTextBox.Text = Name
                               l.txtPassword.Text = "password"
                               l.OK.PerformClick()
                               l.txtNew.Text = Name & "-2026"
                               l.txtConfirm.Text = Name & "-2026"
                               l.OK.PerformClick()
                           End Sub))
                frm.mnuLoginOperator.PerformClick()
                Assert.Equal(Name, gOperator)
                Assert.StartsWith(Name, frm.lblOperator.Text)
                Dim r As DAO.Recordset = gDB.OpenRecordset("SELECT * FROM Operators WHERE [Login Name] = '" & Name & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
                Dim Hash As String = Convert.ToBase64String(Security.Cryptography.SHA256.Create.ComputeHash(Text.Encoding.UTF8.GetBytes(Name & "-2026JalvoNor")))
                Assert.Equal(Hash, r.Fields("Password").Value.ToString)
            Next
            Assert.Equal("Supervisor,Anna,Bert", TempAppPath.Query("SELECT OperatorOpening FROM Session ORDER BY Counter"))
            Assert.Equal(0, app.Unanswered)
        End Using
    End Sub

    ''' <summary>View › Toolbar and Show Text switched off are read back off at the next start.</summary>
    <Fact>
    Public Sub ToolbarAndShowTextAreKeptForTheNextStart()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            frm.mnuToolbar.PerformClick()
            frm.mnuToggleText.PerformClick()
            Try
                Using Restarted As New frmLogger
                    TempAppPath.Run(Restarted, "ShowHideControls")
                    Assert.False(Restarted.mnuToolbar.Checked)
                    Assert.False(Restarted.mnuToggleText.Checked)
                End Using
            Finally
                frm.mnuToolbar.PerformClick()
                frm.mnuToggleText.PerformClick()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Log Settings with Backup › Database set to 1 and a Path: closing the program copies the
    ''' working database into that folder.
    ''' </summary>
    <Fact>
    Public Sub LogSettingsBackupFolderGetsACopyOfTheDatabaseAtClose()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            Dim Backup As String = IO.Path.Combine(app.Folder, "Backup")
            IO.Directory.CreateDirectory(Backup)
            app.Answer(New Action(Of Form)(Sub(f)
                           Dim ls As frmLogSettings = CType(f, frmLogSettings)
                           Dim Nodes As TreeNode() = ls.tvwSettings.Nodes.Cast(Of TreeNode).SelectMany(AddressOf Flatten).ToArray
                           For Each Name As String In {"Database", "Path"}
                               Dim n As TreeNode = Nodes.First(Function(x) CType(x.Tag, System.Xml.Linq.XElement).Name.LocalName = Name)
                               TempAppPath.Run(ls, "tvwSettings_NodeMouseDoubleClick", ls.tvwSettings, New TreeNodeMouseClickEventArgs(n, MouseButtons.Left, 2, 0, 0))
                           Next
                           ls.cmdClose.PerformClick()
                       End Sub), "1", Backup)
            frm.mnuLogSettings.PerformClick()
            TempAppPath.Run(frm, "frmMain_FormClosing", frm, New FormClosingEventArgs(CloseReason.UserClosing, False))
            Assert.Single(IO.Directory.GetFiles(Backup, "Example_*.mdb"))
            Assert.Equal(0, app.Unanswered)
        End Using
    End Sub

    Private Shared Function Flatten(ByVal n As TreeNode) As IEnumerable(Of TreeNode)
        Return {n}.Concat(n.Nodes.Cast(Of TreeNode).SelectMany(AddressOf Flatten))
    End Function

    ''' <summary>
    ''' Synchronize with FSA file on an export that changes instrument 1 (to no decimals), drops
    ''' instrument 2 and alarm 3 and brings instrument 5 (two decimals) and alarm 6: the tree and the
    ''' .cmgx follow, and the graphics draw the tree's instruments.
    ''' </summary>
    <Fact>
    Public Sub SynchronizeWithFsaFileAndTheGraphicsDrawTheTree()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            Dim Fsa As String = IO.Path.Combine(app.Folder, "Example.fsa")
            IO.File.WriteAllText(Fsa, "<Root>" &
                "<AlarmsQuery><lb>1</lb><description_a>Temperature tank 1</description_a><_cod>1</_cod><POSITION>1</POSITION><format>##0</format><UM>°F</UM><target>1</target></AlarmsQuery>" &
                "<AlarmsQuery><lb>5</lb><description_a>pH tank 1</description_a><_cod>1</_cod><POSITION>1</POSITION><format>#0.00</format><UM>pH</UM><target>1</target></AlarmsQuery>" &
                "<AlarmsQuery><lb>6</lb><description_a>Level high tank 1</description_a><_cod>15</_cod><POSITION>1</POSITION><target>1</target></AlarmsQuery>" &
                "</Root>")
            app.Answer(Fsa, "No")
            frm.mnuSynchronizeWithFSAFile.PerformClick()
            Assert.Equal(0, app.Unanswered)
            Assert.Equal({1US, 5US}, GetNodeInfosOfXmlName("Instrument").Select(Function(ni) ni.DralaliaBusId).OrderBy(Function(u) u).ToArray)
            Assert.Equal({6US}, GetNodeInfosOfXmlName("Digital_Alarm").Select(Function(ni) ni.DralaliaBusId).ToArray)
            Assert.Equal("°F", GetNodeInfosOfXmlName("Instrument").First(Function(ni) ni.DralaliaBusId = 1).Unit)
            Assert.Equal(0, GetNodeInfosOfXmlName("Instrument").First(Function(ni) ni.DralaliaBusId = 1).Decimals)
            Assert.Equal(2, GetNodeInfosOfXmlName("Instrument").First(Function(ni) ni.DralaliaBusId = 5).Decimals)
            Assert.Equal({"Tank 1"}, GetNodeInfosOfXmlName("Instrument").First(Function(ni) ni.DralaliaBusId = 1).AffectedPositions.Select(Function(n) n.Text))
            Assert.Contains("DralaliaBusId=""5""", IO.File.ReadAllText(IO.Path.Combine(app.Folder, "Example.cmgx")))
            Using b As New System.Drawing.Bitmap(400, 400)
                gGraphics.pnlLine.DrawToBitmap(b, New System.Drawing.Rectangle(0, 0, 400, 400))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Synchronize with FSA file on an installation whose first working position is C, where an
    ''' export's instrument on positions 2 and 3 can't be placed: the save goes on without it, and
    ''' the report leaves it out.
    ''' </summary>
    <Fact>
    Public Sub SynchronizeWithFsaFileListsAnEntryItCouldNotAdd()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            CType(gDoc.DocumentElement.SelectSingleNode("descendant::AutomaticProgram"), System.Xml.XmlElement).SetAttribute("FirstWorkingPosition", "C")
            Dim Fsa As String = IO.Path.Combine(app.Folder, "Example.fsa")
            IO.File.WriteAllText(Fsa, IO.File.ReadAllText(Fsa).Replace("</FSdbDataSet>",
                "<AlarmsQuery><lb>5</lb><description_a>pH tanks</description_a><POSITION>2,3</POSITION><format>#0.00</format><UM>pH</UM><target>1</target></AlarmsQuery></FSdbDataSet>"))
            app.Answer(Fsa, "Yes")
            frm.mnuSynchronizeWithFSAFile.PerformClick()
            Assert.Equal(0, app.Unanswered)
            Assert.DoesNotContain("pH tanks", IO.File.ReadAllText(IO.Path.Combine(app.Folder, "Detailed FSA Synch Report.txt")))
            Assert.DoesNotContain(5US, GetNodeInfosOfXmlName("Instrument").Select(Function(ni) ni.DralaliaBusId))
        End Using
    End Sub
End Class
