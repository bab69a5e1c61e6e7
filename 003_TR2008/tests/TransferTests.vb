''' <summary>
''' The transfer jobs of TR2008 through the USB stand-in: the board is attached while
''' DALTANOR_BOARD names a folder, every frame sent is written to sent.txt there, and each read
''' hands out the next line of replies.txt.
''' </summary>
Public Class TransferTests
    Inherits LineTest

    Private Const EscPercent As String = "A0 0A E0 03 03 1B 25 00 B9 83 FF FF"
    Private Const EscSlash As String = "A0 0A E0 03 03 1B 2F 00 19 85 FF FF"
    Private Const EscBackslash As String = "A0 0A E0 03 03 1B 5C 00 29 A0 FF FF"
    Private Const SaveCommand As String = "A0 0B E0 03 04 01 44 0D 00 37 1F FF FF"

    Private ReadOnly Board As String = Path.Combine(Folder, "board")

    Public Sub New()
        Directory.CreateDirectory(Board)
        Environment.SetEnvironmentVariable("DALTANOR_BOARD", Board)
    End Sub

    Public Overrides Sub Dispose()
        Environment.SetEnvironmentVariable("DALTANOR_BOARD", Nothing)
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Opens a copy of Line.cmex with the board attached, as the program does at start, and
    ''' selects the node named.
    ''' </summary>
    Private Sub OpenLineAt(ByVal Selected As String, ParamArray Edits() As String)
        OpenLine(Edits)
        f.tvwBox.SelectedNode = FindNode(f.tvwBox.Nodes, Selected)
        ' The menus follow the selection on the next tick of the refresh timer.
        f.EnableControls()
    End Sub

    Private Function FindNode(ByVal Nodes As TreeNodeCollection, ByVal Text As String) As TreeNode
        For Each n As TreeNode In Nodes
            If n.Text.StartsWith(Text) Then Return n
            Dim c As TreeNode = FindNode(n.Nodes, Text)
            If c IsNot Nothing Then Return c
        Next
        Return Nothing
    End Function

    Private Function Robot(ByVal Number As String) As XmlElement
        Return TR2008.basXML.gDoc.SelectSingleNode("Machine/Robot[@Number='" & Number & "']")
    End Function

    Private Function Sent() As String()
        Return File.ReadAllLines(Path.Combine(Board, "sent.txt"))
    End Function

    <Fact>
    Public Sub CheckUsbFindsTheBoardOnlyWhileItsFolderIsSetAndTheTransferMenusFollow()
        OpenLineAt("Robot 01")
        Environment.SetEnvironmentVariable("DALTANOR_BOARD", Nothing)
        f.mnuCheckUSB.PerformClick()
        f.EnableControls()
        Assert.EndsWith("OFF", f.cmdUSBstatus.ToolTipText)
        Assert.False(f.mnuProgrammerPC.Enabled)
        Assert.False(f.mnuPCProgrammer.Enabled)

        Environment.SetEnvironmentVariable("DALTANOR_BOARD", Board)
        f.mnuCheckUSB.PerformClick()
        ' A click on the status date refreshes the menus and the time now, as the timer does.
        f.StatusDate.Text = ""
        f.StatusDate.PerformClick()
        Assert.InRange(Date.Parse(f.StatusDate.Text), Now.AddSeconds(-5), Now)
        Assert.EndsWith("ON", f.cmdUSBstatus.ToolTipText)
        Assert.True(f.mnuProgrammerPC.Enabled)
        Assert.True(f.mnuPCProgrammer.Enabled)
    End Sub

    <Fact>
    Public Sub ProgrammerToPcStoresTheDumpRebuildsTheRobotAndSendsABadDumpToBadFormat()
        OpenLineAt("Robot 01")
        Dim BadFormat As String = TR2008.basGlobal.gAppPath & "\BadFormat.txt"
        ' The first line read is drained as stale input before ESC % is sent.
        File.WriteAllLines(Path.Combine(Board, "replies.txt"), {"A0 00", "A0 ""no program}"" 00 00"})
        f.mnuProgrammerPC.PerformClick()
        Assert.Equal("no program}", File.ReadAllText(BadFormat))

        File.WriteAllLines(Path.Combine(Board, "replies.txt"), {
            "A0 00",
            "A0 ""(RN30){"" 02 ""#01"" 02 ""*01"" 02 ""X01"" 02 ""J"" 00 00",
            "A0 02 ""<01"" 02 ""Y02"" 02 ""O01"" 02 ""R\"" 0D ""*01Waiting"" 0D 00 01",
            "A0 ""*02Basket in tank 3"" 0D ""P01Unload"" 0D ""}"" 00 02"})
        f.mnuProgrammerPC.PerformClick()
        Assert.Equal({EscPercent, EscPercent}, Sent())
        Dim r As XmlElement = Robot("01")
        Assert.StartsWith("(RN30){Ö#01Ö*01ÖX01ÖJÖ<01", r.SelectSingleNode("ReceivedFile").InnerText)
        Assert.Equal({"#01", "*01", "X01", "J"}, r.SelectNodes("Programs/R/I/@A").Cast(Of XmlNode).Select(Function(a) a.Value).ToArray)
        Assert.Equal({"<01", "Y02", "O01", "R"}, r.SelectNodes("Subroutines/R/I/@A").Cast(Of XmlNode).Select(Function(a) a.Value).ToArray)
        Assert.Equal({"Waiting", "Basket in tank 3"}, r.SelectNodes("Messages/D/@D").Cast(Of XmlNode).Select(Function(a) a.Value).ToArray)
        Assert.Equal("Unload", r.SelectSingleNode("PrcNames/D[@X='01']/@D").Value)
        ' The rebuilt robot is what was received.
        Assert.False(TR2008.basCmeToCmex.AreContentsDifferent(r))
        Assert.Contains("End of Transfer", f.txtBox.Text)
    End Sub

    <Fact>
    Public Sub PcToProgrammerSendsTheCheckedPagesAfterThePasswordAndUnticksWhatWasSaved()
        OpenLineAt("Robot 01")
        File.WriteAllLines(Path.Combine(Board, "replies.txt"), {"A0 1B ""?p""", "A0 ""{""", "A0 ""{""", "A0 ""}""", "A0 ""{""", "A0 ""}"""})
        Answer("OK", "secret")
        f.mnuPCProgrammer.PerformClick()
        Dim s As String() = Sent()
        Assert.Equal(EscSlash, s(0))
        Assert.Equal("A0 10 E0 03 09 02 70 73 65 63 72 65 74 00 C6 63 FF FF", s(1))
        Assert.Equal(EscSlash, s(2))
        Assert.Equal("A0 0E E0 03 07 02 23 30 31 00 01 00 5D 3E FF FF", s(3))
        Assert.Equal("A0 0C E0 03 05 02 4A 00 0B 00 02 A7 FF FF", s(13))
        Assert.Equal(SaveCommand, s(14))
        Assert.Equal("A0 0B E0 03 04 1B 2F 2A 00 03 72 FF FF", s(15))
        Assert.Equal("A0 0D E0 03 06 02 2A 0D 00 01 00 4C 82 FF FF", s(16))
        Assert.Equal(SaveCommand, s(19))
        Assert.Equal(20, s.Length)
        Assert.Contains("End of Transfer", f.txtBox.Text)
        Assert.False(CType(Robot("01").SelectSingleNode("Programs/R[@X='01']"), XmlElement).HasAttribute("Checked"))
        Assert.False(CType(Robot("01").SelectSingleNode("Messages"), XmlElement).HasAttribute("Checked"))
    End Sub

    <Fact>
    Public Sub PcToProgrammerWithOnlyPrcNamesCheckedSendsThemOnTheMessagesPageAndUnticksThem()
        OpenLineAt("Robot 01", "<R X=""01"" T=""Prg"" Checked=""1"">", "<R X=""01"" T=""Prg"">", "<Messages Checked=""1"">", "<Messages>",
                   "<PrcNames>", "<PrcNames Checked=""1"">", "<D X=""01"" D=""Unload"" />", "<D X=""01"" D=""ÄÄÄÄÄÄ"" />")
        File.WriteAllLines(Path.Combine(Board, "replies.txt"), {"A0 ""{""", "A0 ""{""", "A0 ""}"""})
        f.mnuPCProgrammer.PerformClick()
        ' STX P01, then each Ä as AE, CR.
        Assert.Equal("A0 1B E0 03 14 02 50 30 31 41 45 41 45 41 45 41 45 41 45 41 45 0D 00 02 00 CE B7 FF FF", Sent()(3))
        Assert.Contains("End of Transfer", f.txtBox.Text)
        Assert.False(CType(Robot("01").SelectSingleNode("PrcNames"), XmlElement).HasAttribute("Checked"))
    End Sub

    <Fact>
    Public Sub StopEndsTheWaitForTheProgrammer()
        OpenLineAt("Robot 01")
        StopWhen = "Waiting for End of Cycle"
        f.mnuPCProgrammer.PerformClick()
        Assert.Equal({EscSlash, EscBackslash}, Sent())
        Assert.Contains("Transfer aborted by User", f.txtBox.Text)
    End Sub

    <Fact>
    Public Sub ToggleTransferBlockChecksAndUnchecksARoutine()
        OpenLineAt("Prg N°66")
        Dim r As XmlElement = Robot("01").SelectSingleNode("Programs/R[@X='66']")
        f.mnuToggle.PerformClick()
        Assert.Equal("1", r.GetAttribute("Checked"))
        Assert.Equal("checked", f.tvwBox.SelectedNode.ImageKey)
        f.mnuToggle.PerformClick()
        Assert.False(r.HasAttribute("Checked"))
    End Sub

    <Fact>
    Public Sub ImportContentsOfTheMachineKeepsTheProgramOfEachRobotAndLiftout()
        OpenLineAt("Robot 01")
        File.WriteAllLines(Path.Combine(Board, "replies.txt"), {
            "A0 00", "A0 ""(RN30){"" 02 ""#01"" 02 ""X01"" 02 ""J\"" 0D ""*01Waiting"" 0D ""}"" 00 00",
            "A2 00", "A2 ""(RC01F){"" 02 ""#02"" 02 ""X02"" 02 ""J\"" 0D ""*01Ready"" 0D ""}"" 00 00",
            "80 00", "80 ""(L){"" 02 ""#01"" 02 ""Z05"" 02 ""J\"" 0D ""*01Up"" 0D ""}"" 00 00"})
        Assert.True(f.mnuImportMachine.Enabled)
        f.mnuImportMachine.PerformClick()
        Assert.Equal({EscPercent, "A2 0A E0 03 03 1B 25 00 79 A0 FF FF", "80 0A E0 03 03 1B 25 00 7B A2 FF FF"}, Sent())
        Dim Doc As XmlDocument = TR2008.basXML.gDoc
        Assert.Equal("(RN30){Ö#01ÖX01ÖJ\" & vbCr & "*01Waiting" & vbCr & "}", Robot("01").SelectSingleNode("ReceivedFile").InnerText)
        Assert.StartsWith("(RC01F){Ö#02", Robot("02").SelectSingleNode("ReceivedFile").InnerText)
        Assert.StartsWith("(L){Ö#01ÖZ05", Doc.SelectSingleNode("Machine/Liftout/ReceivedFile").InnerText)
        ' The programs themselves stay as they were.
        Assert.Equal(2, Robot("01").SelectNodes("Programs/R").Count)
    End Sub

    <Fact>
    Public Sub RemoveLatestRevisionDeletesTheOpenRevisionAndReopensTheLockedFile()
        OpenLineAt("Robot 01")
        ' The two files that Lock and New revision leave behind.
        WriteCopy("Plant.cmex", "Revision=""2"" Locked=""0""", "Revision=""0"" Locked=""1""")
        Dim Rev1 As String = WriteCopy("Plant.Rev 1.cmex", "Revision=""2"" Locked=""0""", "Revision=""1"" Locked=""0""")
        f.Closefile(False)
        Assert.True(f.OpenFile(Rev1))
        f.EnableControls()
        f.mnuRemoveLatestRevision.PerformClick()
        Assert.False(File.Exists(Rev1))
        Assert.EndsWith("\Plant.cmex", TR2008.basXML.CurrentPath())
        Assert.True(TR2008.basXML.gLocked)
    End Sub

    <Fact>
    Public Sub UseMoveInstructionsShowsOnlyForAProjectThatUsesThemAndTellsWhatThatMeans()
        OpenLineAt("Robot 01")
        Assert.False(f.mnuUseMoveInstructions.Available)
        Dim Move As String = WriteCopy("Move.cmex", "<Project ", "<Project UseMoveInstructions=""1"" ")
        f.Closefile(False)
        Assert.True(f.OpenFile(Move))
        f.EnableControls()
        Assert.True(f.mnuUseMoveInstructions.Available)
        f.mnuUseMoveInstructions.PerformClick()
        Assert.StartsWith("'Use Move Instructions' setting is active", f.txtBox.Text)
    End Sub

End Class
