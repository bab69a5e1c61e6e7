''' <summary>
''' The simulation, run through frmLogger's own handlers on the example installation: the robot and
''' lift-out programs of Example.cmex, the robot's Coordinates in Example.cmgx, PUversions2008.cmsx
''' and Robot Data.xml beside the program. Simulated packets reach the logger through tmrSimulate,
''' which runs while the tests pump messages.
''' </summary>
<Collection("gAppPath")>
Public Class SimulationTests

    ''' <summary>
    ''' Opens the example, lets Edit rewrite its .cmex, starts the simulation from its menu, runs Test
    ''' and stops it.
    ''' </summary>
    Private Shared Sub Simulate(Test As Action(Of TempAppPath), Optional Edit As Func(Of String, String) = Nothing)
        Using app As New TempAppPath
            app.CopyFromBin("PUversions2008.cmsx", "Robot Data.xml")
            Dim frm As frmLogger = app.OpenExample()
            Dim Cmex As String = IO.Path.Combine(app.Folder, "Example.cmex")
            If Edit IsNot Nothing Then IO.File.WriteAllText(Cmex, Edit(IO.File.ReadAllText(Cmex)))
            frm.StartSimulationMenu_Click()
            Try
                Assert.True(SimulationOnGoing)
                Test(app)
            Finally
                If SimulationOnGoing Then frm.StartSimulationMenu_Click()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub StartAllRunsTheProgramsSoBasketsGoThroughThePositionsIntoTheDatabase()
        Simulate(Sub(app)
                     SimForm.StartAllButton.PerformClick()
                     Dim Tank2 As clsNodeInfo = NodeInfosByPosID("C")
                     Assert.True(TempAppPath.PumpUntil(Function() Tank2.Baskets.Count > 0))
                     Dim b As Basket = Tank2.Baskets(0)
                     Assert.True(TempAppPath.PumpUntil(Function() b.Exited > b.Entered))
                     Assert.DoesNotContain(b, gBaskets)
                     Dim rs = basData.gDB.OpenRecordset("SELECT * FROM Baskets WHERE Simulation <> 0 AND Exited > Entered AND Number = " & b.Number)
                     Assert.False(rs.EOF)
                 End Sub)
    End Sub

    <Fact>
    Public Sub StepRunsOneInstructionStartRunsTheUnitAndStopHoldsIt()
        Simulate(Sub(app)
                     Dim Robot As IPU = IPUs.Values.First(Function(u) u.Robot)
                     Dim Header = Robot.xCurrentInstruction
                     SimForm.StepButton.PerformClick()
                     Assert.True(TempAppPath.PumpUntil(Function() Robot.xCurrentInstruction IsNot Header))
                     TempAppPath.PumpUntil(Function() False, 0.2)
                     Assert.Equal("J", Robot.xCurrentInstruction.Attribute("A").Value)
                     SimForm.StartButton.PerformClick()
                     Assert.True(TempAppPath.PumpUntil(Function() BasketsLoaded.Count > 0))
                     SimForm.StopButton.PerformClick()
                     TempAppPath.PumpUntil(Function() False, 0.1)
                     Assert.True(TempAppPath.PumpUntil(Function() Robot.MoveTimer Is Nothing))
                     Dim Held = Robot.xCurrentInstruction
                     TempAppPath.PumpUntil(Function() False, 0.2)
                     Assert.Same(Held, Robot.xCurrentInstruction)
                 End Sub)
    End Sub

    ''' <summary>
    ''' A wait runs its line once: the robot's pause after a commented line, and the lift-out's speed
    ''' line, after which its pause still runs.
    ''' </summary>
    <Fact>
    Public Sub EachWaitingLineRunsOnceAndThenTheNextLine()
        Simulate(Sub(app)
                     Dim Robot As IPU = IPUs.Values.First(Function(u) u.Robot)
                     Dim Liftout As IPU = IPUs.Values.First(Function(u) Not u.Robot)
                     SimForm.StartAllButton.PerformClick()
                     Assert.True(TempAppPath.PumpUntil(Function() Robot.xCurrentInstruction.ElementsBeforeSelf.LastOrDefault?.Attribute("A").Value = "*06"))
                     SimForm.StopSimButton.PerformClick()
                     Dim Names As Func(Of ExecutedInstruction, String()) = Function(e) e.Children.Select(Function(c) c.element.Attribute("A").Value).ToArray
                     Dim First As Func(Of IPU, ExecutedInstruction) = Function(u) u.History().First(Function(e) e.element.Attribute("A").Value = "#01")
                     Assert.Equal({"*03", "X01", "Y02", "*04", "Y01", "X02", "Y02", "'01", "*06"}, Names(First(Robot)).Take(9))
                     Assert.Equal({"v050", "'01", "J"}, Names(First(Liftout)))
                 End Sub, Function(s) s.Replace("<I A=""*05"" C=""Put in tank 1"" Commented=""0""", "<I A=""*05"" C=""Put in tank 1"" Commented=""1"""))
    End Sub

    ''' <summary>
    ''' Robot start program lines after #65: an aux start and its wait, a lift-out's next program,
    ''' a timer threshold that waits and one that drops its timer, a wait on the dropped timer, and
    ''' a change of the time factor; each flag shows that the line after a wait ran.
    ''' </summary>
    <Fact>
    Public Sub AuxTimerAndProgramSelectLinesRunInTurn()
        Dim Start As String = "<I A=""#65"" C=""Start"" Commented=""0"" Note="""" Reminder=""0"" />"
        Dim Lines As String = String.Concat("B06 G06-02 F01 B03 A01 Z65-01 c01-00-30 ,01-00-10 B04 c02-00-05 ,02-00-10 W02 B05".Split(" "c).Select(Function(a) "<I A=""" & a & """ C="""" Commented=""0"" />"))
        Simulate(Sub(app)
                     Dim Robot As IPU = IPUs.Values.First(Function(u) u.Robot)
                     Dim Liftout As IPU = IPUs.Values.First(Function(u) Not u.Robot)
                     SimForm.StartAllButton.PerformClick()
                     Assert.True(TempAppPath.PumpUntil(Function() Robot.Flags(3)))
                     Assert.True(Liftout.Flags(6))
                     Assert.True(TempAppPath.PumpUntil(Function() Liftout.NextProgram = 65))
                     Assert.True(TempAppPath.PumpUntil(Function() Robot.Flags(4)))
                     Assert.True(TempAppPath.PumpUntil(Function() Robot.Flags(5)))
                     Assert.Null(Robot.Timers(2))
                     Dim Factor As Integer = SimForm.DropListFactor.SelectedIndex
                     SimForm.DropListFactor.SelectedIndex = 1
                     SimForm.DropListFactor.SelectedIndex = Factor
                 End Sub, Function(s)
                              Dim i As Integer = s.IndexOf(Start) + Start.Length
                              Return s.Substring(0, i) & Lines & s.Substring(i)
                          End Function)
    End Sub

    <Fact>
    Public Sub SimulatedInstrumentsShowValuesWithinTheirLimitsInTheTree()
        Simulate(Sub(app)
                     Dim Node As TreeNode = NodesByBusId(1)
                     Assert.True(TempAppPath.PumpUntil(Function() Node.Text.StartsWith("Temperature tank 1 = ")))
                     Assert.InRange(CType(Node.Tag, clsNodeInfo).CurrentValue, 45.0, 55.0)
                 End Sub)
    End Sub

    <Fact>
    Public Sub StopSimulationWritesTheReportAndClosesTheSession()
        Simulate(Sub(app)
                     SimForm.StartAllButton.PerformClick()
                     Assert.True(TempAppPath.PumpUntil(Function() BasketsLoaded.Count > 1))
                     SimForm.StopSimButton.PerformClick()
                     Assert.False(SimulationOnGoing)
                     Dim Report As String = IO.File.ReadAllText(IO.Path.Combine(app.Folder, "SimulationReport.txt"))
                     Assert.Contains("A RN30", Report)
                     Assert.Matches("Baskets loaded=[1-9]", Report)
                     Assert.False(basData.gDB.OpenRecordset("SELECT * FROM Session WHERE [End] > Start").EOF)
                 End Sub)
    End Sub

    <Fact>
    Public Sub DimensionsListsTheExampleCoordinatesAndOkWritesThemBack()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            Dim Shown As New List(Of String)
            app.Answer(New Action(Of Form)(Sub(x)
                                               Dim f As frmDimensions = CType(x, frmDimensions)
                                               For Each r As DataGridViewRow In f.grdCoordinates.Rows
                                                   If Not r.IsNewRow Then Shown.Add(r.Cells(1).Value & "=" & r.Cells(4).Value)
                                               Next
                                               f.grdCoordinates.Rows(3).Cells(4).Value = 3500
                                               f.cmdOK.PerformClick()
                                           End Sub))
            frm.DimensionsMenu.PerformClick()
            Assert.Equal({"X01=0", "X02=1000", "X03=2000", "X04=3000", "Y01=1200", "Y02=0"}, Shown)
            Assert.Equal(3500, Coordinates.Values.Single()("X04").Location)
            Assert.Contains("Name=""X04"" Type=""1"" PositionIndex=""4"" Location=""3500""", IO.File.ReadAllText(IO.Path.Combine(app.Folder, "Example.cmgx")))
        End Using
    End Sub

    <Fact>
    Public Sub CoordinatesReadsTheRobotCoordinatesOfTheCmex()
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            app.Answer("No", New Action(Of Form)(Sub(f) CType(f, frmCoordinates).ButtonClose.PerformClick()))
            frm.CoordinatesMenu.PerformClick()
            Dim Read = Coordinates.Values.Single().Values.Select(Function(c) c.Name & " " & CInt(c.Type) & " " & c.Description)
            Assert.Equal({"X01 1 Loading", "X02 1 Tank 1", "X03 1 Tank 2", "X04 1 Unloading", "Y01 15 Up", "Y02 28 Down"}, Read)
        End Using
    End Sub
End Class
