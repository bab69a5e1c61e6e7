''' <summary>
''' Shows and prints the HTML reports of frmPrintout and frmBaskets through Browser.
''' </summary>
Public Class frmBrowser
    Private Sub frmBrowser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = gTR("Printout")
        SetPosition(Me)
    End Sub

    Private Sub frmBrowser_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SavePosition(Me)
    End Sub
End Class
