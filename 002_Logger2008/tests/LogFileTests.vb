<Collection("gAppPath")>
Public Class LogFileTests
    <Fact>
    Public Sub SaveLogWritesTheLoggedEventsToTheLogFileOfLogSettings()
        Using app As New TempAppPath
            basLogSettings.Initialize()
            LogEvent("Logger was stopped.")
            SaveLog(True)
            Dim lines() As String = IO.File.ReadAllLines(IO.Path.Combine(app.Folder, "Log.txt"))
            Assert.Single(lines)
            Assert.Matches("^\d\d:\d\d:\d\d\.\d{3} Logger was stopped\.$", lines(0))
        End Using
    End Sub
End Class
