' Registers the .cmgx extension for the current user under HKEY_CURRENT_USER\Software\Classes so
' that opening such a file launches this executable with the file's path. A per-user setting
' records that registration succeeded, so the registry writes run only until they first complete.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32

Module RegistryActions
    '-------------------------------------------------------------------------
    '-- "Record File Association in Windows Registry (.cmgx)"
    '-------------------------------------------------------------------------
    Public Sub FileAssociation()
        Dim oRegistry As RegistryKey
        Dim oRegistryCU As RegistryKey
        Dim oRegistryThisHost As RegistryKey
        Dim oRegSubKey As RegistryKey
        Dim sKeyVal As String
        Dim sAppPath As String

        Dim sDescription As String = "cmgxFile"
        Dim sFileExtension As String = ".cmgx"

        ' The flag is stored per user name and defaults to "0", so a user who has never succeeded
        ' registers now.
        If GetSetting(gAppPath & "\Logger2008", "File Association", My.User.Name, "0") = "0" Then
            sAppPath = gAppPath & "\" & fso.GetFileName(Application.ExecutablePath)
            oRegistryCU = My.Computer.Registry.CurrentUser    'COMPUTER\HKEY_CURRENT_USER
            ' The key is opened writable because the subkeys below are created beneath it.
            oRegistryThisHost = oRegistryCU.OpenSubKey("Software\Classes", True)

            Try
                oRegistry = oRegistryThisHost.CreateSubKey(sFileExtension)
                sKeyVal = sDescription
                oRegistry.SetValue("", sKeyVal, RegistryValueKind.String)

                oRegSubKey = oRegistryThisHost.CreateSubKey(sKeyVal & "\shell\open\command")
                ' The quotes keep paths containing spaces whole, and Windows replaces %1 with the
                ' opened file's path.
                sKeyVal = Chr(34) & sAppPath & Chr(34) & " " & Chr(34) & "%1" & Chr(34) & " "
                oRegSubKey.SetValue("", sKeyVal, RegistryValueKind.String)

                ' This is written only after both values are set, so a failure leaves "0" and the
                ' next call retries.
                SaveSetting(gAppPath & "\Logger2008", "File Association", My.User.Name, "1")

            Catch ex As Exception
                Stop
            Finally
                If oRegSubKey IsNot Nothing Then oRegSubKey.Close()
                If oRegistry IsNot Nothing Then oRegistry.Close()
                If oRegistryThisHost IsNot Nothing Then oRegistryThisHost.Close()
            End Try
        End If
    End Sub

End Module
