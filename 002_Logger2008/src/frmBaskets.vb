' Shows basket records from a DAO database in a form, filtered by session or date range, by basket
' codes, by operators, by remark flags and by barcode or description patterns. On load, each
' control's original text is kept in its Tag. Translate then rewrites the texts through gTR and
' fills the session combo, the operator list and the code list. Loaded is set only after that, so
' the many change handlers that call Search do nothing during setup. Search builds a SQL string
' from the filters, opens it into the form-level recordset r and fills lstBox. Selecting or
' double-clicking a row passes its ID to frmPrintout, and the popup menu and save command work on
' the listed rows.
Imports DAO

Imports System.Text
Public Partial Class frmBaskets
    ''' <summary>
    ''' Search enables SplitContainer1.Panel2 only when Mode equals the empty string. In Visual
    ''' Basic an unset (Nothing) string also compares equal to "", so that enables it too.
    ''' </summary>
    Friend Mode As String

    ''' <summary>
    ''' Controls whose Text is translated. After LoadTranslationTags it holds only the controls that
    ''' are not of the excluded types, each with its source text stored in Tag.
    ''' </summary>
    Private cc As New List(Of Control)
    ''' <summary>
    ''' Status strip labels whose source text is kept in Tag, so Translate can rewrite them.
    ''' </summary>
    Private ll As New List(Of ToolStripLabel)
    Private oo As New List(Of Object)

    ''' <summary>
    ''' Gate for Search, set only at the end of Form_Load, so list fills and the SelectedIndex
    ''' change made during setup do not each run a query.
    ''' </summary>
    Private Loaded As Boolean

    ''' <summary>
    ''' The column layout and the window position are saved before the form is disposed, so the next
    ''' opening restores them.
    ''' </summary>
    Private Sub Baskets_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SaveColumnOrderAndWidth(lstBox, Me)
        SavePosition(Me)
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Must run once before Translate, because Translate reads each Tag as the untranslated source
    ''' text.
    ''' </summary>
    Private Sub LoadTranslationTags()
        ' Format form title
        Me.Tag = Me.Text
        ' Preserve sub control links
        Dim c As Control
        ' Only top-level controls and the direct children of the four split panels are collected.
        ' Controls nested deeper are not translated.
        For Each c In Me.Controls : cc.Add(c) : Next
        For Each d As SplitContainer In {SplitContainer1, SplitContainer2, SplitContainer3, SplitContainer4}
            For Each e As Control In d.Panel1.Controls : cc.Add(e) : Next
            For Each e As Control In d.Panel2.Controls : cc.Add(e) : Next
        Next
        ' Format popup menu items
        Dim f As ToolStripItem
        For Each f In mnuPopup.Items : oo.Add(f) : f.Tag = f.Text : Next
        ' Format sub control texts
        Dim Types As String
        Dim lc As New List(Of Control)
        For Each ctl As Control In cc
            ' The type name is cut to its last segment. For example, System.Windows.Forms.Label
            ' becomes Label, which is not found in the exclusion list, so that control is tagged
            ' and kept.
            Types = ctl.GetType().ToString()
            Dim Dot As Integer = InStrRev(Types, ".")
            If Dot > 0 Then Types = Mid(Types, Dot + 1)
            If InStr("DateTimePicker SplitContainer StatusStrip MenuStrip ListView ComboBox", Types) = 0 Then
                ctl.Tag = ctl.Text
                lc.Add(ctl)
            End If
        Next
        ' cc is replaced so that Translate touches only the tagged controls.
        cc = lc
        ' Format labels in StatusStrip1
        Dim l As ToolStripLabel
        ' Each status strip item is treated as a ToolStripLabel, so an item of another type would
        ' make this loop fail.
        For Each l In StatusStrip1.Items : l.Tag = l.Text : ll.Add(l) : Next
    End Sub
    ''' <summary>
    ''' Because it reads the stored originals in Tag, repeated calls translate from the source text
    ''' rather than from an earlier translation. It also rebuilds the session, operator and code
    ''' lists, which clears their current selections and checks.
    ''' </summary>
    Friend Sub Translate()
        Dim c As Control
        ' Translate controls
        For Each c In cc : c.Text = gTR(c.Tag.ToString) : Next
        ' Translate status labels
        Dim l As ToolStripLabel
        For Each l In ll : l.Text = gTR(l.Tag.ToString) : Next
        ' Translate popup items
        Dim f As ToolStripItem
        For Each f In mnuPopup.Items : f.Text = gTR(f.Tag.ToString) : Next
        ' Create ToolTip
        AddDefaultToolTip(cmdLog, gTR("View Session Log"), "", ToolTipIcon.Info, True)
        ' Create Column headers in lstBox
        LoadColumns(lstBox, "ID|N°|Code|Entered|Exited|Time in Line|Barcode|Description|Operator|Bar Codes in Basket|Difference", Me)
        LoadSessions()
        LoadOperators()
        LoadSequences()
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The order matters. Tags must exist before Translate, and Loaded is set only after the
        ' lists are filled, so the single Search call here is the first real query.
        SetPosition(Me)
        LoadTranslationTags()
        Translate()
        Loaded = True
        Search()
        ' Note: keep this here: can't be in LoadTranslationTags
        Me.Text = gTR(Me.Tag.ToString)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each combo line reads "Counter | Start [duration] operator, baskets". The method returns
    ''' quietly when there is no database or the query fails.
    ''' </summary>
    Private Sub LoadSessions()
        If gDB Is Nothing Then Exit Sub

        Dim r As Recordset = Nothing
        Try
            ' Sessions come newest first, so index 0 selected below is the latest session.
            r = gDB.OpenRecordset("SELECT * FROM Session ORDER BY Counter DESC", RecordsetTypeEnum.dbOpenDynaset)
        Catch ex As System.Exception
        End Try
        If r Is Nothing Then Exit Sub

        Dim tt As String = gTR("Session") & "ID | " & gTR("Started") & " [(days.)hh:mm:ss] " & gTR("Operator") & ", " & gTR("Baskets")
        AddDefaultToolTip(cboSession, tt, gTR("Title"), ToolTipIcon.Info, True)
        Dim A As String
        With cboSession
            .Items.Clear()
            Do Until r.EOF
                Try
                    Dim str As String = ""
                    A = GetTextField("Counter", r) & " | "
                    Dim d1 As Date = DirectCast(r.Fields("Start").Value, Date)
                    A &= d1.ToString & " ["
                    Dim E As String = GetTextField("End", r)
                    If E.Length = 0 Then
                        str = gTR("No close time")
                    Else
                        Dim d2 As Date = GetDateField("End", r)
                        Dim ts As TimeSpan = d2.Subtract(d1)
                        ' For example, Start 08:00:00 and End 09:30:15.5 give "01:30:15.5000000".
                        ' The dot comes after the last colon, so it is cut to "01:30:15". For
                        ' "1.02:00:00" the day dot comes before the colons and is kept.
                        str = ts.ToString
                        Dim dot As Integer = InStrRev(str, ".")
                        If dot > InStrRev(str, ":") Then str = Microsoft.VisualBasic.Left(str, dot - 1)
                    End If
                    A &= str & "] "
                    str = r.Fields("OperatorOpening").Value.ToString
                    ' An empty name and the two placeholder logins show as "Unknown".
                    If str.Length = 0 OrElse str = "Operator Opening" OrElse str = "Operator Closing" Then str = gTR("Unknown")
                    A &= str & ", "
                    A &= r.Fields("Baskets").Value.ToString
                Catch ex As Exception
                Finally
                    ' Finally always adds the line and advances the recordset, so a row that
                    ' throws neither stops the loop nor repeats forever.
                    .Items.Add(A)
                    r.MoveNext()
                End Try
            Loop
            r.Close()
            ' This fires cboSession_SelectedIndexChanged, which positions rSessions. During load,
            ' its Search call exits because Loaded is still False.
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With
    End Sub
    Private Sub LoadOperators()
        ' Unlike LoadSessions, this does not check gDB first.
        Dim r As Recordset = gDB.OpenRecordset("Operators", RecordsetTypeEnum.dbOpenDynaset)
        With lstOperators.Columns
            .Clear()
            .Add(gTR("Operators"), lstOperators.ClientSize.Width)
        End With
        Dim O As String
        Dim li As ListViewItem
        With lstOperators.Items
            .Clear()
            Do Until r.EOF
                O = GetTextField("Login name", r)
                ' The two placeholder logins are left out of the list.
                If O <> "Operator Opening" AndAlso O <> "Operator Closing" Then
                    li = .Add(O)
                    ' The logged-in operator is shown in bold. Search uses the checked names as an
                    ' OperatorOpening filter.
                    If gOperator = O Then li.Font = New Font(li.Font, FontStyle.Bold)
                End If
                r.MoveNext()
            Loop
        End With
        r.Close()
    End Sub

    ''' <summary>
    ''' Lists codes 0 through 64 inclusive, 65 items in all. Each item's Tag holds the numeric code
    ''' that Search puts into the SQL.
    ''' </summary>
    Private Sub LoadSequences()
        With lstCode.Columns
            .Clear()
            .Add(gTR("Basket Codes"), CInt(0.9 * lstCode.ClientSize.Width))
        End With
        Dim li As ListViewItem
        Dim A As String
        With lstCode.Items
            .Clear()
            Dim cod As Byte = 0
            Do
                A = Format(cod, "00")
                If SequencesByCode.ContainsKey(cod) Then A &= ": " & SequencesByCode.Item(cod)
                li = .Add(A)
                li.Tag = cod
                ' A code with a known sequence name is longer than two characters, for example
                ' "07: name", so it is shown in bold. Bare codes such as "07" are not.
                If A.Length > 2 Then li.Font = New Font(li.Font, FontStyle.Bold)
                cod += 1
            Loop Until cod > 64
        End With
    End Sub
    Private Sub SetDateTimeLimits()
        DateFrom.MaxDate = gNow().Date.AddDays(1)
        DateFrom.MinDate = New Date(2001, 1, 1)
        DateTo.MaxDate = DateFrom.MaxDate
        DateTo.MinDate = DateFrom.MinDate
    End Sub

    Private Sub DateFrom_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DateFrom.Validating
        ' Cancelling keeps focus in DateFrom until the range is ordered.
        e.Cancel = DateFrom.Value > DateTo.Value
        If e.Cancel = True Then
            MsgBox(gTR("Date To cannot be less than Date From"), MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub lstBox_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstBox.ColumnClick
        ' Errors here are ignored, for example a header whose Tag is Nothing.
        On Error Resume Next
        Dim a As ColumnHeader = lstBox.Columns.Item(e.Column)
        Dim ColName As String = a.Tag.ToString
        Dim Typ As String = "String"
        Select Case ColName
            Case "Entered", "Exited", "Time in Line"
                Typ = "Date"
            Case "N°", "ID", "Code"
                Typ = "Numeric"
        End Select
        ' The Tag briefly holds a sort type for SortMyListView and is restored to the column name
        ' afterwards. For example, clicking Entered sorts it as Date, and clicking ID sorts it as
        ' Numeric.
        a.Tag = Typ
        SortMyListView(lstBox, e.Column, False)
        lstBox.Columns.Item(e.Column).Tag = ColName
    End Sub

    Private Sub chkExclude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExclude.CheckedChanged
        ' Remark-only and exclude-remarks cannot both be on. Unchecking the other box raises its
        ' own handler, so Search can run twice in a row.
        If chkExclude.Checked And chkRemarks.Checked Then
            chkRemarks.Checked = False
        End If
        Search()
    End Sub
    Private Sub chkExcludeYellow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExcludeYellow.CheckedChanged
        Search()
    End Sub
    Private Sub chkRemarks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRemarks.CheckedChanged
        If chkExclude.Checked And chkRemarks.Checked Then
            chkExclude.Checked = False
        End If
        Search()
    End Sub

    Private Sub lblBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBox.Click
        MsgBox(lblBox.Text, MsgBoxStyle.Information)
    End Sub

    Private Sub SearchNow(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBarcode.TextChanged, txtDescription.TextChanged, chkDescCase.CheckedChanged, chkBarcodeCase.CheckedChanged
        Search()
    End Sub

    Private Sub chkUseSession_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseSession.CheckedChanged
        ' The session selector and the date range are shown alternately, matching the two WHERE
        ' branches in Search.
        Dim ShowSession As Boolean = chkUseSession.Checked
        Label1.Visible = ShowSession
        cboSession.Visible = ShowSession
        Label2.Visible = Not ShowSession
        DateFrom.Visible = Not ShowSession
        Label3.Visible = Not ShowSession
        DateTo.Visible = Not ShowSession
        If Not ShowSession Then cmdLog.Visible = False
        Search()
    End Sub

    Private Sub cboSession_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSession.SelectedIndexChanged
        ' Val reads the leading number of the combo text, so "12 | ..." finds session 12. cmdLog
        ' appears only when that session has a stored log.
        rSessions.FindFirst("Counter = " & CInt(Val(cboSession.Text)))
        cmdLog.Visible = GetTextField("Log", rSessions).Length > 0
        Search()
    End Sub

    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        Search()
    End Sub

    Private Sub cmdLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLog.Click
        ' NoMatch refers to the last FindFirst done in cboSession_SelectedIndexChanged.
        If Not rSessions.NoMatch Then
            MsgBox(GetTextField("Log", rSessions), MsgBoxStyle.Information, cboSession.Text)
        End If
    End Sub

    Private Sub ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstCode.ItemChecked, lstOperators.ItemChecked
        Search()
    End Sub

    Private r As Recordset

    ''' <summary>
    ''' Rebuilds the query from every filter and refills lstBox. With OnlyGetSQL it returns right
    ''' after building the statement.
    ''' </summary>
    Private Sub Search(ByVal Optional OnlyGetSQL As Boolean = False)
        If Not Loaded Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        ' ToOADate gives a day number with a fraction. Where the culture writes 2.5 as "2,5", the
        ' comma is replaced so the SQL literal stays a valid number. Both bounds are exclusive.
        Dim DateTo As String = Replace(CDbl(Me.DateTo.Value.ToOADate).ToString, ",", ".")        ' Avoid regional conversions
        Dim DateFrom As String = Replace(CDbl(Me.DateFrom.Value.ToOADate).ToString, ",", ".")    ' Avoid regional conversions

        Dim SQL As String = "SELECT Baskets.*, Session.OperatorOpening"
        Dim q As String = ControlChars.Quote
        Dim BaseSQL As String = SQL

        SplitContainer1.Panel2.Enabled = Mode = ""

        SQL &= " FROM [Session] INNER JOIN Baskets"
        SQL &= " ON Session.Counter = Baskets.SessionID"
        If chkUseSession.Checked Then       ' Search by session
            SQL &= " WHERE Baskets.SessionID = " & CInt(Val(cboSession.Text))
        Else                                ' Search by date
            SQL &= " WHERE (Entered > " & DateFrom & ")"
            SQL &= " AND (Entered < " & DateTo & ")"
        End If
        Dim Sub1 As String = ""
        Dim Sep As String = " AND ("
        Dim item_i As ListViewItem
        ' Checked codes are joined as an OR group. For example, codes 3 and 7 give " AND (Code = 3
        ' OR Code = 7)".
        For Each item_i In lstCode.Items
            If item_i.Checked Then
                Sub1 &= Sep & "Code = " & item_i.Tag.ToString()
                Sep = " OR "
            End If
        Next
        If Sub1.Length > 0 Then SQL &= Sub1 & ")"

        Dim Sub2 As String = ""
        Sep = " AND ("
        For Each item_i In lstOperators.Items
            If item_i.Checked Then
                ' Embedded quotes are doubled so that an operator name containing a quote stays
                ' one string literal.
                Sub2 &= Sep & "OperatorOpening = " & q & Replace(item_i.Text, q, q & q) & q
                Sep = " OR "
            End If
        Next
        If Sub2.Length > 0 Then SQL &= Sub2 & ")"

        If chkRemarks.Checked Then SQL &= " AND (Remark <> 0 )"
        If chkExclude.Checked Then SQL &= " AND (Remark = 0 )"
        ' Keeps only rows whose Name begins with a positive number.
        If chkExcludeYellow.Checked Then SQL &= " AND (Val(Name) > 0 )"
        ' The user's text is used as a LIKE pattern, so wildcards typed by the user take effect.
        ' When the matching case box is checked, the loop below also tests each row with Visual
        ' Basic's Like operator.
        If txtBarcode.Text.Length > 0 Then SQL &= " AND (Barcode LIKE " & q & Replace(txtBarcode.Text, q, q & q) & q & ")"
        If txtDescription.Text.Length > 0 Then SQL &= " AND ([Baskets.Description] LIKE " & q & Replace(txtDescription.Text, q, q & q) & q & ")"

        Cursor.Current = Cursors.Default
        If OnlyGetSQL Then Exit Sub

        Dim Sim As String
        Try
            ' The previous result set is closed before reopening. r stays open afterwards and also
            ' gates ListVisits.
            If r IsNot Nothing Then r.Close() : r = Nothing
            r = gDB.OpenRecordset(SQL & " ORDER By Baskets.Counter", RecordsetTypeEnum.dbOpenDynaset)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Could not open recordset")
            Exit Sub
        End Try

        Cursor.Current = Cursors.WaitCursor

        With lstBox
            With .Items : .Clear()
                Dim As1 As Date
                Dim pr As Boolean = False
                Dim lo As String
                Dim sec As Double
                Dim str As String, nn As String, Lng As String
                Dim k As Byte
                Dim j As Integer
                Dim cnt As Integer = 0
                ' The label shows cnt, not RecordCount, because rows skipped by the Like checks
                ' are not counted.
                If r.RecordCount > 0 Then
                    Dim cnt1 As Integer = 0
                    Dim cnt2 As Integer = 0
                    Do Until r.EOF
                        If txtBarcode.Text.Length > 0 Then
                            If chkBarcodeCase.Checked Then
                                If Not GetTextField("Barcode", r) Like txtBarcode.Text Then
                                    GoTo trm
                                End If
                            End If
                        End If
                        If txtDescription.Text.Length > 0 Then
                            If chkDescCase.Checked Then
                                If Not GetTextField("Description", r) Like txtDescription.Text Then
                                    GoTo trm
                                End If
                            End If
                        End If
                        cnt += 1
                        ' Later tests override earlier ones. A negative Number outranks a zero
                        ' Code, which outranks a Remark, which outranks Simulation. The resulting
                        ' key picks the row's image.
                        Sim = "Basket"
                        If GetNumericField("Simulation", r) <> 0 Then Sim = "Basket Simulated"
                        If GetNumericField("Remark", r) <> 0 Then Sim = "Basket with Remark"
                        If GetNumericField("Code", r) = 0 Then
                            Sim = "Basket without Code"
                        End If
                        If GetNumericField("Number", r) < 0 Then
                            Sim = "Basket without Number"
                        End If
                        ' The first column is the record Counter. ListVisits, the popup actions
                        ' and frmVisits all take the row's ID from this text.
                        With .Add(GetNumericField("Counter", r).ToString, Sim).SubItems
                            .Add(GetNumericField("Number", r).ToString)

                            .Add(GetTextField("Code", r))
                            .Add(GetDateField("Entered", r).ToString)
                            As1 = GetDateField("Exited", r)
                            ' Only the exit time of day is shown, without the fraction. For
                            ' example, "14:05:09.3300000" becomes "14:05:09".
                            str = As1.TimeOfDay.ToString
                            j = InStrRev(str, ".")
                            If j > 0 Then str = Microsoft.VisualBasic.Left(str, j - 1)
                            .Add(str)
                            sec = GetNumericField("TimeInLine", r)
                            Lng = "mm:ss"
                            ' Durations of one hour (3600 seconds) or more get an hours field, and
                            ' shorter ones show as minutes and seconds.
                            If sec >= 3600 Then Lng = "HH:mm:ss"
                            str = SecondsToTimeString(sec, Lng)
                            .Add(str)
                            .Add(GetTextField("Barcode", r))
                            .Add(GetTextField("Description", r))
                            .Add(GetTextField("OperatorOpening", r))
                            .Add(GetTextField("BarCodes", r))
                            sec = GetNumericField("Difference", r)
                            If sec > 0 Then
                                ' Difference is in seconds, each 10^7 ticks of 100 ns, so 3,600
                                ' shows as the short time 01:00.
                                Dim d As Date = New Date(sec * 10 ^ 7)
                                str = d.ToShortTimeString
                            Else
                                str = ""
                            End If
                            .Add(str)
                        End With
' Rows rejected by the Like checks jump here, so they still advance the recordset.
trm:                    r.MoveNext()
                    Loop
                    lblBox.Text = cnt.ToString & " " & gTR("basket/s found")
                Else
                    lblBox.Text = gTR("No baskets found")
                End If
            End With
            Dim s As String
            If lstBox.Items.Count > 0 Then
                s = gTR("Right-click for popup menu")
                s &= " - " & gTR("Double-click to open Visits details.")
            Else
                s = ""
            End If
            AddDefaultToolTip(lstBox, s, gTR("Instructions"), ToolTipIcon.Info, True)
        End With
        Cursor.Current = Cursors.Default
    End Sub
    Private Sub lstBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.DoubleClick
        Dim itm As ListViewItem = Nothing
        If lstBox.SelectedItems.Count > 0 Then itm = lstBox.SelectedItems.Item(0)
        If itm IsNot Nothing Then
            ListVisits(itm)
        End If
    End Sub
    Private Sub lstBox_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lstBox.ItemSelectionChanged
        Dim li As ListViewItem = e.Item
        If e.IsSelected Then
            ListVisits(li)
            ' If the browser shows almost nothing (fewer than 20 characters), the same row is
            ' stored in the timer's Tag and loaded again on the next tick.
            If frmBrowser.Browser.DocumentText.Length < 20 Then
                tmrRefresh.Tag = li
                tmrRefresh.Enabled = True
            End If
        End If
    End Sub
    Private Sub tmrRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        Dim li As ListViewItem = CType(tmrRefresh.Tag, ListViewItem)
        ListVisits(li)
        ' The timer is switched off after one retry, so it does not keep reloading.
        tmrRefresh.Enabled = False
    End Sub
    Private Sub ListVisits(ByVal li As ListViewItem)
        Dim Loca As String = ""
        If r Is Nothing Then Exit Sub
        If li Is Nothing Then Exit Sub
        ' The row's ID text goes to frmPrintout. Activate then brings this form back to the front.
        frmPrintout.Printout(li.Text, True)
        Activate()
    End Sub
    Private Sub mnuVisits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVisits.Click
        Dim itm As ListViewItem = Nothing
        If lstBox.SelectedItems.Count > 0 Then itm = lstBox.SelectedItems.Item(0)
        If itm IsNot Nothing Then
            ShowOrActivateForm(frmVisits)
            ' mnuName.Text was set by PopulatePopup to the basket number of the selected row.
            frmVisits.LoadValues(Val(itm.Text), mnuName.Text)
        End If
    End Sub
    Private Sub PopupClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintout.Click, mnuVisits.Click, mnuName.Click
        Dim mnu As ToolStripItem = sender
        Dim itm As ListViewItem = Nothing
        Dim str As String = ""
        If lstBox.SelectedItems.Count > 0 Then
            If lstBox.SelectedItems.Count > 0 Then
                itm = lstBox.SelectedItems.Item(0)
                ' Tags hold the untranslated menu texts set in LoadTranslationTags, so the
                ' dispatch works in any language. Printout and Visits differ only in the flag
                ' passed to frmPrintout.
                Select Case mnu.Tag.ToString
                    Case "Printout"
                        frmPrintout.Printout(itm.Text, False)
                    Case "Visits"
                        frmPrintout.Printout(itm.Text, True)
                        Activate()
                End Select
            End If
        End If
    End Sub


    Private Sub lstBox_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstBox.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The popup title is refreshed from the current selection before the menu is shown at
            ' the click point.
            PopulatePopup()
            mnuPopup.Show(lstBox, New Point(e.X, e.Y))
        End If
    End Sub
    Private Sub PopulatePopup()
        If lstBox.SelectedItems.Count > 0 Then
            Dim itm As ListViewItem = lstBox.SelectedItems.Item(0)
            ' SubItems(1) is the N° column, the basket number.
            mnuName.Text = gTR("Basket") & " " & itm.SubItems(1).Text
        End If
    End Sub

    Private Sub lstBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Writes the visible list as a tab-delimited text file in the parent folder of DocPath. The
    ''' file starts with a few header lines, then the column titles, then one line per row with
    ''' every subitem, ID included.
    ''' </summary>
    Private Sub SaveListOfBasketsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveListOfBasketsMenu.Click
        Dim StringBuilder As New StringBuilder
        Dim fln As Scripting.TextStream
        Dim sep As String = ""
        Dim fn As String = fso.GetParentFolderName(DocPath) & "\List of Baskets.txt"
        StringBuilder.AppendLine(gTR("This file is delimited by tabs, you can open it with Excel."))
        StringBuilder.AppendLine()
        StringBuilder.AppendLine(gTR("List of Baskets"))
        StringBuilder.AppendLine(gTR("File Produced by Dralalia Logger2008"))
        StringBuilder.AppendLine(Now.ToString("yyyy MMM dd HH:mm:ss"))
        StringBuilder.AppendLine()
        StringBuilder.AppendLine()
        StringBuilder.Append("")
        For Each ch As ColumnHeader In lstBox.Columns
            StringBuilder.Append(sep & ch.Text)
            sep = vbTab
        Next
        StringBuilder.AppendLine()
        sep = ""
        For Each i As ListViewItem In lstBox.Items
            sep = ""
            For Each s As ListViewItem.ListViewSubItem In i.SubItems
                StringBuilder.Append(sep & s.Text)
                sep = vbTab
            Next
            StringBuilder.AppendLine()
        Next
        ' The file is created or overwritten and written as ASCII (TristateFalse).
        fln = fso.OpenTextFile(fn, Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateFalse)
        fln.Write(StringBuilder.ToString)
        fln.Close()

        Try
            ' The file is opened in a spreadsheet program first. If that fails, it is opened with
            ' the default handler for its type, and the error message is shown only when gExec is
            ' not set.
            Process.Start("Excel.exe", """" & fn & """")
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
            Process.Start(fn)
        End Try


    End Sub

End Class
