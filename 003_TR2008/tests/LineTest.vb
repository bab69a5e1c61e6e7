''' <summary>
''' What every TR2008 test shares. Each test has its own temporary folder and frmMain, with its
''' captions in English whatever language was chosen last, and every dialog answered as a person
''' would (see Answer). At its end the file is closed without asking, every form is closed
''' and the folder deleted.
''' </summary>
Public MustInherit Class LineTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "tr2008-" & Guid.NewGuid.ToString("N"))
    Protected ReadOnly f As TR2008.frmMain
    ''' <summary>How many dialogs have been answered.</summary>
    Protected Answered As Integer
    ''' <summary>Stop is pressed once frmMain's text box shows this.</summary>
    Protected StopWhen As String
    Private ReadOnly Replies As New Queue(Of Object)
    Private ReadOnly Seen As New HashSet(Of Form), Handled As New HashSet(Of Form)
    Private WithEvents Clock As New Timer With {.Interval = 100}

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        SaveSetting("TR2008", "Options", "Language", "English")
        f = TR2008.My.MyProject.Forms.frmMain
        Clock.Start()
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Clock.Dispose()
        f.Closefile(False)
        For Each Open As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot f).ToArray
            Open.Close()
        Next
        f.Close()
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>A copy of Line.cmex in Folder under Name, with each pair of Edits replaced in its text.</summary>
    Protected Function WriteCopy(Name As String, ParamArray Edits() As String) As String
        Dim s As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Line.cmex"))
        For i As Integer = 0 To Edits.Length - 1 Step 2
            s = s.Replace(Edits(i), Edits(i + 1))
        Next
        Dim p As String = Path.Combine(Folder, Name)
        File.WriteAllText(p, s)
        Return p
    End Function

    ''' <summary>Shows frmMain, writes Line.cmex with the Edits into Folder and opens it, as File > Open and the command line do.</summary>
    Protected Function OpenLine(ParamArray Edits() As String) As String
        Dim p As String = WriteCopy("Line.cmex", Edits)
        f.Show()
        Assert.True(f.OpenFile(p))
        Return p
    End Function

    ''' <summary>Calls a private method of a form, as its menu, key, button or event does.</summary>
    Protected Shared Function CallPrivate(o As Object, Name As String, ParamArray Args() As Object) As Object
        Return o.GetType.GetMethod(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(o, Args)
    End Function

    Protected Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>
    ''' The next dialogs get these replies, in order: a text is typed into an InputBox (or
    ''' frmPassword) and confirmed, or names the button to press; an Action works the dialog itself.
    ''' A dialog with no reply left gets OK or Yes where it has one, else is closed.
    ''' </summary>
    Protected Sub Answer(ParamArray Replies() As Object)
        For Each Reply As Object In Replies
            Me.Replies.Enqueue(Reply)
        Next
    End Sub

    Private Sub Clock_Tick(sender As Object, e As EventArgs) Handles Clock.Tick
        Seen.RemoveWhere(Function(x) Not x.Visible)
        Handled.RemoveWhere(Function(x) Not x.Visible)
        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToArray
            ' A dialog is answered from the tick after the one that first sees it.
            If Not Box.Modal OrElse Not Box.Visible OrElse Handled.Contains(Box) OrElse Seen.Add(Box) Then Continue For
            Dim Input As TextBox = Box.Controls.OfType(Of TextBox).FirstOrDefault
            Dim Reply As Object = If(Replies.Count > 0, Replies.Peek, Nothing)
            ' An InputBox is ready once its OK button is set.
            If TypeOf Reply Is String AndAlso Input IsNot Nothing AndAlso Box.AcceptButton Is Nothing Then Continue For
            If Reply IsNot Nothing Then Replies.Dequeue()
            Handled.Add(Box)
            Answered += 1
            If TypeOf Reply Is Action(Of Form) Then
                CType(Reply, Action(Of Form))(Box)
            ElseIf Reply IsNot Nothing AndAlso Input IsNot Nothing Then
                Input.Text = Reply
                Box.AcceptButton.PerformClick()
            Else
                Dim b As Button = AllControls(Box).OfType(Of Button).FirstOrDefault(Function(c) If(Reply Is Nothing, c.Text = "OK" OrElse c.Text = "Yes", c.Text = Reply))
                If b Is Nothing Then Box.Close() Else b.PerformClick()
            End If
        Next
        If StopWhen IsNot Nothing AndAlso f.cmdStop.Visible AndAlso f.txtBox.Text.Contains(StopWhen) Then f.cmdStop.PerformClick()
    End Sub

End Class
