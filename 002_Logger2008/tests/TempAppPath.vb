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
    End Sub

    ''' <summary>
    ''' Copies the template database and the example installation (Example.cmgx, its .cmex, .fsp
    ''' and .fsa) from the build output into the folder, and opens it in the frmLogger that the
    ''' program builds, through its own OpenFile, as the start does. Dispose closes it.
    ''' </summary>
    Public Function OpenExample() As frmLogger
        Dim Bin As String = AppDomain.CurrentDomain.BaseDirectory
        IO.File.Copy(IO.Path.Combine(Bin, "Logger2008.mdb"), IO.Path.Combine(Folder, "Logger2008.mdb"))
        For Each f As String In {"Example.cmgx", "Example.cmex", "Example.fsp", "Example.fsa"}
            IO.File.Copy(IO.Path.Combine(Bin, "Installations", f), IO.Path.Combine(Folder, f))
        Next
        Logger = Logger2008.My.MyProject.Forms.frmLogger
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
    ''' Works the first form of type T once it shows, from a timer: the way a test answers a dialog
    ''' that the code under test opens with ShowDialog.
    ''' </summary>
    Public Shared Sub WhenShown(Of T As Form)(Act As Action(Of T))
        Dim Tick As New Timer With {.Interval = 50}
        AddHandler Tick.Tick, Sub()
                                  Dim f As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible)
                                  If f Is Nothing Then Exit Sub
                                  Tick.Dispose()
                                  Act(f)
                              End Sub
        Tick.Start()
    End Sub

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

    ''' <summary>Calls a private member of frmLogger, such as TryStartLogger (Start Logger).</summary>
    Public Function Run(Name As String, ParamArray Args() As Object) As Object
        Return GetType(frmLogger).GetMethod(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Logger, Args)
    End Function

    ''' <summary>Answers the next dialog with that title, message box or form, once it shows.</summary>
    Public Sub Answer(Title As String, Result As DialogResult)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If f.Text = Title Then t.Stop() : f.DialogResult = Result
                               Next
                           End Sub
        t.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If basLogger.TransMissionOngoing Then Run("StopLogger", True)
        Environment.SetEnvironmentVariable("DALTANOR_BOARD", Nothing)
        If Logger IsNot Nothing Then
            Logger.CloseFile(True)
            ' Dispose, not Close: once a form it owns has shown, closing frmLogger ends the process.
            Logger.Dispose()
        End If
        gAppPath = ""
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
