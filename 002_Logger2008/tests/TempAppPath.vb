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
    ''' the build output into the folder, and opens it in the frmLogger that the program builds,
    ''' through its own OpenFile, as the start does. Dispose closes it.
    ''' </summary>
    Public Function OpenExample() As frmLogger
        Dim Bin As String = AppDomain.CurrentDomain.BaseDirectory
        IO.File.Copy(IO.Path.Combine(Bin, "Logger2008.mdb"), IO.Path.Combine(Folder, "Logger2008.mdb"))
        For Each f As String In {"Example.cmgx", "Example.cmex"}
            IO.File.Copy(IO.Path.Combine(Bin, "Installations", f), IO.Path.Combine(Folder, f))
        Next
        Logger = Logger2008.My.MyProject.Forms.frmLogger
        Assert.True(Logger.OpenFile(IO.Path.Combine(Folder, "Example.cmgx")))
        Return Logger
    End Function

    Private Logger As frmLogger

    Public Sub Dispose() Implements IDisposable.Dispose
        If Logger IsNot Nothing Then
            Logger.CloseFile(True)
            Logger.Close()
        End If
        gAppPath = ""
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
