' Shows every maintenance definition found in the logger's node tree in a grouped list with its
' limits, prewarn values and time or count remaining. It can also reset all of them or write the
' list to an HTML report. On load, the form restores its position, tags and translates its
' captions, collects the maintenances into mm, and fills lstBox through ReloadMaintenances. Each
' list row carries its TreeNode in Tag. Selection uses that node to sync the main form's tree, and
' double-click uses it to open the single-maintenance editor. The report is built from lstBox's
' current groups and rows rather than from the maintenance objects.
#Region "Imports"
Imports System
Imports System.Diagnostics
Imports System.Collections.Generic
Imports System.Management
Imports System.Text
Imports System.Windows.Forms

#End Region

Public Class frmMaintenances
    ''' <summary>
    ''' Stays False until Load has built the columns, so Resize events raised during construction do
    ''' not touch lstBox.
    ''' </summary>
    Dim Loaded As Boolean
    ''' <summary>
    ''' Rebuilt from the node tree on every reload; AllDoneButton_Click resets exactly the objects
    ''' held here.
    ''' </summary>
    Dim mm As New List(Of clsMaintenance)
    ''' <summary>
    ''' After LoadTranslationTags, holds only the controls whose captions are translated; each one's
    ''' Tag holds its original caption, which is the translation key.
    ''' </summary>
    Dim cc As New List(Of Control)
    ''' <summary>
    ''' Shared buffer for the HTML report; Printout replaces it before each report and StartHTML
    ''' appends to it.
    ''' </summary>
    Dim HTML As New Text.StringBuilder
    ''' <summary>
    ''' The last selected row; it is kept even after the selection is cleared, so a later
    ''' double-click reopens that row's maintenance.
    ''' </summary>
    Dim currentItem As ListViewItem = Nothing

    Private Sub frmMaintenances_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    Private Sub frmMaintenances_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The position is saved while the form still exists, before FormClosed disposes it.
        SavePosition(Me)
    End Sub

    Private Sub frmMaintenances_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The order matters: tags must be set before Translate reads them, and Loaded is set only
        ' after the columns exist so that ResizeForm can size them.
        SetPosition(Me)
        LoadTranslationTags()
        Translate()

        LoadControls()
        Loaded = True
        ResizeForm()
    End Sub

    Friend Sub Translate()
        ' The Tag, not the current Text, is the key, so calling Translate again after a language
        ' change still finds the original caption.
        For Each C As Control In cc
            C.Text = gTr(C.Tag.ToString)
            ' An empty translation leaves the caption blank; the control name is printed with a
            ' tab so missing keys stand out in the debug output.
            If C.Text.Length = 0 Then
                Debug.Print(vbTab & C.Name)
            Else
                Debug.Print(C.Text)
            End If
        Next
    End Sub
    Private Sub LoadTranslationTags()
        ' Only top-level controls and the direct children of SplitContainer1.Panel1 are collected;
        ' controls nested deeper are not translated.
        For Each C As Control In Me.Controls
            cc.Add(C)
        Next
        For Each C As Control In Me.SplitContainer1.Panel1.Controls
            cc.Add(C)
        Next
        Dim TranslatableControls As New List(Of Control)
        For Each Ctrl As Control In cc
            Dim S As String = Ctrl.GetType.ToString
            ' Keeps only the short type name, so "System.Windows.Forms.Button" becomes "Button".
            Dim I As Integer = InStrRev(S, ".")
            If I > 0 Then S = Mid(S, I + 1)
            ' This is a substring test against the list, so any short name appearing anywhere in
            ' it is skipped; "Button" gives 0 and is kept.
            If InStr("DateTimePicker SplitContainer StatusStrip MenuStrip ListView ComboBox", S) = 0 Then
                Ctrl.Tag = Ctrl.Text
                TranslatableControls.Add(Ctrl)
            End If
        Next
        cc = TranslatableControls
    End Sub

    Private Sub LoadControls()
        lstBox.GridLines = True
        mm = New List(Of clsMaintenance)
        For Each NodeInfo As clsNodeInfo In GetNodeInfosOfXmlName("Maintenance", Nothing, False, "")
            Dim Mtc As clsMaintenance = NodeInfo.Maintenance
            If Mtc IsNot Nothing Then
                mm.Add(Mtc)
            End If

        Next
        ' The buttons are enabled from this first pass; ReloadMaintenances below collects the list
        ' again but does not change them.
        AllDoneButton.Enabled = mm.Count > 0
        PrintButton.Enabled = mm.Count > 0

        lstBox.Columns.Clear()
        ' The English words serve as both column keys and translation keys; ResizeForm assumes
        ' exactly these four columns.
        Dim A() As String = Split("Criteria Value Prewarn Remains", " ")
        For I As Integer = 0 To A.Length - 1
            Dim S = A(I)
            lstBox.Columns.Add(S, gTR(S))
        Next

        ReloadMaintenances()

    End Sub
    Private Sub ReloadMaintenances()
        lstBox.Groups.Clear()
        Dim lvig As ListView.ListViewItemCollection = lstBox.Items
        lvig.Clear()
        ' Collected again so that a reset or an edit made elsewhere is picked up.
        mm = New List(Of clsMaintenance)
        For Each NodeInfo As clsNodeInfo In GetNodeInfosOfXmlName("Maintenance", Nothing, False, "")
            Dim Mtc As clsMaintenance = NodeInfo.Maintenance
            If Mtc IsNot Nothing Then
                mm.Add(Mtc)
            End If

        Next

        For Each M As clsMaintenance In mm
            ' Status is checked before Remains is read so the remaining values are current.
            ' Remains is indexed from 0, while Checked and Prewarn are indexed from 1, hence k and
            ' 1 + k below.
            M.CheckStatus("")
            Dim remains As List(Of Double) = M.Remains()
            Dim NI As clsNodeInfo = CType(M.Node.Tag, clsNodeInfo)

            ' The group header is fixed when the group is created, so S can be reused as scratch
            ' text for the rows that follow.
            Dim S As String = M.Node.Text
            If M.GeneratesAlarm Then
                S &= " - " & gTR("Generates Alarm")
                If NI.PositionsString.Length > 0 Then
                    If M.Node.Checked Then
                        S += " - " & gTR("Affects baskets in Positions") & ": " & NI.PositionsString
                    End If
                End If

            End If
            Dim LVG As New ListViewGroup(S, HorizontalAlignment.Left)
            lstBox.Groups.Add(LVG)
            ' Each of the five criteria adds a row only when its definition is set and its Checked
            ' flag is on, so a group may end up with no rows.
            If M.BasketsHandledDef > 0 AndAlso M.Checked(1) Then

                Dim k As Integer = 0
                ' The row is added to the list first and then assigned to the group; its Tag
                ' carries the TreeNode used by selection and double-click.
                Dim LVI As ListViewItem = lvig.Add(gTR("Baskets Handled"))
                LVG.Items.Add(LVI)
                LVI.UseItemStyleForSubItems = True
                LVI.Tag = M.Node

                With LVI.SubItems
                    .Add(M.BasketsHandledDef.ToString)
                    .Add(M.Prewarn(1 + k).ToString)
                    .Add(remains(k).ToString)
                End With
            End If
            If M.OperationTimeDef > 0 AndAlso M.Checked(2) Then
                Dim k As Integer = 1
                Dim LVI As ListViewItem = lvig.Add(gTR("Operation") & ", " & gTR("Hours"))
                LVG.Items.Add(LVI)
                LVI.UseItemStyleForSubItems = True
                LVI.Tag = M.Node

                With LVI.SubItems
                    .Add(M.OperationTimeDef.ToString)
                    .Add(M.Prewarn(1 + k).ToString)
                    ' Operation time remains in hours; above one day it is shown in days, for
                    ' example 36 hours becomes "1.5 days".
                    If remains(k) > 24.0R Then
                        S = "" & Math.Round(remains(k) / 24.0R, 1) & " " & gTR("days").tolower
                    Else
                        S = Math.Round(remains(k), 1) & " " & gTR("Hours").tolower
                    End If
                    .Add(S)
                End With
            End If
            If M.CalendarIntervalDef > 0 AndAlso M.Checked(3) Then
                Dim k As Integer = 2
                Dim LVI As ListViewItem = lvig.Add(gTR("Calendar Interval"))
                LVG.Items.Add(LVI)
                LVI.UseItemStyleForSubItems = True
                LVI.Tag = M.Node

                With LVI.SubItems
                    .Add(M.CalendarIntervalDef.ToString)
                    .Add(M.Prewarn(1 + k).ToString)
                    ' The calendar interval remains in days; at one day or less it is shown in
                    ' hours, for example 0.5 becomes "12 hours".
                    If remains(k) > 1 Then
                        S = "" & Math.Round(remains(k), 1) & " " & gTR("days").tolower
                    Else
                        S = Math.Round(remains(k) * 24.0R, 1) & " " & gTR("Hours").tolower
                    End If
                    .Add(S)
                End With
            End If
            ' A year after 2000 is the test that a calendar date has been set at all.
            If M.CalendarDateDef.Year > 2000 AndAlso M.Checked(4) Then
                Dim k As Integer = 3
                Dim LVI As ListViewItem = lvig.Add(gTR("Calendar Date"))
                LVG.Items.Add(LVI)
                LVI.UseItemStyleForSubItems = True
                LVI.Tag = M.Node

                With LVI.SubItems
                    .Add(M.CalendarDateDef.ToString("yyyy MM dd"))
                    .Add(M.Prewarn(1 + k).ToString)
                    If remains(k) > 1 Then
                        S = "" & Math.Round(remains(k), 1) & " " & gTR("days").tolower
                    Else
                        S = Math.Round(remains(k) * 24.0R, 1) & " " & gTR("Hours").tolower
                    End If
                    .Add(S)
                End With
            End If
            If M.PeriodicityDef > 0 AndAlso M.Checked(5) Then
                Dim k As Integer = 4
                Dim LVI As ListViewItem = lvig.Add(gTR("Weekly Periodicity"))
                LVG.Items.Add(LVI)
                LVI.UseItemStyleForSubItems = True
                LVI.Tag = M.Node

                With LVI.SubItems
                    Dim ED As DateTime = gNow()
                    ED = New DateTime(ED.Year, ED.Month, ED.Day)
                    ' PeriodicityDef packs weeks, weekday and time of day into one number of days.
                    ' For 14.25: 14 \ 7 gives "Every two weeks", 1 + 14 Mod 7 gives weekday 1, and
                    ' the 0.25-day fraction gives "06:00". The fraction is truncated before the
                    ' week count and weekday are taken, so the time of day never moves them.
                    Dim WeekCount As Long = CLng(Fix(M.PeriodicityDef)) \ 7
                    Select Case WeekCount
                        Case 1
                            S = gTr("Weekly")
                        Case 2
                            S = gTr("Every two weeks")
                        Case 3
                            S = gTr("Every three weeks")
                        Case 4
                            S = gTr("Every four weeks")
                        Case 5
                            S = gTr("Every five weeks")
                        Case 6
                            S = gTr("Every six weeks")
                        Case 8
                            S = gTr("Every eight weeks")
                        Case 10
                            S = gTr("Every ten weeks")
                        Case 12
                            S = gTr("Every twelve weeks")
                        Case 20
                            S = gTr("Every twenty weeks")
                        Case 30
                            S = gTr("Every thirty weeks")
                    End Select
                    S &= " " & GetDayOfWeekName(1 + CInt(Fix(M.PeriodicityDef)) Mod 7)
                    ' TimeSpan.Hours excludes whole days, so only the fractional part of
                    ' PeriodicityDef contributes to the time shown.
                    Dim TSP As TimeSpan = TimeSpan.FromDays(M.PeriodicityDef)
                    S &= " " & TSP.Hours.ToString("00") & ":" & TSP.Minutes.ToString("00")
                    .Add(S)
                    .Add(M.Prewarn(1 + k).ToString)
                    If remains(k) > 1 Then
                        S = "" & Math.Round(remains(k), 1) & " " & gTR("days").tolower
                    Else
                        S = Math.Round(remains(k) * 24.0R, 1) & " " & gTR("Hours").tolower
                    End If
                    .Add(S)
                End With
            End If
        Next
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub lstBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.DoubleClick
        If currentItem IsNot Nothing Then
            Dim F As New frmMaintenance
            F.Supervisor = EnsureSupervisor(False)
            ' The maintenance is resolved through the row's TreeNode and its clsNodeInfo; the
            ' dialog is modal and the list is not reloaded afterwards.
            F.Maintenance = CType(CType(currentItem.Tag, TreeNode).Tag, clsNodeInfo).Maintenance
            F.ShowDialog()
        End If
    End Sub

    Private Sub lstBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
        If lstBox.SelectedItems.Count > 0 Then
            currentItem = lstBox.SelectedItems(0)
            Dim TN As TreeNode = CType(currentItem.Tag, TreeNode)
            ' Selecting a row also selects and scrolls to the matching node in the main form's
            ' tree.
            My.Forms.frmLogger.tvwBox.SelectedNode = TN
            TN.EnsureVisible()
        End If
    End Sub
    Private Sub frmMaintenances_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ResizeForm()
    End Sub

    Private Sub ResizeForm()
        If Not Loaded Then Exit Sub

        ' Each of the four columns gets an equal share of the client width, for example 803 pixels
        ' gives 200 each.
        Dim cellwidth As Integer = lstBox.ClientRectangle.Width \ 4
        For Each cch As ColumnHeader In lstBox.Columns
            cch.Width = cellwidth
        Next

    End Sub
    ''' <summary>
    ''' Only the document head and the opening body tag are written here; Printout must reset HTML
    ''' before calling it and must close the body itself.
    ''' </summary>
    Private Sub StartHTML(ByVal PageTitle As String)
        HTML.AppendLine("<!DOCTYPE html PUBLIC '-//W3C//DTD XHTML 1.1//EN' 'http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd'>")
        HTML.AppendLine("<html xmlns='http://www.w3.org/1999/xhtml' >")
        HTML.AppendLine("<head>")
        HTML.AppendLine("<meta name=generator content='Dralalia Software - Dralalia Logger 2008'>")
        HTML.AppendLine("<meta name=creation content='" & Format(gNow(), "General Date") & "'>")
        HTML.AppendLine("<title>" & PageTitle & "</title>")
        HTML.AppendLine("<meta name=vi60_defaultclientscript content=vbscript>")
        HTML.AppendLine("</head>")
        HTML.AppendLine("<body style=""font-family:'Verdana'; font-size: 10pt; color:black"">")
    End Sub
    Private Sub Printout()
        Dim PathFile As String = basXML.CurrentPath
        ' The report is named from the translated title plus the base name of the current XML
        ' file, for example "Maintenance Report_line1.html" for line1.xml. It is written into that
        ' file's folder.
        Dim HTMLFileName As String = gTR("Maintenance Report") & "_" & fso.GetBaseName(PathFile) & ".html"
        Dim Tab As String = vbTab
        Dim Tab2 As String = Tab + Tab

        PathFile = fso.GetParentFolderName(PathFile) & "\" & HTMLFileName
        HTML = New Text.StringBuilder
        StartHTML(gTr("Maintenance Report"))
        HTML.AppendLine("<h2>" & HTMLFileName & "</h2>")
        HTML.AppendLine(gTr("Produced") & ": " & Now.ToString("yyyy MMM dd HH:mm"))

        ' Reading the ListView means the report shows exactly what is on screen, including
        ' translated headers and formatted remaining values.
        For Each lg As ListViewGroup In lstBox.Groups
            HTML.AppendLine("<h3>" & lg.Header & "</h3>")
            HTML.AppendLine("<table cellspacing='0px' cellpadding='5px' border='1px' width='80%'>")
            HTML.AppendLine(Tab & "<tr>")
            For Each lvh As ColumnHeader In lstBox.Columns
                HTML.AppendLine(Tab2 & "<td><strong>" & lvh.Text & "</strong></td>")
            Next
            HTML.AppendLine(Tab & "</tr>")

            For Each lvi As ListViewItem In lg.Items
                HTML.AppendLine(Tab & "<tr>")
                ' The first subitem is the row's own text, so each row has one cell per column
                ' header.
                For Each lvis As ListViewItem.ListViewSubItem In lvi.SubItems
                    HTML.AppendLine(Tab2 & "<td>" & lvis.Text & "</td>")
                Next
                HTML.Append(Tab & "</tr>")
            Next
            HTML.Append("</table>")
        Next
        HTML.AppendLine("</body></html>")
        ' Opening with create set to True makes the file if needed; ForWriting replaces an earlier
        ' report with the same name.
        Dim TS As Scripting.TextStream = fso.OpenTextFile(PathFile, Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateFalse)
        TS.Write(HTML.ToString)
        TS.Close()

        ' Opens the saved file with whatever program the shell associates with .html.
        Process.Start(PathFile)
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintButton.Click
        Printout()
    End Sub

    Private Sub AllDoneButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllDoneButton.Click
        If mm.Count > 0 Then
            Dim msg As String = gTr("This action will reset all the maintenances!") & vbNewLine & gTR("Are you sure?")

            ' The second button, No, is the default, so pressing Enter does not reset anything.
            If MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                For Each M As clsMaintenance In mm
                    M.MaintenanceDone()
                Next
                ' Reloading rechecks every status so the remaining values restart from the reset.
                ReloadMaintenances()
            End If
        End If
    End Sub

End Class
