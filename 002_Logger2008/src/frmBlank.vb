''' <summary>
''' The progress of the help images (basDocumentation.CreateHelpFoldersAndCopyImages); Abort stops
''' the captures.
''' </summary>
Public Class frmBlank
    Private Sub frmBlank_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = gTR("Preparing Help Images")
        cmdAbort.Text = gTR("Abort")
    End Sub

    Friend Sub Estimated(ByVal t As String)
        lblEstimated.Text = gTR("Estimated time") & " " & t
        lblEstimated.Refresh()
    End Sub

    Friend Sub UpdateElapsed(ByVal sw As Stopwatch)
        lblElapsed.Text = gTR("Elapsed") & " " & sw.Elapsed.Minutes.ToString("00") & ":" & sw.Elapsed.Seconds.ToString("00")
        lblElapsed.Refresh()
    End Sub

    Private Sub cmdAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbort.Click
        AbortRecreation()
    End Sub
End Class
