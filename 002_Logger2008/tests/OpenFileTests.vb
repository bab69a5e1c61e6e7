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
            Dim frm As frmLogger = app.OpenExample()
            Assert.True(IO.File.Exists(IO.Path.Combine(app.Folder, "Example.mdb")))
            Dim Line As TreeNode = frm.tvwBox.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Cleaning line")
            Assert.Equal({"Loading", "Tank 1", "Tank 2", "Unloading"}, Line.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray)
            Assert.Equal("Basket loaded", basLogger.RobotMessages(160)("*01"))
        End Using
    End Sub
End Class
