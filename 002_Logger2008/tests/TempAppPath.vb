''' <summary>
''' Points the program's gAppPath at a new temporary folder for one test and removes it after.
''' The tests share that global, so they run one at a time.
''' </summary>
<CollectionDefinition("gAppPath", DisableParallelization:=True)>
Public Class TempAppPath
    Implements IDisposable
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "logger2008-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        gAppPath = Folder
        Answerer.Start()
    End Sub

    ''' <summary>
    ''' Copies the template database and the example installation (Example.cmgx, its .cmex, .fsp
    ''' and .fsa) from the build output into the folder, fills the enumerations and log settings as
    ''' the start does, and opens it in the frmLogger that the program builds, through its own
    ''' OpenFile, as the start does. Dispose closes it.
    ''' </summary>
    Public Function OpenExample() As frmLogger
        Dim Bin As String = AppDomain.CurrentDomain.BaseDirectory
        IO.File.Copy(IO.Path.Combine(Bin, "Logger2008.mdb"), IO.Path.Combine(Folder, "Logger2008.mdb"))
        For Each f As String In {"Example.cmgx", "Example.cmex", "Example.fsp", "Example.fsa"}
            IO.File.Copy(IO.Path.Combine(Bin, "Installations", f), IO.Path.Combine(Folder, f))
        Next
        basEnums.Initialize()
        basLogSettings.Initialize()
        Logger = Logger2008.My.MyProject.Forms.frmLogger
        ' As Load does, the recent files are listed after the fixed items of the File menu.
        GetType(frmLogger).GetField("FirstRecentIndex", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Logger, Logger.mnuFile.DropDownItems.Count)
        Assert.True(Logger.OpenFile(IO.Path.Combine(Folder, "Example.cmgx")))
        Return Logger
    End Function

    Private Logger As frmLogger

    ''' <summary>Copies files that ship beside the program from the build output into the folder.</summary>
    Public Sub CopyFromBin(ParamArray Names() As String)
        For Each f As String In Names
            IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, f), IO.Path.Combine(Folder, f))
        Next
    End Sub

    ''' <summary>
    ''' Lets the forms' timers and messages run, as the program's message loop does, until Condition
    ''' holds or Seconds have passed; returns Condition.
    ''' </summary>
    Public Shared Function PumpUntil(Condition As Func(Of Boolean), Optional Seconds As Double = 30) As Boolean
        Dim Watch As Stopwatch = Stopwatch.StartNew
        Do Until Condition() OrElse Watch.Elapsed.TotalSeconds > Seconds
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Return Condition()
    End Function

    ''' <summary>
    ''' Attaches the stand-in board to the folder (DALTANOR_BOARD) and writes its replies.txt.
    ''' </summary>
    Public Sub AttachBoard(ParamArray Replies() As String)
        Environment.SetEnvironmentVariable("DALTANOR_BOARD", Folder)
        IO.File.WriteAllLines(IO.Path.Combine(Folder, "replies.txt"), Replies)
    End Sub

    ''' <summary>The frames sent to the board so far, one a line.</summary>
    Public Function Sent() As String
        Dim f As String = IO.Path.Combine(Folder, "sent.txt")
        Return If(IO.File.Exists(f), IO.File.ReadAllText(f), "")
    End Function

    ''' <summary>
    ''' Hands the replies to the board once it has given out the earlier ones, and waits until the
    ''' polling thread has read them all.
    ''' </summary>
    Public Sub Poll(ParamArray Replies() As String)
        Dim f As String = IO.Path.Combine(Folder, "replies.txt")
        For Each l As String In {"", String.Join(Environment.NewLine, Replies)}
            Dim sw As Stopwatch = Stopwatch.StartNew
            Do While IO.File.Exists(f) AndAlso IO.File.ReadAllText(f).Trim.Length > 0
                Assert.True(sw.ElapsedMilliseconds < 5000, "The polling thread does not read replies.txt")
                Threading.Thread.Sleep(20)
            Loop
            If l.Length > 0 Then IO.File.WriteAllText(f, l & Environment.NewLine)
        Next
        Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>Poll, then what tmrTreat runs: every packet read goes through TreatInput.</summary>
    Public Sub Feed(ParamArray Replies() As String)
        Poll(Replies)
        Logger.TreatMessages()
    End Sub

    ''' <summary>
    ''' Answers the next modal dialogs (message boxes, input boxes, file dialogs, the program's own
    ''' forms), in order, as a person would: a reply that names a visible button of the dialog
    ''' presses it, an Action(Of Form) works the dialog itself, and any other text is typed into
    ''' its text box and confirmed with its default button. A dialog that comes when no reply is
    ''' left is closed and counted in Unanswered. The supervisor password (none is set here) is
    ''' given whenever it is asked, as EnsureSupervisor asks it only once a minute. Said gathers
    ''' the texts of the message boxes.
    ''' </summary>
    Public Sub Answer(ParamArray Replies() As Object)
        For Each Reply As Object In Replies
            Queue.Enqueue(Reply)
        Next
    End Sub

    Public Unanswered As Integer
    Public ReadOnly Said As New List(Of String)
    Private ReadOnly Queue As New Queue(Of Object)
    Private ReadOnly Seen As New HashSet(Of Form), Answered As New HashSet(Of Form)
    Private WithEvents Answerer As New Timer With {.Interval = 100}

    Private Sub Answerer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Answerer.Tick
        Seen.RemoveWhere(Function(f) Not f.Visible)
        Answered.RemoveWhere(Function(f) Not f.Visible)
        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToArray
            ' A dialog is answered on the tick after the one that first saw it, once it has loaded.
            If Not Box.Modal OrElse Not Box.Visible OrElse Seen.Add(Box) OrElse Answered.Contains(Box) Then Continue For
            Answered.Add(Box)
            If TypeOf Box Is frmMsgBox Then Said.Add(CType(Box, frmMsgBox).txtBox.Text)
            Dim Reply As Object = Nothing
            If TypeOf Box Is frmPassword Then
            ElseIf Queue.Count > 0 Then
                Reply = Queue.Dequeue
            Else
                Unanswered += 1
            End If
            ' Answered after this tick: Mono runs no tick while one runs, and an answer may show
            ' another dialog. A dialog still open once answered takes the next reply.
            Box.BeginInvoke(New MethodInvoker(Sub()
                                                  Try
                                                      Give(Box, Reply)
                                                  Finally
                                                      Answered.Remove(Box)
                                                  End Try
                                              End Sub))
        Next
    End Sub

    Private Shared Sub Give(ByVal Box As Form, ByVal Reply As Object)
        Dim All As List(Of Control) = Controls(Box).Where(Function(c) c.Visible).ToList
        Dim Pressed As Button = All.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = TryCast(Reply, String))
        If TypeOf Box Is frmPassword Then
            CType(Box, frmPassword).cmdOK.PerformClick()
        ElseIf Reply Is Nothing Then
            Box.Close()
        ElseIf TypeOf Reply Is Action(Of Form) Then
            CType(Reply, Action(Of Form))(Box)
        ElseIf Pressed IsNot Nothing Then
            Pressed.PerformClick()
        Else
            All.First(Function(c) TypeOf c Is TextBox OrElse (TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)).Text = Reply
            Box.AcceptButton.PerformClick()
        End If
    End Sub

    ''' <summary>Runs a private handler or method of a form, as its event or caller does.</summary>
    Public Shared Function Run(ByVal f As Object, ByVal Name As String, ParamArray Args() As Object) As Object
        Return f.GetType.GetMethod(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, Args)
    End Function

    ''' <summary>Every control on c, nested ones included.</summary>
    Public Shared Function Controls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Controls(x)))
    End Function

    ''' <summary>The first node, at any depth, whose text is Text.</summary>
    Public Shared Function Node(ByVal Nodes As TreeNodeCollection, ByVal Text As String) As TreeNode
        For Each n As TreeNode In Nodes
            If n.Text = Text Then Return n
            Dim c As TreeNode = Node(n.Nodes, Text)
            If c IsNot Nothing Then Return c
        Next
        Return Nothing
    End Function

    ''' <summary>The first field of each row that Sql returns from the open database, comma-separated.</summary>
    Public Shared Function Query(ByVal Sql As String) As String
        Dim rs As DAO.Recordset = basData.gDB.OpenRecordset(Sql)
        Dim l As New List(Of String)
        Do Until rs.EOF
            l.Add(CStr(rs.Fields(0).Value))
            rs.MoveNext()
        Loop
        rs.Close()
        Return String.Join(",", l)
    End Function

    ''' <summary>Adds a row to a table of the open database, its fields and values given in pairs.</summary>
    Public Shared Sub AddRow(ByVal Table As String, ParamArray FieldsAndValues() As Object)
        Dim rs As DAO.Recordset = basData.gDB.OpenRecordset(Table, DAO.RecordsetTypeEnum.dbOpenDynaset)
        rs.AddNew()
        For i As Integer = 0 To FieldsAndValues.Length - 1 Step 2
            rs.Fields(FieldsAndValues(i)).Value = FieldsAndValues(i + 1)
        Next
        rs.Update()
        rs.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Answerer.Dispose()
        If basLogger.TransMissionOngoing Then Run(Logger, "StopLogger", True)
        Environment.SetEnvironmentVariable("DALTANOR_BOARD", Nothing)
        If Logger IsNot Nothing Then
            Logger.CloseFile(True)
            ' Disposed, not closed: its FormClosed ends the program. The next test gets a new one.
            Logger2008.My.MyProject.Forms.frmLogger = Nothing
        End If
        ' As the program does at its close, so the events of this test stay in its folder.
        SaveLog(True)
        gAppPath = ""
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
