' A dialog that finds and replaces text inside the "C" attribute of the XML elements attached to
' frmMain's tree nodes. It also rewrites each changed node's visible text. GoButton_Click
' validates the input, chooses case sensitivity and hides the tree while ReplaceComments walks it
' recursively from the root, then reports the count. Substitutions is reset per run and
' incremented by ReplaceComments. Load translates the captions once per instance, and the close
' button only hides the form.
Option Strict On
Imports VB = Microsoft.VisualBasic
Public Class frmComments
    Dim Translates As List(Of Object)
    Dim Substitutions As Integer
    Dim Loaded As Boolean

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Hide()
    End Sub

    Private Sub frmComments_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub frmComments_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SavePosition(Me)
    End Sub

    Private Sub frmComments_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Loaded Then
            Translates = PopulateTranslationTags(Me, Nothing, Nothing, Nothing)
            ' CaseSensitiveCheck is taken out of the list so its caption is not passed to
            ' TagTranslator.
            If Translates.Contains(CaseSensitiveCheck) Then Translates.Remove(CaseSensitiveCheck)
            TagTranslator(Translates)
            Loaded = True
        End If
        SetPosition(Me)
    End Sub

    Private Sub GoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoButton.Click
        Dim s, a, r As String, cp As CompareMethod
        Dim Jolly, Msg, Title As String
        If frmMain.tvwBox.Nodes.Count <= 0 Then Exit Sub
        s = FindTextBox.Text : r = ReplaceTextBox.Text
        ' Both strings must be non-empty, so a match cannot be replaced by nothing.
        If s.Length <= 0 Then Exit Sub
        If r.Length <= 0 Then Exit Sub
        Jolly = FindJollyCharacters(s)
        If Jolly.Length > 0 Then
            Title = gTR("Jolly characters are not supported")
            Msg = gTR("Found the following characters in the search string:") _
                    & vbCrLf & Jolly _
                    & vbCrLf & vbCrLf & gTR("These characters will be treated as normal characters.") _
                    & vbCrLf & gTR("Continue?")
            If MsgBox(Msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Title) = MsgBoxResult.No Then Exit Sub
        End If
        ' Text comparison ignores case and Binary matches it exactly.
        cp = CompareMethod.Text
        If CaseSensitiveCheck.Checked Then cp = CompareMethod.Binary
        ' LoadingDocument stays True only while the tree is being rewritten.
        LoadingDocument = True
        Substitutions = 0
        Cursor.Current = Cursors.WaitCursor
        frmMain.tvwBox.BeginUpdate()
        frmMain.tvwBox.Visible = False
        ReplaceComments(frmMain.tvwBox.Nodes(0), s, r, cp)
        frmMain.tvwBox.EndUpdate()
        frmMain.tvwBox.Visible = True
        Cursor.Current = Cursors.Default
        LoadingDocument = False
        frmMain.EnableControls()
        a = s & " => " & r
        If Substitutions > 0 Then
            MsgBox(a & vbCrLf & CStr(Substitutions) _
                    & " " & gTR("substitutions made"), MsgBoxStyle.OkOnly)
        Else
            MsgBox(a & vbCrLf & gTR("No substitutions made"), MsgBoxStyle.OkOnly)
        End If
    End Sub

    Private Sub ReplaceComments(ByVal n As TreeNode, ByVal Find As String, ByVal Replace As String, ByVal cm As CompareMethod)
        Dim c, i, a, s As String
        Dim d As clsNodeInfo
        Dim inMessages, inPrcNames As Boolean
        Dim p, st As Integer
        Dim x As Xml.XmlElement, y As Xml.XmlElement
        Try
            ' A Tag that is not a clsNodeInfo throws here; the Catch reports it and the children
            ' below are still visited.
            d = CType(n.Tag, clsNodeInfo)
            x = d.XMLelement
            If x IsNot Nothing Then
                c = x.GetAttribute("C")
                If c.Length > 0 Then
                    ' The root has no parent, so both flags stay False and its comment is always
                    ' eligible.
                    If n.Parent IsNot Nothing Then
                        y = CType(x.ParentNode, Xml.XmlElement)
                        inMessages = (y.Name = "Messages")
                        inPrcNames = (y.Name = "PrcNames")
                    End If
                    ' Nodes under PrcNames or Messages are changed only when their checkbox is
                    ' ticked.
                    If Not inPrcNames Or PrcNamesCheck.Checked Then
                        If Not inMessages Or MessagesCheck.Checked Then
                            st = 1
                            Do
                                i = n.Text
                                c = x.GetAttribute("C")
                                ' The node text is taken to end with the comment, so this prefix
                                ' is kept and only the comment part is rebuilt.
                                a = VB.Left(i, i.Length - c.Length)
                                p = InStr(st, c, Find, cm)
                                If p > 0 Then
                                    s = VB.Left(c, p - 1) & Replace & Mid(c, p + Find.Length)
                                    x.SetAttribute("C", s)
                                    n.Text = a & s
                                    Substitutions += 1
                                    ' The search resumes after the inserted text, so it is never
                                    ' rescanned. For example, with c = "abab", Find "ab" and
                                    ' Replace "x", the passes give "xab" and then "xx", and the
                                    ' loop stops at the third search.
                                    st = p + Replace.Length
                                End If
                            Loop While p <> 0
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
        ' Children are visited after the Try, so a failure on one node does not stop the walk.
        For Each g As TreeNode In n.Nodes
            ReplaceComments(g, Find, Replace, cm)
        Next
    End Sub

    ''' <summary>
    ''' Returns each of the characters # $ [ ] ? * found in s once, in that list's order, so "a*b?"
    ''' gives "?*". InStr matches them literally.
    ''' </summary>
    Private Function FindJollyCharacters(ByVal s As String) As String
        Dim r, c, jc As String
        jc = "#$[]?*"
        r = ""
        For n = 1 To jc.Length
            c = Mid(jc, n, 1)
            If InStr(s, c, CompareMethod.Binary) > 0 Then r = r & c
        Next
        Return r
    End Function

End Class
