''' <summary>
''' Changes the supervisor password (basGlobal.CheckPassword reads it): the old one must match,
''' the new one is typed twice.
''' </summary>
Public Class frmNewPassword
    Private Sub frmNewPassword_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = gTR("Supervisor Password")
        lblOld.Text = gTR("Old Password")
        lblNew.Text = gTR("New Password")
        lblConfirm.Text = gTR("Confirm Password")
        chkHide.Text = gTR("Hide")
        cmdOK.Text = gTR("OK")
        cmdCancel.Text = gTR("Cancel")
        chkHide_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub chkHide_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHide.CheckedChanged
        Dim c As Char = If(chkHide.Checked, "*"c, ChrW(0))
        txtOldPassword.PasswordChar = c : txtNewPassword.PasswordChar = c : txtConfirmPassword.PasswordChar = c
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If txtOldPassword.Text <> pwd Then
            LogEvent("Supervisor password incorrect")
            MsgBox(gTR("Incorrect password"), MsgBoxStyle.Exclamation, Me.Text)
        ElseIf txtNewPassword.Text <> txtConfirmPassword.Text Then
            MsgBox(gTR("The new Password and Confirm Password were not equal"), MsgBoxStyle.Exclamation, Me.Text)
        Else
            SaveSetting(My.Application.Info.Title, "Information", "Supervisor", Encrypt(txtNewPassword.Text))
            CheckPassword()
            LogEvent("Supervisor password changed")
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
