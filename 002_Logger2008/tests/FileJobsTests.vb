''' <summary>
''' The jobs of the File, Languages and Logger menus, clicked on the frmLogger that holds the
''' example installation, their dialogs answered as the user would.
''' </summary>
<Collection("gAppPath")>
Public Class FileJobsTests
    <Fact>
    Public Sub CloseOpenAndRecentClearAndReloadTheTreeAndListTheFile()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            Dim Cmgx As String = IO.Path.Combine(app.Folder, "Example.cmgx")
            frm.mnuClose.PerformClick()
            Assert.Equal(0, frm.tvwBox.Nodes.Count)
            app.Answer(Cmgx)
            frm.mnuOpen.PerformClick()
            Assert.NotNull(TempAppPath.Node(frm.tvwBox.Nodes, "Tank 1"))
            Assert.Equal({Cmgx}, IO.File.ReadAllLines(IO.Path.Combine(app.Folder, "Openedcmgx.txt")))
            frm.mnuClose.PerformClick()
            Assert.Equal(0, frm.tvwBox.Nodes.Count)
            Dim Recent As ToolStripItem = frm.mnuFile.DropDownItems(frm.mnuFile.DropDownItems.Count - 1)
            Assert.Equal("1. " & Cmgx, Recent.Text)
            Recent.PerformClick()
            Assert.NotNull(TempAppPath.Node(frm.tvwBox.Nodes, "Tank 1"))
            ' A list that holds only the help project offers nothing to open.
            Dim Help As String = IO.Path.Combine(app.Folder, "Help.cmgx")
            IO.File.WriteAllText(Help, "")
            IO.File.WriteAllText(IO.Path.Combine(app.Folder, "Openedcmgx.txt"), Help & vbCrLf)
            TempAppPath.Run(frm, "LoadRecent")
            Assert.Equal("", frm.LatestRecent())
        End Using
    End Sub

    <Fact>
    Public Sub SupervisorPasswordKeepsTheNewPasswordHexCodedInTheRegistry()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            Dim Title As String = Logger2008.My.MyProject.Application.Info.Title
            app.Answer(New Action(Of Form)(Sub(f)
                                               Dim p As frmNewPassword = CType(f, frmNewPassword)
                                               p.txtNewPassword.Text = "boss1" : p.txtConfirmPassword.Text = "boss1"
                                               p.cmdOK.PerformClick()
                                           End Sub))
            frm.SupervisorPasswordMenu.PerformClick()
            Assert.Equal("626F737331", GetSetting(Title, "Information", "Supervisor"))
            SaveSetting(Title, "Information", "Supervisor", "")
            CheckPassword()
        End Using
    End Sub

    <Fact>
    Public Sub ALanguageOfTheMenuTranslatesAndIsKept()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            Dim Translations As String = "Dralalia Software Translations.mdb"
            IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Translations), IO.Path.Combine(app.Folder, Translations))
            basTranslator.Initialize()
            TempAppPath.Run(frm, "PrepareLanguages")
            Dim French As ToolStripMenuItem = frm.mnuLanguages.DropDownItems.Cast(Of ToolStripMenuItem).Single(Function(m) m.Text = "Français")
            French.PerformClick()
            ' The open windows are translated; this one is never shown here, so its phrase is asked.
            Assert.Equal("Fichier", gTR("File"))
            Assert.True(French.Checked)
            Assert.Equal("Français", GetSetting("Dralalia Logger 2008", "Options", "Language"))
            frm.ChangeLanguage("English")
        End Using
    End Sub

    <Fact>
    Public Sub CheckUsbReportsTheBoardWhenAttachedAndWhenNot()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            Environment.SetEnvironmentVariable("DALTANOR_BOARD", app.Folder)
            app.Answer("OK")
            frm.mnuCheckUsb.PerformClick()
            Assert.Contains("Found DaltaNor device", String.Join("", app.Said))
            Assert.Equal("ON", frm.cmdUSBstatus.ToolTipText)
            Environment.SetEnvironmentVariable("DALTANOR_BOARD", Nothing)
            app.Answer("OK")
            frm.mnuCheckUsb.PerformClick()
            Assert.Contains("Could not find DaltaNor device!", app.Said.Last)
            Assert.Equal("OFF", frm.cmdUSBstatus.ToolTipText)
        End Using
    End Sub
End Class
