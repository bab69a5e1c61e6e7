''' <summary>
''' Asks for a password: the programmer's in TR2008 (basUSB.GetPassword), the supervisor's in
''' Logger2008. OK returns DialogResult.OK; the text typed is read back through Password.
''' </summary>
Public Class frmPassword

    Public ReadOnly Property Password() As String
        Get
            Return txtPassword.Text
        End Get
    End Property

    Public Sub Translator()
        Me.Text = gTR("Password")
        lblPassword.Text = gTR("Enter the password")
        cmdOK.Text = gTR("OK")
        cmdCancel.Text = gTR("Cancel")
    End Sub

    Private Sub frmPassword_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Translator()
        txtPassword.Clear()
        txtPassword.Focus()
    End Sub

End Class
