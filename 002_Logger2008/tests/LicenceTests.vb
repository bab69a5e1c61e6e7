<Collection("gAppPath")>
Public Class LicenceTests
    <Fact>
    Public Sub CheckLicenceRefusesAWrongKeyTypedOrStored()
        Using app As New TempAppPath
            Assert.False(CheckLicence("0000-0000-0000-0000"))
            Assert.False(gLicence)
            IO.File.WriteAllText(IO.Path.Combine(app.Folder, "Licence.txt"), "0000-0000-0000-0000")
            Assert.False(CheckLicence(""))
            Assert.False(gLicence)
        End Using
    End Sub
End Class
