''' <summary>
''' Shown while frmLogger initializes (Initializers), before the translations are read.
''' </summary>
Public Class frmSplash
    Private Sub frmSplash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        With My.Application.Info.Version
            lblTitle.Text = "Dralalia Logger 2008" & vbCrLf & "Version " & .Major & "." & .Minor
        End With
    End Sub

    ''' <summary>
    ''' The start-up work runs on this thread right after Show, so the window paints itself now.
    ''' </summary>
    Private Sub frmSplash_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Visible Then Refresh()
    End Sub
End Class
