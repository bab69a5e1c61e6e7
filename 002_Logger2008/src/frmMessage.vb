' Message window that restores its saved position on load, saves it when closing, and removes
' itself from the shared MessageBoxes collection when its close button is clicked.
Option Strict On
Option Explicit On

Public Class frmMessage

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        ' Only a form registered as a key is removed.
        If MessageBoxes.ContainsKey(Me) = True Then
            MessageBoxes.Remove(Me)
        End If
        Me.Close()
    End Sub

    Private Sub frmMessage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SavePosition(Me)
    End Sub

    Private Sub frmMessage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetPosition(Me)
    End Sub
End Class
