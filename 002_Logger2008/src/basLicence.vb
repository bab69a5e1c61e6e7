''' <summary>
''' The Logger licence. Each PC has an application key, made from its name; while unlicensed it is
''' written to "Logge Licence Application.txt" for the customer to send to Dralalia. Dralalia makes
''' the licence key from it with CreateLicence (menu Logger Licence, Dralalia mode only) and the
''' customer enters it (Enable Licence), which stores it in Licence.txt. A key counts only when
''' it is the one CreateLicence makes from this PC's application key; gLicence holds the outcome
''' and gates Start Logger.
''' </summary>
Module basLicence
    Public gLicence As Boolean = False

    ''' <summary>
    ''' Checks Key, or the key in Licence.txt when Key is empty, against this PC, and sets gLicence.
    ''' </summary>
    Public Function CheckLicence(ByVal Key As String) As Boolean
        If Key.Length = 0 Then Key = GetLicenceKeyFromFile()
        gLicence = Key.Trim.Length > 0 AndAlso String.Equals(Key.Trim, CreateLicence(GetLicenceKey()), StringComparison.OrdinalIgnoreCase)
        Return gLicence
    End Function

    ''' <summary>
    ''' The application key of this PC, e.g. "3F2A-91C0-7B44-E015".
    ''' </summary>
    Public Function GetLicenceKey() As String
        Return KeyOf(Environment.MachineName.ToUpperInvariant, "Dralalia Logger 2008 Application")
    End Function

    ''' <summary>
    ''' The licence key that belongs to a customer's application key.
    ''' </summary>
    Public Function CreateLicence(ByVal ApplicationKey As String) As String
        Return KeyOf(ApplicationKey.Trim.ToUpperInvariant, "Dralalia Logger 2008 Licence")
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
End Module
