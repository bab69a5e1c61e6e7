''' <summary>
''' The event log. LogEvent collects lines in memory and SaveLog appends them to gAppPath\File_Name
''' (LogSettings.xml, Log.txt by default). A file grown past Max_Size_kB is kept as Log2.txt,
''' Log3.txt, ... and a new one is started. Create_Log = 0 writes no log.
''' </summary>
Module basLogFile
    Private Buffer As New System.Text.StringBuilder
    Private LockLog As New Object

    ''' <summary>
    ''' One line, prefixed with the time to the millisecond ("13:53:53.863 ") when Include/Timestamp
    ''' is set. Any thread may call it.
    ''' </summary>
    Public Sub LogEvent(ByVal s As String)
        SyncLock LockLog
            If LogValue("Create_Log", "1") = "0" Then Exit Sub
            If LogValue("Timestamp", "1") = "1" Then Buffer.Append(Now.ToString("HH:mm:ss.fff") & " ")
            Buffer.AppendLine(s)
        End SyncLock
        SaveLog(False)
    End Sub

    ''' <summary>
    ''' Appends the collected lines to the log file: at once when Force is set, otherwise only once
    ''' they exceed Save_Frequency_Bytes. A file that cannot be written keeps the lines for the
    ''' next try.
    ''' </summary>
    Public Sub SaveLog(ByVal Force As Boolean)
        SyncLock LockLog
            If Buffer.Length = 0 OrElse (Not Force AndAlso Buffer.Length <= Val(LogValue("Save_Frequency_Bytes", "100"))) Then Exit Sub
            Dim f As String = gAppPath & "\" & LogValue("File_Name", "Log.txt")
            Try
                If IO.File.Exists(f) AndAlso New IO.FileInfo(f).Length > Val(LogValue("Max_Size_kB", "1000")) * 1024 Then
                    Dim ext As String = IO.Path.GetExtension(f)
                    Dim n As Integer = 2
                    Do While IO.File.Exists(Left(f, f.Length - ext.Length) & n & ext) : n += 1 : Loop
                    IO.File.Move(f, Left(f, f.Length - ext.Length) & n & ext)
                End If
                IO.File.AppendAllText(f, Buffer.ToString)
                Buffer.Length = 0
            Catch ex As IO.IOException
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' The Value of the first LogSettings element of that name, or def before the settings are read.
    ''' </summary>
    Private Function LogValue(ByVal name As String, ByVal def As String) As String
        If basLogSettings.LogSettings Is Nothing Then Return def
        Dim x As XElement = basLogSettings.LogSettings.Descendants(name).FirstOrDefault
        If x Is Nothing OrElse x.@Value Is Nothing Then Return def
        Return x.@Value
    End Function
End Module
