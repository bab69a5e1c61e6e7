<Collection("gAppPath")>
Public Class OpenFileTests
    ''' <summary>
    ''' Builds frmLogger and opens the example installation (Installations\Example.cmgx and its
    ''' .cmex, copied to a temporary application folder with the template database) through its own
    ''' OpenFile, as the start does.
    ''' </summary>
    <Fact>
    Public Sub OpenFileOpensTheExampleWithItsDatabaseTreeAndRobotMessages()
        Using app As New TempAppPath
            Dim Bin As String = AppDomain.CurrentDomain.BaseDirectory
            IO.File.Copy(IO.Path.Combine(Bin, "Logger2008.mdb"), IO.Path.Combine(app.Folder, "Logger2008.mdb"))
            For Each f As String In {"Example.cmgx", "Example.cmex"}
                IO.File.Copy(IO.Path.Combine(Bin, "Installations", f), IO.Path.Combine(app.Folder, f))
            Next
            Dim frm As frmLogger = Logger2008.My.MyProject.Forms.frmLogger
            Try
                Assert.True(frm.OpenFile(IO.Path.Combine(app.Folder, "Example.cmgx")))

                Assert.True(IO.File.Exists(IO.Path.Combine(app.Folder, "Example.mdb")))
                Dim Line As TreeNode = frm.tvwBox.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Cleaning line")
                Assert.Equal({"Loading", "Tank 1", "Tank 2", "Unloading"}, Line.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray)
                Assert.Equal("Basket loaded", basLogger.RobotMessages(160)("*01"))
            Finally
                frm.CloseFile(True)
                frm.Close()
            End Try
        End Using
    End Sub
End Class
