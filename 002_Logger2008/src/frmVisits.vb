''' <summary>
''' A Windows form that shows the visits recorded for one basket and the alarms listed on that
''' basket. LoadValues reads the basket row, its Visits rows and each visit's Visit Values rows from
''' gDB into lstBox, then looks up the basket's alarm counters in rAlarms to fill lstAlarms. On
''' load, LoadTranslationTags copies each translatable control's text into its Tag, and Translate
''' then replaces the text with gTR of that tag, so the tags must be captured before the first
''' Translate. Closing stores the column layout of both lists and the window position.
''' </summary>
Public Class frmVisits

    ''' <summary>
    ''' Controls whose Text is translated; LoadTranslationTags replaces it with a filtered list
    ''' whose Tags hold the untranslated text.
    ''' </summary>
    Private cc As New List(Of Control)
    ''' <summary>
    ''' Translate also sets the text of each label here from its Tag, so every entry needs a Tag.
    ''' </summary>
    Private ll As New List(Of ToolStripLabel)
    Private Sub frmVisits_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        SaveColumnOrderAndWidth(lstBox, Me)
        SaveColumnOrderAndWidth(lstAlarms, Me)
        SavePosition(Me)
        Me.Dispose()
    End Sub

    Private Loaded As Boolean

    Private Sub frmVisits_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SetPosition(Me)
        Call LoadTranslationTags()
        Call Translate()
        ' The reset-columns button is hidden whenever gExec is true.
        cmdDefault.Visible = Not gExec
        Loaded = True
    End Sub

    Private Sub LoadTranslationTags()
        'Load Form Controls
        For Each ctl As Control In Me.Controls
            cc.Add(ctl)
        Next
        ' Me.Controls holds only top-level controls, so the children of the splitter's first panel
        ' are added separately.
        For Each ctl As Control In SplitContainer1.Panel1.Controls
            cc.Add(ctl)
        Next
        'Remove Menus & Listviews
        Dim c1 As New List(Of Control)
        Dim st As String
        Dim pnt As Int32
        For Each ctl As Control In cc
            ' The namespace is stripped from the type name, e.g. "System.Windows.Forms.ListView"
            ' becomes "ListView".
            st = ctl.GetType.ToString
            pnt = InStrRev(st, ".")
            If pnt > 0 Then st = Mid(st, pnt + 1)
            ' This is a substring test, so any type whose short name appears in the list is left
            ' untranslated and keeps its own Tag.
            If InStr("DateTimePicker SplitContainer StatusStrip MenuStrip ListView ComboBox", st) = 0 Then
                ' The original text becomes the lookup key for every later Translate call.
                ctl.Tag = ctl.Text
                c1.Add(ctl)
            End If
        Next
        cc = c1
    End Sub

    Friend Sub Translate()

        For Each ctl As Control In cc
            ' A Tag of Nothing would raise here, which is why only controls tagged in
            ' LoadTranslationTags are in cc.
            ctl.Text = gTR(ctl.Tag.ToString)
            If ctl.Text.Length = 0 Then
                Debug.Print(vbTab & ctl.Name)
            Else
                Debug.Print(ctl.Text)
            End If
        Next
        For Each ctl As ToolStripLabel In ll
            ctl.Text = gTR(ctl.Tag.ToString)
            If ctl.Text.Length = 0 Then
                Debug.Print(vbTab & ctl.Name)
            Else
                Debug.Print(ctl.Text)
            End If
        Next

        ' Column headers are given as one pipe-separated string, in the same order the cells are
        ' added in LoadValues.
        LoadColumns(lstBox, "Position|Residence|Max Res|Instrument|Unit|Average|Min|Max", Me)
        LoadColumns(lstAlarms, "Description|Triggered|Resetted|Acknowledged", Me)
    End Sub

    Private Sub lstBox_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)

        ' Errors, such as a column with no Tag, are ignored and the remaining steps still run.
        On Error Resume Next
        Dim Tag As String = lstBox.Columns(e.Column).Tag.ToString
        ' The column's Tag is switched to "String" for this one sort and restored afterwards, so
        ' the stored type is kept.
        lstBox.Columns(e.Column).Tag = "String"
        SortMyListView(lstBox, e.Column, False, False)
        lstBox.Columns(e.Column).Tag = Tag

    End Sub

    Private Sub cmdDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefault.Click

        ' Settings are keyed by form name and list name, so each list's saved order and width are
        ' removed separately.
        DeleteSetting(My.Application.Info.Title, "Columns Display " & Me.Name & "-" & lstBox.Name)
        DeleteSetting(My.Application.Info.Title, "Columns Width " & Me.Name & "-" & lstBox.Name)


        DeleteSetting(My.Application.Info.Title, "Columns Display " & Me.Name & "-" & lstAlarms.Name)
        DeleteSetting(My.Application.Info.Title, "Columns Width " & Me.Name & "-" & lstAlarms.Name)


        ' Translate calls LoadColumns again for both lists after their stored settings are gone.
        Translate()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.Close()
    End Sub

    Public Sub LoadValues(ByVal BasketCounter As Integer, Optional ByVal Tit As String = "")

        Dim sss As String, AID As Integer, value As String
        Dim Code As Byte
        Dim s As String
        Dim tn As TreeNode = Nothing
        Dim item As ListViewItem
        Dim AList As String = ""
        lstBox.Items.Clear()

        ' A counter of zero or less, or one with no basket row, leaves both lists as they were
        ' after clearing lstBox.
        If BasketCounter > 0 Then
            s = "SELECT * FROM Baskets WHERE Counter = " & BasketCounter
            Dim rsB As dao.Recordset = gDB.OpenRecordset(s, dao.RecordsetTypeEnum.dbOpenDynaset)
            If rsB.RecordCount > 0 Then
                Code = GetNumericField("Code", rsB)
                ' The basket's alarms are kept as one space-separated string of alarm counters and
                ' are read after the visits.
                AList = GetTextField("AlarmsString", rsB)
                If Tit.Length > 0 Then Me.Text = gTR("Visits") & " - " & Tit
                s = "SELECT * FROM Visits WHERE Visits.BasketID = " & BasketCounter
                rsB = gDB.OpenRecordset(s, dao.RecordsetTypeEnum.dbOpenDynaset)
                If rsB.RecordCount > 0 Then

                    With lstBox.Items
                        Do While Not rsB.EOF
                            sss = ""
                            AID = GetNumericField("Post", rsB)
                            ' An unknown or zero post ID leaves the first cell blank, while the ID
                            ' itself is still stored in the item's Tag.
                            If (AID > 0) AndAlso PublicDictionariesListsObjects.NodesByNodeID.ContainsKey(AID) Then sss = PublicDictionariesListsObjects.NodesByNodeID(AID).Text
                            item = .Add(sss)
                            item.Tag = AID
                            sss = ""
                            AID = GetNumericField("Residence", rsB)
                            If AID > 0 Then
                                ' Residence is in seconds, each 10^7 ticks of 100 ns. The short
                                ' time format drops seconds and wraps past 24 hours.
                                Dim dd As New Date(AID * 10 ^ 7)
                                sss = dd.ToShortTimeString
                            End If

                            item.SubItems.Add(sss)
                            sss = ""
                            ' The third column, Max Res, is left blank.
                            item.SubItems.Add(sss)
                            s = " SELECT * FROM [Visit Values]"
                            s &= " WHERE ([Visit Values].BasketID = " & BasketCounter & ")"
                            ' Values belong to a visit through both the basket counter and the
                            ' visit's own Counter.
                            s &= " AND ([Visit Values].VisitID = " & CLng(GetNumericField("Counter", rsB)) & ")"
                            Dim rs As dao.Recordset = gDB.OpenRecordset(s, dao.RecordsetTypeEnum.dbOpenDynaset)
                            Do While Not rs.EOF
                                With item.SubItems
                                    sss = ""
                                    AID = GetNumericField("InstrumentID", rs)
                                    If (AID > 0) AndAlso PublicDictionariesListsObjects.NodesByNodeID.ContainsKey(AID) Then
                                        tn = PublicDictionariesListsObjects.NodesByNodeID.Item(AID)
                                        sss = tn.Text
                                    End If
                                    .Add(sss)
                                    sss = ""
                                    If tn IsNot Nothing Then
                                        ' The unit comes from the Unit attribute of the XML
                                        ' element held in the node's clsNodeInfo tag.
                                        Dim xel As Xml.XmlElement = CType(tn.Tag, clsNodeInfo).XmlElement
                                        sss = xel.GetAttribute("Unit")
                                    End If
                                    .Add(sss)
                                    Dim f() As String

                                    ' The three numeric fields are added in the same order as the
                                    ' Average, Min and Max headers.
                                    f = Split("Average Min Max", " ")
                                    Dim i As Integer

                                    Dim s1 As String
                                    Dim val As Double
                                    For i = 0 To f.Length - 1
                                        s1 = f(i)
                                        val = GetNumericField(s1, rs)
                                        sss = val.ToString
                                        .Add(sss)
                                    Next
                                End With
                                rs.MoveNext()
                                ' The first value row fills the visit's own line; each further
                                ' value row starts a new line with three blank cells, so its
                                ' instrument cells line up under the Instrument column.
                                If Not rs.EOF Then item = .Add(New ListViewItem({"", "", ""}))


                            Loop
                            rsB.MoveNext()
                        Loop
                    End With

                    With lstAlarms.Items
                        Dim itm1 As ListViewItem
                        ' Pieces that are not numeric, such as the empty strings left by double
                        ' spaces, are skipped.
                        Dim aaa() As String = Split(AList, " ")
                        Dim idx As Integer
                        For idx = 0 To aaa.Length - 1
                            s = aaa(idx)
                            If IsNumeric(s) Then
                                ' A counter with no matching alarm row is skipped silently.
                                rAlarms.FindFirst("Counter = " & CInt(s))
                                If Not rAlarms.NoMatch Then
                                    itm1 = .Add(GetTextField("Description", rAlarms))
                                    With itm1.SubItems
                                        .Add(GetDateField("Time", rAlarms).ToShortTimeString)
                                        value = GetDateField("ResTime", rAlarms).ToShortTimeString
                                        ' A zero reset time prints as midnight, so both short-time
                                        ' forms are blanked to show the alarm as not reset.
                                        If value = "00:00:00" Or value = "00:00" Then value = ""
                                        .Add(value)
                                        'Acknowledged | Resetted | Triggered
                                        If GetNumericField("Acknowledged", rAlarms) Then .Add("X")

                                    End With
                                End If
                            End If
                        Next
                    End With
                End If
                'Table might be empty
            End If
        End If

    End Sub

End Class
