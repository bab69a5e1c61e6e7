' Shows logged instrument values from the database as a ZedGraph time chart. The left-hand list is
' filled from the instrument tree. Selecting items and refreshing runs CreateGraph, which takes
' three steps: GroupSelectedInstruments_InitializeLists and ClearAllData reset the per-instrument
' point lists and the pane; LoopThrough_EachInstrument reads each instrument's records and may
' thin, trim and smooth them; CreateCurves_Scales_Symbols_Colors turns the lists into curves, one
' Y axis per instrument. Fields such as ii, Lists, Include, Period and SQL carry state between
' these steps and are rebuilt on every CreateGraph run. While logging or simulation runs, two
' timers relabel the list and redraw the chart; otherwise a changed setting only turns the Refresh
' button red and may arm a one-shot auto refresh.
Imports System.Drawing.Drawing2D
Imports Scripting
Imports ZedGraph

Public Partial Class frmInstruments
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Controls whose texts are handed to TagTranslator; rebuilt by
    ''' AddTranslatedControlsCollection.
    ''' </summary>
    Private Translates As New List(Of Object)
    ''' <summary>
    ''' Scale objects in the same order as the ComboScales items, so a combo index picks the
    ''' matching axis scale; rebuilt by PopulateScalesDropdownList.
    ''' </summary>
    Private SL As New List(Of Scale)       'ScaleList for current scales

    'Used to avoid a lot of Eventhandlers kicking in while populating the scales on a graph
    Private DoNotInterrupt As Boolean
    ''' <summary>
    ''' Unit of the first selected instrument, used as the primary Y axis title until the first
    ''' curve sets a fuller title.
    ''' </summary>
    Private DefaultUnit As String = ""
    ''' <summary>
    ''' Axis title picked in ComboScales when Apply scale is checked; only the axis whose title
    ''' equals it receives the typed Min, Max and step values.
    ''' </summary>
    Private SelectedUnit As String = ""
    ''' <summary>
    ''' Keep-every-Nth factor for thinning records: 1 keeps all, 5 keeps every fifth valid record.
    ''' Set per instrument in LoopThrough_EachInstrument.
    ''' </summary>
    Private Include As Integer = 1
    ''' <summary>
    ''' Running count of plotted points, set points included, shown in LabelValues after drawing.
    ''' </summary>
    Private Tot As Integer = 0
    ''' <summary>
    ''' Time filter clause as built by ReadTheDatabase; it may hold decimal commas from the locale,
    ''' so callers swap commas for periods before putting it into a query.
    ''' </summary>
    Private Period As String = ""
    ''' <summary>
    ''' Instrument query without any time clause, reused by IncludeAlarmsStatus.
    ''' </summary>
    Private SQL As String = ""

    ''' <summary>
    ''' Selected instruments in list order; the first one owns the primary Y axis, every later one
    ''' gets its own Y2 axis.
    ''' </summary>
    Private ii As New List(Of clsNodeInfo)
    ''' <summary>
    ''' Keyed by the same clsNodeInfo instances as ii, each list holding that instrument's points
    ''' with X as an OLE Automation date.
    ''' </summary>
    Private Lists As New Dictionary(Of clsNodeInfo, PointPairList)        'Which instruments, and which of their symbols, to include in graph
    ''' <summary>
    ''' True until the first instrument yields records; while true, ReadTheDatabase may move the
    ''' date pickers to the newest data when the chosen range is empty.
    ''' </summary>
    Private FirstPass As Boolean

    ''' <summary>
    ''' Shared across all instances of the form. Handlers check it so that the value changes made
    ''' during Load do not trigger redraws.
    ''' </summary>
    Public Shared Loaded As Boolean
    ''' <summary>
    ''' Set while a timer-driven redraw runs; FormClosing cancels any close request meanwhile,
    ''' because DoEvents in the drawing code can deliver one mid-draw.
    ''' </summary>
    Private InhibitUserShutdown As Boolean

    Private Sub EnableControls()
        'Enable or disable the controls and menuitems
        Dim b As Boolean
        Dim s As String

        ' Handlers can call this before Load has finished setting up the controls.
        If Not Loaded Then Exit Sub

        b = lstBox.SelectedItems.Count > 0
        ' Toggle all is offered only when gDralaliaMode is set and data is live, the only time the
        ' list shows checkboxes.
        mnuToggleAll.Visible = gDralaliaMode AndAlso (TransMissionOngoing Or SimulationOnGoing)
        mnuSaveAs.Enabled = b
        mnuExport.Enabled = b

        ' Checkboxes mark instruments to register, which applies only while data flows.
        lstBox.CheckBoxes = TransMissionOngoing OrElse SimulationOnGoing

        s = ""
        If TransMissionOngoing Then
            s = gTR("Select instruments to register with its checkbox.")
        Else
            s = gTR("To register instruments Logger must be on")
        End If
        s &= vbNewLine & gTR("Click on an instrument to view the registered data.")
        Tip.SetToolTip(lstBox, s)

        ' Each option combo is shown only while its checkbox is ticked.
        ComboBoxMaxValues.Visible = CheckBoxFilter.Checked
        ComboBoxInt.Visible = CheckBoxInt.Checked
        ComboBoxTrim.Visible = CheckBoxTrim.Checked
        ' Auto refresh is offered only for stored data; live data is redrawn by tmrGraph, so Auto
        ' is also cleared then.
        CheckBoxAuto.Visible = Not (TransMissionOngoing Or SimulationOnGoing)
        If (TransMissionOngoing Or SimulationOnGoing) Then CheckBoxAuto.Checked = False
    End Sub

    Private Sub frmInstruments_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Blocks closing while a timer-started redraw is in progress.
        e.Cancel = InhibitUserShutdown
    End Sub

    Private Sub frmInstruments_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Allows ReadTheDatabase to jump once to the newest data if the default range holds none.
        FirstPass = True

        'Misc details
        zg1.IsShowPointValues = mnuShowTooltip.Checked
        ' Axis.Default is ZedGraph's shared default, so this size applies to axes created later,
        ' including the Y2 axes added per instrument.
        Axis.Default.TitleFontSize = 10
        zg1.GraphPane.Title.FontSpec.Size = 12
        zg1.GraphPane.Title.FontSpec.IsBold = False

        zg1.GraphPane.Legend.FontSpec.Size = 10

        zg1.GraphPane.XAxis.Title.FontSpec.Size = 10
        zg1.GraphPane.XAxis.Title.FontSpec.IsBold = False
        zg1.GraphPane.XAxis.Scale.FontSpec.Size = 10
        zg1.GraphPane.XAxis.Scale.FontSpec.IsBold = False

        ' X values are OLE Automation dates, matching the ToOADate conversions used when points
        ' are added.
        zg1.GraphPane.XAxis.Type = AxisType.Date
        zg1.GraphPane.XAxis.Scale.MajorUnit = DateUnit.Day
        zg1.GraphPane.XAxis.Title.IsVisible = False

        'Always have a Title
        zg1.GraphPane.Title.IsVisible = True

        ' Grid visibility follows the four grid checkboxes as designed.
        UpdateAxisGrids()

        ' Loaded is still false here, so the SelectedIndex changes made while filling the combos
        ' are ignored by their handlers. This includes the period combo, whose handler would
        ' otherwise redraw.
        LoadInstruments()
        LoadPeriods()


        'And set dateTimePicker values
        Dim d As Date = Now
        d = d.AddSeconds(0 - d.Second)
        d = d.AddMinutes(0 - d.Minute)

        ' Default range is one hour either side of now. These assignments raise ValueChanged,
        ' which SettingsChanged ignores until Loaded is set.
        pickFrom.Value = Now.AddHours(-1)
        pickTo.Value = Now.AddHours(1)

        ' The redraw and list timers run only while logging or simulation is on at load time.
        tmrRefresh.Enabled = TransMissionOngoing Or SimulationOnGoing
        tmrGraph.Enabled = TransMissionOngoing Or SimulationOnGoing

        ' The controls must be collected before Translator, which works on the collected list.
        AddTranslatedControlsCollection()
        Translator()

        SetPosition(Me)

        EnableControls()

        Tip.ToolTipTitle = gTR("Informaton")

        ' From here on, change handlers react.
        Loaded = True

        'Code to clean up zeros in database for instrument values
        'We do not want those zero values in the database!
        'To activate a file named RemoveInstrumentZeros.txt must be created in the application folder
        'Also note that the Loaded flag must be true before executing this code!
        If gDB Is Nothing Then OpenDatabase(CurrentPath, "")
        ' Maintenance step that runs only when the marker file exists in the application folder.
        ' After the user confirms, every Value stored as 0 in Instruments is set to Null.
        Dim Fn As String = gAppPath & "\RemoveInstrumentZeros.txt"
        If fso.FileExists(Fn) Then
            Dim rs As dao.Recordset = gDB.OpenRecordset("Instruments", dao.RecordsetTypeEnum.dbOpenDynaset)
            If rs.RecordCount > 0 Then
                ' A DAO dynaset reports its full RecordCount only after moving to the last record,
                ' so the count in the message is complete.
                rs.MoveLast()
                Dim s As String = "Will now remove zeros from the instruments table"
                s &= vbNewLine & "Do not forget to remove the file '" & Fn & "' when done!"
                s &= vbNewLine & vbNewLine & "Total records to inspect: " & CStr(rs.RecordCount)

                If MsgBox(s, vbOKCancel + MsgBoxStyle.Information) = MsgBoxResult.Ok Then
                    Me.Cursor = Cursors.WaitCursor
                    rs.MoveFirst()
                    While Not rs.EOF
                        ' Null values give an empty string and are left alone; only values whose
                        ' text is exactly 0 are changed.
                        If rs.Fields("Value").Value.ToString = "0" Then
                            rs.Edit()
                            rs.Fields("Value").Value = DBNull.Value
                            rs.Update(, False)

                        End If
                        rs.MoveNext()
                    End While
                    Me.Cursor = Cursors.Default

                End If
            End If
        End If

        ' Called again because the call made before Loaded was set returned at once.
        EnableControls()
    End Sub
    Private Sub AddTranslatedControlsCollection()
        'Translate texts and tooltips
        Translates = New List(Of Object)
        Translates.Add(mnuFile)
        Translates.Add(mnuSaveAs)
        Translates.Add(mnuExport)
        Translates.Add(mnuView)
        Translates.Add(mnuUndoZoom)
        Translates.Add(mnuRefresh)
        Translates.Add(mnuShowTooltip)
        Translates.Add(CheckBoxMajorX)
        Translates.Add(CheckBoxMinorX)
        Translates.Add(CheckBoxMajorY)
        Translates.Add(CheckBoxMinorY)
        Translates.Add(ButtonRefresh)
        Translates.Add(ButtonNoZoom)
        Translates.Add(CheckBoxFilter)
        Translates.Add(Label1)
        Translates.Add(Label2)
        Translates.Add(Label3)
        Translates.Add(Label8)
        Translates.Add(CheckBoxApplyScale)
        Translates.Add(CheckBoxFilter)
        Translates.Add(CheckBoxSetPoint)
        Translates.Add(CheckBoxAlarms)
        ' ClearAllData rebuilds this checkbox's text from gTR of its Tag, dropping the appended
        ' mean, so the Tag must be set before the first graph.
        Translates.Add(CheckBoxMean) 'A little oddity; The text will be modified with the mean if applied

        Tip.SetToolTip(ComboBoxInt, gTR("Integration time in minutes"))
        Tip.SetToolTip(CheckBoxInt, gTR("Smoothen by integration"))
        Tip.SetToolTip(CheckBoxFilter, gTR("Shows fewer values"))
        Tip.SetToolTip(CheckBoxTrim, gTR("Removes values deviating by more than x standard deviations"))
        Tip.SetToolTip(ComboBoxTrim, gTR("Removes values deviating by more than x standard deviations"))
        Tip.SetToolTip(CheckBoxSetPoint, gTR("Include set point with instrument values"))
        Tip.SetToolTip(CheckBoxAlarms, gTR("Shows present alarms (if any) as a red box"))
        Tip.SetToolTip(CheckBoxMean, gTR("Show the arithmetic mean of the values with a thick green line"))

        PopulateTagsWithObjectText(Translates)
    End Sub
    ''' <summary>
    ''' Applies texts to the collected controls and sets the window caption.
    ''' </summary>
    Public Sub Translator()
        TagTranslator(Translates)
        Text = gTR("Register Instruments")
    End Sub
    Private Sub LoadInstruments()
        'Populates the instruments/symbols listview with valid instruments only (that is, with completed values for DralaliaBusAddress and DralaliaBusID)
        'Logic_Wires handled separately
        'Lots of ZedGraph related combo populating as well
        Dim item As ListViewItem
        Dim treeNode, ByObjectTreeNode As TreeNode
        Dim NI As clsNodeInfo

        ' DoubleBuffered is protected on ListView, so it is set through reflection to reduce
        ' flicker when the refresh timer rewrites item texts and colours.
        lstBox.GetType().GetProperty("DoubleBuffered", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(lstBox, True, Nothing)

        With lstBox
            ' With no document loaded, the method returns before the list is cleared and before
            ' the three option combos below are filled.
            If gDoc Is Nothing Then Exit Sub

            'Start with all Instruments and their symbols
            .Columns.Clear()
            .Items.Clear()
            ' One column as wide as the form's client area.
            .Columns.Add(gTR("Instrument")).Width = Me.ClientRectangle.Width

            For Each ByObjectNode As Xml.XmlNode In gDoc.SelectNodes("descendant::Instrument")
                Dim ByObjectElement As Xml.XmlElement = CType(ByObjectNode, Xml.XmlElement)

                ' Each Instrument element's ID attribute is looked up in NodesByNodeID to reach
                ' its tree node, whose Tag holds the node info.
                ByObjectTreeNode = NodesByNodeID(CInt(ByObjectElement.GetAttribute("ID")))  'Get the INSTRUMENT node
                NI = ByObjectTreeNode.Tag
                ' Only instruments whose bus address and bus ID are both above zero are listed.
                ' The check mark restores InstrumentChecked as last stored by lstBox_ItemChecked.
                If NI.DralaliaBusAddress > 0 AndAlso NI.DralaliaBusId > 0 Then
                    'Yes we can include this instrument
                    item = .Items.Add(ByObjectTreeNode.Text)
                    item.Checked = NI.InstrumentChecked
                    item.Tag = ByObjectTreeNode
                End If
            Next

            'Now for Logic_Wires which is treated differently
            'First find LW ByObjectNode
            Dim LogicTreeNode As TreeNode = Nothing
            ' The first top-level node of type Logic_Wires is used. Its children are listed only
            ' when their tree node is checked, and they always show as checked.
            For Each treeNode In PublicDictionariesListsObjects.gPanel.Nodes
                If CType(treeNode.Tag, clsNodeInfo).Type = "Logic_Wires" Then
                    LogicTreeNode = treeNode
                    Exit For
                End If
            Next

            If LogicTreeNode IsNot Nothing Then
                For Each ByObjectTreeNode In LogicTreeNode.Nodes
                    NI = ByObjectTreeNode.Tag
                    If ByObjectTreeNode.Checked Then
                        If NI.DralaliaBusAddress > 0 AndAlso NI.DralaliaBusId > 0 Then
                            'Yes we can add this instrument
                            item = .Items.Add(ByObjectTreeNode.Text)
                            item.Checked = True
                            item.Tag = ByObjectTreeNode
                        End If
                    End If
                Next
            End If
        End With

        'MaxValues
        With ComboBoxMaxValues.Items
            ' Cap on plotted points per instrument when the filter is on; index 0 selects 100.
            .Clear()
            .Add(100)
            .Add(200)
            .Add(500)
            .Add(1000)
            .Add(2000)
            .Add(5000)
        End With
        ComboBoxMaxValues.SelectedIndex = 0

        'Integration
        With ComboBoxInt.Items
            .Clear()
            .Add(0)         'to avoid error if a zero has been saved
            .Add(1)         '1 minute
            .Add(2)
            .Add(5)
            .Add(10)        '10 minutes
            .Add(20)
            .Add(50)
            .Add(100)       '100 minutes
        End With
        ' Index 4 selects a 10 minute integration window.
        ComboBoxInt.SelectedIndex = 4

        'Trimming
        With ComboBoxTrim.Items
            .Clear()
            ' Trim factors of 1 to 5 standard deviations; index 4 selects 5.
            For n As Int16 = 1 To 5
                .Add(n) 'Trim STDV factor
            Next
        End With
        ComboBoxTrim.SelectedIndex = 4
    End Sub
    Private Sub LoadPeriods()
        With ComboBoxPeriods.Items
            .Clear()
            .Add(gTR("Last 30 minutes"))
            .Add(gTR("Last hour"))
            .Add(gTR("Last 8 hours"))
            .Add(gTR("Last 24 hours"))
            .Add(gTR("Last 7 days"))
            .Add(gTR("Last 30 days"))
        End With
        ' Index 1 selects Last hour; Loaded is false during Load, so this does not redraw.
        ComboBoxPeriods.SelectedIndex = 1
    End Sub

    Private Sub Form_Closed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        'Make sure to free some resources
        Loaded = False
        tmrGraph.Enabled = False
        tmrRefresh.Enabled = False
        SavePosition(Me)
    End Sub
    Private Sub Form_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Select Case e.KeyChar
            Case Chr(27) 'Esc
                Me.Close()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Times three passes over the same list: bare enumeration, copying to a new list, and copying
    ''' into a dictionary keyed by date, where a repeated date keeps its first value. Results go to
    ''' the debug output only.
    ''' </summary>
    Private Sub CompareDictionaryAndKeyValueList(LL As List(Of KeyValuePair(Of Date, Double)))
        'Times parsing the list, copying it to a new list and copying it to a dictionary
        Dim LL2 As New List(Of KeyValuePair(Of Date, Double))
        Dim D2 As New Dictionary(Of Date, Double)
        Dim sw As Stopwatch = Stopwatch.StartNew

        For Each Kp As KeyValuePair(Of Date, Double) In LL

        Next
        Debug.Print("Just parsing the list = " & CStr(sw.ElapsedMilliseconds))

        sw = Stopwatch.StartNew
        For Each Kp As KeyValuePair(Of Date, Double) In LL
            LL2.Add(New KeyValuePair(Of Date, Double)(Kp.Key, Kp.Value))
        Next
        Debug.Print("Making List = " & CStr(sw.ElapsedMilliseconds))

        sw = Stopwatch.StartNew
        For Each kp As KeyValuePair(Of Date, Double) In LL
            If Not D2.ContainsKey(kp.Key) Then D2.Add(kp.Key, kp.Value)
        Next
        Debug.Print("Making Dictionary = " & CStr(sw.ElapsedMilliseconds))

    End Sub
    ''' <summary>
    ''' Rebuilds ii from the selected list items, in list order, and gives each a fresh empty point
    ''' list in Lists.
    ''' </summary>
    Private Sub GroupSelectedInstruments_InitializeLists()
        Dim NI As clsNodeInfo
        Dim item As ListViewItem
        Dim tNode As TreeNode

        'Create a list of all selected instruments & references to Node Info and Empty PointPairlist
        ii = New List(Of clsNodeInfo)
        Lists = New Dictionary(Of clsNodeInfo, PointPairList)

        For Each item In lstBox.Items
            If item.Selected Then
                tNode = CType(item.Tag, TreeNode)
                NI = tNode.Tag
                ii.Add(NI)
            End If
        Next

        For Each NI In ii
            Lists.Add(NI, New PointPairList)
        Next

        ' With nothing selected, DefaultUnit keeps its previous value.
        If ii.Count > 0 Then DefaultUnit = ii(0).Unit

    End Sub
    ''' <summary>
    ''' Builds a date/value list from the recordset, skipping rows with a Null Value or Time. When
    ''' Include is above 1, it keeps only every Include-th valid row: 5000 valid rows with Include 5
    ''' keep rows 5, 10 and so on up to 5000, giving 1000 points. The caller must have moved to the
    ''' last record so RecordCount is complete.
    ''' </summary>
    Private Function KeyValuePairListFromRecordset(ByRef r As dao.Recordset) As List(Of KeyValuePair(Of DateTime, Double))
        Dim L As New List(Of KeyValuePair(Of Date, Double))
        Dim n As Integer

        Dim v As Double
        Dim d As Date
        Dim kColl As KeyValuePair(Of Date, Double)


        Dim errs, cc As Integer
        Dim pp As Integer

        Dim ProgressValue As Integer

        If Not r.EOF Then
            Dim sw As Stopwatch
            sw = New Stopwatch
            cc = 0
            sw.Start()
            ' Progress steps about every tenth of the records; with fewer than 10 records pp is 0
            ' and the bar is not moved here.
            pp = r.RecordCount \ 10
            r.MoveFirst()
            While Not r.EOF
                n += 1
                If pp > 0 Then
                    If n Mod pp = 0 Then
                        ProgressValue = Me.Progress.Value + 10 \ ii.Count
                        If ProgressValue > 100 Then ProgressValue = 100
                        Me.Progress.Value = ProgressValue
                    End If
                End If

                If IsDBNull(r.Fields("Value").Value) Then
                    errs += 1
                ElseIf IsDBNull(r.Fields("Time").Value) Then
                    errs += 1
                Else
                    ' cc counts only valid rows, so thinning is spread over usable data.
                    cc += 1
                    If Include <> 1 Then
                        If cc Mod Include <> 0 Then
                            ' Skipped rows still advance the recordset at NextRecord.
                            GoTo NextRecord
                        End If
                    End If

                    ' Value to be included
                    Try
                        v = CDbl(r.Fields("Value").Value)
                        d = CDate(r.Fields("Time").Value)
                        kColl = New KeyValuePair(Of DateTime, Double)(d, v)
                        L.Add(kColl)
                    Catch ex As Exception
                        ' A row that fails conversion is dropped; Stop breaks into the debugger
                        ' when gExec is False.
                        If Not gExec Then Stop
                    End Try
                End If
