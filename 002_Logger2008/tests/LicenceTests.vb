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

    <Fact>
    Public Sub CheckLicenceRefusesAKeySignedWithAnotherPrivateKey()
        Using app As New TempAppPath, Other As New Security.Cryptography.RSACryptoServiceProvider(768)
            Dim Key As String = BitConverter.ToString(Other.SignData(Text.Encoding.ASCII.GetBytes(GetLicenceKey()), "SHA256")).Replace("-", "")
            Assert.False(CheckLicence(Key))
            Assert.False(gLicence)
        End Using
    End Sub

    ''' <summary>
    ''' Logger Licence, shown in Dralalia mode, is given this PC's application key in its InputBox;
    ''' without the maker's key file it shows one message and writes no file.
    ''' </summary>
    <Fact>
    Public Sub LoggerLicenceWithoutTheMakersKeyFileMakesNoKey()
        Assert.False(IO.File.Exists(MakerKeyFile))
        Using app As New TempAppPath
            Dim frm As frmLogger = app.OpenExample()
            IO.File.WriteAllText(IO.Path.Combine(app.Folder, "DralaliaMode.txt"), "")
            frm.EnableControls()
            LicenceApplication()
            Dim Before() As String = IO.Directory.GetFiles(app.Folder)
            app.Answer(GetLicenceKey(), "OK")
            frm.mnuLicence.PerformClick()
            Assert.Equal(0, app.Unanswered)
            Assert.Single(app.Said)
            Assert.Equal(Before, IO.Directory.GetFiles(app.Folder))
        End Using
    End Sub
End Class
