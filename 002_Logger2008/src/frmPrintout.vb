' Builds an HTML report for one basket from the DAO database, once for each selected report
' language. Depending on the form's options, each page is shown in frmBrowser, queued for
' printing, or saved as an .htm file. Printout is the entry point: it runs the load handler if
' needed, then VerboseReport, which reads the basket, its session, visits, visit values, exposures
' and alarms and writes markup through StartHTML, Table, AddHTML and EndHTML into the shared HTML
' buffer before passing each finished page to SendToPrinterAndSave. Each option is a control whose
' state is restored from and saved to the user settings store, keyed by the control's name. Once
' OK sets gPrintout, a user close only hides the form, and the alarm recordset opened at load
' stays open until the form really closes.
Imports dao

Public Class frmPrintout
    ''' <summary>
    ''' Set by Printout and read by SendToPrinterAndSave; when True the page is only displayed in
    ''' frmBrowser and is never printed or written to disk.
    ''' </summary>
    Private OnlyShow As Boolean
    ''' <summary>
    ''' Every control reached by PopulateTranslationTags, in visiting order; Translate walks this
    ''' list so each caption can be re-translated from its stored original.
    ''' </summary>
    Private cc As New List(Of Object)
    ''' <summary>
    ''' Becomes True at the end of the load handler. It stops a second load run, which would re-add
    ''' LangID keys and reopen recordsets, and it keeps change handlers quiet while settings are
    ''' being restored.
    ''' </summary>
    Private Loaded As Boolean
    ''' <summary>
    ''' Receives only the printer name chosen in cboPrinter; the printing itself goes through
    ''' frmBrowser's browser.
    ''' </summary>
    Private WithEvents docToPrint As New Drawing.Printing.PrintDocument
    ''' <summary>
    ''' True while a &lt;ul&gt; list opened by AddHTML is still open; the next non-bullet item
    ''' closes it first.
    ''' </summary>
    Private BulletsON As Boolean
    ''' <summary>
    ''' True between Table() and Table(False); AddHTML then keeps tabs and splits on them into
    ''' &lt;td&gt; cells instead of turning them into spaces.
    ''' </summary>
    Private TableON As Boolean
    ''' <summary>
    ''' Maps the language names listed in the load handler to the codes used in file names.
    ''' VerboseReport looks up each active language's tag here, so a tag missing from this map
    ''' throws KeyNotFoundException when the file name is built.
    ''' </summary>
    Private LangID As New Dictionary(Of String, String)
    ''' <summary>
    ''' Page being built. VerboseReport replaces it with a fresh builder for each language, and
    ''' every HTML helper appends to whichever instance is current.
    ''' </summary>
    Private HTML As New System.Text.StringBuilder

    ''' <summary>
    ''' Dynaset over the whole Alarms table, opened once at load and kept open so alarm counters can
    ''' be located with FindFirst for any basket; it is closed only in FormClosed.
    ''' </summary>
    Private rAlarmsForBasket As Recordset

    ''' <summary>
    ''' Opened at load and closed in FormClosed together with the alarm recordset.
    ''' </summary>
    Private rExposures As Recordset = Nothing

    ''' <summary>
    ''' Runs only for a real close: it stores the window position, clears gPrintout, releases both
    ''' table recordsets and disposes the form.
    ''' </summary>
    Private Sub frmPrintouts_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SavePosition(Me)
        gPrintout = False
        If rAlarmsForBasket IsNot Nothing Then rAlarmsForBasket.Close()
        If rExposures IsNot Nothing Then rExposures.Close()
        Dispose()
    End Sub
    Private Sub frmPrintouts_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A user close, or one with no stated reason, becomes a hide once OK has set gPrintout, so
        ' the form and its open recordsets stay available for later Printout calls; closes for
        ' other reasons go through.
        If e.CloseReason = Windows.Forms.CloseReason.None Or
            e.CloseReason = Windows.Forms.CloseReason.UserClosing Then
            e.Cancel = gPrintout
            If gPrintout Then Hide()
        End If
    End Sub
    Private Sub frmPrintouts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Printout may call this handler directly before the form is ever shown, and the real Load
        ' event that follows must then do nothing.
        If Loaded Then Exit Sub

        ' Both recordsets are opened before any report can run, so VerboseReport can rely on
        ' rAlarmsForBasket being open.
        rAlarmsForBasket = gDB.OpenRecordset("Alarms", RecordsetTypeEnum.dbOpenDynaset)
        rExposures = gDB.OpenRecordset("Exposures", RecordsetTypeEnum.dbOpenDynaset)

        ' Tags must capture the designer captions before Translate overwrites each control's Text.
        PopulateTranslationTags()
        Translate()

        cboSpacing.Items.Clear()
        cboPadding.Items.Clear()
        ' Cell spacing and padding choices from 0 to 30, fed straight into the table attributes by
        ' Table.
        For N As Integer = 0 To 30
            cboSpacing.Items.Add(N)
            cboPadding.Items.Add(N)
        Next
        cboSpacing.Text = "0"
        cboPadding.Text = "0"

        ' Fill the combo with installed printers
        Try
            ' The combo lists every installed printer and preselects the one PrintDialog1
            ' currently targets, which is the system default unless it has been changed. Any
            ' failure while enumerating leaves the list as filled so far.
            If Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
                Dim PrinterItems As ComboBox.ObjectCollection = cboPrinter.Items
                Dim Printer As String
                PrinterItems.Clear()
                For P As Integer = 0 To Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
                    Printer = Drawing.Printing.PrinterSettings.InstalledPrinters(P).ToString()
                    PrinterItems.Add(Printer)
                    If Printer = PrintDialog1.PrinterSettings.PrinterName Then cboPrinter.Text = Printer
                Next P
                PrinterItems = Nothing
            End If
        Catch ex As Exception

        End Try

        ' Names and codes are paired by position, so both space-separated lists must keep the same
        ' order and length; Add throws on a duplicate name, which the Loaded guard prevents on a
        ' second pass.
        Dim Names() As String = Split("English Italiano Español Français Deutsch Svenska")
        Dim IDs() As String = Split("ENG ITA ESP FRA DEU SWE")
        For N As Integer = 0 To Names.Length - 1
            LangID.Add(Names(N), IDs(N))
        Next N

        ' Settings are restored before Loaded is set, so the CheckedChanged handlers skip
        ' EnableControls until everything is in place, and then it runs once.
        PopulateUserSettings()
        Loaded = True

        EnableControls()


    End Sub
    Private Sub PopulateTranslationTags()
        ' Errors are skipped per control, so a control that rejects Tag or Text does not stop the
        ' walk.
        On Error Resume Next
        Dim C As Control
        For Each C In Controls
            cc.Add(C)
            ' The original caption is kept in Tag as the translation key; Translate and
            ' VerboseReport both read it back later.
            C.Tag = C.Text
            AddChildControls(C, cc)
        Next
    End Sub
    Public Sub Translate()
        On Error Resume Next
        Dim C As Control
        For Each C In cc
            ' Translating from Tag rather than Text lets the form be re-translated any number of
            ' times without feeding an already translated caption back into gTR.
            C.Text = gTR(C.Tag.ToString)
        Next
    End Sub
    Private Sub PopulateUserSettings()

        ' The font button also holds the report font. Its face and size come from settings,
        ' defaulting to Verdana 10, and StartHTML, Table and AddHTML later read cmdFont.Font.
        cmdFont.Font = New System.Drawing.Font(GetSetting("Dralalia Logger 2008", Name,
                                                      "FontName", "Verdana"),
                                       CSng(GetSetting("Dralalia Logger 2008", Name,
                                                       "FontSize", "10")))
        If CBool(GetSetting("Dralalia Logger 2008", Name, "FontBold", "0")) Then cmdFont.Font = New System.Drawing.Font(cmdFont.Font, FontStyle.Bold)
        If CBool(GetSetting("Dralalia Logger 2008", Name, "FontItalic", "0")) Then cmdFont.Font = New System.Drawing.Font(cmdFont.Font, FontStyle.Italic)

        ' A Basket Reports folder under the application path is created if absent, and it is used
        ' unless a saved folder still exists on disk.
        Dim Folder As String = gAppPath & "\Basket Reports\"
        If Not fso.FolderExists(Folder) Then fso.CreateFolder(Folder)
        Dim Old As String = GetSetting("Dralalia Logger 2008", Name, "Folder", Folder)
        If Old.Length > 0 AndAlso fso.FolderExists(Old) Then Folder = Old
        lblFolder.Text = Folder

        ' Preselects the checkbox named chk followed by the current language. Every control in
        ' pnlLanguage must be a CheckBox or this cast fails, and a saved value restored below
        ' overrides this choice.
        For Each c As CheckBox In pnlLanguage.Controls
            If c.Name = "chk" & CurrentLanguage Then c.Checked = True
        Next

        For Each c As CheckBox In GetAllControls(Me, "CheckBox")
            ' Stored values are the text of CInt(Checked), so True is saved as -1 and False as 0.
            ' Assigning the returned string converts -1 back to True and 0 to False, and a control
            ' with nothing saved keeps its current state.
            c.Checked = GetSetting("Dralalia Logger 2008", Name,
                                   c.Name, CInt(c.Checked).ToString)
        Next
        For Each c As RadioButton In GetAllControls(Me, "RadioButton")
            c.Checked = GetSetting("Dralalia Logger 2008", Name,
                                   c.Name, CInt(c.Checked).ToString)
        Next
        For Each c As ComboBox In GetAllControls(Me, "ComboBox")
            ' The printer combo is skipped because its text comes from the installed printers, not
            ' from a saved preference.
            If c.Name <> "cboPrinter" Then c.Text = GetSetting("Dralalia Logger 2008", Name,
                                   c.Name, c.Text)
        Next

        ' Runs last so that a printer without colour support overrides whatever chkColors value
        ' was just restored.
        CheckIfColorIsSupported()

    End Sub
    Private Sub SaveSettings()

        ' The four values are written under keys matched by position, the same keys
        ' PopulateUserSettings reads back.
        With cmdFont.Font
            Dim A() As String = {.FontFamily.Name,
                                 .Size.ToString,
                                 CInt(.Bold).ToString,
                                 CInt(.Italic).ToString}
            Dim Keys() As String = Split("FontName FontSize FontBold FontItalic")
            For N As Integer = 0 To Keys.Length - 1
                SaveSetting("Dralalia Logger 2008", Name,
                            Keys(N), A(N))
            Next
        End With
        SaveSetting("Dralalia Logger 2008", Name, "Folder", lblFolder.Text)

        ' Each checkbox, radio button and combo is stored under its own Name, so renaming a
        ' control leaves its old saved value unread.
        For Each c As CheckBox In GetAllControls(Me, "CheckBox")
            SaveSetting("Dralalia Logger 2008", Name,
                        c.Name, CInt(c.Checked).ToString)
        Next
        For Each c As RadioButton In GetAllControls(Me, "RadioButton")
            SaveSetting("Dralalia Logger 2008", Name,
                        c.Name, CInt(c.Checked).ToString)
        Next
        For Each c As ComboBox In GetAllControls(Me, "ComboBox")
            SaveSetting("Dralalia Logger 2008", Name,
                        c.Name, c.Text)
        Next
    End Sub
    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ' Printer and page settings are set on frmBrowser's browser because that browser does the
        ' printing in tmrPrintout_Tick.
        frmBrowser.Browser.ShowPrintDialog()
    End Sub
    Private Sub CheckIfColorIsSupported()
        Try
            ' chkColors is usable only when PrintDialog1's printer reports colour support;
            ' otherwise it is forced off, which makes AddHTML and VerboseReport fall back to <em>
            ' emphasis. A failure while querying the printer leaves the checkbox as it was.
            chkColors.Enabled =
                PrintDialog1.PrinterSettings.SupportsColor
            If chkColors.Enabled Then chkColors.Checked = GetSetting("Dralalia Logger 2008", Name, chkColors.Name, CInt(chkColors.Checked).ToString) Else chkColors.Checked = False
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cmdLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLayout.Click
        frmBrowser.Browser.ShowPageSetupDialog()
    End Sub

    Private Sub optCompact_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCompact.CheckedChanged,
        optVerbose.CheckedChanged, chkTime.CheckedChanged,
        chkDuration.CheckedChanged, chkEnter.CheckedChanged
        ' Ignored during loading so that restoring saved states does not run EnableControls
        ' repeatedly.
        If Not Loaded Then Exit Sub
        EnableControls()
    End Sub
    Private Sub cmdFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFont.Click
        FontSelector.Font = cmdFont.Font
        If FontSelector.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            cmdFont.Font = FontSelector.Font
        End If
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Accepting saves the options and marks the form as in use, which turns later user closes
        ' into hides.
        SaveSettings()
        Hide()
        gPrintout = True
    End Sub
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' lblFolder changes only through this dialog; the value is saved by SaveSettings and
        ' checked for existence before each report is written.
        FolderBrowser.SelectedPath = lblFolder.Text
        If FolderBrowser.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            lblFolder.Text = FolderBrowser.SelectedPath
        End If
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub
    Private Sub EnableControls()
        ' Without a current gDoc the panels keep their existing enabled and visible states.
        If gDoc Is Nothing Then Exit Sub
        ' Each format panel is enabled only when the value it formats is printed: the date format
        ' for the entry time, and the time format for time in line or visit duration.
        pnlDateFormat.Enabled = chkEnter.Checked
        lblDateFormat.Enabled = chkEnter.Checked
        pnlTimeFormat.Enabled = chkTime.Checked Or
                                            chkDuration.Checked
        lblTimeFormat.Enabled = chkTime.Checked Or
                                            chkDuration.Checked
        chkBarcode.Enabled = True

        pnlVisits.Visible = optVerbose.Checked
        lblVisits.Visible = optVerbose.Checked

    End Sub
    Private Sub cmdSelectPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub cboPrinter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cboPrinter.SelectedIndexChanged
        ' Selections made while the combo is being filled at load are ignored.
        If Not Loaded Then Exit Sub
        Try
            docToPrint.PrinterSettings.PrinterName = cboPrinter.Text
            Dim Msg As String = gTR("Set as default printer?") & vbCrLf & cboPrinter.Text
            ' The prompt appears only when the pick differs from PrintDialog1's printer. Yes asks
            ' WMI's Win32_Printer class to make the matching printer the Windows default and
            ' rechecks colour support; No puts the previous name back in the combo. If that reset
            ' raises this event again, the names now match, so no second prompt appears.
            If PrintDialog1.PrinterSettings.PrinterName <> cboPrinter.Text Then
                If MsgBox(Msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, cboPrinter.Text) = MsgBoxResult.Yes Then
                    Dim P(1) As Object
                    ' Set Default Printer
                    Dim Objs As New Management.ManagementObjectSearcher("select * from win32_printer")
                    Dim Pi As Management.ManagementObjectCollection = Objs.Get()

                    For Each p1 As Management.ManagementObject In Pi
                        ' Printers are matched by exact name, and WMI errors are swallowed by the
                        ' outer Catch.
                        If p1("Name").ToString = cboPrinter.Text Then
                            p1.InvokeMethod("SetDefaultPrinter", P)
                            PrintDialog1.PrinterSettings.PrinterName = cboPrinter.Text
                            CheckIfColorIsSupported()
                        End If
                    Next
                Else
                    cboPrinter.Text = PrintDialog1.PrinterSettings.PrinterName
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs the form's load setup on first use, then VerboseReport, and returns True when a
    ''' non-empty folder path comes back. An unknown basket ID yields an empty result, so the
    ''' function returns False, and when gExec is False the Stop statement breaks into the debugger
    ''' first.
    ''' </summary>
    Public Function Printout(ByVal BasketID As Long, Optional ByVal OnlyShow As Boolean = False) As Boolean
        Dim StartTime As Date = gNow(),
            Result As String = ""
        If Not Loaded Then frmPrintouts_Load(Me, New System.EventArgs)

        ' Kept in the field because SendToPrinterAndSave, reached from inside VerboseReport, reads
        ' it and has no parameter for it.
        Me.OnlyShow = OnlyShow
        Result = VerboseReport(BasketID, OnlyShow)
        If Result.Length = 0 Then If Not gExec Then Stop
        Return Result.Length > 0

    End Function
    Private Sub SendToPrinterAndSave(ByVal Path As String)
        ' An empty page or path does nothing; otherwise the browser is given an empty document if
        ' it has none before content is assigned.
        If HTML.Length = 0 Or Path.Length = 0 Then Exit Sub
        If frmBrowser.Browser.Document Is Nothing Then frmBrowser.Browser.DocumentText = ""
        ' View-only mode shows the page and returns before the print and save options are
        ' consulted.
        If OnlyShow Then
            frmBrowser.Show()
            frmBrowser.Browser.DocumentText = HTML.ToString
            Exit Sub
        End If

        ' Printing is deferred to tmrPrintout because DocumentText loads asynchronously, so the
        ' tick prints whatever the browser then holds. With chkPrint off the timer is disabled,
        ' which also cancels a print still pending.
        If chkPrint.Checked Then frmBrowser.Browser.DocumentText = HTML.ToString
        tmrPrintout.Enabled = chkPrint.Checked
        If chkSave.Checked Then

            ' The file is created if missing and overwritten if present, written as ASCII text
            ' (TristateFalse); Finally closes the stream even if Write fails.
            Dim TS As Scripting.TextStream = fso.OpenTextFile(Path,
                                                        Scripting.IOMode.ForWriting,
                                                        True,
                                                        Scripting.Tristate.TristateFalse)
            Try
                TS.Write(HTML.ToString)
            Finally
                TS.Close()
            End Try

        End If

    End Sub
    Private Sub tmrPrintout_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPrintout.Tick
        Try
            ' Disabled first so each enabled period prints once, even if Print throws; print
            ' errors are ignored.
            tmrPrintout.Enabled = False
            frmBrowser.Browser.Print()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes the XHTML doctype and head into the current buffer, with the page title, the
    ''' generation time and the lower-cased database name as meta data, then opens the body in the
    ''' report font with its size rounded to whole points.
    ''' </summary>
    Private Sub StartHTML(ByVal PageTitle As String)
        HTML.AppendLine("<!DOCTYPE html PUBLIC '-//W3C//DTD XHTML 1.1//EN' 'http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd'>")
        HTML.AppendLine("<html xmlns='http://www.w3.org/1999/xhtml' >")
        HTML.AppendLine("<head>")
        HTML.AppendLine("<meta name=generator content='Dralalia Software - Dralalia Logger 2008'>")
        HTML.AppendLine("<meta name=creation content='" & Format(gNow, "General Date") & "'>")
        HTML.AppendLine("<title>" & PageTitle & "</title>")
        If gDB IsNot Nothing Then _
            HTML.AppendLine("<meta name=database content='" & LCase(gDB.Name) & "'>")
        HTML.AppendLine("<meta name=vi60_defaultclientscript content=vbscript>")
        HTML.AppendLine("</head>")
        With cmdFont.Font
            HTML.AppendLine("<body style=""font-family:'" & .Name & "';font-size:" & CInt(.Size) & "pt;color:black"">")
        End With
    End Sub
    Private Sub EndHTML()
        HTML.AppendLine("<hr>" & "</body></html>")
    End Sub
    ''' <summary>
    ''' Table() opens a table and Table(False) closes it; the state is recorded in TableON so
    ''' AddHTML knows whether to build cells.
    ''' </summary>
    Private Sub Table(Optional ByVal STARTER As Boolean = True)
        TableON = STARTER
        Dim s As String
        If STARTER Then
            s = vbCrLf & "<table width=100% cellpadding=" & cboPadding.Text
            s &= " cellspacing=" & cboSpacing.Text
            ' Checked is -1 for True in VB arithmetic, so -Checked is 1 and Abs keeps it at 1,
            ' while unchecked gives 0; the markup is border = 1 or border = 0.
            s &= " border = " & Math.Abs(-chkBorders.Checked)
            With cmdFont.Font
                s &= " style=""font-family:'" & .Name & "';font-size:" & CInt(.Size) & "pt;color:black"">"
            End With
        Else
            s = "</table>"
        End If
        HTML.AppendLine(s)
    End Sub

    ''' <summary>
    ''' Appends one text item to HTML with an optional size increase, bold, colour and bullet.
    ''' Inside a table it turns tab-separated text into one &lt;td&gt; per piece, and the exact
    ''' strings &lt;tr&gt; and &lt;/tr&gt; pass through as raw markup.
    ''' </summary>
    Public Sub AddHTML(ByVal S As String, Optional ByVal Sizer As Integer = 0,
                                          Optional ByVal Bold As Boolean = False,
                                          Optional ByVal Italics As Boolean = False,
                                          Optional ByVal Under As Boolean = False,
                                          Optional ByVal Color As String = "Black",
                                          Optional ByVal Hanging As Integer = 0,
                                          Optional ByVal Bullet As Boolean = False)
        ' An empty item changes nothing, not even the bullet list state.
        If S.Length = 0 Then Exit Sub

        Dim SS As String = "",
            Tail As String = "",
            T As String,
            ItemSize As Integer,
            PageSize As String,
            ItS() As String

        ' A bullet item opens a list if none is open, and the first non-bullet item closes it
        ' before its own markup, so consecutive bullet calls share one <ul>.
        If Bullet And BulletsON = False Then
            BulletsON = True
            SS &= "<ul>"
        ElseIf Bullet = False And BulletsON = True Then
            BulletsON = False
            HTML.Append("</ul>")
        End If

        ' Each line break keeps its CRLF and gains a <br />, so multi-line text renders on
        ' separate lines.
        S = Replace(S, vbCrLf, vbCrLf & "<br />")

        ' Outside a table, tabs become single spaces.
        If TableON = False Then S = Replace(S, vbTab, " ")

        ' Tail is built by prepending, so closing tags come out in reverse order of the opening
        ' tags in SS and nest correctly. Without colour printing, any non-black colour is shown as
        ' <em> emphasis instead.
        If chkColors.Checked Then
            SS &= "<font color=" & Color & ">"
            Tail = "</font>" & Tail
        Else
            If Color <> "Black" Then
                SS &= "<em>"
                Tail = "</em>" & Tail
            End If
            Italics = True
        End If

        If Bold Then
            SS &= "<strong>"
            Tail = "</strong>" & Tail
        End If

        ' The size is the report font size plus Sizer; for a 10 pt font and Sizer 2 the wrapper
        ' gets font-size:12pt. A zero or negative Sizer adds no size tag.
        ItemSize = CInt(cmdFont.Font.Size) + Sizer

        PageSize = ItemSize.ToString
        If Sizer > 0 Then
            SS &= "<font style='font-size:" & PageSize & "pt'>"
            Tail = "</font>" & Tail
        End If

        If BulletsON Then
            SS &= "<li>"
            Tail = "</li>" & Tail
        End If

        If TableON Then
            ' Each tab-separated piece gets the full formatting wrapper; for example, Position, a
            ' tab and Instruments become two <td> cells, both bold when Bold is set.
            If S = "<tr>" Or S = "</tr>" Then
                HTML.Append(S)
            Else
                ItS = Split(S, vbTab)
                For Ts As Integer = 0 To ItS.Length - 1 Step 1
                    T = ItS(Ts)
                    HTML.Append("<td>" & SS & T & Tail & "</td>")
                Next
            End If
        Else
            HTML.Append(SS & S & Tail)
        End If

    End Sub
    ''' <summary>
    ''' Builds one complete page per active language for the basket whose Baskets.Counter equals
    ''' BasketID and passes each page to SendToPrinterAndSave. View forces every optional section in
    ''' and leaves out the verifier block; otherwise each section follows its checkbox. The global
    ''' CurrentLanguage is switched for each page so gTR translates into that language, and it is
    ''' restored at the end. Returns the report folder path, or an empty string if the basket does
    ''' not exist.
    ''' </summary>
    Public Function VerboseReport(ByVal BasketID As Long,
                                  Optional ByVal View As Boolean = False) _
                                  As String

        ' N is reused as a separator and Space indents the measurement lines. Basket is first
        ' opened on the whole Session table, then replaced per language by the session that
        ' belongs to the basket.
        Dim N As String = vbCrLf,
            S As String,
            Basket As Recordset = gDB.OpenRecordset("Session", RecordsetTypeEnum.dbOpenDynaset),
            D As Date,
            DateFormat As String,
            TimeFormat As String,
            Prefix As String,
            Sess As Long,
            Color As String,
            ColorStart As String,
            ColorEnd As String,
            UnitStart As String,
            UnitEnd As String,
            VisitValues As Recordset,
            TimeInLine As Long,
            Description As String,
            DescriptionString As String,
            Barcode As String,
            InsID As Integer,
            AccID As Integer,
            Visits As Recordset,
            Space As String = "&nbsp;&nbsp;",
            Cum As Double,
            NodeToPrint As TreeNode,
            NodeInfo As clsNodeInfo,
            UnitString As String,
            ActualResult As String,
            AlarmType As String,
            InstrumentSN As String,
            Bsk As Recordset,
            SQL As String,
            OpenSecs As Long,
            ResetSecs As Long

        ' SN starts as the database name, but the loop, which always runs at least once, replaces
        ' it with the report folder.
        Dim SN As String = gDB.Name
        HTML = New System.Text.StringBuilder
        Dim CurCult As String = CurrentLanguage
        ' Languages Gather

        Dim ActiveLanguages As New List(Of String)
        Dim PrepareLanguages As New List(Of Control)
        ' Active languages are the checked checkboxes in pnlLanguage, identified by their Tag,
        ' which holds the original caption; if none is checked, only the current language is used.
        GetChildControls(pnlLanguage, "CheckBox",
                         PrepareLanguages)
        For Each R As CheckBox In PrepareLanguages
            If R.Checked Then ActiveLanguages.Add(R.Tag.ToString)
        Next
        If ActiveLanguages.Count = 0 Then ActiveLanguages.Add(CurrentLanguage)

        SQL = "SELECT * FROM Baskets WHERE Counter = " & BasketID
        Bsk = gDB.OpenRecordset(SQL, RecordsetTypeEnum.dbOpenDynaset)

        ' An unknown basket closes both recordsets and returns an empty string, which Printout
        ' treats as failure.
        If Bsk.RecordCount = 0 Then Bsk.Close() : Basket.Close() : Return ""

        Bsk.MoveFirst()

        Dim BasketIsOpen As Long

        For Each L As String In ActiveLanguages
            ' Each language starts from an empty buffer, so the previous language's page is not
            ' carried over.
            HTML = New System.Text.StringBuilder
            CurrentLanguage = L
            ' The basket's SessionID selects the Session row that supplies the operator names.
            BasketIsOpen = GetNumericField("SessionID", Bsk)
            SQL = "SELECT * FROM Session WHERE Counter = " & BasketIsOpen
            Basket.Close()
            Basket = gDB.OpenRecordset(SQL, RecordsetTypeEnum.dbOpenDynaset)

            ' DescriptionString keeps the ID and number even when the heading omits them, because
            ' it becomes the file name. Val keeps the leading numeric part of Number, so a Number
            ' of 12A gives N°12.
            S = gTR("Basket") & " ID" & "=" &
                GetNumericField("Counter", Bsk)
            S &= " N°" & Val(GetTextField("Number", Bsk)).ToString
            DescriptionString = S

            If Not chkBaskNUmber.Checked And Not View Then S = ""

            S = S & " " & gTR("Code") & "=" &
                GetNumericField("Code", Bsk)
            ' Basket Code

            Color = "Black"
            ' A basket with Remark set gets a red heading and a translated Remark prefix in its
            ' file name.
            If GetBooleanField("Remark", Bsk) Then
                Color = "Red"
                DescriptionString = gTR("Remark") & " " & DescriptionString
            End If
            ' Operator Name
            If chkOperator.Checked Or View Then
                S &= ", " &
                    gTR("Operator") &
                    " = " &
                    GetTextField("OperatorOpening", Basket)
            End If

            ' The heading line also serves as the page title.
            StartHTML(S)

            ' The heading is bold and two points larger than the body text, and red for remarked
            ' baskets.
            AddHTML(S, 2, True, False, False, Color)

            S = vbCrLf & gTR("Report") & " " &
                                gTR("Prepared") & " " &
                                Format(gNow, "General Date")

            AddHTML(S)
            S = ""

            If optGeneralDate.Checked Then
                DateFormat = "General Date"
            Else
                DateFormat = "HH:mm:ss"
            End If
            ' Enter Time
            If chkEnter.Checked Or View Then
                S = gTR("Entered") & " = " &
                     Format(GetDateField("Entered", Bsk),
                            DateFormat)
            End If
            ' Time Format

            TimeFormat = "hh:mm:ss"
            If optMMSS.Checked Then TimeFormat = "mm:ss"
            If optHHMM.Checked Then TimeFormat = "hh:mm"
            ' N separates entry time from time in line and is empty when there is no entry time.
            If S.Length > 0 Then
                N = ", "
            Else
                N = ""
            End If
            If chkTime.Checked Or View Then
                TimeInLine = GetNumericField("Timeinline", Bsk)
                ' A time in line over one hour forces HH:mm:ss, so 4000 seconds shows its hour.
                ' The switched format also applies to the visit durations and alarm times below.
                If TimeInLine > 3600 Then TimeFormat = "HH:mm:ss"
                S &= N & gTR("Time in line") & " = " &
                        SecondsToTimeString(TimeInLine,
                                            TimeFormat)
            End If

            If S.Length > 0 Then AddHTML(vbCrLf & S)

            Barcode = GetTextField("Barcode", Bsk)
            If Barcode.Length > 0 Then
                If chkBarcode.Checked Or View Then
                    AddHTML(vbCrLf & gTR("Barcode") & " = " &
                                 Barcode)
                End If
            End If

            If chkDescription.Checked Or View Then
                Description = GetTextField("Description", Bsk)
                ' A description equal to the literal word Description is treated as empty.
                If Description.Length <> 0 AndAlso Description <> "Description" Then
                    AddHTML(vbCrLf & Description)
                End If
            End If

            ' The basket's visits make up the visits table, one row for each visit whose Post is a
            ' known node.
            SQL = "SELECT * FROM Visits WHERE Visits.BasketID = " & GetNumericField("Counter", Bsk)
            Visits = gDB.OpenRecordset(SQL, RecordsetTypeEnum.dbOpenDynaset)

            If Visits.RecordCount = 0 Then
                S = gTR("No visits recorded for this basket!")
                AddHTML(vbCrLf & vbCrLf & S, 2, True, False, False, "Red")
            Else

                AddHTML(vbCrLf & vbCrLf & gTR("Visits"), 2, True)

                ' The header row's columns depend on the instrument and accessory checkboxes, and
                ' tabs split it into cells.
                Table()
                S = gTR("Position")
                If chkInstruments.Checked Then S &= vbTab & gTR("Instruments")
                If chkAccessories.Checked Then S &= vbTab & gTR("Accessories")
                HTML.Append("<tr>")
                AddHTML(S, 2, True)
                HTML.Append("</tr>")

                S = vbCrLf

                While Not Visits.EOF

                    ' Visits whose Post has no entry in NodesByNodeID, or maps to no node, produce
                    ' no row at all.
                    Sess = GetNumericField("Post", Visits)
                    If PublicDictionariesListsObjects.NodesByNodeID.ContainsKey(Sess) Then
                        NodeToPrint = PublicDictionariesListsObjects.NodesByNodeID(Sess)
                        If Not NodeToPrint Is Nothing Then
                            NodeInfo = NodeToPrint.Tag
                            ' The row string starts with the position name; AddHTML turns its
                            ' CRLFs into <br /> and starts a new cell at each tab.
                            S = NodeInfo.Text
                            If chkPositionDescription.Checked Then
                                If NodeInfo.Description.Length > 0 Then S &= vbCrLf & NodeInfo.Description
                            End If
                            If chkDuration.Checked Then
                                TimeInLine = GetNumericField("Residence", Visits)
                                S &= " " & SecondsToTimeString(TimeInLine, TimeFormat)
                            End If
                            ' Red font opener used, when colour printing is on, to flag the
                            ' measurement an alarm concerns.
                            ColorStart = "<font color=red>"
                            If chkInstruments.Checked Or View Then
                                InstrumentSN = ""
                                Prefix = ""
                                Color = "Black"

                                ' The Visit Values rows for this basket and visit give one block
                                ' per instrument, separated by CRLF and an empty paragraph.
                                SQL = "SELECT * FROM [Visit Values]" &
                                      " WHERE BasketID = " &
                                      GetNumericField("Counter", Bsk) &
                                      " AND VisitID = " &
                                      GetNumericField("Counter", Visits)
                                VisitValues = gDB.OpenRecordset(SQL, RecordsetTypeEnum.dbOpenDynaset)

                                If VisitValues.RecordCount > 0 Then
                                    While Not VisitValues.EOF
                                        InsID = GetNumericField("InstrumentID", VisitValues)
                                        If PublicDictionariesListsObjects.NodesByNodeID.ContainsKey(InsID) Then
                                            NodeToPrint = PublicDictionariesListsObjects.NodesByNodeID(InsID)
                                            If Not NodeToPrint Is Nothing Then
                                                NodeInfo = NodeToPrint.Tag

                                                InstrumentSN = InstrumentSN & Prefix & NodeInfo.Text()
                                                Prefix = vbCrLf & "<p />"

                                                UnitString = NodeInfo.XmlElement.GetAttribute("Unit")

                                                AlarmType = ""
                                                ' The basket's AlarmsString lists alarm counters
                                                ' separated by spaces. Each is looked up in the
                                                ' shared alarm recordset, and the last one whose
                                                ' ObjectID is this instrument sets AlarmType; a
                                                ' non-numeric entry makes CLng throw.
                                                ActualResult = GetTextField("AlarmsString", Bsk)

                                                If ActualResult.Length > 0 Then
                                                    For Each AID As String In Split(ActualResult)
                                                        If AID.Length > 0 Then
                                                            rAlarmsForBasket.FindFirst("Counter = " & CLng(AID))
                                                            If Not rAlarmsForBasket.NoMatch AndAlso InsID = GetNumericField("ObjectID", rAlarmsForBasket) Then AlarmType = GetTextField("Type", rAlarmsForBasket)
                                                        End If
                                                    Next
                                                End If

                                                ' Min is highlighted only for an Insufficient alarm,
                                                ' Max only for an Exceeding alarm, and Average for
                                                ' any alarm type. Values are rounded to one decimal,
                                                ' so 12.345 shows as 12.3, followed by the node's
                                                ' Unit attribute.
                                                If chkMinMax.Checked Or View Then
                                                    UnitStart = ""
                                                    UnitEnd = ""
                                                    If AlarmType = "Insufficient" Then
                                                        If chkColors.Checked Then
                                                            UnitStart = ColorStart
                                                            UnitEnd = "</font>"
                                                        Else
                                                            UnitStart = "<em>"
                                                            UnitEnd = "</em>"
                                                        End If
                                                    End If
                                                    InstrumentSN = InstrumentSN _
                                                    & vbCrLf & Space _
                                                    & UnitStart & gTR("Min") & " = " _
                                                    & Math.Round(GetNumericField("Min", VisitValues), 1) _
                                                    & " " & UnitString & UnitEnd
                                                End If

                                                UnitStart = ""
                                                UnitEnd = ""
                                                If AlarmType.Length > 0 Then
                                                    If chkColors.Checked Then
                                                        UnitStart = ColorStart
                                                        UnitEnd = "</font>"
                                                    Else
                                                        UnitStart = "<em>"
                                                        UnitEnd = "</em>"
                                                    End If
                                                End If
                                                InstrumentSN = InstrumentSN _
                                                & vbCrLf & Space _
                                                & UnitStart & gTR("Average") & " = " _
                                                & Math.Round(GetNumericField("Average", VisitValues), 1) _
                                                & " " & UnitString & UnitEnd

                                                If chkMinMax.Checked Or View Then
                                                    UnitStart = ""
                                                    UnitEnd = ""
                                                    If AlarmType = "Exceeding" Then
                                                        If chkColors.Checked Then
                                                            UnitStart = ColorStart
                                                            UnitEnd = "</font>"
                                                        Else
                                                            UnitStart = "<em>"
                                                            UnitEnd = "</em>"
                                                        End If
                                                    End If
                                                    InstrumentSN = InstrumentSN _
                                                    & vbCrLf & Space _
                                                    & UnitStart & gTR("Max") & " = " _
                                                    & Math.Round(GetNumericField("Max", VisitValues), 1) _
                                                    & " " & UnitString & UnitEnd

                                                End If
                                            End If
                                        End If
                                        VisitValues.MoveNext()
                                    End While
                                End If
                                VisitValues.Close()
                                ' An empty cell gets a non-breaking space so the table still draws
                                ' it.
                                If Len(InstrumentSN) = 0 Then InstrumentSN = "&nbsp;"
                                S &= vbTab & InstrumentSN & "<br />"
                            End If
                            If chkAccessories.Checked Then
                                InstrumentSN = ""
                                Prefix = ""
                                Color = "Black"

                                ' Exposures for this visit list each accessory as its name, an
                                ' equals sign and its Total, for example 45 seconds.
                                SQL = "SELECT * FROM [Exposures]" &
                                      " WHERE BasketID = " &
                                      GetNumericField("Counter", Bsk) &
                                      " AND VisitID = " &
                                      GetNumericField("Counter", Visits)
                                VisitValues = gDB.OpenRecordset(SQL, RecordsetTypeEnum.dbOpenDynaset)

                                If VisitValues.RecordCount > 0 Then
                                    While Not VisitValues.EOF
                                        AccID = GetNumericField("AccessoryID", VisitValues)
                                        If PublicDictionariesListsObjects.NodesByNodeID.ContainsKey(AccID) Then
                                            NodeToPrint = PublicDictionariesListsObjects.NodesByNodeID(AccID)
                                            If Not NodeToPrint Is Nothing Then
                                                Cum = GetNumericField("Total", VisitValues)
                                                NodeInfo = NodeToPrint.Tag
                                                InstrumentSN = InstrumentSN _
                                                & Prefix _
                                                & NodeInfo.Text() _
                                                & " = " &
                                                Cum & " " & gTR("seconds")
                                                Prefix = vbCrLf & "<p />"
                                            Else
                                                ' An accessory ID found in the dictionary but mapped
                                                ' to no node hits Stop when gExec is False, and is
                                                ' otherwise skipped.
                                                If Not gExec Then Stop
                                            End If
                                        End If
                                        VisitValues.MoveNext()
                                    End While

                                End If
                                VisitValues.Close()
                                If Len(InstrumentSN) = 0 Then InstrumentSN = "&nbsp;"
                                S &= vbTab & InstrumentSN & "<br />"
                            End If

                            ' The row tags are appended directly; AddHTML then splits the row on
                            ' tabs into cells.
                            HTML.AppendLine("<tr>")
                            AddHTML(S)
                            HTML.AppendLine("</tr>")


                        End If
                    End If
                    Visits.MoveNext()
                End While
                ' Closes the visits table and clears TableON.
                Table(False)

                If chkAlarms.Checked Or View Then
                    VisitValues = gDB.OpenRecordset(SQL, RecordsetTypeEnum.dbOpenDynaset)
                    VisitValues.Close()

                    ' The alarms table lists each alarm counter from AlarmsString that is found in
                    ' the Alarms table, showing triggered time, description, reset time and
                    ' duration.
                    InstrumentSN = GetTextField("AlarmsString", Bsk)

                    If InstrumentSN.Length > 0 Then
                        ColorEnd = "&nbsp;"
                        AddHTML(vbCrLf & vbCrLf & gTR("Alarms"), 2, True)

                        Table()

                        AddHTML("<tr>")
                        AddHTML(gTR("Triggered") & vbTab &
                            gTR("Description") & vbTab &
                            gTR("Resetted") & vbTab &
                            gTR("Duration"), 2, True)

                        AddHTML("</tr>")

                        For Each AID As String In Split(InstrumentSN)
                            If AID.Length > 0 Then
                                rAlarmsForBasket.FindFirst("Counter = " & CLng(AID))
                                If Not rAlarmsForBasket.NoMatch Then

                                    ' Reset time and duration default to a non-breaking space;
                                    ' they are filled only when ResTime passes the year check and
                                    ' has a non-zero time of day.
                                    ColorEnd = "&nbsp;"
                                    UnitEnd = "&nbsp;"
                                    D = GetDateField("Time", rAlarmsForBasket)
                                    ' Times are reduced to seconds since midnight: a trigger at
                                    ' 10:00:05 is 36005 and a reset at 10:02:05 is 36125, giving a
                                    ' duration of 120 seconds formatted with TimeFormat. Both
                                    ' times must fall on the same day for the difference to be
                                    ' meaningful.
                                    OpenSecs = D.Hour * 60 * 60 + D.Minute * 60 + D.Second
                                    D = GetDateField("ResTime", rAlarmsForBasket)
                                    If D.Year > 2007 Then
                                        ResetSecs = D.Hour * 60 * 60 + D.Minute * 60 + D.Second
                                        If ResetSecs > 0 Then
                                            ColorEnd = SecondsToTimeString(ResetSecs, TimeFormat)
                                            UnitEnd = SecondsToTimeString(ResetSecs - OpenSecs, TimeFormat)
                                        End If
                                    End If
                                    D = GetDateField("Time", rAlarmsForBasket)
                                    OpenSecs = D.Hour * 60 * 60 + D.Minute * 60 + D.Second
                                    ActualResult = SecondsToTimeString(OpenSecs, TimeFormat) _
                                        & vbTab _
                                        & GetTextField("Description", rAlarmsForBasket) _
                                        & vbTab _
                                        & ColorEnd _
                                        & vbTab _
                                        & UnitEnd
                                    AddHTML("<tr>")
                                    AddHTML(ActualResult)
                                    AddHTML("</tr>")
                                End If
                            End If
                        Next
                        Table(False)
                    Else
                        S = gTR("No alarms registered while basket in the machine")
                        AddHTML(vbCrLf & vbCrLf & S, 2, True)
                    End If
                    ' Auto reset 

                    S = "Logger closed before unloading this basket!"
                    ' The stored Result is compared with the untranslated English sentence; only
                    ' the displayed text is translated.
                    If GetTextField("Result", Bsk) = S Then
                        S = gTR(S)
                        AddHTML((vbCrLf & vbCrLf & gTR(S)), 2, True, False, False, "Red")
                    End If
                End If

            End If

            Visits.Close()

            ' The sign-off block is printed only for real printouts. Its caption is the verifier
            ' checkbox's original text, translated, and it ends with a dotted signature line above
            ' the opening operator's name.
            If chkVerifier.Checked And View = False Then
                AddHTML(vbCrLf & vbCrLf & gTR(chkVerifier.Tag.ToString))
                AddHTML(vbCrLf & gTR("Cleaning Result (OK / not OK):"))
                AddHTML(vbCrLf & vbCrLf & vbCrLf & "...........................................")
                AddHTML(vbCrLf & GetTextField("OperatorOpening", Basket))
            End If

            EndHTML()

            ' A trailing backslash is removed before the file name is added, so folder C:\R\ gives
            ' C:\R\ followed by DescriptionString, a space, the language code and .htm. If the
            ' folder no longer exists, the page is neither shown, printed nor saved.
            SN = lblFolder.Text
            If Microsoft.VisualBasic.Right(SN, 1) = "\" Then SN = Microsoft.VisualBasic.Left(SN, SN.Length - 1)
            If fso.FolderExists(SN) Then SendToPrinterAndSave(SN & "\" & DescriptionString & " " & LangID(L) & ".htm")

        Next
        Bsk.MoveNext()
        Bsk.Close()
        Basket.Close()
        ' CurrentLanguage is restored for the rest of the program; the value returned is the
        ' report folder, not the HTML.
        CurrentLanguage = CurCult
        Return SN

    End Function

End Class
