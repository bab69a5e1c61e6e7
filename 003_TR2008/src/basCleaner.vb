' Removes duplicated routine blocks from received program text. Each block marker is Chr(2), a
' seed character and a two-digit number. When a marker occurs twice, everything from its first
' occurrence up to the second is cut.
Imports System.Xml

Module basCleaner
    Public Function CleanReceivedFile(ByVal file As String) As String

        Dim result As String = ""
        Dim a As String
        Dim myFile As String = file.Trim

        For Each s As String In Split("# < > = ?")
            ' "#" markers run from 01 to 66 and the other four seeds from 01 to 64; Format(i,
            ' "00") turns 7 into "07".
            Dim max As Integer = IIf(s = "#", 66, 64)
            For i As Integer = 1 To max
                a = Chr(2) & s & Format(i, "00")
                Dim p0 As Integer = InStr(myFile, a)
                If p0 > 0 Then
                    Dim p1 As Integer = InStr(p0 + Len(a), myFile, a)
                    If p1 > 0 Then
                        ' The later copy is kept, so "a[M]x[M]y" becomes "a[M]y"; only the first
                        ' two occurrences are handled, and a third copy stays.
                        myFile = Left(myFile, p0 - 1) & Mid(myFile, p1)
                        Debug.Print(a)
                    End If
                End If
            Next
        Next

        result = myFile


        Return result

    End Function
    Public Sub Snippet()
        Dim Item As TreeNode = Nothing
        Dim xei As XmlElement = Nothing
        Try
            Item = frmMain.tvwBox.SelectedNode
            If Not Item Is Nothing Then
                xei = XMLPerNode(Item)
                If Not xei Is Nothing Then
                End If
            End If
        Catch ex As Exception
            If Not gExec Then
                MsgBox(ex.Message)
            End If
        End Try

    End Sub

End Module
