Module basMessages
    ''' <summary>
    ''' The summary after a synchronization with the .FSA file; Yes opens the detailed report.
    ''' </summary>
    Friend Function FSA_Synch_InformUser(ByVal s As String, ByVal Tit As String) As MsgBoxResult
        Return CType(MyMsgBox(s, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Tit), MsgBoxResult)
    End Function
End Module