NextRecord:
                r.MoveNext()
            End While

            ' Left on the first record after reading.
            r.MoveFirst()
        End If

        Return L

    End Function
    ''' <summary>
    ''' Removes outliers in two passes around the mean of the whole list. Pass one keeps values
    ''' within 3 standard deviations. Pass two recomputes the deviation over the survivors, still
    ''' around the original mean, and keeps values within Dev of them. Example: 10, 10, 10, 10, 40
    ''' gives mean 16 and deviation 12; pass one keeps all (24 &lt; 36); with Dev 2, pass two drops
    ''' 40 (24 is not below 24), keeping 4 of 5.
    ''' </summary>
    Private Sub TrimValuesFromList(ByRef LL As List(Of KeyValuePair(Of DateTime, Double)), Dev As Integer)
        Dim VT As Double
        Dim kProvalue As KeyValuePair(Of Date, Double)
        Dim mean, stdv As Double
        Dim LNew As List(Of KeyValuePair(Of Date, Double))
        Dim errs As String
        Dim ms As Stopwatch
        Dim a As List(Of String)

        mean = CalculateMean(LL)
        kProvalue = Nothing
        stdv = 0
        VT = 0

        ms = Stopwatch.StartNew
        For Each kProvalue In LL
            stdv += ((kProvalue.Value - mean) ^ 2)
        Next

        stdv = (stdv / LL.Count) ^ 0.5

        LNew = New List(Of KeyValuePair(Of Date, Double))

        For Each kProvalue In LL
            VT = Math.Abs(kProvalue.Value - mean)
            If VT < (3 * stdv) Then
                LNew.Add(kProvalue)
            End If
        Next

        stdv = 0

        'Retrim the list, now with more precision
        For Each kProvalue In LNew
            stdv += ((kProvalue.Value - mean) ^ 2)
        Next

        stdv = (stdv / LNew.Count) ^ 0.5

        Dim LNew2 As New List(Of KeyValuePair(Of Date, Double))

        For Each kProvalue In LNew
            VT = Math.Abs(kProvalue.Value - mean)
            If VT < (Dev * stdv) Then
                LNew2.Add(kProvalue)
            End If
        Next

        errs = ""
        ' Checked against the original count, so both passes together must keep at least half.
        ' Example: 1000 values trimmed to 400 reports 60 percent removed and leaves LL with all
        ' 1000.
        If (LNew2.Count / LL.Count) < 0.5 Then
            'if more than 50% of the values have been removed during trimming
            If LNew2.Count = 0 Then
                errs = gTR("Trimming removed all values!") & vbNewLine
            Else
                errs = "" & CStr(Math.Round(100 * (LL.Count - LNew2.Count) / LL.Count)) & " " & gTR("percent of the values removed!") & vbNewLine
            End If
            errs &= gTR("Try a range with more values.")
            errs &= vbNewLine & gTR("Or increase the Trim factor.")
            MsgBox(errs, vbExclamation, gTR("Removing values deviating more than") & CStr(Dev) & " " & gTR("percent"))
        Else
            LL = LNew2  'Finally only take those values!
        End If

        a = New List(Of String)
        a.Add("Trimming of ")
        a.Add(CStr(LL.Count))
        a.Add(" values removed ")
        a.Add(CStr(LL.Count - LNew.Count))
        a.Add(" values in ")
        a.Add(CStr(ms.ElapsedMilliseconds))
        a.Add(" milliseconds")

        Debug.Print(Join(a.ToArray, ""))

    End Sub
    ''' <summary>
    ''' Plain average of the values; an empty list gives 0. Example: 2, 4 and 9 give 5.
    ''' </summary>
    Private Function CalculateMean(LL As List(Of KeyValuePair(Of DateTime, Double))) As Double
        'Returns arithmetic mean (used in mean and in trimming)
        Dim Sum, n As Double
        Dim ee As IEnumerator
        Dim kPro As KeyValuePair(Of Date, Double)

        Sum = 0
        n = 0
        ee = LL.GetEnumerator
        While ee.MoveNext
            kPro = CType(ee.Current, KeyValuePair(Of Date, Double))
            n += 1
            Sum += kPro.Value
        End While

        CalculateMean = If(n > 0, Sum / n, 0)

    End Function
    ''' <summary>
    ''' The same average over the Y values of a point list, used for the mean line.
    ''' </summary>
    Private Function CalculateMean(PP As PointPairList) As Double
        'Returns arithmetic mean (used in mean and in trimming)
        Dim Sum, n As Double
        Dim ee As List(Of PointPair).Enumerator

        Sum = 0
        n = 0
        ee = PP.GetEnumerator
        While ee.MoveNext
            Dim pnt As PointPair = CType(ee.Current, PointPair)
            n += 1
            Sum += pnt.Y
        End While

        CalculateMean = If(n > 0, Sum / n, 0)

    End Function
    ''' <summary>
    ''' Styles a right-hand axis to match SetYAxisDetails: inside ticks on one side only and 10
    ''' point unbold text. Scale and title take the colour of the curve, so each axis can be matched
    ''' to its trace.
    ''' </summary>
    Private Sub SetY2AxisDetails(y2 As Y2Axis, c As Color)
        'To make sure the detalis are correct...
        y2.Scale.Align = AlignP.Inside
        y2.IsVisible = True

        y2.MajorTic.IsOpposite = False
        y2.MinorTic.IsOpposite = False

        y2.Scale.FontSpec.FontColor = c
        y2.Title.FontSpec.FontColor = c

        y2.MajorTic.IsOutside = False
        y2.MinorTic.IsOutside = False
        y2.MajorTic.IsInside = True
        y2.MinorTic.IsInside = True


        y2.Title.FontSpec.Size = 10
        y2.Title.FontSpec.IsBold = False
        y2.Scale.FontSpec.IsBold = False
        y2.Scale.FontSpec.Size = 10

    End Sub
    ''' <summary>
    ''' Primary axis counterpart of SetY2AxisDetails.
    ''' </summary>
    Private Sub SetYAxisDetails(y As YAxis, c As Color)
        y.Scale.Align = AlignP.Inside
        y.IsVisible = True

        y.MajorTic.IsOpposite = False
        y.MinorTic.IsOpposite = False

        y.Scale.FontSpec.FontColor = c
        y.Title.FontSpec.FontColor = c

        y.MajorTic.IsOutside = False
        y.MinorTic.IsOutside = False
        y.MajorTic.IsInside = True
        y.MinorTic.IsInside = True

        y.Title.FontSpec.Size = 10
        y.Title.FontSpec.IsBold = False
        y.Scale.FontSpec.IsBold = False
        y.Scale.FontSpec.Size = 10
    End Sub
    ''' <summary>
    ''' With Apply, each non-empty box overrides one scale setting. Val reads a period as the
    ''' decimal sign, which MakeNumeric ensures, so '2.5' gives 2.5. Empty boxes leave that setting
    ''' as it was. Without Apply, all four settings return to automatic.
    ''' </summary>
    Private Sub ApplyScalesY(Yaxis As YAxis, Apply As Boolean)
        If Apply Then
            If TextBox1.Text.Length > 0 Then Yaxis.Scale.Min = CDbl(Val(TextBox1.Text))
            If TextBox2.Text.Length > 0 Then Yaxis.Scale.Max = CDbl(Val(TextBox2.Text))
            If TextBox3.Text.Length > 0 Then Yaxis.Scale.MajorStep = CDbl(Val(TextBox3.Text))
            If TextBox4.Text.Length > 0 Then Yaxis.Scale.MinorStep = CDbl(Val(TextBox4.Text))
        Else
            'Set defaults
            Yaxis.Scale.MaxAuto = True
            Yaxis.Scale.MinAuto = True
            Yaxis.Scale.MajorStepAuto = True
            Yaxis.Scale.MinorStepAuto = True
        End If
    End Sub
    ''' <summary>
    ''' Same as ApplyScalesY, for one Y2 axis.
    ''' </summary>
    Private Sub ApplyScalesY2(Y2axis As Y2Axis, Apply As Boolean)
        If Apply Then
            If TextBox1.Text.Length > 0 Then Y2axis.Scale.Min = CDbl(Val(TextBox1.Text))
            If TextBox2.Text.Length > 0 Then Y2axis.Scale.Max = CDbl(Val(TextBox2.Text))
            If TextBox3.Text.Length > 0 Then Y2axis.Scale.MajorStep = CDbl(Val(TextBox3.Text))
            If TextBox4.Text.Length > 0 Then Y2axis.Scale.MinorStep = CDbl(Val(TextBox4.Text))
        Else
            'Set defaults
            Y2axis.Scale.MaxAuto = True
            Y2axis.Scale.MinAuto = True
            Y2axis.Scale.MajorStepAuto = True
            Y2axis.Scale.MinorStepAuto = True
        End If
    End Sub
    ''' <summary>
    ''' Resets per-graph state before a new run: thinning factor, point count, mean label and its
    ''' tooltip, Refresh button colour, and every curve, graph object and Y2 axis on the pane. The
    ''' primary Y axis stays and is restyled later.
    ''' </summary>
    Private Sub ClearAllData(pane As ZedGraph.GraphPane)
        Include = 1
        Tot = 0
        CheckBoxMean.Text = gTR(CheckBoxMean.Tag.ToString)
        ButtonRefresh.BackColor = Color.FromKnownColor(KnownColor.Control)
        Tip.SetToolTip(CheckBoxMean, gTR("Show the arithmetic mean of the values with a thick green line"))
        pane.GraphObjList.Clear()
        pane.CurveList.Clear()
        pane.Y2AxisList.Clear()
        Period = ""
        SQL = ""
    End Sub
    ''' <summary>
    ''' Smooths LL with a moving average centred on each point, using the minutes chosen in
    ''' ComboBoxInt. With 10 minutes, output starts at the first point more than 5 minutes after the
    ''' first timestamp and stops at a point whose time plus 5 minutes passes the last timestamp.
    ''' Each output keeps its point's time and gets the average of its neighbours. Under 200 points
    ''' LL is left unchanged with a message.
    ''' </summary>
    Private Sub IntegrateValues(ByRef LL As List(Of KeyValuePair(Of DateTime, Double)))
        Dim c1, c2, c3 As Integer

        Dim errs As String
        Dim sw As Stopwatch
        Dim UseThisMinutes As Integer
        Dim CompareFromPoint, CompareToPoint As DateTime

        Dim counter, sum As Double

        errs = ""
        UseThisMinutes = CInt(Val(ComboBoxInt.Text))

        Dim LLSum As New List(Of KeyValuePair(Of Date, Double))

        If LL.Count < 200 Then
            errs = gTR("Too few values to integrate!")
            If CheckBoxFilter.Checked Then errs &= vbNewLine & gTR("Try removing the filter")
            MsgBox(errs, vbExclamation)
            Exit Sub
        End If

        sw = Stopwatch.StartNew

        Dim kpro As KeyValuePair(Of Date, Double) = LL(0)
        ' c3 ends at the first point whose half window fits after the start of the list.
        CompareFromPoint = kpro.Key.AddMinutes(UseThisMinutes / 2)
        For c3 = 0 To LL.Count - 1
            kpro = LL(c3)
            If kpro.Key > CompareFromPoint Then Exit For
            ' DoEvents lets a Stop click run. ButtonStop_Click hides the button, which is the
            ' signal checked here and in the loops below; LL is only replaced at the end, so
            ' stopping leaves it unchanged.
            Application.DoEvents()
            If Not ButtonStop.Visible Then Exit Sub
        Next

        For c2 = c3 To LL.Count - 1
            kpro = LL(c2)
            CompareToPoint = kpro.Key.AddMinutes(UseThisMinutes / 2)
            If CompareToPoint > LL(LL.Count - 1).Key Then Exit For
            counter = 0
            sum = 0
            kpro = LL(c2)

            CompareFromPoint = kpro.Key.AddMinutes(-UseThisMinutes / 2) 'Negative
            CompareToPoint = kpro.Key.AddMinutes(UseThisMinutes / 2)
            c1 = c2

            ' Backward walk: adds the centre point and earlier points until one is at or before
            ' the centre minus half the window.
            While True
                sum += LL(c1).Value
                counter += 1
                c1 -= 1
                If c1 < 0 Then Exit While
                If LL(c1).Key <= CompareFromPoint Then Exit While
                Application.DoEvents()
                If Not ButtonStop.Visible Then Exit Sub
            End While

            ' Forward walk: adds the next point, then further points until one is past the centre
            ' plus half the window.
            c1 = c2 + 1

            While c1 < LL.Count
                sum += LL(c1).Value
                counter += 1
                c1 += 1
                If c1 >= LL.Count Then Exit While
                If LL(c1).Key > CompareToPoint Then Exit While
                Application.DoEvents()
                If Not ButtonStop.Visible Then Exit Sub
            End While

            LLSum.Add(New KeyValuePair(Of Date, Double)(LL(c2).Key, sum / counter))

        Next

        Debug.Print("Integration of " & CStr(LL.Count) & " values = " & CStr(sw.ElapsedMilliseconds) & " millisecond")

        'Use the list with the integrated values
        LL = LLSum

    End Sub
    ''' <summary>
    ''' Lowest and highest Y of the list, starting from plus and minus 1e10; an empty list returns
    ''' those starting values.
    ''' </summary>
    Private Sub PopulateMinMaxValues(PP As PointPairList, ByRef min As Double, ByRef max As Double)
        'Returns the lowest and highest Y values of the list
        Dim v As Double

        v = 0
        min = +1.0E+10
        max = -min
        For Each pnt As PointPair In PP
            v = pnt.Y
            If min > v Then min = v
            If max < v Then max = v
        Next
    End Sub
    ''' <summary>
    ''' Adds a red box behind the grid for each alarm, spanning Time to ResTime on the X axis and
    ''' the full chart height (0 to 1 as a chart fraction), clipped to the chart. The query reuses
    ''' SQL with table and key column swapped, turning 'SELECT * FROM Instruments WHERE
    ''' InstrumentID=12' into 'SELECT * FROM Alarms WHERE ObjectID=12'. It therefore carries no time
    ''' clause.
    ''' </summary>
    Private Sub IncludeAlarmsStatus(pane As GraphPane)
        'Not really alarm status but alarm presence

        Dim box As BoxObj
        Dim SQL As String
        Dim r As dao.Recordset

        SQL = Me.SQL
        SQL = Replace(SQL, "Instruments", "Alarms")
        SQL = Replace(SQL, "InstrumentID", "ObjectID")

        r = gDB.OpenRecordset(SQL, dao.RecordsetTypeEnum.dbOpenDynaset)

        If r.RecordCount = 0 Then
            r.Close()
            Exit Sub
        End If

        While Not r.EOF
            Dim t1, t2, dd As Double

            t1 = CDate(r.Fields("Time").Value).ToOADate
            t2 = CDate(r.Fields("ResTime").Value).ToOADate
            ' When ResTime converts to 0, the box ends at the next alarm's ResTime less one
            ' minute. If that is also 0, or there is no next record, it ends now. The recordset is
            ' stepped back so the next alarm is still drawn.
            If t2 = 0 Then
                t2 = gNow.ToOADate
                r.MoveNext()
                If Not r.EOF Then
                    t2 = CDate(r.Fields("ResTime").Value).ToOADate
                    If t2 = 0 Then
                        t2 = gNow.ToOADate
                    Else
                        t2 = Date.FromOADate(t2).AddMinutes(-1).ToOADate
                    End If
                End If

                r.MovePrevious()
            End If
            dd = t2 - t1
            box = New BoxObj(t1, 0, dd, 1, Color.Black, Color.Red)
            box.Location.CoordinateFrame = CoordType.XScaleYChartFraction
            box.IsClippedToChartRect = True
            box.ZOrder = ZOrder.F_BehindGrid
            pane.GraphObjList.Add(box)
            r.MoveNext()
        End While
        r.Close()
    End Sub
    ''' <summary>
    ''' Debug helper that prints colours from the rotator until one repeats, then prints how many
    ''' were drawn.
    ''' </summary>
    Private Sub TestRotator(rotator As ColorSymbolRotator)
        Dim c As Color
        Dim n As Integer
        Dim sl As New List(Of String)

        'Debug, test the rotator
        Do
            c = rotator.NextColor
            Debug.Print(c.Name)
            n += 1
            If sl.Contains(c.Name) Then
                Debug.Print(n.ToString & " colors found in rotator")
                Exit Do
            Else
                sl.Add(c.Name)
            End If


        Loop
    End Sub
    ''' <summary>
    ''' Adds a thick dash-dot horizontal line at the mean Y of the instrument's points, spanning the
    ''' picked date range, in its curve's colour and on the same axis. Returns 'name mean unit | '
    ''' for the mean label, or an empty string for an empty list. Rounding uses one more decimal
    ''' than the instrument: Decimals 1 and mean 21.2567 give 21.26.
    ''' </summary>
    Private Function IncludeMeanLines(PPL As PointPairList, ni As clsNodeInfo, zc As LineItem, Yx As Integer) As String
        Dim PPazz As PointPairList
        Dim mean As Double
        Dim s As String
        Dim pp As GraphPane = Me.zg1.GraphPane

        '
        ' Creates a thick dash-dot line with the mean value for the point list values

        PPazz = New PointPairList
        s = ""
        Dim ok As Boolean
        Dim min_et_max As String = ""

        ok = PPL.Count > 0
        If ok Then

            Dim txt As String
            Dim lc As LineItem
            mean = CalculateMean(PPL)        'Mean value
            txt = gTR("Mean") & " " & ni.Text & " = " & CStr(Math.Round(mean, ni.Decimals + 1)) & " " & ni.Unit
            PPazz.Add(pickFrom.Value.ToOADate, mean, txt)
            PPazz.Add(pickTo.Value.ToOADate, mean, txt)
            lc = pp.AddCurve(gTR("Mean") & " " & ni.Text, PPazz, zc.Color, SymbolType.VDash)
            lc.Line.Style = Drawing2D.DashStyle.DashDot
            lc.Symbol.IsVisible = False 'Do not show individual symbols
            lc.Line.Width = 4
            ' The first instrument is plotted on the primary Y axis, every other on Y2 axis number
            ' Yx.
            lc.IsY2Axis = Not (ni Is ii(0))
            lc.YAxisIndex = Yx

            min_et_max = ""
            min_et_max &= ni.Text & " " & CStr(Math.Round(mean, ni.Decimals + 1)) & " " & ni.Unit & " | "
            s = min_et_max

        End If

        IncludeMeanLines = s
    End Function
    ''' <summary>
    ''' Adds the instrument's set points as a thick forward step line in its trace colour, counting
    ''' them in Tot.
    ''' </summary>
    Private Sub IncludeSetpoints(ni As clsNodeInfo, Period As String, c As Color, Yx As Integer)
        Dim q, s As String
        Dim t As Date
        Dim d As Double
        Dim lc As LineItem

        Dim pp As GraphPane
        Dim PPazz As PointPairList
        Dim r As dao.Recordset

        PPazz = New PointPairList
        pp = Me.zg1.GraphPane

        'Include any setpoints..
        'Will take the liberty of plotting setpoints on a stepline regardless of the Digital property
        q = "SELECT * FROM Instruments WHERE InstrumentID=" & CStr(ni.ID) & " AND Instruments.SetPoint Is Not Null " & Period & " ORDER BY Time;"

        Do
            Try
                ' If the query with the SetPoint condition fails, it is retried once without it.
                ' If that fails too, the text no longer contains SetPoint and the error is
                ' rethrown, so the loop ends after at most two tries.
                r = gDB.OpenRecordset(q, dao.RecordsetTypeEnum.dbOpenDynaset)
                Exit Do
            Catch ex As Exception
                If Not q.Contains("SetPoint") Then Throw
                q = "SELECT * FROM Instruments WHERE InstrumentID=" & CStr(ni.ID) & " " & Period & " ORDER BY Time;"
            End Try
        Loop

        Tip.SetToolTip(LabelValues, "")
        If r.RecordCount > 0 Then
            While Not r.EOF
                ' Rows without a set point are skipped; the fallback query returns them.
                If Not IsDBNull(r.Fields("SetPoint").Value) Then
                    t = CDate(r.Fields("Time").Value)
                    d = CDbl(r.Fields("SetPoint").Value)

                    ' Tooltip for each point: label, time as yyyy MMM dd HH:mm:ss, value and unit.
                    s = gTR("Set Point") & " " & ni.Text & " | " & t.ToString("yyyy MMM dd HH:mm:ss") & "   " & CStr(d) & " " & ni.Unit

                    PPazz.Add(t.ToOADate, d, s)
                    Tot += 1
                Else
                    If Not gExec Then Stop
                End If
                r.MoveNext()
            End While

            lc = pp.AddCurve(gTR("Set Point") & " " & ni.Text, PPazz, c, SymbolType.VDash)
            ' Forward step holds each set point until the next change.
            lc.Line.StepType = StepType.ForwardStep
            lc.Line.Style = DashStyle.Solid
            lc.Symbol.IsVisible = True
            lc.Line.Width = 4
            lc.IsY2Axis = Not (ni Is ii(0))
            lc.YAxisIndex = Yx

            Tip.SetToolTip(LabelValues, gTR("(Including set points)"))

        End If
        r.Close()
    End Sub

    Private Sub CreateCurves_Scales_Symbols_Colors()
        'Second pass; create scales, curves and populate them

        'Now get to populate the scales and use different colors and symbols for each
        '(but not including symbols for set points and alarm status)

        Dim pp As GraphPane

        Dim SS, s, q As String
        Dim c As Color
        Dim rotator As ColorSymbolRotator
        Dim lc As LineItem
        Dim symb As SymbolType

        pp = Me.zg1.GraphPane
        s = "" 'To collect mean values in a readble text
        ' The rotator supplies a new colour per instrument and, with symbols on, a new symbol; the
        ' double call below skips its first colour.
        rotator = New ColorSymbolRotator()

        CType(pp.YAxis.Title, Label).Text = DefaultUnit
        c = rotator.NextColor
        c = rotator.NextColor   'First color for first trace

        For Each ni As clsNodeInfo In ii
            SS = ni.Unit
            Dim y2 As Y2Axis
            Dim Yxi As Integer

            ' The first instrument takes the primary Y axis, titled with its unit before its name
            ' unless the name already starts with the unit; unit 'bar' and name 'Tank' give 'bar
            ' Tank'.
            If ni Is ii(0) Then
                q = ni.Text
                If Not q.StartsWith(SS) Then q = SS & " " & q
                CType(pp.YAxis.Title, Label).Text = q
                Yxi = 0
                y2 = Nothing
                SetYAxisDetails(pp.YAxis, c)
                ' Typed scale values apply only when this axis title equals the title chosen in
                ' ComboScales.
                ApplyScalesY(pp.YAxis, q = SelectedUnit)

            Else
                q = ni.Text
                If Not q.StartsWith(SS) Then q = SS & " " & q
                ' AddY2Axis returns the new axis's index in Y2AxisList, which the curve uses as
                ' YAxisIndex.
                Yxi = pp.AddY2Axis(q)
                y2 = pp.Y2AxisList(Yxi)
                SetY2AxisDetails(y2, c)
                ApplyScalesY2(y2, q = SelectedUnit)
            End If

            Application.DoEvents()

            ' A Stop press during DoEvents ends drawing here; CreateGraph's Finally block still
            ' resets the form.
            If Not ButtonStop.Visible Then Exit Sub

            'First create the curves, and create the axis with the same color as the first trace

            symb = SymbolType.None
            If mnuSymbols.Checked Then
                symb = rotator.NextSymbol
            End If

            lc = pp.AddCurve(ni.Text, Lists(ni), c, symb)
            ' Digital instruments hold each value until the next one.
            If ni.Digital Then lc.Line.StepType = StepType.ForwardStep
            lc.YAxisIndex = Yxi

            If Not (ni Is ii(0)) Then lc.IsY2Axis = True

            Tot += Lists(ni).Count

            ' Period is passed with decimal commas replaced, as in the main query.
            If CheckBoxSetPoint.Checked Then IncludeSetpoints(ni, Replace(Period, ",", "."), c, Yxi)

            If CheckBoxMean.Checked Then
                s &= IncludeMeanLines(Lists(ni), ni, lc, Yxi)
            End If

            c = rotator.NextColor   'nextcolor for new trace

        Next    'populate

        'Add mean values
        If s.Length > 0 Then
            ' With one instrument the checkbox text gets ' = Tank 21.26 bar' after the trailing '
            ' | ' is cut. With several it gets ' = Multiple', and the tooltip lists one instrument
            ' per line.
            If InStr(s, " | ") > 0 Then
                s = Strings.Left(s, s.Length - 3)       'Remove the trailing " | "
                If InStr(s, " | ") > 0 Then
                    Tip.SetToolTip(CheckBoxMean, Replace(s, " | ", vbNewLine))
                    s = gTR("Multiple")
                End If
            End If
            CheckBoxMean.Text &= " = " & s

        End If
        ' The title shows only the start date of the range.
        pp.Title.Text = pickFrom.Value.Date.ToString("yyyy MMM dd")

        'Popuate the scales dropdown combo
        PopulateScalesDropdownList()

        'Show the result...
        Try
            ' AxisChange recalculates axis ranges from the new curves; its errors are shown only
            ' when gExec is False.
            zg1.AxisChange()
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)

        End Try
        zg1.Refresh()
        Me.LabelValues.Text = CStr(Tot) & " " & gTR("Values")

    End Sub
    ''' <summary>
    ''' Opens the instrument's rows between the two pickers, ordered by time, and stores Period and
    ''' SQL for later queries. Dates are written as OLE Automation numbers with commas swapped for
    ''' periods, so a locale giving '45000,5' still yields '45000.5'. On the first pass only, an
    ''' empty range makes it reopen all rows, move the pickers to the hour holding the newest record
    ''' and try again.
    ''' </summary>
    Private Function ReadTheDatabase(ni As clsNodeInfo) As dao.Recordset
        'Opens the recordset with the values of the instrument
        Dim r As dao.Recordset
        Dim sqlPeriod As String
        Dim Start As Date

        Do
            Period = " AND Time > " & pickFrom.Value.ToOADate & " AND Time < " & pickTo.Value.ToOADate
            SQL = "SELECT * FROM Instruments WHERE InstrumentID=" & CStr(ni.ID)
            sqlPeriod = SQL & Replace(Period, ",", ".") & " ORDER BY Time;"
            r = gDB.OpenRecordset(sqlPeriod, dao.RecordsetTypeEnum.dbOpenDynaset)

            If r.RecordCount <> 0 Then Exit Do

            If Not FirstPass Then Exit Do
            r.Close()
            r = gDB.OpenRecordset(SQL, dao.RecordsetTypeEnum.dbOpenDynaset)
            If r.RecordCount <= 0 Then Exit Do
            r.MoveLast()
            Start = CDate(r.Fields("Time").Value)
            ' Example: newest record 14:37:22 sets the range to 13:00:00 to 14:00:00. Changing the
            ' pickers raises SettingsChanged, which turns Refresh red.
            pickTo.Value = Start.AddSeconds(0 - Start.Second).AddMinutes(0 - Start.Minute)
            pickFrom.Value = pickTo.Value.AddHours(-1)

            ' Cleared so the second round returns whatever the picked range holds, which ends the
            ' loop.
            FirstPass = False
            r.Close()

        Loop

        Return r
    End Function

    ''' <summary>
    ''' First pass of a graph. For each selected instrument it reads its rows, thins, trims and
    ''' integrates them as the checkboxes ask, and appends the points with tooltip text to Lists.
    ''' Returns True when at least one instrument had rows in range; Stop ends the loop early.
    ''' </summary>
    Private Function LoopThrough_EachInstrument() As Boolean

        '___________________________________________________________________________________________
        'First pass: Create lists and test values

        Dim v2 As String
        Dim LL As List(Of KeyValuePair(Of Date, Double))
        Dim s As String = ""
        Dim r As dao.Recordset
        Dim n, MaxValues As Integer
        '____________________________________________________________________________________


        LoopThrough_EachInstrument = False
        LL = Nothing
        Dim pp As GraphPane = Me.zg1.GraphPane
        MaxValues = CInt(Val(ComboBoxMaxValues.Text))


        For Each ni As clsNodeInfo In ii
            r = ReadTheDatabase(ni)
            If r.RecordCount <= 0 Then
                r.Close()
                GoTo NextInstrument
            End If

            LoopThrough_EachInstrument = True
            ' Once data has been found, later reads no longer move the date pickers.
            FirstPass = False

            'Allow the user to press the stop button
            Application.DoEvents()
            If Not ButtonStop.Visible Then
                r.Close()
                Exit For
            End If

            'See if (and if so by how much), we should skip every so record
            r.MoveLast()
            n = r.RecordCount
            If n > MaxValues Then Include = n \ MaxValues Else Include = 1
            If Not CheckBoxFilter.Checked Then Include = 1

            LL = KeyValuePairListFromRecordset(r)
            r.Close()
            ' Trimming runs before integration, so the averages see only kept values.
            If CheckBoxTrim.Checked Then TrimValuesFromList(LL, CInt(Val(ComboBoxTrim.Text)))

            If CheckBoxInt.Checked Then IntegrateValues(LL)

            If CheckBoxInt.Checked Then v2 = gTR("Integrated") & " " Else v2 = ""
            v2 &= ni.Text & " | "

            For Each kvP As KeyValuePair(Of Date, Double) In LL
                ' Each point carries its tooltip text: an optional 'Integrated ', the name, time,
                ' value and unit.
                s = v2 & kvP.Key.ToString("yyyy MMM dd HH:mm:ss") & " | " & kvP.Value & " " & ni.Unit
                Lists(ni).Add(kvP.Key.ToOADate, kvP.Value, s)
            Next

            ' Alarm boxes are added inside the loop, once for each instrument that has data.
            If CheckBoxAlarms.Checked Then IncludeAlarmsStatus(pp)

