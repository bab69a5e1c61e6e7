''' <summary>
''' An About dialog that fills its caption and info label from translated text and the version
''' string on load. It starts the Windows System Information tool on request, opens the web link,
''' and saves its size and position when it closes by OK or Escape.
''' </summary>
Public Class frmAbout

    Public Sub Translator()

    End Sub
    Private Sub cmdSystemInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSystemInfo.Click

        Dim MSInfoExe As String = _
            Environment.GetEnvironmentVariable("windir") & _
            "\System32\msinfo32.exe"

        ' The file is checked first because Process.Start throws when the file is missing.
        If fso.FileExists(MSInfoExe) Then
            Call Process.Start(MSInfoExe, "")
        End If

    End Sub

    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Save size and location of last use.
        SavePosition(Me)
    End Sub

    Private Sub Form_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            ' Chr of Keys.Escape is character 27, so Escape closes the dialog just like OK.
            Case Chr(Keys.Escape)
                Me.Close()
            Case Else
        End Select
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadControls()
    End Sub

    Private Sub LoadControls()
        Me.Text = gTR("About") & " TR2008"
        Dim Tekst As String
        ' Only the sentences pass through gTR, so the product name, version and contact numbers
        ' are never translated.
        Tekst = "TR2008 " & GetVersionString(True, True) & vbCrLf & vbCrLf
        Tekst &= gTR("Tool for programming Dralalia Robots") & vbCrLf & vbCrLf
        Tekst &= gTR("In order to comply with ISO-norms manufacturing processes need to be logged.") & vbCrLf
        Tekst &= gTR("The Dralalia Logger logs the production in a Dralalia Cleaning Machine.")
        Tekst &= vbCrLf & vbCrLf
        Tekst &= gTR("Dralalia Software") & vbCrLf
        Tekst &= gTR("Phone") & ": +33 1 23456789" & vbCrLf
        Tekst &= gTR("Fax") & ": +33 1 23456780" & vbCrLf
        Tekst &= gTR("e-mail") & ": sales@dralalia.example" & vbCrLf
        Me.lblInfo.Text = Tekst

    End Sub
    Private Sub lnkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLabel.LinkClicked
        ' The address is handed to the shell, which opens it with the default handler.
        System.Diagnostics.Process.Start("www.dralalia.example")
    End Sub


    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub
End Class
