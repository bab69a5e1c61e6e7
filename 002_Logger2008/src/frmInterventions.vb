' Lists rows of the Interventions table filtered by a date window and by the checked intervention
' types and operators, and reruns the query whenever a filter changes. On load the form restores
' its position and copies each caption into the control's Tag, so Translate can always translate
' from the untranslated text. It then fills the operator and type lists, and only after that sets
' Loaded, which lets Search run. The results recordset r stays open between searches. It is closed
' before each new query and when the form closes, where column layout and position are also saved.
Imports dao
Public Class frmInterventions

  Private Loaded As Boolean
  ''' <summary>
  ''' Recordset behind the current results; Search closes it before opening the next one.
  ''' </summary>
  Private r As Recordset

  Private Sub Baskets_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    ' The recordset is released before the layout is saved and the form is disposed.
    If r IsNot Nothing Then r.Close() : r = Nothing
    basGlobal.SaveColumnOrderAndWidth(lstBox, Me)
    basGlobal.SavePosition(Me)
    MyBase.Dispose()
  End Sub

  ''' <summary>
  ''' Holds the controls whose Tag stores their untranslated caption; ll holds the status strip
  ''' labels.
  ''' </summary>
  Private cc As New Generic.List(Of Control)
  Private ll As New Generic.List(Of ToolStripLabel)
  Private oo As New Generic.List(Of Object)

  Private Sub LoadTranslationTags()
    Dim x As Control
    For Each x In Me.Controls
      cc.Add(x)
    Next
    ' Only the direct children of the form and of the four split panels are collected; controls
    ' nested deeper are not translated.
    For Each x In SplitContainer1.Panel1.Controls
      cc.Add(x)
    Next
    For Each x In SplitContainer1.Panel2.Controls
      cc.Add(x)
    Next
    For Each x In SplitContainer2.Panel1.Controls
      cc.Add(x)
    Next
    For Each x In SplitContainer2.Panel2.Controls
      cc.Add(x)
    Next
    Dim c As New Generic.List(Of Control)
    For Each x In cc
      Dim s As String = x.GetType.ToString()
      ' Strips the namespace, so "System.Windows.Forms.Button" becomes "Button" before the
      ' substring test against the excluded type names.
      Dim i As Integer = InStrRev(s, ".")
      If i > 0 Then s = Mid(s, i + 1)
      If InStr("DateTimePicker SplitContainer StatusStrip MenuStrip ListView ComboBox", s) = 0 Then
        x.Tag = x.Text
        c.Add(x)
      End If
    Next
    ' From here on cc holds only the controls whose captions were tagged.
    cc = c
    For Each l As ToolStripLabel In StatusStrip1.Items
      l.Tag = l.Text
      ll.Add(l)
    Next
  End Sub

  Friend Sub Translate()
    ' Reads the Tag captions, so LoadTranslationTags must run before the first call.
    For Each x In cc
      x.Text = gTR(x.Tag.ToString)
    Next
    For Each l In ll
      l.Text = gTR(l.Tag.ToString)
    Next
    ' Rebuilding the operator and type lists clears their items, so any checked filters are lost
    ' on retranslation.
    basGlobal.LoadColumns(lstBox, "ID|Type|Name|Date|Operator|Comment", Me)
    LoadOperators()
    LoadTypes()
  End Sub

  Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    basGlobal.SetPosition(Me)
    LoadTranslationTags()

    ' The initial window runs from seven days ago to one hour ahead.
    DateFrom.Value = Now().AddDays(-7)
    DateTo.Value = Now.AddHours(1)

    Translate()
    ' Set only after Translate, so filling the lists does not start a search early.
    Loaded = True
    Search()
    If Me.Tag Is Nothing Then Me.Tag = Text
  End Sub

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    Me.Close()
  End Sub

  Private Sub LoadOperators()
    Dim r As Recordset = gDB.OpenRecordset("Operators", RecordsetTypeEnum.dbOpenDynaset)
    With lstOperators.Columns
      .Clear()
      .Add(gTR("Operators"), lstOperators.ClientSize.Width)
    End With
    With lstOperators.Items
      .Clear()
      While Not r.EOF
        Dim s As String = GetTextField("Login Name", r)
        Dim i As ListViewItem = .Add(s)
        ' The currently logged-in operator is shown in bold.
        If gOperator = s Then i.Font = New Font(i.Font, Drawing.FontStyle.Bold)
        r.MoveNext()
      End While
    End With
    r.Close()
  End Sub

  Private Sub LoadTypes()
    With lstType.Columns
      .Clear()
      .Add(gTR("Type"), CInt(lstType.ClientSize.Width * 0.25))
      .Add(gTR("Intervention"), CInt(lstType.ClientSize.Width * 0.7))
    End With
    With lstType.Items
      .Clear()
      ' Fills codes "00" to "09"; the numeric value in Tag is what Search writes into the Typ
      ' condition.
      For j As Byte = 0 To 9
        Dim s As String = Format(j, "00")
        Dim i As ListViewItem = .Add(s)
        i.Tag = j
        i.SubItems.Add(gTR(InterventionTypes(j)))
      Next j
    End With
  End Sub

  Private Sub SetDateTimeLimits()
    DateFrom.MaxDate = gNow.Date.AddDays(1)
    DateFrom.MinDate = New Date(2001, 1, 1)
    DateTo.MaxDate = DateFrom.MaxDate
    DateTo.MinDate = DateFrom.MinDate
  End Sub

  Private Sub DateFrom_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DateFrom.Validating
    ' Cancelling keeps focus in the field until the range is valid again.
    e.Cancel = (DateFrom.Value > DateTo.Value)
    If e.Cancel Then MsgBox(gTR("Date To cannot be less than Date From"), MsgBoxStyle.Information)
  End Sub

  Private Sub lstBox_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstBox.ColumnClick
    On Error Resume Next
    Dim c As ColumnHeader = lstBox.Columns.Item(e.Column)
    ' The column Tag holds its caption key. It is swapped for a sort type, for example "Date"
    ' becomes "Date" and "ID" becomes "Numeric", then restored after sorting.
    Dim t As String = c.Tag.ToString
    Dim type As String = "String"
    Select Case t
      Case "Entered", "Exited", "Time in Line", "Date"
        type = "Date"
      Case "N°", "ID", "Code"
        type = "Numeric"
    End Select
    c.Tag = type
    SortMyListView(lstBox, e.Column, False, False)
    lstBox.Columns.Item(e.Column).Tag = t
  End Sub

  Private Sub lblBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBox.Click
    MsgBox(lblBox.Text, MsgBoxStyle.Information)
  End Sub

  Private Sub SearchNow(ByVal sender As Object, ByVal e As System.EventArgs)
    Search()
  End Sub

  Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
    Search()
  End Sub

  Private Sub ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstOperators.ItemChecked, lstType.ItemChecked
    Search()
  End Sub

  Private Sub Date_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateFrom.ValueChanged, DateTo.ValueChanged
    ' Skips changes made while the form is still being set up.
    If Not Visible Then Exit Sub
    Search()
  End Sub

  Private Sub Search(Optional ByVal OnlyGetSQL As Boolean = False)
    If Not Loaded Then Exit Sub
    Dim al As String = ""
    ' OLE Automation day numbers are used; a comma decimal separator becomes a dot, so 45000,5
    ' becomes the SQL literal 45000.5.
    Dim i As String = Replace(DateTo.Value.ToOADate.ToString, ",", ".")
    Dim f As String = Replace(DateFrom.Value.ToOADate.ToString, ",", ".")
    Dim sql As String
    sql = "SELECT * "
    Dim q As String = """"
    Dim a As String = ""
    Dim q2 As String = sql
    sql &= " FROM Interventions "
    ' Both date bounds are exclusive.
    sql &= " WHERE (Created > " & f & ")"
    sql &= " AND (Created < " & i & ")"
    Dim s As String = ""
    Dim y As String = " AND ("
    ' Checked types are ORed inside one group; with 1 and 3 checked this gives " AND (Typ = 1 OR
    ' Typ = 3)". With none checked, no type condition is added.
    For Each x As ListViewItem In lstType.Items
      If x.Checked Then
        s &= y & "Typ = " & x.Tag.ToString
        y = " OR "
      End If
    Next
    If s.Length > 0 Then sql &= s & ")"

    s = ""
    y = " AND ("
    For Each x As ListViewItem In lstOperators.Items
      If x.Checked Then
        ' Embedded double quotes are doubled so that a login name cannot end the quoted literal.
        s &= y & "Operator = " & q & Replace(x.Text, q, q & q) & q
        y = " OR "
      End If
    Next
    If s.Length > 0 Then sql &= s & ")"

    If OnlyGetSQL Then Exit Sub
    ' The previous results are closed before the new query replaces them.
    If r IsNot Nothing Then r.Close() : r = Nothing
    Try
      r = gDB.OpenRecordset(sql & " ORDER By Interventions.Counter", RecordsetTypeEnum.dbOpenDynaset)
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Could not open recordset")
      Exit Sub
    End Try
    With lstBox
      With .Items
        .Clear()
        If r.RecordCount > 0 Then
          Dim n As Integer = 0
          Dim j As Integer = 0
          Dim k As Integer = 0
          Dim l As Integer = 0
          While Not r.EOF
            Dim x As ListViewItem = .Add(GetNumericField("Counter", r).ToString, "")
            n += 1
            ' Each row remembers its recordset position.
            x.Tag = r.AbsolutePosition
            With x.SubItems
              .Add(GetNumericField("Typ", r).ToString)
              .Add(GetTextField("Name", r))
              .Add(GetDateField("Created", r).ToString)
              .Add(GetTextField("Operator", r))
              .Add(GetTextField("Comment", r))
            End With
            r.MoveNext()
          End While
          lblBox.Text = n.ToString & " " & gTR("intervention/s found")
        Else
          lblBox.Text = gTR("No interventions found")
        End If
      End With
    End With
  End Sub

  Private Sub SplitContainer2_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer2.SplitterMoved

  End Sub
End Class
