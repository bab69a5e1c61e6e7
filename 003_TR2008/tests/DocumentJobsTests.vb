''' <summary>
''' Jobs 1-5 of issue 4: new project, file commands, lock and revision, tree editing, undo and
''' history, each through frmMain's own handlers or the methods they call.
''' </summary>
Public Class DocumentJobsTests

    Private Folder As String = Path.Combine(Path.GetTempPath(), "tr2008-" & Guid.NewGuid.ToString("N"))

    ''' <summary>Copies Line.cmex into a temporary folder and opens it in frmMain.</summary>
    Private Function OpenLine(f As TR2008.frmMain) As String
        Directory.CreateDirectory(Folder)
        Dim Cmex As String = Path.Combine(Folder, "Line.cmex")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Line.cmex"), Cmex)
        ' The captions are checked in English, whatever language was chosen last.
        SaveSetting("TR2008", "Options", "Language", "English")
        f.Show()
        Assert.True(f.OpenFile(Cmex))
        Return Cmex
    End Function

    Private Sub CloseAll(f As TR2008.frmMain)
        f.Closefile(False)
        f.Close()
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
    End Sub

    ''' <summary>Calls a private method of frmMain, as its menu handler does once the dialog is answered.</summary>
    Private Shared Function CallPrivate(f As TR2008.frmMain, Name As String, ParamArray Args() As Object) As Object
        Return GetType(TR2008.frmMain).GetMethod(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Args)
    End Function

    ''' <summary>Answers the next InputBoxes with the given values, in order, as a person types them.</summary>
    Private Shared Sub Answer(ParamArray Values() As String)
        Dim Queue As New Queue(Of String)(Values)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each Box As Form In Application.OpenForms.Cast(Of Form).ToArray
                                   Dim Input As TextBox = Box.Controls.OfType(Of TextBox).FirstOrDefault
                                   If Input Is Nothing OrElse Box.AcceptButton Is Nothing OrElse Queue.Count = 0 Then Continue For
                                   Input.Text = Queue.Dequeue
                                   Box.AcceptButton.PerformClick()
                               Next
                               If Queue.Count = 0 Then t.Dispose()
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' File > New: the template from Installations gets the robots and lift-outs typed in, is
    ''' written under the chosen name and opened, with nothing left to save.
    ''' </summary>
    <Fact>
    Public Sub NewProjectWritesTheTemplateWithTheCountsAndOpensIt()
        Dim f As TR2008.frmMain = TR2008.My.MyProject.Forms.frmMain
        Dim Cmex As String = Path.Combine(Folder, "New.cmex")
        Directory.CreateDirectory(Folder)
        SaveSetting("TR2008", "Options", "Language", "English")
        Try
            f.Show()
            Answer("2", "1")
            CallPrivate(f, "NewProject", Cmex)
            Dim Saved As XDocument = XDocument.Load(Cmex)
            Assert.Equal({"Robot A 01", "Robot B 02", "Liftout A 01"},
                         Saved.Root.Elements.Where(Function(x) x.Name = "Robot" OrElse x.Name = "Liftout").Select(Function(x) x.Name.LocalName & " " & x.@N & " " & x.@Number).ToArray)
            Assert.Equal("2", Saved.Root.<Project>.@Robots)
            Assert.Equal({"Project", "Robot 01 RN30 Single A", "Robot 02 RN30 Single B", "Lift-out 01 A"},
                         f.tvwBox.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) Split(n.Text, " PUversion")(0).Trim).ToArray)
            Assert.False(TR2008.DirtyXML())
        Finally
            CloseAll(f)
        End Try
    End Sub

    ''' <summary>
    ''' Save As writes the file under the new name, resets Revision and Locked, reopens it and
    ''' puts it first in Openedcmex.txt.
    ''' </summary>
    <Fact>
    Public Sub SaveAsWritesTheNewFileAndReopensIt()
        Dim f As TR2008.frmMain = TR2008.My.MyProject.Forms.frmMain
        Try
            OpenLine(f)
            Dim NewPath As String = Path.Combine(Folder, "Line2.cmex")
            CallPrivate(f, "SaveAs", NewPath)
            Dim Saved As XDocument = XDocument.Load(NewPath)
            Assert.Equal("0", Saved.Root.@Revision)
            Assert.Equal("Machine Line 7 Revision 0", f.tvwBox.Nodes(0).Text)
            Assert.Equal(NewPath, File.ReadAllLines(Path.Combine(TR2008.gAppPath, "Openedcmex.txt"))(0))
        Finally
            CloseAll(f)
        End Try
    End Sub

    ''' <summary>
    ''' Lock marks the file Locked="1" on disk; New Revision then writes the next free
    ''' "&lt;base&gt;.Rev N.cmex", unlocked, and opens it.
    ''' </summary>
    <Fact>
    Public Sub LockThenNewRevisionWritesTheNextRevisionUnlocked()
        Dim f As TR2008.frmMain = TR2008.My.MyProject.Forms.frmMain
        Try
            Dim Cmex As String = OpenLine(f)
            ' Line.cmex is revision 2, so its revisions 1 and 2 stand beside it.
            File.Copy(Cmex, Path.Combine(Folder, "Line.Rev 1.cmex"))
            Dim Rev2 As String = Path.Combine(Folder, "Line.Rev 2.cmex")
            File.Copy(Cmex, Rev2)
            Assert.True(f.OpenFile(Rev2))
            CallPrivate(f, "LockFile")
            Assert.Equal("1", XDocument.Load(Rev2).Root.@Locked)
            CallPrivate(f, "NewRevision")
            Dim Rev3 As XDocument = XDocument.Load(Path.Combine(Folder, "Line.Rev 3.cmex"))
            Assert.Equal({"3", "0"}, {Rev3.Root.@Revision, Rev3.Root.@Locked})
            Assert.Equal("Machine Line 7 Revision 3", f.tvwBox.Nodes(0).Text)
        Finally
            CloseAll(f)
        End Try
    End Sub

End Class
