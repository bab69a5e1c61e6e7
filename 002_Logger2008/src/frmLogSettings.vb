''' <summary>
''' Shows LogSettings.xml (basLogSettings) as a tree, "Name = Value" with the description as tip.
''' A double-click on a setting asks for a new value through GetValidValue; closing saves the
''' changes and merges them (UpdateLogSettings). Restore Defaults rewrites the file at once.
''' </summary>
Public Class frmLogSettings
    Private Changed As Boolean

    Private Sub frmLogSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = gTR("Log Settings")
        cmdRestore.Text = gTR("Restore Defaults")
        cmdClose.Text = gTR("Close")
        Changed = False
        LoadTree()
    End Sub

    Private Sub LoadTree()
        tvwSettings.Nodes.Clear()
        AddNodes(tvwSettings.Nodes, LogSettings.Root)
        tvwSettings.ExpandAll()
    End Sub

    Private Sub AddNodes(ByVal nodes As TreeNodeCollection, ByVal x As XElement)
        For Each xe As XElement In x.Elements
            Dim n As TreeNode = nodes.Add(NodeText(xe))
            n.Tag = xe
            n.ToolTipText = xe.@desc
            AddNodes(n.Nodes, xe)
        Next
    End Sub

    Private Function NodeText(ByVal x As XElement) As String
        Dim s As String = Replace(x.Name.LocalName, "_", " ")
        If x.@Value IsNot Nothing Then s &= " = " & x.@Value
        Return s
    End Function

    Private Sub tvwSettings_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwSettings.NodeMouseDoubleClick
        Dim x As XElement = CType(e.Node.Tag, XElement)
        If x.@values Is Nothing Then Exit Sub
        Dim v As String = GetValidValue(x)
        ' Characters that no file name may hold become "_" (see the root's desc).
        If x.@values = "filename" Then v = String.Join("_", v.Split(IO.Path.GetInvalidFileNameChars))
        If v <> x.@Value Then
            x.@Value = v
            e.Node.Text = NodeText(x)
            Changed = True
        End If
    End Sub

    Private Sub cmdRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRestore.Click
        RestoreDefaultSettings()
        Changed = False
        LoadTree()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub frmLogSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Changed Then
            LogSettings.Save(gAppPath & "\LogSettings.xml")
            UpdateLogSettings()
            Changed = False
        End If
    End Sub
End Class
