' Flag holds an indexed flag with an action text, a Boolean value and an optional position.
Imports zvb
Friend Class Flag
    Friend Index As Byte
    Friend Action As String = ""
    Friend Value As Boolean = False

    Friend Position As clsNodeInfo = Nothing
    Public Sub New(ByVal x As Byte)
        Index = x
    End Sub
End Class
