<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintout))
        Me.chkOperator = New System.Windows.Forms.CheckBox
        Me.chkBarcode = New System.Windows.Forms.CheckBox
        Me.chkDescription = New System.Windows.Forms.CheckBox
        Me.chkEnter = New System.Windows.Forms.CheckBox
        Me.chkTime = New System.Windows.Forms.CheckBox
        Me.chkOK = New System.Windows.Forms.CheckBox
        Me.chkBaskNUmber = New System.Windows.Forms.CheckBox
        Me.chkVerifier = New System.Windows.Forms.CheckBox
        Me.pnlLanguage = New System.Windows.Forms.Panel
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.chkDeutsch = New System.Windows.Forms.CheckBox
        Me.chkFrançais = New System.Windows.Forms.CheckBox
        Me.chkEspañol = New System.Windows.Forms.CheckBox
        Me.chkItaliano = New System.Windows.Forms.CheckBox
        Me.chkEnglish = New System.Windows.Forms.CheckBox
        Me.lblLanguage = New System.Windows.Forms.Label
        Me.pnlVisits = New System.Windows.Forms.Panel
        Me.chkAccessories = New System.Windows.Forms.CheckBox
        Me.chkAlarms = New System.Windows.Forms.CheckBox
        Me.chkMinMax = New System.Windows.Forms.CheckBox
        Me.chkInstruments = New System.Windows.Forms.CheckBox
        Me.chkDuration = New System.Windows.Forms.CheckBox
        Me.chkPositionDescription = New System.Windows.Forms.CheckBox
        Me.lblVisits = New System.Windows.Forms.Label
        Me.lblTimeFormat = New System.Windows.Forms.Label
        Me.pnlTimeFormat = New System.Windows.Forms.Panel
        Me.optHHMM = New System.Windows.Forms.RadioButton
        Me.optMMSS = New System.Windows.Forms.RadioButton
        Me.optHHMMSS = New System.Windows.Forms.RadioButton
        Me.lblDateFormat = New System.Windows.Forms.Label
        Me.pnlDateFormat = New System.Windows.Forms.Panel
        Me.optTimeOnly = New System.Windows.Forms.RadioButton
        Me.optGeneralDate = New System.Windows.Forms.RadioButton
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.chkPrint = New System.Windows.Forms.CheckBox
        Me.chkSave = New System.Windows.Forms.CheckBox
        Me.cmdFont = New System.Windows.Forms.Button
        Me.pnlType = New System.Windows.Forms.Panel
        Me.optVerbose = New System.Windows.Forms.RadioButton
        Me.optCompact = New System.Windows.Forms.RadioButton
        Me.lblType = New System.Windows.Forms.Label
        Me.lblFormat = New System.Windows.Forms.Label
        Me.pnlFormat = New System.Windows.Forms.Panel
        Me.cboPadding = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboSpacing = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkColors = New System.Windows.Forms.CheckBox
        Me.chkBorders = New System.Windows.Forms.CheckBox
        Me.FontSelector = New System.Windows.Forms.FontDialog
        Me.FolderBrowser = New System.Windows.Forms.FolderBrowserDialog
        Me.lblFolder = New System.Windows.Forms.Label
        Me.Worker = New System.ComponentModel.BackgroundWorker
        Me.PageSetup = New System.Windows.Forms.PageSetupDialog
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PrintDoc = New System.Drawing.Printing.PrintDocument
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.cboPrinter = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdSettings = New System.Windows.Forms.Button
        Me.cmdLayout = New System.Windows.Forms.Button
        Me.tmrPrintout = New System.Windows.Forms.Timer(Me.components)
        Me.pnlLanguage.SuspendLayout()
        Me.pnlVisits.SuspendLayout()
        Me.pnlTimeFormat.SuspendLayout()
        Me.pnlDateFormat.SuspendLayout()
        Me.pnlType.SuspendLayout()
        Me.pnlFormat.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkOperator
        '
        Me.chkOperator.AutoSize = True
        Me.chkOperator.Location = New System.Drawing.Point(282, 53)
        Me.chkOperator.Name = "chkOperator"
        Me.chkOperator.Size = New System.Drawing.Size(77, 17)
        Me.chkOperator.TabIndex = 0
        Me.chkOperator.Text = "Operator"
        Me.chkOperator.UseVisualStyleBackColor = True
        '
        'chkBarcode
        '
        Me.chkBarcode.AutoSize = True
        Me.chkBarcode.Location = New System.Drawing.Point(282, 76)
        Me.chkBarcode.Name = "chkBarcode"
        Me.chkBarcode.Size = New System.Drawing.Size(73, 17)
        Me.chkBarcode.TabIndex = 1
        Me.chkBarcode.Text = "Barcode"
        Me.chkBarcode.UseVisualStyleBackColor = True
        '
        'chkDescription
        '
        Me.chkDescription.AutoSize = True
        Me.chkDescription.Checked = True
        Me.chkDescription.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDescription.Location = New System.Drawing.Point(282, 99)
        Me.chkDescription.Name = "chkDescription"
        Me.chkDescription.Size = New System.Drawing.Size(90, 17)
        Me.chkDescription.TabIndex = 2
        Me.chkDescription.Text = "Description"
        Me.chkDescription.UseVisualStyleBackColor = True
        '
        'chkEnter
        '
        Me.chkEnter.AutoSize = True
        Me.chkEnter.Checked = True
        Me.chkEnter.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEnter.Location = New System.Drawing.Point(282, 122)
        Me.chkEnter.Name = "chkEnter"
        Me.chkEnter.Size = New System.Drawing.Size(70, 17)
        Me.chkEnter.TabIndex = 3
        Me.chkEnter.Text = "Entered"
        Me.chkEnter.UseVisualStyleBackColor = True
        '
        'chkTime
        '
        Me.chkTime.AutoSize = True
        Me.chkTime.Checked = True
        Me.chkTime.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTime.Location = New System.Drawing.Point(282, 145)
        Me.chkTime.Name = "chkTime"
        Me.chkTime.Size = New System.Drawing.Size(92, 17)
        Me.chkTime.TabIndex = 4
        Me.chkTime.Text = "Time in line"
        Me.chkTime.UseVisualStyleBackColor = True
        '
        'chkOK
        '
        Me.chkOK.AutoSize = True
        Me.chkOK.Checked = True
        Me.chkOK.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOK.Location = New System.Drawing.Point(282, 168)
        Me.chkOK.Name = "chkOK"
        Me.chkOK.Size = New System.Drawing.Size(91, 17)
        Me.chkOK.TabIndex = 5
        Me.chkOK.Text = "OK Column"
        Me.chkOK.UseVisualStyleBackColor = True
        '
        'chkBaskNUmber
        '
        Me.chkBaskNUmber.AutoSize = True
        Me.chkBaskNUmber.Checked = True
        Me.chkBaskNUmber.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBaskNUmber.Location = New System.Drawing.Point(282, 191)
        Me.chkBaskNUmber.Name = "chkBaskNUmber"
        Me.chkBaskNUmber.Size = New System.Drawing.Size(114, 17)
        Me.chkBaskNUmber.TabIndex = 6
        Me.chkBaskNUmber.Text = "Basket Number"
        Me.chkBaskNUmber.UseVisualStyleBackColor = True
        '
        'chkVerifier
        '
        Me.chkVerifier.AutoSize = True
        Me.chkVerifier.Location = New System.Drawing.Point(282, 214)
        Me.chkVerifier.Name = "chkVerifier"
        Me.chkVerifier.Size = New System.Drawing.Size(211, 17)
        Me.chkVerifier.TabIndex = 7
        Me.chkVerifier.Text = "Nom et signature du vérificateur"
        Me.chkVerifier.UseVisualStyleBackColor = True
        '
        'pnlLanguage
        '
        Me.pnlLanguage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLanguage.Controls.Add(Me.CheckBox2)
        Me.pnlLanguage.Controls.Add(Me.chkDeutsch)
        Me.pnlLanguage.Controls.Add(Me.chkFrançais)
        Me.pnlLanguage.Controls.Add(Me.chkEspañol)
        Me.pnlLanguage.Controls.Add(Me.chkItaliano)
        Me.pnlLanguage.Controls.Add(Me.chkEnglish)
        Me.pnlLanguage.Location = New System.Drawing.Point(522, 70)
        Me.pnlLanguage.Name = "pnlLanguage"
        Me.pnlLanguage.Size = New System.Drawing.Size(114, 152)
        Me.pnlLanguage.TabIndex = 8
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(16, 123)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(75, 17)
        Me.CheckBox2.TabIndex = 6
        Me.CheckBox2.Text = "Svenska"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'chkDeutsch
        '
        Me.chkDeutsch.AutoSize = True
        Me.chkDeutsch.Location = New System.Drawing.Point(16, 100)
        Me.chkDeutsch.Name = "chkDeutsch"
        Me.chkDeutsch.Size = New System.Drawing.Size(72, 17)
        Me.chkDeutsch.TabIndex = 5
        Me.chkDeutsch.Text = "Deutsch"
        Me.chkDeutsch.UseVisualStyleBackColor = True
        '
        'chkFrançais
        '
        Me.chkFrançais.AutoSize = True
        Me.chkFrançais.Location = New System.Drawing.Point(16, 77)
        Me.chkFrançais.Name = "chkFrançais"
        Me.chkFrançais.Size = New System.Drawing.Size(73, 17)
        Me.chkFrançais.TabIndex = 4
        Me.chkFrançais.Text = "Français"
        Me.chkFrançais.UseVisualStyleBackColor = True
        '
        'chkEspañol
        '
        Me.chkEspañol.AutoSize = True
        Me.chkEspañol.Location = New System.Drawing.Point(16, 54)
        Me.chkEspañol.Name = "chkEspañol"
        Me.chkEspañol.Size = New System.Drawing.Size(70, 17)
        Me.chkEspañol.TabIndex = 3
        Me.chkEspañol.Text = "Español"
        Me.chkEspañol.UseVisualStyleBackColor = True
        '
        'chkItaliano
        '
        Me.chkItaliano.AutoSize = True
        Me.chkItaliano.Location = New System.Drawing.Point(16, 31)
        Me.chkItaliano.Name = "chkItaliano"
        Me.chkItaliano.Size = New System.Drawing.Size(69, 17)
        Me.chkItaliano.TabIndex = 1
        Me.chkItaliano.Text = "Italiano"
        Me.chkItaliano.UseVisualStyleBackColor = True
        '
        'chkEnglish
        '
        Me.chkEnglish.AutoSize = True
        Me.chkEnglish.Checked = True
        Me.chkEnglish.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEnglish.Location = New System.Drawing.Point(16, 8)
        Me.chkEnglish.Name = "chkEnglish"
        Me.chkEnglish.Size = New System.Drawing.Size(66, 17)
        Me.chkEnglish.TabIndex = 0
        Me.chkEnglish.Text = "English"
        Me.chkEnglish.UseVisualStyleBackColor = True
        '
        'lblLanguage
        '
        Me.lblLanguage.AutoSize = True
        Me.lblLanguage.Location = New System.Drawing.Point(519, 54)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(104, 13)
        Me.lblLanguage.TabIndex = 9
        Me.lblLanguage.Text = "Report Language"
        '
        'pnlVisits
        '
        Me.pnlVisits.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlVisits.Controls.Add(Me.chkAccessories)
        Me.pnlVisits.Controls.Add(Me.chkAlarms)
        Me.pnlVisits.Controls.Add(Me.chkMinMax)
        Me.pnlVisits.Controls.Add(Me.chkInstruments)
        Me.pnlVisits.Controls.Add(Me.chkDuration)
        Me.pnlVisits.Controls.Add(Me.chkPositionDescription)
        Me.pnlVisits.Location = New System.Drawing.Point(282, 267)
        Me.pnlVisits.Name = "pnlVisits"
        Me.pnlVisits.Size = New System.Drawing.Size(354, 139)
        Me.pnlVisits.TabIndex = 10
        '
        'chkAccessories
        '
        Me.chkAccessories.AutoSize = True
        Me.chkAccessories.Location = New System.Drawing.Point(165, 106)
        Me.chkAccessories.Name = "chkAccessories"
        Me.chkAccessories.Size = New System.Drawing.Size(93, 17)
        Me.chkAccessories.TabIndex = 5
        Me.chkAccessories.Text = "Accessories"
        Me.chkAccessories.UseVisualStyleBackColor = True
        '
        'chkAlarms
        '
        Me.chkAlarms.AutoSize = True
        Me.chkAlarms.Checked = True
        Me.chkAlarms.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAlarms.Location = New System.Drawing.Point(15, 106)
        Me.chkAlarms.Name = "chkAlarms"
        Me.chkAlarms.Size = New System.Drawing.Size(66, 17)
        Me.chkAlarms.TabIndex = 4
        Me.chkAlarms.Text = "Alarms"
        Me.chkAlarms.UseVisualStyleBackColor = True
        '
        'chkMinMax
        '
        Me.chkMinMax.AutoSize = True
        Me.chkMinMax.Location = New System.Drawing.Point(44, 83)
        Me.chkMinMax.Name = "chkMinMax"
        Me.chkMinMax.Size = New System.Drawing.Size(72, 17)
        Me.chkMinMax.TabIndex = 3
        Me.chkMinMax.Text = "Min Max"
        Me.chkMinMax.UseVisualStyleBackColor = True
        '
        'chkInstruments
        '
        Me.chkInstruments.AutoSize = True
        Me.chkInstruments.Checked = True
        Me.chkInstruments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInstruments.Location = New System.Drawing.Point(15, 60)
        Me.chkInstruments.Name = "chkInstruments"
        Me.chkInstruments.Size = New System.Drawing.Size(131, 17)
        Me.chkInstruments.TabIndex = 2
        Me.chkInstruments.Text = "Instrument Values"
        Me.chkInstruments.UseVisualStyleBackColor = True
        '
        'chkDuration
        '
        Me.chkDuration.AutoSize = True
        Me.chkDuration.Checked = True
        Me.chkDuration.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDuration.Location = New System.Drawing.Point(15, 37)
        Me.chkDuration.Name = "chkDuration"
        Me.chkDuration.Size = New System.Drawing.Size(103, 17)
        Me.chkDuration.TabIndex = 1
        Me.chkDuration.Text = "Visit Duration"
        Me.chkDuration.UseVisualStyleBackColor = True
        '
        'chkPositionDescription
        '
        Me.chkPositionDescription.AutoSize = True
        Me.chkPositionDescription.Location = New System.Drawing.Point(15, 14)
        Me.chkPositionDescription.Name = "chkPositionDescription"
        Me.chkPositionDescription.Size = New System.Drawing.Size(138, 17)
        Me.chkPositionDescription.TabIndex = 0
        Me.chkPositionDescription.Text = "Position Description"
        Me.chkPositionDescription.UseVisualStyleBackColor = True
        '
        'lblVisits
        '
        Me.lblVisits.AutoSize = True
        Me.lblVisits.Location = New System.Drawing.Point(279, 251)
        Me.lblVisits.Name = "lblVisits"
        Me.lblVisits.Size = New System.Drawing.Size(37, 13)
        Me.lblVisits.TabIndex = 11
        Me.lblVisits.Text = "Visits"
        '
        'lblTimeFormat
        '
        Me.lblTimeFormat.AutoSize = True
        Me.lblTimeFormat.Location = New System.Drawing.Point(279, 427)
        Me.lblTimeFormat.Name = "lblTimeFormat"
        Me.lblTimeFormat.Size = New System.Drawing.Size(79, 13)
        Me.lblTimeFormat.TabIndex = 13
        Me.lblTimeFormat.Text = "Time Format"
        '
        'pnlTimeFormat
        '
        Me.pnlTimeFormat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTimeFormat.Controls.Add(Me.optHHMM)
        Me.pnlTimeFormat.Controls.Add(Me.optMMSS)
        Me.pnlTimeFormat.Controls.Add(Me.optHHMMSS)
        Me.pnlTimeFormat.Location = New System.Drawing.Point(282, 443)
        Me.pnlTimeFormat.Name = "pnlTimeFormat"
        Me.pnlTimeFormat.Size = New System.Drawing.Size(109, 93)
        Me.pnlTimeFormat.TabIndex = 12
        '
        'optHHMM
        '
        Me.optHHMM.AutoSize = True
        Me.optHHMM.Location = New System.Drawing.Point(15, 63)
        Me.optHHMM.Name = "optHHMM"
        Me.optHHMM.Size = New System.Drawing.Size(64, 17)
        Me.optHHMM.TabIndex = 2
        Me.optHHMM.TabStop = True
        Me.optHHMM.Text = "HH:MM"
        Me.optHHMM.UseVisualStyleBackColor = True
        '
        'optMMSS
        '
        Me.optMMSS.AutoSize = True
        Me.optMMSS.Location = New System.Drawing.Point(15, 37)
        Me.optMMSS.Name = "optMMSS"
        Me.optMMSS.Size = New System.Drawing.Size(64, 17)
        Me.optMMSS.TabIndex = 1
        Me.optMMSS.TabStop = True
        Me.optMMSS.Text = "MM:SS"
        Me.optMMSS.UseVisualStyleBackColor = True
        '
        'optHHMMSS
        '
        Me.optHHMMSS.AutoSize = True
        Me.optHHMMSS.Checked = True
        Me.optHHMMSS.Location = New System.Drawing.Point(15, 14)
        Me.optHHMMSS.Name = "optHHMMSS"
        Me.optHHMMSS.Size = New System.Drawing.Size(85, 17)
        Me.optHHMMSS.TabIndex = 0
        Me.optHHMMSS.TabStop = True
        Me.optHHMMSS.Text = "HH:MM:SS"
        Me.optHHMMSS.UseVisualStyleBackColor = True
        '
        'lblDateFormat
        '
        Me.lblDateFormat.AutoSize = True
        Me.lblDateFormat.Location = New System.Drawing.Point(431, 427)
        Me.lblDateFormat.Name = "lblDateFormat"
        Me.lblDateFormat.Size = New System.Drawing.Size(78, 13)
        Me.lblDateFormat.TabIndex = 15
        Me.lblDateFormat.Text = "Date Format"
        '
        'pnlDateFormat
        '
        Me.pnlDateFormat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDateFormat.Controls.Add(Me.optTimeOnly)
        Me.pnlDateFormat.Controls.Add(Me.optGeneralDate)
        Me.pnlDateFormat.Location = New System.Drawing.Point(434, 443)
        Me.pnlDateFormat.Name = "pnlDateFormat"
        Me.pnlDateFormat.Size = New System.Drawing.Size(202, 67)
        Me.pnlDateFormat.TabIndex = 14
        '
        'optTimeOnly
        '
        Me.optTimeOnly.AutoSize = True
        Me.optTimeOnly.Location = New System.Drawing.Point(13, 36)
        Me.optTimeOnly.Name = "optTimeOnly"
        Me.optTimeOnly.Size = New System.Drawing.Size(81, 17)
        Me.optTimeOnly.TabIndex = 1
        Me.optTimeOnly.TabStop = True
        Me.optTimeOnly.Text = "Time only"
        Me.optTimeOnly.UseVisualStyleBackColor = True
        '
        'optGeneralDate
        '
        Me.optGeneralDate.AutoSize = True
        Me.optGeneralDate.Checked = True
        Me.optGeneralDate.Location = New System.Drawing.Point(13, 13)
        Me.optGeneralDate.Name = "optGeneralDate"
        Me.optGeneralDate.Size = New System.Drawing.Size(101, 17)
        Me.optGeneralDate.TabIndex = 0
        Me.optGeneralDate.TabStop = True
        Me.optGeneralDate.Text = "General Date"
        Me.optGeneralDate.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(474, 638)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 36)
        Me.cmdClose.TabIndex = 16
        Me.cmdClose.Text = "Cancel"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(561, 638)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 36)
        Me.cmdOK.TabIndex = 17
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(16, 564)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(152, 23)
        Me.cmdSave.TabIndex = 18
        Me.cmdSave.Text = "Save to folder"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'chkPrint
        '
        Me.chkPrint.AutoSize = True
        Me.chkPrint.Location = New System.Drawing.Point(16, 466)
        Me.chkPrint.Name = "chkPrint"
        Me.chkPrint.Size = New System.Drawing.Size(112, 17)
        Me.chkPrint.TabIndex = 20
        Me.chkPrint.Text = "Send to Printer"
        Me.chkPrint.UseVisualStyleBackColor = True
        '
        'chkSave
        '
        Me.chkSave.AutoSize = True
        Me.chkSave.Checked = True
        Me.chkSave.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSave.Location = New System.Drawing.Point(16, 489)
        Me.chkSave.Name = "chkSave"
        Me.chkSave.Size = New System.Drawing.Size(163, 17)
        Me.chkSave.TabIndex = 21
        Me.chkSave.Text = "Save the produced Files"
        Me.chkSave.UseVisualStyleBackColor = True
        '
        'cmdFont
        '
        Me.cmdFont.Location = New System.Drawing.Point(178, 228)
        Me.cmdFont.Name = "cmdFont"
        Me.cmdFont.Size = New System.Drawing.Size(69, 32)
        Me.cmdFont.TabIndex = 22
        Me.cmdFont.Text = "Font"
        Me.cmdFont.UseVisualStyleBackColor = True
        '
        'pnlType
        '
        Me.pnlType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlType.Controls.Add(Me.optVerbose)
        Me.pnlType.Controls.Add(Me.optCompact)
        Me.pnlType.Location = New System.Drawing.Point(16, 122)
        Me.pnlType.Name = "pnlType"
        Me.pnlType.Size = New System.Drawing.Size(231, 100)
        Me.pnlType.TabIndex = 23
        Me.pnlType.Visible = False
        '
        'optVerbose
        '
        Me.optVerbose.AutoSize = True
        Me.optVerbose.Checked = True
        Me.optVerbose.Location = New System.Drawing.Point(10, 35)
        Me.optVerbose.Name = "optVerbose"
        Me.optVerbose.Size = New System.Drawing.Size(72, 17)
        Me.optVerbose.TabIndex = 1
        Me.optVerbose.TabStop = True
        Me.optVerbose.Text = "Verbose"
        Me.optVerbose.UseVisualStyleBackColor = True
        '
        'optCompact
        '
        Me.optCompact.AutoSize = True
        Me.optCompact.Location = New System.Drawing.Point(10, 12)
        Me.optCompact.Name = "optCompact"
        Me.optCompact.Size = New System.Drawing.Size(76, 17)
        Me.optCompact.TabIndex = 0
        Me.optCompact.Text = "Compact"
        Me.optCompact.UseVisualStyleBackColor = True
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(16, 106)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(77, 13)
        Me.lblType.TabIndex = 24
        Me.lblType.Text = "Report Type"
        Me.lblType.Visible = False
        '
        'lblFormat
        '
        Me.lblFormat.AutoSize = True
        Me.lblFormat.Location = New System.Drawing.Point(16, 251)
        Me.lblFormat.Name = "lblFormat"
        Me.lblFormat.Size = New System.Drawing.Size(89, 13)
        Me.lblFormat.TabIndex = 26
        Me.lblFormat.Text = "Report Format"
        '
        'pnlFormat
        '
        Me.pnlFormat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFormat.Controls.Add(Me.cboPadding)
        Me.pnlFormat.Controls.Add(Me.Label2)
        Me.pnlFormat.Controls.Add(Me.cboSpacing)
        Me.pnlFormat.Controls.Add(Me.Label1)
        Me.pnlFormat.Controls.Add(Me.chkColors)
        Me.pnlFormat.Controls.Add(Me.chkBorders)
        Me.pnlFormat.Location = New System.Drawing.Point(16, 267)
        Me.pnlFormat.Name = "pnlFormat"
        Me.pnlFormat.Size = New System.Drawing.Size(231, 139)
        Me.pnlFormat.TabIndex = 25
        '
        'cboPadding
        '
        Me.cboPadding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPadding.FormattingEnabled = True
        Me.cboPadding.Location = New System.Drawing.Point(120, 102)
        Me.cboPadding.MaxDropDownItems = 12
        Me.cboPadding.Name = "cboPadding"
        Me.cboPadding.Size = New System.Drawing.Size(78, 21)
        Me.cboPadding.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(117, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 37)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Padding"
        '
        'cboSpacing
        '
        Me.cboSpacing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSpacing.FormattingEnabled = True
        Me.cboSpacing.Location = New System.Drawing.Point(10, 104)
        Me.cboSpacing.MaxDropDownItems = 12
        Me.cboSpacing.Name = "cboSpacing"
        Me.cboSpacing.Size = New System.Drawing.Size(78, 21)
        Me.cboSpacing.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 37)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Spacing"
        '
        'chkColors
        '
        Me.chkColors.AutoSize = True
        Me.chkColors.Checked = True
        Me.chkColors.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkColors.Location = New System.Drawing.Point(10, 37)
        Me.chkColors.Name = "chkColors"
        Me.chkColors.Size = New System.Drawing.Size(88, 17)
        Me.chkColors.TabIndex = 1
        Me.chkColors.Text = "Use Colors"
        Me.chkColors.UseVisualStyleBackColor = True
        '
        'chkBorders
        '
        Me.chkBorders.AutoSize = True
        Me.chkBorders.Location = New System.Drawing.Point(10, 14)
        Me.chkBorders.Name = "chkBorders"
        Me.chkBorders.Size = New System.Drawing.Size(71, 17)
        Me.chkBorders.TabIndex = 0
        Me.chkBorders.Text = "Borders"
        Me.chkBorders.UseVisualStyleBackColor = True
        '
        'lblFolder
        '
        Me.lblFolder.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFolder.Location = New System.Drawing.Point(13, 600)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(623, 16)
        Me.lblFolder.TabIndex = 27
        Me.lblFolder.Text = "Folder"
        '
        'Worker
        '
        Me.Worker.WorkerReportsProgress = True
        '
        'PageSetup
        '
        Me.PageSetup.EnableMetric = True
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'PrintDoc
        '
        '
        'PrintPreviewDialog1
        '
        '
        '
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'cboPrinter
        '
        Me.cboPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrinter.FormattingEnabled = True
        Me.cboPrinter.Location = New System.Drawing.Point(187, 566)
        Me.cboPrinter.MaxDropDownItems = 12
        Me.cboPrinter.Name = "cboPrinter"
        Me.cboPrinter.Size = New System.Drawing.Size(270, 21)
        Me.cboPrinter.TabIndex = 29
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(184, 550)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Printer"
        '
        'cmdSettings
        '
        Me.cmdSettings.Location = New System.Drawing.Point(474, 564)
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(162, 23)
        Me.cmdSettings.TabIndex = 32
        Me.cmdSettings.Text = "Settings"
        Me.cmdSettings.UseVisualStyleBackColor = True
        '
        'cmdLayout
        '
        Me.cmdLayout.Location = New System.Drawing.Point(474, 535)
        Me.cmdLayout.Name = "cmdLayout"
        Me.cmdLayout.Size = New System.Drawing.Size(162, 23)
        Me.cmdLayout.TabIndex = 33
        Me.cmdLayout.Text = "Layout"
        Me.cmdLayout.UseVisualStyleBackColor = True
        '
        'frmPrintout
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(648, 686)
        Me.Controls.Add(Me.cmdLayout)
        Me.Controls.Add(Me.cmdSettings)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboPrinter)
        Me.Controls.Add(Me.lblFolder)
        Me.Controls.Add(Me.lblFormat)
        Me.Controls.Add(Me.pnlFormat)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.pnlType)
        Me.Controls.Add(Me.cmdFont)
        Me.Controls.Add(Me.chkSave)
        Me.Controls.Add(Me.chkPrint)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblDateFormat)
        Me.Controls.Add(Me.pnlDateFormat)
        Me.Controls.Add(Me.lblTimeFormat)
        Me.Controls.Add(Me.pnlTimeFormat)
        Me.Controls.Add(Me.lblVisits)
        Me.Controls.Add(Me.pnlVisits)
        Me.Controls.Add(Me.lblLanguage)
        Me.Controls.Add(Me.pnlLanguage)
        Me.Controls.Add(Me.chkVerifier)
        Me.Controls.Add(Me.chkBaskNUmber)
        Me.Controls.Add(Me.chkOK)
        Me.Controls.Add(Me.chkTime)
        Me.Controls.Add(Me.chkEnter)
        Me.Controls.Add(Me.chkDescription)
        Me.Controls.Add(Me.chkBarcode)
        Me.Controls.Add(Me.chkOperator)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintout"
        Me.Text = "Basket Reports"
        Me.pnlLanguage.ResumeLayout(False)
        Me.pnlLanguage.PerformLayout()
        Me.pnlVisits.ResumeLayout(False)
        Me.pnlVisits.PerformLayout()
        Me.pnlTimeFormat.ResumeLayout(False)
        Me.pnlTimeFormat.PerformLayout()
        Me.pnlDateFormat.ResumeLayout(False)
        Me.pnlDateFormat.PerformLayout()
        Me.pnlType.ResumeLayout(False)
        Me.pnlType.PerformLayout()
        Me.pnlFormat.ResumeLayout(False)
        Me.pnlFormat.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkOperator As System.Windows.Forms.CheckBox
    Friend WithEvents chkBarcode As System.Windows.Forms.CheckBox
    Friend WithEvents chkDescription As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnter As System.Windows.Forms.CheckBox
    Friend WithEvents chkTime As System.Windows.Forms.CheckBox
    Friend WithEvents chkOK As System.Windows.Forms.CheckBox
    Friend WithEvents chkBaskNUmber As System.Windows.Forms.CheckBox
    Friend WithEvents chkVerifier As System.Windows.Forms.CheckBox
    Friend WithEvents pnlLanguage As System.Windows.Forms.Panel
    Friend WithEvents chkItaliano As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnglish As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeutsch As System.Windows.Forms.CheckBox
    Friend WithEvents chkFrançais As System.Windows.Forms.CheckBox
    Friend WithEvents chkEspañol As System.Windows.Forms.CheckBox
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents pnlVisits As System.Windows.Forms.Panel
    Friend WithEvents lblVisits As System.Windows.Forms.Label
    Friend WithEvents lblTimeFormat As System.Windows.Forms.Label
    Friend WithEvents pnlTimeFormat As System.Windows.Forms.Panel
    Friend WithEvents lblDateFormat As System.Windows.Forms.Label
    Friend WithEvents pnlDateFormat As System.Windows.Forms.Panel
    Friend WithEvents optTimeOnly As System.Windows.Forms.RadioButton
    Friend WithEvents optGeneralDate As System.Windows.Forms.RadioButton
    Friend WithEvents optHHMM As System.Windows.Forms.RadioButton
    Friend WithEvents optMMSS As System.Windows.Forms.RadioButton
    Friend WithEvents optHHMMSS As System.Windows.Forms.RadioButton
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkAlarms As System.Windows.Forms.CheckBox
    Friend WithEvents chkMinMax As System.Windows.Forms.CheckBox
    Friend WithEvents chkInstruments As System.Windows.Forms.CheckBox
    Friend WithEvents chkDuration As System.Windows.Forms.CheckBox
    Friend WithEvents chkPositionDescription As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents chkPrint As System.Windows.Forms.CheckBox
    Friend WithEvents chkSave As System.Windows.Forms.CheckBox
    Friend WithEvents cmdFont As System.Windows.Forms.Button
    Friend WithEvents pnlType As System.Windows.Forms.Panel
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents lblFormat As System.Windows.Forms.Label
    Friend WithEvents pnlFormat As System.Windows.Forms.Panel
    Friend WithEvents optVerbose As System.Windows.Forms.RadioButton
    Friend WithEvents optCompact As System.Windows.Forms.RadioButton
    Friend WithEvents chkColors As System.Windows.Forms.CheckBox
    Friend WithEvents chkBorders As System.Windows.Forms.CheckBox
    Friend WithEvents cboPadding As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboSpacing As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FontSelector As System.Windows.Forms.FontDialog
    Friend WithEvents FolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblFolder As System.Windows.Forms.Label
    Friend WithEvents Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents PageSetup As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents cboPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdLayout As System.Windows.Forms.Button
    Friend WithEvents tmrPrintout As System.Windows.Forms.Timer
    Friend WithEvents chkAccessories As System.Windows.Forms.CheckBox
End Class
