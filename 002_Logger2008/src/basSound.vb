' basSound keeps one shared SoundPlayer. Initialize points it at an embedded resource. Each
' PlayWaveFile overload replaces the player's source with a file path or a stream and starts an
' asynchronous load. Load errors show a message box only when gExec is false.
Imports zvb
Friend Module basSound
    Private WithEvents Player As New System.Media.SoundPlayer
    Sub Initialize()

        Player.Stream = My.Resources.Reset

        Try
            If Not gExec Then

            End If
        Catch ex As Exception
        End Try
        Player.LoadAsync()
    End Sub
    Private Sub Player_LoadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles Player.LoadCompleted
        ' Load completion is ignored.
        On Error Resume Next
    End Sub
    Sub PlayWaveFile(ByVal fileWaveFullPath As String)
        Try
            Player.SoundLocation = fileWaveFullPath
            Player.LoadAsync()
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
        End Try
    End Sub
    Sub PlayWaveFile(ByVal Stream As System.IO.Stream)
        Try
            Player.Stream = Stream
            Player.LoadAsync()
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
        End Try
    End Sub

End Module
