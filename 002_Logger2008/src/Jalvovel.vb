' Writes a few global settings into Diagnose.txt in the application folder, but only when that
' file already exists there, then opens it through the shell and raises the Diagnose flag.
Option Explicit On
Option Strict On

#Region "Imports"

Imports System.IO
Imports System.Management
Imports System.Text
Imports System.Security.Cryptography
#End Region

Module Jalvovel
    Public Diagnose As Boolean = False

    Public Sub Diagnose_Jalvovel()
        ' Reset first so the flag is True only after a run that found the file.
        Diagnose = False
        Dim PathName As String = gAppPath & "\Diagnose.txt"
        ' ' Test only if file diagnose.txt is present
        If fso.FileExists(PathName) Then
            Dim Sb As New System.Text.StringBuilder
            Sb.AppendLine("AccFactor=" & CStr(AccFactor))

            Sb.AppendLine("gPrintout=" & gPrintout)

            Try
                ' Overwrites the file with the collected values.
                Dim Tsw As Scripting.TextStream = fso.OpenTextFile(PathName, Scripting.IOMode.ForWriting, True)
                Tsw.Write(Sb.ToString())
                Tsw.Close()
            Catch e2 As Exception
                MsgBox(e2.Message)
            End Try
            ' Runs even if writing failed, so the file opens with whatever contents it already
            ' had.
            Process.Start(PathName)
            ' ' Avoid InfinitLoop - K192
            Diagnose = True
        End If
    End Sub
End Module