NextInstrument:
        Next    'Loop through instruments

        'The above loop fills one list of PointPair per instrument
        'The x,y values can then be obtained from Lists(ni)

    End Function

    ''' <summary>
    ''' Rebuilds ComboScales with one entry per axis title, primary Y axes first and then Y2 axes,
    ''' and fills SL in the same order so the combo index selects the matching Scale. The old
    ''' selection is kept while still in range, else 0; setting SelectedIndex fills the four scale
    ''' boxes through ComboBox1_SelectedIndexChanged.
    ''' </summary>
    Private Sub PopulateScalesDropdownList()
        Dim p As GraphPane

        p = Me.zg1.GraphPane
        With ComboScales
            Dim i As Integer = .SelectedIndex
            .Items.Clear()

            SL = New List(Of Scale)
            For Each y As YAxis In p.YAxisList
                SL.Add(y.Scale)
                .Items.Add(CType(y.Title, Label).Text)
            Next

            For Each y2 As Y2Axis In p.Y2AxisList
                SL.Add(y2.Scale)
                .Items.Add(CType(y2.Title, Label).Text)
            Next

            If i > -1 AndAlso i < .Items.Count Then
            Else
                i = 0
            End If

            .SelectedIndex = i

        End With

    End Sub
    ''' <summary>
    ''' One-shot timer, armed at the end of CreateGraph, that hides the progress bar after it has
    ''' shown 100.
    ''' </summary>
    Private Sub TimerHideProgress_Tick(sender As Object, e As EventArgs) Handles TimerHideProgress.Tick
        TimerHideProgress.Enabled = False
        Progress.Visible = False
    End Sub
    ''' <summary>
    ''' Live redraw, skipped while a draw is running or nothing is selected.
    ''' </summary>
    Private Sub RefreshGraphTick(sender As Object, e As EventArgs) Handles tmrGraph.Tick
        If DoNotInterrupt Then Exit Sub
        If (TransMissionOngoing Or SimulationOnGoing) Then
            If Not Me.zg1.GraphPane Is Nothing Then
                If lstBox.SelectedItems.Count > 0 Then
                    'Effectively refreshes the ZedGraphcontrol
                    InhibitUserShutdown = True
                    CreateGraph()
                    InhibitUserShutdown = False
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' While data is live, copies each item's text and colour from its tree node so the list
    ''' mirrors the tree, then updates control states.
    ''' </summary>
    Private Sub RefreshListTick(sender As Object, e As EventArgs) Handles tmrRefresh.Tick
        Dim tNode As TreeNode
        Dim item As ListViewItem

        If TransMissionOngoing Or SimulationOnGoing Then
            For Each item In lstBox.Items
                tNode = CType(item.Tag, TreeNode)

                item.Text = tNode.Text
                item.ForeColor = tNode.ForeColor

            Next
        End If
        EnableControls()
    End Sub
    ''' <summary>
    ''' Runs the full redraw: resets lists and pane, loads data, and builds curves, or titles the
    ''' chart 'No Data' when no instrument had rows in range. DoNotInterrupt blocks re-entry through
    ''' DoEvents or timers. Whatever happens, the Finally block restores the cursor, hides Stop,
    ''' sets progress to 100 and starts the hide timer.
    ''' </summary>
    Public Sub CreateGraph()
        Dim sw As Stopwatch = Stopwatch.StartNew
        'Start on a clean table
        Dim pp As ZedGraph.GraphPane = Me.zg1.GraphPane
        If DoNotInterrupt Then Exit Sub
        DoNotInterrupt = True
        Try

        Me.Cursor = Cursors.WaitCursor
        ' The visible Stop button is the continue flag polled during loading; ButtonStop_Click
        ' hides it.
        ButtonStop.Visible = True
        Progress.Visible = True
        Progress.Value = 0

        ' Captured once so every axis in this run is compared with the same title.
        If CheckBoxApplyScale.Checked Then
            SelectedUnit = ComboScales.Text
        Else
            SelectedUnit = ""
        End If

        'Create Lists and populate the pointpairlist
        GroupSelectedInstruments_InitializeLists()

        'Purge everything but default info
        ClearAllData(pp)
        'Collect data into pointpairlist
        If LoopThrough_EachInstrument() Then

            CreateCurves_Scales_Symbols_Colors()
            'Every processor intensive issue is now completed.
        Else
            pp.Title.Text = gTR("No Data")

        End If

        Finally
        Progress.Value = 100
        TimerHideProgress.Enabled = True

        ButtonStop.Visible = False
        Me.Cursor = Cursors.Default
        DoNotInterrupt = False
        End Try

    End Sub
    ''' <summary>
    ''' Shows or hides symbols on all existing curves at once.
    ''' </summary>
    Private Sub mnuSymbols_Click(sender As Object, e As EventArgs) Handles mnuSymbols.Click
        Dim L As LineItem

        For Each L In Me.zg1.GraphPane.CurveList
            L.Symbol.IsVisible = mnuSymbols.Checked
        Next
        Me.zg1.Invalidate()

    End Sub
    ''' <summary>
    ''' Hiding the button is the stop signal; the loading loops stop at their next check.
    ''' </summary>
    Private Sub ButtonStop_Click(sender As System.Object, e As System.EventArgs) Handles ButtonStop.Click
        ButtonStop.Visible = False
    End Sub
    ''' <summary>
    ''' Copies the zoomed X range into the pickers, so the next refresh reloads data for exactly
    ''' that range; the picker changes and SetRefreshButton mark the graph as stale.
    ''' </summary>
    Private Sub zg1_ZoomEvent(ByVal sender As ZedGraphControl, ByVal oldState As ZoomState, ByVal newState As ZoomState) Handles zg1.ZoomEvent
        pickFrom.Value = Date.FromOADate(Me.zg1.GraphPane.XAxis.Scale.Min)
        pickTo.Value = Date.FromOADate(Me.zg1.GraphPane.XAxis.Scale.Max)
        Me.SetRefreshButton()

    End Sub
    ''' <summary>
    ''' Shared by the button, the menu item and tmrAuto. The auto timer is disabled first, so each
    ''' auto refresh fires only once per settings change.
    ''' </summary>
    Private Sub ButtonRefresh_Click(sender As System.Object, e As System.EventArgs) Handles ButtonRefresh.Click, mnuRefresh.Click, tmrAuto.Tick
        Dim ms As String = ""

        tmrAuto.Enabled = False
        If lstBox.SelectedItems.Count = 0 Then
            ms = gTR("Select one or more instruments to be shown in the graph!")
            MsgBox(ms, vbInformation, Text)
        Else
            CreateGraph()
        End If
    End Sub
    ''' <summary>
    ''' Sets the pickers to the chosen span ending now, with the seconds set to zero, and redraws.
    ''' At 10:15:42 with Last 8 hours, the range is 02:15:00 to 10:15:00. The text is compared with
    ''' the same gTR strings used in LoadPeriods.
    ''' </summary>
    Private Sub ComboBoxPeriods_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxPeriods.SelectedIndexChanged

        Dim d As Date
        Dim s As String

        If Not Loaded Then Exit Sub

        d = Now
        d = d.AddSeconds(0 - d.Second)
        pickTo.Value = d

        s = ComboBoxPeriods.Text
        If s = gTR("Last 30 minutes") Then
            d = d.AddMinutes(-30)
        ElseIf s = gTR("Last hour") Then
            d = d.AddHours(-1)
        ElseIf s = gTR("Last 8 hours") Then
            d = d.AddHours(-8)
        ElseIf s = gTR("Last 24 hours") Then
            d = d.AddDays(-1)
        ElseIf s = gTR("Last 7 days") Then
            d = d.AddDays(-7)
        ElseIf s = gTR("Last 30 days") Then
            d = d.AddDays(-30)
        End If
        pickFrom.Value = d

        CreateGraph()
    End Sub
    ''' <summary>
    ''' Most option changes only mark the graph stale instead of redrawing, since a redraw reads the
    ''' database again.
    ''' </summary>
    Private Sub SettingsChanged(sender As Object, e As EventArgs) Handles pickFrom.ValueChanged, pickTo.ValueChanged, ComboBoxMaxValues.SelectedIndexChanged, ComboBoxInt.SelectedIndexChanged, CheckBoxApplyScale.CheckedChanged, CheckBoxTrim.CheckedChanged, mnuShowTooltip.Click, ComboBoxTrim.SelectedIndexChanged, CheckBoxAlarms.CheckedChanged, CheckBoxMean.CheckedChanged, CheckBoxSetPoint.CheckedChanged
        If Not Loaded Then Exit Sub
        EnableControls()
        SetRefreshButton()

    End Sub
    ''' <summary>
    ''' A single selection draws at once; selecting several only marks the graph stale so the user
    ''' can finish selecting.
    ''' </summary>
    Private Sub lstBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstBox.SelectedIndexChanged
        If lstBox.SelectedItems.Count = 1 Then
            CreateGraph()
        Else
            SetRefreshButton()
        End If
    End Sub
    ''' <summary>
    ''' Grid changes need no reload, only a repaint.
    ''' </summary>
    Private Sub AxisGrids(sender As Object, e As EventArgs) Handles CheckBoxMinorX.CheckedChanged, CheckBoxMinorY.CheckedChanged, CheckBoxMajorX.CheckedChanged, CheckBoxMajorY.CheckedChanged
        If Not Loaded Then Exit Sub
        UpdateAxisGrids()
    End Sub
    Private Sub UpdateAxisGrids()
        Me.zg1.GraphPane.XAxis.MajorGrid.IsVisible = Me.CheckBoxMajorX.Checked
        Me.zg1.GraphPane.YAxis.MajorGrid.IsVisible = Me.CheckBoxMajorY.Checked
        Me.zg1.GraphPane.XAxis.MinorGrid.IsVisible = Me.CheckBoxMinorX.Checked
        Me.zg1.GraphPane.YAxis.MinorGrid.IsVisible = Me.CheckBoxMinorY.Checked
        zg1.Refresh()
    End Sub
    Private Sub CheckBoxFilter_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxFilter.CheckedChanged, CheckBoxInt.CheckedChanged
        If Not Loaded Then Exit Sub
        EnableControls()
        SetRefreshButton()
    End Sub
    ''' <summary>
    ''' Stores the check state on the node info so LoadInstruments restores it the next time the
    ''' form loads.
    ''' </summary>
    Private Sub lstBox_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstBox.ItemChecked
        Dim LVI As ListViewItem
        Dim tNode As TreeNode
        Dim sInfo As clsNodeInfo

        LVI = e.Item
        If LVI.Tag Is Nothing Then Exit Sub
        tNode = CType(LVI.Tag, TreeNode)
        sInfo = CType(tNode.Tag, clsNodeInfo)
        sInfo.InstrumentChecked = LVI.Checked 'Remember if an instrument is to be included
    End Sub
    Private Sub cmdUndoZoom_Click(sender As System.Object, e As System.EventArgs) Handles ButtonNoZoom.Click, mnuUndoZoom.Click
        zg1.ZoomOutAll(zg1.GraphPane)
    End Sub
    ''' <summary>
    ''' If any item is checked, all are unchecked, otherwise all are checked; each change passes
    ''' through lstBox_ItemChecked.
    ''' </summary>
    Private Sub mnuToggleAll_Click(sender As Object, e As EventArgs) Handles mnuToggleAll.Click
        Dim v As Boolean
        Dim lvi As ListViewItem

        If Not gDralaliaMode Then Exit Sub
        v = True
        For Each lvi In lstBox.Items
            If lvi.Checked Then
                v = False
                Exit For
            End If
        Next

        For Each lvi In lstBox.Items
            lvi.Checked = v
        Next
    End Sub
    ''' <summary>
    ''' Fills the four scale boxes with the selected axis's current values, with commas swapped for
    ''' periods to suit Val. SL must be in the order set by PopulateScalesDropdownList.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboScales.SelectedIndexChanged
        If ComboScales.Items.Count = 0 Then Exit Sub
        Try
            Dim s As Scale
            s = SL(ComboScales.SelectedIndex)
            Me.TextBox1.Text = Replace(s.Min.ToString, ",", ".")
            Me.TextBox2.Text = Replace(s.Max.ToString, ",", ".")
            Me.TextBox3.Text = Replace(s.MajorStep.ToString, ",", ".")
            Me.TextBox4.Text = Replace(s.MinorStep.ToString, ",", ".")

        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Each box is normalised as typed, so '2,5' becomes '2.5', and the graph is marked stale.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged, TextBox3.TextChanged, TextBox2.TextChanged, TextBox1.TextChanged
        Dim tb As TextBox = CType(sender, TextBox)
        tb.Text = MakeNumeric(tb.Text)
        SetRefreshButton()

    End Sub
    Private Function MakeNumeric(s As String) As String
        Dim t As String

        ' Val and the scale boxes use a period as the decimal sign. For example, "1,5" becomes
        ' "1.5" and ".5" becomes "0.5". A lone "." or "-" is allowed so a number can be typed from
        ' its decimal point or sign, and any other non-numeric text clears the box.
        t = Replace(s, ",", ".")
        If t <> "." AndAlso t <> "-" Then
            If Not IsNumeric(t) Then t = ""
        End If
        If t Like ".#*" Then t = "0" & t
        Return t
    End Function
    Private Sub ComboPeriod_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        EnableControls()
        SetRefreshButton()
    End Sub
    ''' <summary>
    ''' Red means settings changed since the last draw; ClearAllData restores the normal colour. For
    ''' stored data with Auto checked, tmrAuto is started and redraws once through
    ''' ButtonRefresh_Click.
    ''' </summary>
    Private Sub SetRefreshButton()
        'Because redrawing the graph is resource consuming we dont do it too often
        'However we need a sggestion of action (mainly for older computers
        ButtonRefresh.BackColor = Color.Red
        If (TransMissionOngoing Or SimulationOnGoing) Then Exit Sub
        tmrAuto.Enabled = CheckBoxAuto.Checked

    End Sub
    ''' <summary>
    ''' Writes Graphs.txt, holding only a header line with the creation time, to a folder named
    ''' 'Instruments ' plus the project's base name beside the project. Any earlier file is
    ''' overwritten, and the file is then opened with its associated program. Nothing happens
    ''' without a selection or a project path.
    ''' </summary>
    Private Sub mnuExport_Click(sender As Object, e As EventArgs) Handles mnuExport.Click

        Dim ProjectPath As String = CurrentPath()
        Dim ProjectFolder, DefaultFileName As String
        Dim sb As System.Text.StringBuilder
        Dim f As TextStream

        If Not lstBox.SelectedItems.Count > 0 Then Exit Sub
        If ProjectPath.Length <= 0 Then Exit Sub    'Not a project (but a databas eonly open)

        ProjectFolder = fso.GetParentFolderName(ProjectPath) & "\Instruments " & fso.GetBaseName(ProjectPath)
        If Not fso.FolderExists(ProjectFolder) Then fso.CreateFolder(ProjectFolder)
        DefaultFileName = ProjectFolder & "\Graphs.txt"

        sb = New System.Text.StringBuilder
        sb.Append("Graphs" & vbTab & gTR("Created") & " " & gNow)

        Try
            f = fso.OpenTextFile(DefaultFileName, IOMode.ForWriting, True, Tristate.TristateFalse)
            f.Write(sb.ToString)
            f.Close()
            Process.Start(DefaultFileName)

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation)
            Exit Sub

        End Try

    End Sub
    ''' <summary>
    ''' Saves the rendered pane as an image in the given format. The dialog proposes Graph plus the
    ''' extension in the same 'Instruments' folder used by export, and the saved file is then
    ''' opened.
    ''' </summary>
    Private Sub SaveAs(Format As System.Drawing.Imaging.ImageFormat, Extension As String)
        'Export/Save graph to a file

        Dim ProjectPath As String = CurrentPath()
        Dim ProjectFolder, DefaultFileName As String

        If lstBox.SelectedItems.Count = 0 Then Exit Sub

        If ProjectPath.Length <= 0 Then Exit Sub

        ProjectFolder = fso.GetParentFolderName(ProjectPath) & "\Instruments " & fso.GetBaseName(ProjectPath)
        If Not fso.FolderExists(ProjectFolder) Then fso.CreateFolder(ProjectFolder)
        DefaultFileName = ProjectFolder & "\Graph" & Extension


        With SaveFileDialog1
            .FileName = DefaultFileName
            If .ShowDialog = DialogResult.OK Then
                Try
                    ' Save the graph using the specified format
                    Me.zg1.GraphPane.GetImage().Save(.FileName, Format)
                    Process.Start(.FileName)

                Catch ex As Exception
                    MsgBox(ex.Message, vbExclamation, mnuSaveAs.Text)

                End Try

            End If
        End With
    End Sub
    ''' <summary>
    ''' Each format menu item calls SaveAs with its image format and matching extension.
    ''' </summary>
    Private Sub JpgToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles JpgToolStripMenuItem.Click
        SaveAs(System.Drawing.Imaging.ImageFormat.Jpeg, ".jpg")
    End Sub
    Private Sub BmpToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BmpToolStripMenuItem.Click
        SaveAs(System.Drawing.Imaging.ImageFormat.Bmp, ".bmp")
    End Sub
    Private Sub GifToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GifToolStripMenuItem.Click
        SaveAs(System.Drawing.Imaging.ImageFormat.Gif, ".gif")
    End Sub
    Private Sub PngToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PngToolStripMenuItem.Click
        SaveAs(System.Drawing.Imaging.ImageFormat.Png, ".png")
    End Sub
    Private Sub TiffToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles TiffToolStripMenuItem.Click
        SaveAs(System.Drawing.Imaging.ImageFormat.Tiff, ".tiff")
    End Sub
    Private Sub WmfToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles WmfToolStripMenuItem.Click
        SaveAs(System.Drawing.Imaging.ImageFormat.Wmf, ".wmf")
    End Sub
    Private Sub EmfToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EmfToolStripMenuItem.Click
        SaveAs(System.Drawing.Imaging.ImageFormat.Emf, ".emf")
    End Sub
End Class
