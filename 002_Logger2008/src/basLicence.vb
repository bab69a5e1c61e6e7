''' <summary>
''' The Logger licence. Each PC has an application key, made from its name; while unlicensed it is
''' written to "Logge Licence Application.txt" for the customer to send to Dralalia. Dralalia signs
''' it with its private key (CreateLicence, menu Logger Licence, Dralalia mode only, on Dralalia's
''' PC) and the customer enters the signature as the licence key (Enable Licence), which stores it
''' in Licence.txt. A key counts only when it is Dralalia's RSA/SHA-256 signature of this PC's
''' application key, checked against the public key below; gLicence holds the outcome and gates
''' Start Logger.
''' </summary>
Module basLicence
    Public gLicence As Boolean = False

    ' Dralalia's public key: RSA, 768 bits (the key in hex stays a valid file name), exponent 65537.
    Private Const PublicKey As String = "DA5ECAAEA520E9A785BF7613067B5D2A7F37571F787ECB506ABB73FA3F6021B36C49CC65CB35DCF63442D1C19BBA0A6F35CF78592CD27A546A5EE51CAA5BECA29A7B645EEEA04E6DE1F95B48351C5EBB6EF515301888A287A884D051D1B215CD"

    ' Dralalia's private key (RSA XML), only on Dralalia's PC: "Dralalia Logger Licence Key.xml" in
    ' the user's Documents folder.
    Friend ReadOnly MakerKeyFile As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Dralalia Logger Licence Key.xml"

    ''' <summary>
    ''' Checks Key, or the key in Licence.txt when Key is empty, against this PC, and sets gLicence.
    ''' </summary>
    Public Function CheckLicence(ByVal Key As String) As Boolean
        If Key.Length = 0 Then Key = GetLicenceKeyFromFile()
        gLicence = False
        Try
            Dim sig() As Byte = FromHex(Key.Trim)
            Using rsa As New Security.Cryptography.RSACryptoServiceProvider
                rsa.ImportParameters(New Security.Cryptography.RSAParameters With {.Modulus = FromHex(PublicKey), .Exponent = {1, 0, 1}})
                gLicence = sig.Length > 0 AndAlso rsa.VerifyData(Text.Encoding.ASCII.GetBytes(GetLicenceKey()), "SHA256", sig)
            End Using
        Catch ex As Exception
            gLicence = False
        End Try
        Return gLicence
    End Function

    ''' <summary>
    ''' The application key of this PC, e.g. "3F2A-91C0-7B44-E015".
    ''' </summary>
    Public Function GetLicenceKey() As String
        Return KeyOf(Environment.MachineName.ToUpperInvariant, "Dralalia Logger 2008 Application")
    End Function

    ''' <summary>
    ''' The licence key that belongs to a customer's application key, signed with the private key in
    ''' MakerKeyFile; "" when that file is not on this PC.
    ''' </summary>
    Public Function CreateLicence(ByVal ApplicationKey As String) As String
        If Not IO.File.Exists(MakerKeyFile) Then Return ""
        Using rsa As New Security.Cryptography.RSACryptoServiceProvider
            rsa.FromXmlString(IO.File.ReadAllText(MakerKeyFile))
            Return BitConverter.ToString(rsa.SignData(Text.Encoding.ASCII.GetBytes(ApplicationKey.Trim.ToUpperInvariant), "SHA256")).Replace("-", "")
        End Using
    End Function

    ''' <summary>
    ''' The key stored in Licence.txt, or "" when there is none.
    ''' </summary>
    Public Function GetLicenceKeyFromFile() As String
        Dim f As String = gAppPath & "\Licence.txt"
        If Not IO.File.Exists(f) Then Return ""
        Return IO.File.ReadAllText(f).Trim
    End Function

    ''' <summary>
    ''' Writes this PC's application key to "Logge Licence Application.txt" (EnableLicence deletes
    ''' it once a licence is stored).
    ''' </summary>
    Public Sub LicenceApplication()
        IO.File.WriteAllText(gAppPath & "\Logge Licence Application.txt", GetLicenceKey())
    End Sub

    ''' <summary>
    ''' Four groups of four hex digits from the salted SHA-256 of s.
    ''' </summary>
    Private Function KeyOf(ByVal s As String, ByVal Salt As String) As String
        Dim h As New Encryption.Hash(Encryption.Hash.Provider.SHA256)
        Dim b() As Byte = h.Calculate(New Encryption.Data(s), New Encryption.Data(Salt)).Bytes
        Dim k As String = ""
        For i As Integer = 0 To 7
            k &= b(i).ToString("X2")
            If i Mod 2 = 1 AndAlso i < 7 Then k &= "-"
        Next
        Return k
    End Function

    ''' <summary>
    ''' The bytes of a text of hex digits; an error when it holds anything else.
    ''' </summary>
    Private Function FromHex(ByVal s As String) As Byte()
        If s.Length Mod 2 = 1 Then Throw New FormatException(s)
        Return Enumerable.Range(0, s.Length \ 2).Select(Function(i) Convert.ToByte(s.Substring(2 * i, 2), 16)).ToArray
    End Function
End Module
