<Collection("gAppPath")>
Public Class EncryptionTests
    <Fact>
    Public Sub HashIsTheBase64Sha256OfPasswordAndSalt()
        Dim h As New Encryption.Hash(Encryption.Hash.Provider.SHA256)
        h.Calculate(New Encryption.Data("secret"), New Encryption.Data("JalvoNor"))
        Dim expected As String = Convert.ToBase64String(Security.Cryptography.SHA256.Create.ComputeHash(Text.Encoding.UTF8.GetBytes("secretJalvoNor")))
        Assert.Equal(expected, h.Value.ToBase64)
    End Sub
End Class
