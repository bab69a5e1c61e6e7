' Queues and sends SMS alerts to subscribers listed in the Mobiles XML document. Test_SMS_Required
' takes a node reading or alarm status. For each active subscription matching the node, it builds
' a message and a key, and queues the message unless one with that key was sent within the SMS
' Filter minutes. SMS_SendTimer then takes queued messages one at a time onto a worker thread,
' which records each sent message in SMSs under its key for later filtering. SMSlock guards the
' queue, and InitializeSMSobject must succeed first because sending goes through SMSobj.
Imports System.Math
Imports System.Collections.Generic
Imports System.Timers
Imports System.Threading.Thread
Imports System.Xml.Linq

Imports IntelliSoftware
Imports Scripting

Module basSMSobject
    Public TestingSMS As Boolean
    Public Mobiles As XDocument = Nothing
    Public SMSobj As IntelliSMS
    ''' <summary>
    ''' The outer key is the Subscriber element, and each inner dictionary holds the most recently
    ''' sent SMS per message key.
    ''' </summary>
    Public SMSs As New Dictionary(Of XElement, Dictionary(Of String, SMS))             'Key = Phone + normal | multiple alarms
    Public PendingSMS As New List(Of SMS)
    ''' <summary>
    ''' While this is set, a send is in progress and timer ticks do nothing, so at most one message
    ''' is sent at a time.
    ''' </summary>
    Private CurrentSMS As SMS = Nothing
    Private ReadOnly SMSlock As New Object
    Public WithEvents SMS_SendTimer As New System.Timers.Timer(5000)    '5 seconds

    <Serializable()> _
    Friend Class SMS
        Friend Message As String = ""
        Friend Sent As Date
        Friend ID As String = ""
        Friend Key As String = ""
        Friend Subscription As XElement
        Friend Sub New(ByVal sx As XElement)
            Subscription = sx
        End Sub
        ''' <summary>
        ''' Assumes the Subscription element sits two levels below its Subscriber, whose Name and
        ''' Phone attributes give text such as "Name (Phone)".
        ''' </summary>
        Friend Function Recipient() As String
            If Subscription Is Nothing Then Return ""
            Dim s = Subscription.Parent.Parent
            Return s.@Name & " (" & s.@Phone & ")"
        End Function
    End Class

#Region "Send SMS with timer and thread"

    ''' <summary>
    ''' Each tick starts at most one send. The timer stops itself once the queue is empty, and
    ''' Test_SMS_Required restarts it when it queues a message.
    ''' </summary>
    Private Sub SendTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles SMS_SendTimer.Elapsed
        SyncLock SMSlock
        If CurrentSMS IsNot Nothing Then Exit Sub

        If PendingSMS.Count > 0 Then
            CurrentSMS = PendingSMS(0)
            PendingSMS.Remove(CurrentSMS)
            If CurrentSMS IsNot Nothing Then
                Dim t As New Threading.Thread(AddressOf SendOnNewThread)
                t.Start()
            End If
        Else
            SMS_SendTimer.Stop()
        End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Works on the message the timer placed in CurrentSMS, reading the phone number from the
    ''' subscription's Subscriber element.
    ''' </summary>
    Private Sub SendOnNewThread()
        If CurrentSMS Is Nothing Then Exit Sub
        Dim s = CurrentSMS
        Dim sx = s.Subscription
        Dim mx = sx.Parent.Parent
        Dim me0 = s.Message
        Try
            CurrentSMS.ID = SMSobj.SendMsg(mx.@Phone, me0, "Dralalia Logger")
            CurrentSMS.Sent = gNow()
            ' Add throws on a duplicate key, so the earlier send moves to a key with the current
            ' time appended; the plain key, which the filter reads, holds the newest send.
            SyncLock SMSlock
            If SMSs(mx).ContainsKey(s.Key) Then
                SMSs(mx).Add(s.Key & gNow.ToString, SMSs(mx)(s.Key))
                SMSs(mx).Remove(s.Key)
            End If
            SMSs(mx).Add(s.Key, s)
            End SyncLock
        Catch ex As IntelliSMSException
            LogEvent(ex.Message)
        Catch ex As IntelliSMSClientSideException
            LogEvent(ex.Message)
        Catch ex As Exception
            LogEvent(ex.Message)
        End Try
        ' Cleared whether the send succeeded or threw, so the next tick moves on and a failed
        ' message is not requeued.
        CurrentSMS = Nothing
    End Sub

