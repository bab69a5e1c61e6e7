''' <summary>
''' Registers the .cmex extension under the current user's Software\Classes so that opening such a
''' file runs this executable with the file's path. It does this once per user: the stored setting
''' stays "0" until both keys are written and then becomes "1", so a failure leaves it at "0" and
''' the next call tries again.
''' </summary>
Module RegistryActions
  Public Sub FileAssociation()
    ' A user with no stored setting gets "0", which triggers registration.
    Dim RegVal As String = GetSetting(gAppPath & "\TR2008", "File Association", My.User.Name, "0")

    If RegVal = "0" Then
      Dim strAppKey As Microsoft.Win32.RegistryKey
      Dim strExe As String

      strExe = gAppPath & "\" & fso.GetFileName(Application.ExecutablePath)


      With My.Computer.Registry
        strAppKey = .CurrentUser
        strAppKey = strAppKey.OpenSubKey("Software\Classes", True)

        With strAppKey
          Try
            Dim key As Microsoft.Win32.RegistryKey
            key = .CreateSubKey(".cmex")
            ' The default value names the cmexFile class, which must match the key created below.
            key.SetValue("", "cmexFile", Microsoft.Win32.RegistryValueKind.String)
            key.Close()
            key = .CreateSubKey("cmexFile\shell\open\command")
            ' Quoting %1 keeps a file path containing spaces as one argument.
            key.SetValue("", """" & strExe & """ ""%1"" ", Microsoft.Win32.RegistryValueKind.String)
            key.Close()
            SaveSetting(gAppPath & "\TR2008", "File Association", My.User.Name, "1")
          Catch ex As Exception
            ' When gExec is False, Stop breaks into the debugger; otherwise the error is dropped
            ' and the setting stays "0".
            If Not gExec Then Stop
          End Try
          If strAppKey IsNot Nothing Then strAppKey.Close()

        End With
      End With
    End If


  End Sub


End Module
