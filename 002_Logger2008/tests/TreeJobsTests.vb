''' <summary>
''' The jobs of the machine tree, its View menu and its context menu, on the frmLogger that holds
''' the example installation: the context menu is prepared for the selected node as its opening
''' does, then the item is clicked.
''' </summary>
<Collection("gAppPath")>
Public Class TreeJobsTests
    Private Shared Function SelectNode(ByVal frm As frmLogger, ByVal Text As String) As TreeNode
        Dim n As TreeNode = TempAppPath.Node(frm.tvwBox.Nodes, Text)
        frm.tvwBox.SelectedNode = n
        frm.PrepareContextMenu(n)
        Return n
    End Function

    <Fact>
    Public Sub TicksAndCheckAllKeepTheAlarmCheckmarksTable()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            Dim n As TreeNode = TempAppPath.Node(frm.tvwBox.Nodes, "Change water in tank 1")
            n.Checked = False
            TempAppPath.Run(frm, "tvwBox_AfterCheck", frm.tvwBox, New TreeViewEventArgs(n, TreeViewAction.ByMouse))
            Assert.Equal("13,14,15", TempAppPath.Query("SELECT ID FROM AlarmCheckmarks ORDER BY ID"))
            frm.cmdCheck.PerformClick()
            Assert.Equal("10,13,14,15", TempAppPath.Query("SELECT ID FROM AlarmCheckmarks ORDER BY ID"))
            frm.cmdCheck.PerformClick()
            Assert.Equal("", TempAppPath.Query("SELECT ID FROM AlarmCheckmarks"))
        End Using
    End Sub

    <Fact>
    Public Sub ViewExpandsAndCollapsesTheTreeAndHidesTheToolbarAndItsTexts()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            frm.mnuExpand.PerformClick()
            Assert.True(TempAppPath.Node(frm.tvwBox.Nodes, "LCI 1").IsExpanded)
            frm.mnuCollapse.PerformClick()
            Assert.False(TempAppPath.Node(frm.tvwBox.Nodes, "LCI 1").IsExpanded)
            Assert.True(TempAppPath.Node(frm.tvwBox.Nodes, "Module 1").IsExpanded)
            Dim Texts = frm.ToolStripMain.Items.OfType(Of ToolStripLabel).Where(Function(l) l.Name.Length > 0 AndAlso Not l.Name.StartsWith("Sim") AndAlso Not l.Name.StartsWith("Help"))
            Assert.NotEmpty(Texts)
            frm.mnuToggleText.PerformClick()
            Assert.DoesNotContain(Texts, Function(l) l.Available)
            frm.mnuToggleText.PerformClick()
            Assert.All(Texts, Sub(l) Assert.True(l.Available))
            ' The window is never shown here, so the toolbar is seen to change, not to be hidden.
            Dim Changed As Integer = 0
            AddHandler frm.ToolStripMain.VisibleChanged, Sub() Changed += 1
            frm.mnuToolbar.PerformClick()
            Assert.Equal(1, Changed)
        End Using
    End Sub

    <Fact>
    Public Sub RegisterVisitIsUnticked()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            SelectNode(frm, "Tank 1")
            Assert.True(frm.RegisterVisitMenu.Checked)
            frm.RegisterVisitMenu.PerformClick()
            frm.CloseFile(True)
            Dim Tank As XElement = XDocument.Load(IO.Path.Combine(app.Folder, "Example.cmgx")).Descendants("Position").Single(Function(p) p.@Text = "Tank 1")
            Assert.Equal("0", Tank.@RegisterVisit)
        End Using
    End Sub

    <Fact>
    Public Sub MaintenancesAreAddedDoneRemovedAndPrinted()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            Dim Tank As TreeNode = SelectNode(frm, "Tank 1")
            frm.AddMaintenanceMenu.PerformClick()
            Assert.Equal(2, GetNodeInfosOfXmlName("Maintenance").Count)
            Dim Added As TreeNode = GetNodeInfosOfXmlName("Maintenance").Single(Function(m) m.Text <> "Change water in tank 1").Node
            frm.tvwBox.SelectedNode = Added
            frm.PrepareContextMenu(Added)
            frm.RemoveMaintenanceMenu.PerformClick()
            Assert.Single(GetNodeInfosOfXmlName("Maintenance"))
            SelectNode(frm, "Change water in tank 1")
            app.Answer("Yes")
            frm.MaintenanceDoneMenu.PerformClick()
            Dim Done As Xml.XmlElement = CType(frm.tvwBox.SelectedNode.Tag, clsNodeInfo).XmlElement
            Assert.Equal(Date.Today, Date.FromOADate(Val(Done.GetAttribute("HourReset"))).Date)
            frm.mnuMaintenances.PerformClick()
            ' Mono cannot open the report in a browser, once it is written.
            Record.Exception(AddressOf Logger2008.My.MyProject.Forms.frmMaintenances.PrintButton.PerformClick)
            Logger2008.My.MyProject.Forms.frmMaintenances.Close()
            Assert.Contains("Change water in tank 1", IO.File.ReadAllText(IO.Path.Combine(app.Folder, "Maintenance Report_Example.html")))
        End Using
    End Sub

    <Fact>
    Public Sub AnInterventionIsRecordedAndListed()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            SelectNode(frm, "Tank 1")
            app.Answer(New Action(Of Form)(Sub(f)
                                               CType(f, frmIntervention).txtComment.Text = "Pump checked"
                                               CType(f, frmIntervention).cmdOK.PerformClick()
                                           End Sub))
            frm.mnuIntervention.PerformClick()
            Assert.Equal("Pump checked", TempAppPath.Query("SELECT Comment FROM Interventions WHERE Name = 'Tank 1'"))
            frm.InterventionsMenu.PerformClick()
            Logger2008.My.MyProject.Forms.frmInterventions.cmdSearch.PerformClick()
            Assert.Contains(Logger2008.My.MyProject.Forms.frmInterventions.lstBox.Items.Cast(Of ListViewItem), Function(i) i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Any(Function(s) s.Text = "Pump checked"))
            Logger2008.My.MyProject.Forms.frmInterventions.Close()
        End Using
    End Sub

    <Fact>
    Public Sub NodePropertiesShowThePropertiesOfEachNode()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            SelectNode(frm, "Tank 1")
            frm.NodePropertiesMenu.PerformClick()
            Dim Tank As TreeNode = TempAppPath.Node(Logger2008.My.MyProject.Forms.frmProps.tvwbox.Nodes, "Tank 1")
            Assert.Contains("Type = Tank", Tank.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Contains("Register Visit = Yes", Tank.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Logger2008.My.MyProject.Forms.frmProps.Close()
        End Using
    End Sub
End Class
