''' <summary>
''' Shows an about box whose text is built at load from translated strings, the program version and,
''' when licensed, the licence key read from file. Buttons open the system information tool or close
''' the form, Esc also closes it, and the window position is saved on close.
''' </summary>
Public Class frmAbout

    Sub Translator()

    End Sub

    Private Sub cmdSystemInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSystemInfo.Click
        ' The tool starts only if it exists in the System32 folder under the Windows directory;
        ' otherwise the click does nothing.
        Dim p As String = Environment.GetEnvironmentVariable("windir") & "\System32\msinfo32.exe"
        If fso.FileExists(p) Then
            System.Diagnostics.Process.Start(p, "")
        End If

    End Sub

    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SavePosition(Me)
    End Sub

    Private Sub Form_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            Case ChrW(27)
                Me.Close()
                ' Marking the key as handled stops the Esc character from being processed further.
                e.Handled = True
        End Select
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadControls()

    End Sub

    Private Sub LoadControls()
        Me.Text = gTR("About") & " Logger2008"
        Dim txt As String = "Logger2008 " & GetVersionString(True, True, False)
        ' The licence line is appended only when gLicence is set.
        If gLicence Then
            txt &= vbNewLine & gTR("Licence") & " " & GetLicenceKeyFromFile()
        End If

        txt &= vbNewLine & vbNewLine & gTR("In order to comply with ISO-norms manufacturing processes need to be logged.") & vbNewLine
        txt &= gTR("The Dralalia Logger logs the production in a Dralalia Cleaning Machine.")
        txt &= vbNewLine & vbNewLine

        txt &= gTR("Dralalia Software") & vbNewLine

        txt &= gTR("Phone") & ": +33 1 55501000" & vbNewLine
        txt &= gTR("Fax") & ": +33 1 55501020" & vbNewLine
        txt &= gTR("e-mail") & ": sales@dralalia.example" & vbNewLine


        Me.lblInfo.Text = txt
    End Sub

    Private Sub lnkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLabel.LinkClicked
        System.Diagnostics.Process.Start("www.dralalia.example")

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub lblInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblInfo.Click
        ' This check runs only when gExec is not set. It converts 54.3 to Single, formats it with
        ' DoubleToString, parses it back and rounds it to two decimals. The message then shows
        ' both strings and whether the rounded value equals the original Double.
        If gExec Then Exit Sub

        Dim d As Double = 54.3
        Dim s As String = DoubleToString(CSng(d))
        Dim rounded As Double = Math.Round(StringToDouble(s), 2)
        Dim t As String = s & vbNewLine & CStr(d) & " = " & CStr(rounded) & " ? " & vbNewLine & (d = rounded).ToString
        MsgBox(t)
    End Sub
End Class
