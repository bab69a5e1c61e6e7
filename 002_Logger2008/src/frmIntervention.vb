''' <summary>
''' Records an intervention on Node (context menu Intervention): its type (basEnums
''' InterventionTypes) and a comment go to the Interventions table.
''' </summary>
Public Class frmIntervention
    Friend Node As TreeNode

    Private Sub frmIntervention_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = gTR("Intervention")
        lblType.Text = gTR("Intervention")
        lblComment.Text = gTR("Comment")
        cmdOK.Text = gTR("OK")
        cmdCancel.Text = gTR("Cancel")
        lblNode.Text = Node.Text
        cboType.Items.Clear()
        For Each s As String In InterventionTypes
            cboType.Items.Add(gTR(s))
        Next
        cboType.SelectedIndex = 0
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        SaveIntervention(txtComment.Text, Node, cboType.SelectedIndex)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
