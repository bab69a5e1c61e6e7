' Shows and edits the first basket held in a tree node's clsNodeInfo tag. On load, LoadControls
' builds the labelled fields in the split container's top panel and collects the controls whose
' text can be translated. Translate then replaces each collected control's text with gTR of the
' wording kept in its Tag. The fields are filled from the first basket, and only after Loaded is
' set do edits to description or barcode get copied to every basket in the node's list.
Option Explicit On

Public Class frmBasket

    Private Loaded As Boolean
    ''' <summary>
    ''' Controls to translate, each with its untranslated wording in Tag; filled by LoadControls and
    ''' LoadTranslationTags, read by Translate.
    ''' </summary>
    Dim cc As New List(Of Control)
    Dim Labels As New List(Of Label)
    Friend WithEvents txtBarcode As New TextBox
    Friend WithEvents txtDescription As New TextBox
    Friend WithEvents cboVisits As New ComboBox
    Friend WithEvents cboAlarms As New ComboBox
    ''' <summary>
    ''' Must be assigned before the form loads; its Tag is read as clsNodeInfo and needs at least
    ''' one basket.
    ''' </summary>
    Friend Node As TreeNode
    Private bni As clsNodeInfo

    Private Sub frmBasket_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Node = Nothing
        Me.Dispose()
    End Sub

    Private Sub frmBasket_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' LoadControls must run before Translate, since it fills cc and sets the Tag values
        ' Translate reads.
        SetPosition(Me)
        LoadControls()
        Translate()
        Me.Text = frmLogger.mnuBasket.Text

        bni = Node.Tag
        Dim b As Basket = bni.Baskets(0)

        txtBarcode.Text = b.BarcodeLabel
        txtDescription.Text = b.Description

        ' A placeholder item keeps SelectedIndex = 0 valid when the list is empty.
        If b.Alarms.Count = 0 Then
            cboAlarms.Items.Add(gTR("No alarms"))
        Else
            For Each f As Alarm In b.Alarms
                cboAlarms.Items.Add(f.GetAlarmString)
            Next
        End If
        cboAlarms.SelectedIndex = 0

        If b.Visits.Count = 0 Then
            cboVisits.Items.Add(gTR("No visits"))
        Else

            For Each v As Visit In b.Visits
                cboVisits.Items.Add(v.GetVisitString)
            Next
        End If
        cboVisits.SelectedIndex = 0

        txtDescription.Text = b.Description
        txtBarcode.Text = b.BarcodeLabel
        ' Set last so the text assignments above do not trigger the change handlers that write
        ' back to the baskets.
        Loaded = True
    End Sub

    Private Sub LoadTranslationTags()

        For Each c As Control In Me.Controls
            cc.Add(c)
        Next
        For Each c As Control In Me.SplitContainer1.Panel1.Controls
            cc.Add(c)
        Next

        'pozbieram vsetky controly a spracujem
        Dim lc As New List(Of Control)
        For Each c As Control In cc
            ' Reduces the full type name to its short form, e.g. "System.Windows.Forms.ComboBox"
            ' becomes "ComboBox", which is then looked up as a substring of the exclusion list.
            Dim s As String = c.GetType().ToString()
            Dim i As Integer = InStrRev(s, ".")
            If i > 0 Then s = Mid(s, i + 1)
            If InStr("DateTimePicker SplitContainer StatusStrip MenuStrip ListView ComboBox", s) = 0 Then
                ' Keeps the untranslated text in Tag, so each Translate call starts from the
                ' original wording and never translates a translation.
                c.Tag = c.Text
                lc.Add(c)
            End If
        Next
        cc = lc
    End Sub

    Friend Sub Translate()
        'tranlatne vsetky nazvy
        For Each c As Control In cc
            ' When gTR yields empty text, the control's name goes to debug output instead.
            c.Text = gTR(c.Tag.ToString)
            If c.Text.Length = 0 Then Debug.Print(vbTab & c.Name) Else Debug.Print(c.Text)
        Next
    End Sub

    Private Sub LoadControls()
        Dim anch As AnchorStyles

        anch = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        For Each j As Control In New Control() {Me.txtBarcode, Me.txtDescription, Me.cboVisits, Me.cboAlarms}
            j.Anchor = anch
        Next

        SplitContainer1.Panel1.Controls.AddRange(New Control() {Me.txtBarcode, Me.txtDescription, Me.cboVisits, Me.cboAlarms})

        'load all controls
        Const sLabels As String = "Barcode Description Visits Alarms"
        Dim s As String
        Dim i As Integer = -1
        Dim vm As Integer = 5
        Dim vpos As Integer = 5
        Dim xpos As Integer = vm
        Dim ypos As Integer = vpos
        ' Field width is the client width less the 5-pixel margin on each side.
        Dim w As Integer = Me.ClientRectangle.Width - 2 * vm

        txtBarcode.Size = New Size(w, 10)
        txtBarcode.Enabled = Not gExec
        txtBarcode.Text = "ABCDEFGH"
        txtDescription.Multiline = True
        txtDescription.Size = New Size(w, 80)
        cboVisits.Size = New Size(w, 10)
        cboAlarms.Size = New Size(w, 10)

        ' i counts tab stops: each label takes an even index and its field the next odd one, so
        ' Barcode is 0 and txtBarcode 1, Description 2 and txtDescription 3, and so on. Each field
        ' sits under its label, and the next label starts 10 pixels below that field.
        For Each s In Split(sLabels)
            Dim l As New Label
            l.AutoSize = True
            l.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            l.Name = s
            l.Text = s
            l.Tag = s
            l.Location = New Point(xpos, ypos)
            ypos = ypos + l.Height
            i += 1
            l.TabIndex = i
            Select Case i
                Case 0
                    i += 1
                    txtBarcode.Location = New Point(xpos, ypos)
                    txtBarcode.TabIndex = i
                    ypos = ypos + (2 * vpos + txtBarcode.Height)
                Case 2
                    i += 1
                    txtDescription.Location = New Point(xpos, ypos)
                    txtDescription.TabIndex = i
                    ypos = ypos + (2 * vpos + txtDescription.Height)
                Case 4
                    i += 1
                    cboVisits.Location = New Point(xpos, ypos)
                    cboVisits.TabIndex = i
                    ypos = ypos + (2 * vpos + cboVisits.Height)
                Case 6
                    i += 1
                    cboAlarms.Location = New Point(xpos, ypos)
                    cboAlarms.TabIndex = i
                    ypos = ypos + (2 * vpos + cboAlarms.Height)
            End Select
            cc.Add(l)
            SplitContainer1.Panel1.Controls.Add(l)
        Next
        LoadTranslationTags()
        ' Total height is the laid-out content plus a bottom margin and Panel2, plus whatever the
        ' form uses outside the split container.
        Me.Height = ypos + vpos + Me.SplitContainer1.Panel2.Height + Me.Height - Me.SplitContainer1.Height
    End Sub

    Private Sub frmBasket_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub

    Private Sub txtDescription_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged
        If Not Loaded Then Exit Sub
        ' Every basket on the node gets the new text, even though only the first is shown.
        For Each b As Basket In bni.Baskets
            b.Description = Me.txtDescription.Text
        Next
    End Sub

    Private Sub txtBarcode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBarcode.TextChanged
        If Not Loaded Then Exit Sub
        For Each b As Basket In bni.Baskets
            b.BarcodeLabel = Me.txtBarcode.Text
        Next
    End Sub
End Class
