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
    ''' Copies the template database and the example installation (Example.cmgx and its .cmex) from
    ''' the build output into the folder, fills the enumerations as the start does, and opens it in the frmLogger that the program builds,
    ''' through its own OpenFile, as the start does. Dispose closes it.
    ''' </summary>
    Public Function OpenExample() As frmLogger
        Dim Bin As String = AppDomain.CurrentDomain.BaseDirectory
        IO.File.Copy(IO.Path.Combine(Bin, "Logger2008.mdb"), IO.Path.Combine(Folder, "Logger2008.mdb"))
        For Each f As String In {"Example.cmgx", "Example.cmex"}
            IO.File.Copy(IO.Path.Combine(Bin, "Installations", f), IO.Path.Combine(Folder, f))
        Next
        basEnums.Initialize()
        Logger = Logger2008.My.MyProject.Forms.frmLogger
        ' As Load does, the recent files are listed after the fixed items of the File menu.
        GetType(frmLogger).GetField("FirstRecentIndex", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Logger, Logger.mnuFile.DropDownItems.Count)
        Assert.True(Logger.OpenFile(IO.Path.Combine(Folder, "Example.cmgx")))
        Return Logger
    End Function

    Private Logger As frmLogger

    ''' <summary>
    ''' Runs Job and answers each modal form it shows, once it is up, as the user would: frmPassword
    ''' with the supervisor password of a new registry (none), frmMsgBox with Yes or OK, any other
    ''' with Reply (again while it stays open), or closes it when no Reply is given. Returns the
    ''' texts of the message boxes, one a line.
    ''' </summary>
    Public Shared Function Answer(ByVal Job As Action, Optional ByVal Reply As Action(Of Form) = Nothing) As String
        Dim Said As String = "", Up As Form = Nothing, Shown As New List(Of Form), Pending As New List(Of Form)
        Using Clock As New Timer With {.Interval = 50}
            AddHandler Clock.Tick,
                Sub()
                    ' The dialog on top is the one shown last of those still up.
                    Shown.RemoveAll(Function(x) Not x.Visible)
                    Shown.AddRange(Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible AndAlso Not Shown.Contains(x)).ToList)
                    Dim f As Form = Shown.LastOrDefault
                    ' A form is answered on the tick after the one that first saw it, once it has loaded,
                    ' and after that tick ends: Mono runs no tick while one runs, and an answer may show
                    ' another dialog.
                    If f IsNot Up Then Up = f : Exit Sub
                    Up = Nothing
                    If Pending.Contains(f) Then Exit Sub
                    Pending.Add(f)
                    f.BeginInvoke(New MethodInvoker(
                        Sub()
                            Pending.Remove(f)
                            If TypeOf f Is frmPassword Then
                                CType(f, frmPassword).cmdOK.PerformClick()
                            ElseIf TypeOf f Is frmMsgBox Then
                                Dim m As frmMsgBox = CType(f, frmMsgBox)
                                Said &= m.txtBox.Text & vbLf
                                If m.YesButton.Visible Then m.YesButton.PerformClick() Else m.OKButton.PerformClick()
                            ElseIf Reply IsNot Nothing Then
                                Reply(f)
                            Else
                                f.Close()
                            End If
                        End Sub))
                End Sub
            Clock.Start()
            Job()
        End Using
        Return Said
    End Function

    ''' <summary>Every control on c, nested ones included.</summary>
    Public Shared Function Controls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Controls(x)))
    End Function

    ''' <summary>Types Text into the first text field of f (an input box, a file box) and presses Button.</summary>
    Public Shared Sub Type(ByVal f As Form, ByVal Text As String, ByVal Button As String)
        Controls(f).First(Function(c) TypeOf c Is TextBox OrElse (TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)).Text = Text
        Controls(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = Button).PerformClick()
    End Sub

    ''' <summary>The first node, at any depth, whose text is Text.</summary>
    Public Shared Function Node(ByVal Nodes As TreeNodeCollection, ByVal Text As String) As TreeNode
        For Each n As TreeNode In Nodes
            If n.Text = Text Then Return n
            Dim c As TreeNode = Node(n.Nodes, Text)
            If c IsNot Nothing Then Return c
        Next
        Return Nothing
    End Function

    ''' <summary>Calls a private method of o, a handler or a step of a Load, as the program does.</summary>
    Public Shared Sub Run(ByVal o As Object, ByVal Name As String, ParamArray Args() As Object)
        o.GetType.GetMethod(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(o, Args)
    End Sub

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
