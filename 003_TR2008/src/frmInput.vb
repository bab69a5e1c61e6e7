''' <summary>
''' Small dialog whose Cancelled flag tells the caller how it was closed: loading sets it True, and
''' only the OK button sets it False before closing, so Escape or any other close leaves it True.
''' The window's position is restored on load and saved on close.
''' </summary>
Public Class frmInput
    Public Cancelled As Boolean
    Private Sub frmInput_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SavePosition(Me)
    End Sub

    Private Sub frmMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Escape)
                Me.Close()
        End Select
    End Sub

    Private Sub frmInput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPosition(Me)
        LoadControls()
    End Sub

    Private Sub LoadControls()
        Cancelled = True
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Cancelled = False
        Me.Close()
    End Sub
End Class
