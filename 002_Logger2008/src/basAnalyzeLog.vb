Module basAnalyzeLog

    ''' <summary>
    ''' Finds "[T&lt;c&gt;]" and "[P&lt;c&gt;]" markers for each character c of region, pairs each
    ''' put with the take that follows it, and writes the gaps to AnalyzedLog.txt.
    ''' </summary>
    Public Sub AnalyzeLogTakeAndPut(ByVal region As String, ByVal path As String)

        Dim fileWithPath As String
        Dim sb As New System.Text.StringBuilder
        Dim Log As String = IO.File.ReadAllText(path)
        Dim TakeTimes As New Dictionary(Of String, List(Of String))
        Dim PutTimes As New Dictionary(Of String, List(Of String))
        Dim ii As Integer
        ' Each region character gets its own take list and put list. A repeated character makes
        ' Dictionary.Add throw.
        For ii = 1 To region.Length
            TakeTimes.Add(Mid$(region, ii, 1), New List(Of String))
            PutTimes.Add(Mid$(region, ii, 1), New List(Of String))
        Next
        Dim lines() As String = Split(Log, vbNewLine)
        For Each line In lines
            For Each s As String In Split("T P", " ")
                Dim Pattern As String
                Dim n As Integer
                For jj = 1 To region.Length
                    Dim RegionChar As String = Mid$(region, jj, 1)
                    Pattern = "[" & s & RegionChar & "]"
                    n = InStr(line, Pattern)
                    If n > 0 Then
                        If s = "T" Then
                            ' The first 12 characters of the line are kept as its time stamp, e.g.
                            ' "13:53:53.863".
                            TakeTimes(RegionChar).Add(Left$(line, 12))
                        Else
                            PutTimes(RegionChar).Add(Left$(line, 12))
                        End If
                    End If
                Next jj
            Next s
        Next line
        sb.AppendLine("Analyzed Log for region '" & region & "'")
        Dim c As String
        Dim p As Integer
        Dim sumSeconds As Double
        Dim delay As Integer
        For ii = 1 To region.Length
            c = Mid$(region, ii, 1)
            p = TakeTimes(c).Count
            If p > PutTimes(c).Count Then p = PutTimes(c).Count
            sb.AppendLine("Position " & c & " takes = " & _
                          TakeTimes(c).Count & " puts = " & PutTimes(c).Count)
            Dim diff As Double
            sumSeconds = 0
            delay = 0
            ' test wich is faster the first item = take or put?
            If TakeTimes(c).Count > 0 AndAlso PutTimes(c).Count > 0 AndAlso _
                TakeTimes(c)(0) < PutTimes(c)(0) Then delay = 1
            ' Caps p so that index i + delay stays inside the take list.
            If p > TakeTimes(c).Count - delay Then p = TakeTimes(c).Count - delay
            For i = 0 To p - 1
                diff = getSecondsFromString(TakeTimes(c)(i + delay)) - _
                    getSecondsFromString(PutTimes(c)(i))
                sumSeconds += diff
                sb.AppendLine("put:  " & PutTimes(c)(i))
                sb.AppendLine("take: " & TakeTimes(c)(i + delay) & "   diff = " & Math.Round(diff, 1))
            Next i
            ' With no pairs, p is 0 and the mean prints as NaN.
            sb.AppendLine("Mean = " & Math.Round(sumSeconds / p))
            sb.AppendLine()
        Next ii
        ' Written next to the log file and overwritten on every run.
        fileWithPath = IO.Path.GetDirectoryName(path) & "\AnalyzedLog.txt"
        IO.File.WriteAllText(fileWithPath, sb.ToString())
        Process.Start(fileWithPath)
    End Sub

    Private Function getSecondsFromString(ByVal s As String) As Double
        ' 13:53:53.863
        Dim t As Double
        ' "13:53:53.863" splits into 13, 53, 53 and 863, giving 13*3600 + 53*60 + 53 + 0.863 =
        ' 50033.863 seconds.
        Dim p() As String = Split(Replace(s, ":", "."), ".")
        t = 60 * 60 * Val(p(0)) + 60 * Val(p(1)) + Val(p(2)) + Val(p(3)) / 1000
        Return t
    End Function

End Module
