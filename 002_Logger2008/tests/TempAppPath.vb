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

    Public Sub Dispose() Implements IDisposable.Dispose
        gAppPath = ""
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
