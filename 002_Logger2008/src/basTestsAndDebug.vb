Imports System.Management

Module basTestsAndDebug

    ''' <summary>
    ''' Prints every Win32_USBControllerDevice association with its qualifiers and properties to the
    ''' debug output.
    ''' </summary>
    Public Sub ListUSB_Devices()
        Dim objCollect As ObjectQuery = _
            New ObjectQuery("SELECT * FROM Win32_USBControllerDevice")
        Dim objSearch As ManagementObjectSearcher = New ManagementObjectSearcher(objCollect)
        Dim objMo As ManagementObjectCollection = objSearch.Get
        Dim strVal As String = ""
        For Each vb6Var As ManagementObject In objMo
            Dim n As Integer
            Debug.Print("")
            Debug.Print("")

            strVal = vb6Var.ToString

            ' Keeps the text from the last "DeviceID" onward, with a case-sensitive match. Without
            ' a match the whole string is printed.
            n = InStrRev(strVal, "DeviceID", , CompareMethod.Binary)
            If n > 0 Then
                strVal = Mid$(strVal, n)
            End If
            Debug.Print(strVal)

            ' Errors are ignored from here to the end of the sub, so a value of Nothing in a
            ' property or qualifier just skips that line.
            On Error Resume Next
            Debug.Print("Qualifiers:")
            For Each qul As System.Management.QualifierData In vb6Var.Qualifiers
                Debug.Print(qul.Name & " = " & qul.Value.ToString)
            Next
            Debug.Print("")
            Debug.Print("Properties:")
            For Each pd As System.Management.PropertyData In vb6Var.Properties
                Debug.Print(pd.Name & " = " & pd.Value.ToString)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Does not stop t; it only logs the elapsed milliseconds.
    ''' </summary>
    Public Sub StopDebugTimerAndLogDuration(ByVal Msg As String, ByVal t As Stopwatch)
        basLogFile.LogEvent(Msg & " = " & t.ElapsedMilliseconds & " milliseconds")
    End Sub

End Module
