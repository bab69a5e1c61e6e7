''' <summary>
''' Quick help: the instructions of the PU version in use, and for the one selected its description
''' and help, with each quick help paragraph it names written out. F1 on an instruction of the
''' tree selects that instruction.
''' </summary>
Public Class frmHelp
    Private PU As Version
    Private Listed As New List(Of Instruction)

    Public Sub Translator()
        Me.Text = gTR("Quick Help")
        ShowHelp()
    End Sub

    Private Sub frmHelp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetPosition(Me)
        PU = PUversion
        If PU Is Nothing Then
            Dim Versions As Dictionary(Of Integer, String) = XMLPUVersions.GetAvailablePUVersions()
            If Versions IsNot Nothing AndAlso Versions.Count > 0 Then PU = XMLPUVersions.ReadPUVersion(Versions(Versions.Count - 1))
        End If
        If PU Is Nothing Then Exit Sub
        For Each i As Instruction In PU.Instructions.Values
            Listed.Add(i)
            lstInstructions.Items.Add(i.Display)
        Next
        Translator()
    End Sub

    Private Sub frmHelp_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.Shown
        Dim n As TreeNode = frmMain.tvwBox.SelectedNode
        If n Is Nothing OrElse PU Is Nothing Then Exit Sub
        Dim xe As Xml.XmlElement = CType(n.Tag, clsNodeInfo).XMLelement
        If xe.Name <> "I" Then Exit Sub
        Dim Key As String = MakeKeyFromASCII(xe.GetAttribute("A"))
        If PU.Instructions.ContainsKey(Key) Then lstInstructions.SelectedIndex = Listed.IndexOf(PU.Instructions(Key))
    End Sub

    Private Sub frmHelp_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SavePosition(Me)
    End Sub

    Private Sub lstInstructions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstInstructions.SelectedIndexChanged
        ShowHelp()
    End Sub

    Private Sub ShowHelp()
        If lstInstructions.SelectedIndex < 0 Then
            txtHelp.Text = gTR("Select an instruction")
            Exit Sub
        End If
        Dim i As Instruction = Listed(lstInstructions.SelectedIndex)
        Dim s As New System.Text.StringBuilder
        s.AppendLine(i.Display & " (ASCII = " & i.Mask & ")")
        s.AppendLine(gTR(i.Description))
        ' Help is a list of vbCr-separated pieces; a piece that names a paragraph stands for its text.
        For Each Piece As String In Split(i.Help, vbCr)
            If PU.QuickHelpParagraphs.ContainsKey(Piece) Then Piece = PU.QuickHelpParagraphs(Piece).Text.Trim
            s.AppendLine(Piece)
        Next
        txtHelp.Text = s.ToString
    End Sub

End Class
