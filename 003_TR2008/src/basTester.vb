Imports System.Text

Module basTester

    Public Sub TestEncoding()
        Dim s As String
        Dim ch As String
        Dim u As Encoding = Encoding.GetEncoding(1252), _
            b(255) As Byte, _
            i As Integer
        For i = 0 To 255
            b(i) = CByte(i)
            ' Stop breaks into the debugger when a byte does not round-trip through the system
            ' ANSI code page or through code page 1252.
            If Asc(Chr(i)) <> i Then Stop
            If Asc(u.GetString({CByte(i)})) <> i Then Stop
        Next
        s = New String(u.GetChars(b))
        ' Both Unicode and Ansi should be able to handle all 256 characters

        For i = 0 To 255
            ch = s(i)
        Next
    End Sub

End Module
