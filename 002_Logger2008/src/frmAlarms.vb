''' <summary>
''' Form that lists alarms in five columns: time stamp, reset time, cause, description and duration.
''' While a transmission or simulation is running, it reads the in-memory session alarms and reloads
''' every two seconds on a timer. Otherwise it queries the Alarms table between the two date
''' pickers. Each row's Tag holds a tree node, so selecting a row selects that node in the logger's
''' tree; for a maintenance node it can arm a button that marks the maintenance done and stamps the
''' matching active alarm as reset. Load must fill the translation list and set the timer before the
''' first LoadAlarms, and Loaded keeps picker events from reloading until then.
''' </summary>
Public Class frmAlarms

    ''' <summary>
    ''' Controls returned by PopulateTranslationTags; filled on Load and passed to TagTranslator, so
    ''' Translator has nothing to translate before Load runs.
    ''' </summary>
    Private Translates As New List(Of Object)
    Private Loaded As Boolean
    Public Sub Translator()
        Me.Text = gTR("Alarms")
        TagTranslator(Translates)
    End Sub

    ''' <summary>
    ''' Clears and rebuilds columns and rows on every call, so the timer, the pickers and the
    ''' checkbox can all call it repeatedly; the maintenance button stays hidden until a maintenance
    ''' row is selected.
    ''' </summary>
    Public Sub LoadAlarms()
        Dim rst As dao.Recordset = Nothing
        Dim AlarmList As String = ""
        Dim itm As ListViewItem
        lstBox.SmallImageList = frmLogger.imgBox
        cmdMaintenanceDone.Visible = False
        With lstBox

            .Columns.Clear()
            .Items.Clear()
            .Columns.Add(gTR("Time Stamp"))
            .Columns.Add(gTR("Resetted"))
            .Columns.Add(gTR("Cause"))
            .Columns.Add(gTR("Description"))
            .Columns.Add(gTR("Duration"))
            ResizeListBox()
            Dim rB As New Font(.Font, FontStyle.Bold)

            ' Live mode reads gSessionAlarms; otherwise the database is the source, and the two
            ' branches build the same five columns.
            If TransMissionOngoing OrElse SimulationOnGoing Then
                For Each al In gSessionAlarms
                    ' When hiding resetted alarms, any alarm whose reset time differs from the
                    ' default Date value is skipped.
                    If al.ResettedTime <> Nothing AndAlso _
                        CheckBoxHide.Checked Then Continue For
                    ' Maintenance alarms are redirected to the node of the first "Maintenance"
                    ' node info under the alarm's node, so selecting the row lands on that node
                    ' and can arm the maintenance button.
                    Dim nd As TreeNode = NodesByNodeID(al.NodeID)
                    If al.Cause.StartsWith("Maintenance") Then
                        Dim ell = GetNodeInfosOfXmlName("Maintenance", nd)
                        If ell.Count > 0 Then
                            nd = NodesByXml(ell(0).XmlElement)
                        End If
                    End If
                    itm = .Items.Add(al.Triggered.ToString(""))
                    itm.Tag = nd
                    itm.ImageKey = nd.ImageKey
                    Dim Resett As Date = al.ResettedTime
                    Dim ResettString As String = ""
                    ' A reset year of 2007 or earlier, including the default Date, counts as not
                    ' reset: the reset cell stays empty and the row is drawn bold.
                    If Resett.Year > 2007 Then
                        ResettString = Resett.ToString
                    Else
                        itm.Font = rB
                    End If
                    itm.SubItems.Add(ResettString)
                    itm.SubItems.Add(al.Cause)
                    ' Live rows build the description from the translated cause plus the node's
                    ' text, while database rows show the stored Description.
                    itm.SubItems.Add(gTR(al.Cause) & " " & CType(nd.Tag, clsNodeInfo).Text)
                    Dim tspDur As String = ""
                    If Resett.Year > 2007 Then
                        Dim tt As Date = al.Triggered
                        If tt.Year > 2007 Then
                            ' Example: triggered at 10:00:00 and reset at 12:05:09 the next day
                            ' gives 1 day 2:05:09, shown as "1" + translated "days" + " 02:05:09";
                            ' the days part is left out when zero.
                            Dim tsp As TimeSpan = Resett.Subtract(tt)
                            If tsp.Days > 0 Then tspDur = tsp.Days.ToString & " " & gTR("days") & " "
                            tspDur &= tsp.Hours.ToString("00") & ":"
                            tspDur &= tsp.Minutes.ToString("00") & ":"
                            tspDur &= tsp.Seconds.ToString("00")
                        End If
                    End If
                    itm.SubItems.Add(tspDur)
                Next
            Else
                ' Dates are compared as OLE Automation numbers (days with a fractional time of
                ' day).
                AlarmList = "SELECT * FROM Alarms WHERE Time >= " & pickFrom.Value.ToOADate & " AND Time <= " & pickTo.Value.ToOADate
                If CheckBoxHide.Checked Then AlarmList &= " AND Resetted = 0 "
                ' Turns a comma decimal separator, produced in some locales, into a dot so the
                ' numbers are valid SQL literals; the query text holds no other commas.
                AlarmList = Replace(AlarmList, ",", ".")
                rst = gDB.OpenRecordset(AlarmList, dao.RecordsetTypeEnum.dbOpenDynaset)
                Do Until rst.EOF
                    Dim nd As TreeNode = NodesByNodeID(rst.Fields("ObjectID").Value)
                    If rst.Fields("Type").Value.ToString.StartsWith("Maintenance") Then
                        Dim ell = GetNodeInfosOfXmlName("Maintenance", nd)
                        If ell.Count > 0 Then
                            nd = NodesByXml(ell(0).XmlElement)
                        End If
                    End If
                    itm = .Items.Add(CDate(rst.Fields("Time").Value).ToString)
                    itm.Tag = nd
                    itm.ImageKey = nd.ImageKey
                    Dim Resett As Date = rst.Fields("ResTime").Value
                    Dim ResettString As String = ""
                    If Resett.Year > 2007 Then
                        ResettString = Resett.ToString
                    Else
                        itm.Font = rB
                    End If
                    itm.SubItems.Add(ResettString)
                    ' The cause comes from the Type field and is translated here, while
                    ' Description is shown as stored.
                    itm.SubItems.Add(gTR(rst.Fields("Type").Value.ToString))
                    itm.SubItems.Add(rst.Fields("Description").Value.ToString)
                    Dim tspDur As String = ""
                    ' Re-reads ResTime, the same value as Resett; duration is computed only when
                    ' both times are after 2007.
                    Dim tt As Date = rst.Fields("ResTime").Value
                    If tt.Year > 2007 Then
                        Dim t As Date = rst.Fields("Time").Value
                        If t.Year > 2007 Then
                            Dim tsp As TimeSpan = tt.Subtract(t)
                            If tsp.Days > 0 Then tspDur = tsp.Days.ToString & " " & gTR("days") & " "
                            tspDur &= tsp.Hours.ToString("00") & ":"
                            tspDur &= tsp.Minutes.ToString("00") & ":"
                            tspDur &= tsp.Seconds.ToString("00")
                        End If
                    End If
                    itm.SubItems.Add(tspDur)
                    rst.MoveNext()
                Loop
                rst.Close()
            End If

        End With

    End Sub

    ''' <summary>
    ''' Stops the timer so no tick reloads the list after the form closes.
    ''' </summary>
    Private Sub frmAlarms_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        tmrRefresh.Enabled = False
    End Sub

    Private Sub frmAlarms_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddTranslatedControlsCollection()
        ' The refresh timer runs only in live mode, firing every 2000 ms.
        tmrRefresh.Enabled = TransMissionOngoing Or SimulationOnGoing
        tmrRefresh.Interval = 2000
        CheckBoxHide.Visible = True
        ' The date range controls are shown only in database mode.
        pickFrom.Visible = Not tmrRefresh.Enabled
        pickTo.Visible = Not tmrRefresh.Enabled
        Label1.Visible = Not tmrRefresh.Enabled
        Label2.Visible = Not tmrRefresh.Enabled
        If Not tmrRefresh.Enabled Then
            Dim to1 As Date = pickFrom.Value
            ' If the start picker shows today's month and day, it is moved back one day, so the
            ' first query covers the last 24 hours.
            If to1.Month = Now.Month AndAlso to1.Day = Now.Day Then
                pickFrom.Value = Now.AddDays(-1)
            ElseIf Not gExec Then
                Stop
            End If
        End If
        LoadAlarms()
        Loaded = True
    End Sub

    Private Sub ResizeListBox()
        With lstBox
            Dim Dd As Integer
            Using g As Graphics = lstBox.CreateGraphics
                ' Every fixed column is 110% of the measured width of the current time stamp text,
                ' rounded to an Integer.
                Dd = 1.1 * g.MeasureString(gNow.ToString, lstBox.Font).Width
            End Using
            ' The description column takes what the others leave. Example: client width 1000 and
            ' Dd 150 give rest 400 and widths 170, 150, 150, 380, 150, totalling 1000.
            Dim rest As Integer = .ClientSize.Width - (4 * (Dd))
            .Columns(0).Width = Dd + 20
            .Columns(1).Width = Dd
            .Columns(2).Width = Dd
            .Columns(3).Width = rest - 20
            .Columns(4).Width = Dd
        End With
    End Sub

    Private Sub frmAlarms_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.Visible Then ResizeListBox()
        cmdMaintenanceDone.Left = Me.ClientSize.Width - cmdMaintenanceDone.Width
    End Sub

    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        ' Re-checks the live flags, so ticks stop reloading once both transmission and simulation
        ' have ended.
        If TransMissionOngoing Or SimulationOnGoing Then LoadAlarms()
    End Sub

    Private Sub AddTranslatedControlsCollection()
        Translates = PopulateTranslationTags(Me)
    End Sub

    Private Sub cmdHideResetted_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadAlarms()
    End Sub

    Private Sub lstBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
        ' For a maintenance node, the button is enabled only while the parent node's bus id has an
        ' active alarm. Its Tag then carries the node info for the click handler, and is cleared
        ' otherwise.
        If lstBox.SelectedItems.Count > 0 Then
            Try
                Dim Itm = lstBox.SelectedItems(0)
                Dim Nd = CType(Itm.Tag, TreeNode)
                frmLogger.tvwBox.SelectedNode = Nd
                Nd.EnsureVisible()
                Dim rm = CType(Nd.Tag, clsNodeInfo)
                Dim el = rm.XmlElement
                If el.Name = "Maintenance" Then
                    cmdMaintenanceDone.Enabled = gActiveAlarms.ContainsKey(CType(Nd.Parent.Tag, clsNodeInfo).DralaliaBusId)
                    If cmdMaintenanceDone.Enabled Then
                        cmdMaintenanceDone.Tag = rm
                    Else
                        cmdMaintenanceDone.Tag = Nothing
                    End If
                End If
                ' The button is shown only while a maintenance node is selected.
                cmdMaintenanceDone.Visible = el.Name = "Maintenance"
            Catch ex As Exception
            End Try

        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub pickTo_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Handles both pickers; the Loaded guard skips the reload caused by Load moving pickFrom,
    ''' since Load calls LoadAlarms itself.
    ''' </summary>
    Private Sub pickFrom_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pickFrom.ValueChanged, pickTo.ValueChanged
        If Not Loaded Then Return
        LoadAlarms()
    End Sub

    Private Sub CheckBoxHide_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxHide.CheckedChanged
    End Sub

    Private Sub cmdMaintenanceDone_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMaintenanceDone.Click
        ' Tag is set only when the selection handler found an active alarm for the maintenance
        ' node's parent.
        If Not cmdMaintenanceDone.Tag Is Nothing Then
            Dim mnt As clsNodeInfo = cmdMaintenanceDone.Tag
            If Not mnt.Maintenance Is Nothing Then mnt.Maintenance.MaintenanceDone()
            ' Goes from the maintenance element to its tree node and then to the parent's node
            ' info, whose bus id keys gActiveAlarms.
            Dim child = NodesByXml(mnt.XmlElement)
            Dim parent As clsNodeInfo = child.Parent.Tag
            If gActiveAlarms.ContainsKey(parent.DralaliaBusId) Then
                gActiveAlarms(parent.DralaliaBusId).ResettedTime = gNow()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggling the hide checkbox reloads the list with the new filter.
    ''' </summary>
    Private Sub CheckBoxHide_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxHide.CheckStateChanged
        LoadAlarms()
    End Sub
End Class