#End Region
    ''' <summary>
    ''' Only subscribers with SendTo = "1" and subscriptions with Active = "1" whose NodeID matches
    ''' the node are considered. An empty message from the analysis means no SMS.
    ''' </summary>
    Public Sub Test_SMS_Required(ByVal ni As clsNodeInfo, ByVal value As Double, Optional ByVal aType As dralaliaAlarmStatus = dralaliaAlarmStatus.dralalia_00_NoAlarm)
        Dim SMSfilter As Integer = GetInixSetting("Logger", "SMS Filter")
        ' The filter setting is read before this check, so it is fetched even when no subscriber
        ' list is loaded.
        If Mobiles Is Nothing Then Exit Sub
        SyncLock SMSlock
        For Each s In Mobiles.Root.Elements("Subscriber")
            If s.@SendTo <> "1" Then Continue For
            ' The inner dictionary is created here, before anything is queued, so SendOnNewThread
            ' can index SMSs by the subscriber.
            If Not SMSs.ContainsKey(s) Then SMSs.Add(s, New Dictionary(Of String, SMS))
            ' Base key from phone and node ID; AnalyzeDataAndGetMessage extends it by reference
            ' with the condition text.
            Dim key As String = s.@Phone & "-" & ni.ID & "-"
            Dim sxx = From x In s.Descendants("Subscription") _
                    Where x.@NodeID = ni.ID.ToString _
                    And x.@Active = "1"
            For Each sx In sxx
                Dim msg As String = AnalyzeDataAndGetMessage(ni, sx, value, aType, key)
                If msg.Length > 0 Then
                    Dim newSms As New SMS(sx)
                    newSms.Message = GetCleanedFullMessage(msg, sx)
                    newSms.Key = key
                    ' In testing mode the filter is bypassed and the timer is not started here.
                    If TestingSMS Then
                        PendingSMS.Add(newSms)
                    ElseIf (Not SMSs(s).ContainsKey(key)) OrElse (SMSs(s)(key).Sent.AddMinutes(SMSfilter) < gNow) Then
                        PendingSMS.Add(newSms)
                        SMS_SendTimer.Start()
                    End If
                End If
            Next
        Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Chooses the message by case: digital nodes report matching high or low states, analog nodes
    ''' report crossing a user limit in the direction of their trend, and alarms report the alarm
    ''' text. For example, with trend -1, SMSonLow "1", LowValue "5" and value 3.2, the message is
    ''' "Current value=3.2 below User value=5" and the key gains "below User value=5". The analog
    ''' key leaves out the reading, so repeated readings under one limit share a key.
    ''' </summary>
    Private Function AnalyzeDataAndGetMessage(ByVal ni As clsNodeInfo, ByVal sx As XElement, ByVal value As Double, ByVal at As dralaliaAlarmStatus, ByRef key As String) As String
        Dim msg As String = ""
        Dim valuetxt As String = gTR("Current value") & "="
        If at = dralaliaAlarmStatus.dralalia_00_NoAlarm Then
            If ni.Digital Then      'both sms are on high/low
                If (sx.@SMSonHigh = "1" AndAlso value.ToString = "1") OrElse (sx.@SMSonLow = "1" AndAlso value.ToString = "0") Then
                    msg = valuetxt & value
                    key = key & msg
                Else                'sms not required
                End If
            Else
                Dim uservaluetxt As String = " " & gTR("User value") & "="
                'Check relative value
                If TestingSMS Then ni.Trend = Math.Sign((Rnd() - 0.5))
                If ni.Trend = -1 AndAlso sx.@SMSonLow = "1" Then
                    Dim lv As String = sx.@LowValue
                    ' Val reads the leading number of the attribute and gives 0 when there is
                    ' none.
                    If value < Val(lv) Then
                        msg = gTR("below") & uservaluetxt & lv
                        key = key & msg
                        msg = valuetxt & value & " " & msg
                    End If
                ElseIf ni.Trend = 1 AndAlso sx.@SMSonHigh = "1" Then
                    Dim hv As String = sx.@HighValue
                    If value > Val(hv) Then
                        msg = gTR("above") & uservaluetxt & hv
                        key = key & msg
                        msg = valuetxt & value & " " & msg
                    End If
                ElseIf ni.Trend = 0 Then
                    'no sms for stable values
                End If
                If TestingSMS Then ni.Trend = 0
            End If
        Else
            msg = GetAlarmText(sx, at)
            key = key & msg
        End If
        Return msg
    End Function

    ''' <summary>
    ''' Statuses without a case leave only the translated "Alarm " prefix.
    ''' </summary>
    Private Function GetAlarmText(ByVal sx As XElement, ByVal at As dralaliaAlarmStatus) As String
        Dim txt As String = gTR("Alarm") & " "
        Select Case at
            Case dralaliaAlarmStatus.dralalia_01_Insufficient
                txt &= gTR("Too low")
            Case dralaliaAlarmStatus.dralalia_02_PrewarnLow
                txt &= gTR("Too low prewarn")
            Case dralaliaAlarmStatus.dralalia_03_PrewarnHigh
                txt &= gTR("Too high prewarn")
            Case dralaliaAlarmStatus.dralalia_04_Exceeding
                txt &= gTR("Too high")
            Case dralaliaAlarmStatus.dralalia_06_MaintenancePrewarn
                txt &= gTR("Prewarn")
            Case dralaliaAlarmStatus.dralalia_07_MaintenanceDue
                txt &= gTR("Due")
            Case dralaliaAlarmStatus.dralalia_08_Failure
                txt &= gTR("Failure")
        End Select
        Return txt
    End Function

    ''' <summary>
    ''' Keeps the text within 160 characters. Spaces around " | " and " - " are dropped first, and
    ''' only if it is still too long is it cut to 157 characters plus "...".
    ''' </summary>
    Private Function GetCleanedFullMessage(ByVal msg As String, ByVal sx As XElement) As String
        Dim M As String = ""
        Dim fm As String = ""
        Dim similar As String = ""
        M = msg & " - " & sx.@SMSdesc
        If M.Length > 160 Then
            'clean at min
            M = Replace(M, " | ", "|")   'to save some space from the msg line
            M = Replace(M, " - ", "-")   'to save some space from the msg line
        End If
        If M.Length > 160 Then
            M = Left(M, 157) & "..."
        End If
        Return M
    End Function
    ''' <summary>
    ''' Returns True only when a balance query succeeds. A missing file, failed connection or bad
    ''' credential text returns False, and SMSobj stays Nothing on a failed query.
    ''' </summary>
    Public Function InitializeSMSobject() As Boolean
        Dim result As Boolean
        Dim MyMsg As String = gTR("SMS account")
        Dim SMSaccountStream As TextStream
        Dim os As String = ""
        Dim filepath As String = gAppPath & "\" & "SMSaccount.txt"
        If fso.FileExists(filepath) Then
            If TestInternetConnection() = False Then
                os = gTR("Failed connection") & vbCrLf & gTR("The SMS service requires Internet connection.")
                MsgBox(os, MsgBoxStyle.Exclamation, MyMsg)
                Return False
            End If
            SMSaccountStream = fso.OpenTextFile(filepath)
            Dim ln As String = ""
            Try
                If Not SMSaccountStream.AtEndOfStream Then ln = SMSaccountStream.ReadAll
            Finally
                SMSaccountStream.Close()
            End Try
            If ln <> "" Then
                ln = ln.Trim
                ' The trimmed file text is passed through Encrypt with True, and the result is
                ' used as both user name and password, allowed at 6 to 16 characters.
                ln = Encrypt(ln, True)
                If ln.Length > 5 AndAlso ln.Length < 17 Then
                    SMSobj = New IntelliSMS
                    SMSobj.Username = ln
                    SMSobj.Password = ln
                    ' -12345 marks that GetBalance threw, since the value is kept only when the
                    ' call fails.
                    Dim r As Integer = -12345
                    Try
                        r = SMSobj.GetBalance
                    Catch ex As Exception
                        LogEvent(ex.Message)
                    End Try
                    result = (r <> -12345)
                    If r = -12345 Then
                        SMSobj = Nothing
                        os = gTR("Could not create SMS object.") & vbCrLf & gTR("Check your credentials.") & vbCrLf & filepath
                        MsgBox(os, MsgBoxStyle.Exclamation, MyMsg)
                    ElseIf r < 50 Then
                        os = gTR("Messages remaining in your account:") & " " & r & vbCrLf & gTR("Contact Dralalia to buy more credits.")
                        MsgBox(os, MsgBoxStyle.Information, MyMsg)
                    End If
                Else
                    os = gTR("Incorrect user name in") & " " & vbCrLf & filepath & gTR("SMS messages will not be sent.")
                    MsgBox(os, MsgBoxStyle.Exclamation, MyMsg)
                End If
            End If
        End If
        Return result
    End Function
End Module
