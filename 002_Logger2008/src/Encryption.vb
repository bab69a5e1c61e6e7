''' <summary>
''' Salted hashes of the operators' passwords (basData.CheckOperatorsTable, frmLogin): the hash of
''' the data bytes followed by the salt bytes, read back as base64.
''' </summary>
Namespace Encryption

    ''' <summary>
    ''' Bytes of a text (UTF-8) or of a hash.
    ''' </summary>
    Public Class Data
        Public Bytes() As Byte
        Public Sub New(ByVal Text As String)
            Bytes = System.Text.Encoding.UTF8.GetBytes(Text)
        End Sub
        Public Sub New(ByVal b() As Byte)
            Bytes = b
        End Sub
        Public Function ToBase64() As String
            Return Convert.ToBase64String(Bytes)
        End Function
    End Class

    Public Class Hash
        Public Enum Provider
            SHA256
        End Enum
        Private mProvider As Provider
        ''' <summary>
        ''' The latest result of Calculate, Nothing before.
        ''' </summary>
        Public Value As Data
        Public Sub New(ByVal p As Provider)
            mProvider = p
        End Sub
        Public Function Calculate(ByVal d As Data, ByVal Salt As Data) As Data
            Using h As Security.Cryptography.HashAlgorithm = Security.Cryptography.SHA256.Create
                Value = New Data(h.ComputeHash(d.Bytes.Concat(Salt.Bytes).ToArray))
            End Using
            Return Value
        End Function
    End Class

End Namespace
