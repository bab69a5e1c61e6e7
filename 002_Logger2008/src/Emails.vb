Imports System.Net
Imports System.Net.Mail


Module Emails
    ' http://msdn.microsoft.com/en-us/library/system.net.mail.smtpclient.cancelasync(v=vs.80).aspx

    Public Declare Function InternetGetConnectedState Lib "wininet" (ByRef dwFlags As Long, _
                ByVal dwReserved As Long) As Long

    ''' <summary>
    ''' These are shared by the whole module, so a second SendEmail before the thread reads them
    ''' replaces the pending message.
    ''' </summary>
    Private Message As MailMessage = Nothing
    Private Sender As SmtpClient = Nothing

    ''' <summary>
    ''' Sends on a background thread only when InternetGetConnectedState reports a connection.
    ''' Otherwise the text is only logged.
    ''' </summary>
    Friend Sub SendEmail(ByVal Address As String, ByVal Subject As String, _
                ByVal Mess As String)
        If TestInternetConnection() Then
            Message = New System.Net.Mail.MailMessage("logger@mail.example", Address, _
                Subject, Mess)
            ' A blind copy goes back to the sender address itself.
            Message.Bcc.Add(New MailAddress("logger@mail.example"))
            Sender = New SmtpClient("mailcluster.loopia.se", 587)
            ' The timeout is 30000 ms, that is 30 seconds, for the whole Send call.
            Sender.Timeout = 30000
            Sender.Credentials = New NetworkCredential("logger@mail.example", _
                     Encrypt("ENCRYPTED_PASSWORD_PLACEHOLDER", True))

            Dim myThread As New System.Threading.Thread( _
                AddressOf SendTheMail)
            'set the thread to background, so it closes with the application
            'if it's still running
            myThread.IsBackground = True
            myThread.Start()
        Else
            basLogFile.LogEvent("Internet connection down, could not send message" & vbNewLine _
            & Mess)
            Exit Sub                 ' there is no internet connection
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Failures are logged, not raised, and the message is disposed in
    ''' every case.
    ''' </summary>
    Private Sub SendTheMail()
        If Message Is Nothing Then Exit Sub
        If Sender Is Nothing Then Exit Sub
        Try
            Sender.Send(Message)
            basLogFile.LogEvent("Sent e-mail aying: " & Message.Body)
        Catch ex As Exception
            basLogFile.LogEvent(ex.ToString)
        Finally
            Message.Dispose()
            Sender = Nothing
        End Try
    End Sub


End Module
