' Alarm holds one alarm record: when it was triggered, its label and cause, the bus address and
' tree node it belongs to, and its current status. Setting AlarmStatus can play a trigger or reset
' sound. Setting ResettedTime clears the node's alarm state and colour, saves the alarm and
' removes it from the active alarms keyed by BusID. NodeID must be set before ResettedTime is
' assigned.
Imports zvb
Class Alarm
    Friend Triggered As Date
    Friend Label As String = ""
    Friend Cause As String = ""
    Friend BusID As UShort

    ''' <summary>
    ''' The setter looks up NodeID in NodesByNodeID, so NodeID must already map to a tree node.
    ''' </summary>
    Friend Property ResettedTime() As Date
        Get
            Return mResettedTime
        End Get
        Set(ByVal value As Date)
            mResettedTime = value
            Dim sLabel As String
            Dim n As TreeNode = PublicDictionariesListsObjects.NodesByNodeID(NodeID)
            n.ForeColor = Color.Black
            ' This goes through the AlarmStatus property, so it plays the reset sound if the old
            ' status was a warning, alert or alarm.
            Me.AlarmStatus = 0
            CType(n.Tag, clsNodeInfo).AlarmStatus = 0
            Dim xe As System.Xml.XmlElement = CType(n.Tag, clsNodeInfo).XmlElement
            sLabel = ""
            Select Case xe.Name
                Case Is = "Instrument"

            End Select
            SaveAlarm(Me, ID)
            ' Active alarms are removed by BusID, not by ID.
            PublicDictionariesListsObjects.gActiveAlarms.Remove(BusID)
        End Set
    End Property
    Private mResettedTime As Date
    Private mAlarmStatus As Byte = 0
    Friend Property AlarmStatus() As Byte
        Get
            Return mAlarmStatus
        End Get
        Set(ByVal value As Byte)
            ' Sounds play only when this setting is 1. A new warning, alert or alarm status always
            ' plays the trigger sound, even when moving between those three. Any other new status
            ' plays the reset sound only if the old status was one of them.
            If GetInixSetting("Alarms", "Sound on Trigger and Reset") = 1 Then
                Select Case value
                    Case basEnums.dralaliaAlarmStatus.OnWarning, basEnums.dralaliaAlarmStatus.OnAlert, basEnums.dralaliaAlarmStatus.OnAlarm
                        PlayWaveFile(gAppPath & "\Sounds\Trigger.wav")
                    Case Else
                        Select Case mAlarmStatus
                            Case basEnums.dralaliaAlarmStatus.OnWarning, basEnums.dralaliaAlarmStatus.OnAlert, basEnums.dralaliaAlarmStatus.OnAlarm
                                PlayWaveFile(gAppPath & "\Sounds\Reset.wav")
                        End Select
                End Select
            End If
            ' This is stored after the checks so the comparison above still sees the old status.
            mAlarmStatus = value
        End Set
    End Property
    Friend NodeID As Integer
    Friend Affects As New List(Of TreeNode)
    Friend ID As Integer
    Friend Sub New()
        Triggered = gNow()
    End Sub
    Public Function GetAlarmString() As String
        DateFormat = "yyyy MMM dd HH:mm"
        Dim s As String = Triggered.ToString(DateFormat)
        s &= " " & Cause & " " & Label
        ' A Date never assigned has year 1, so only a set reset time adds the marker.
        If mResettedTime.Year > 2000 Then s &= " " & gTR("Resetted")
        Return s
    End Function

End Class
