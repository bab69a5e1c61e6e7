' Shows the stored settings as a two-level tree of groups and settings, and lets the user change a
' setting by double-clicking it. On load the form restores its position, records and translates
' its captions, and then rebuilds the tree from the rSettings recordset. Group nodes carry the
' group name in Tag and setting nodes carry the setting name, so a double-click can find its
' record again. A saved change also updates the matching timer or property on frmLogger,
' frmInstruments, frmAlarms or usb.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Public Class frmSettings
#Region "Declarations"
	Dim ss As String = "Objects that affect baskets if in alarm"
	''' <summary>
	''' Holds the form and the controls whose text is translated; AddTranslatedControlsCollection
	''' fills it before TagTranslator reads it.
	''' </summary>
	Dim Translates As New List(Of Object)
	Dim Tips As New Dictionary(Of String, String)
#End Region

	Public Sub HelperExpandGroup(ByVal Group As String)
		Try
			' Group nodes are added with the raw group name as key, so Group must be that name and
			' not the translated caption; when there is no match the error is swallowed and
			' nothing expands.
			Dim nod As TreeNode = tvwBox.Nodes(Group)
			nod.Expand()
			tvwBox.SelectedNode = nod

			Refresh()
		Catch ex As Exception

		End Try
	End Sub

	Public Sub HelperContractAll()
		Dim nod As TreeNode
		For Each nod In tvwBox.Nodes
			' Passing False also collapses every child node, not only the top-level groups.
			nod.Collapse(False)
		Next
	End Sub
	Private Sub Form_Closed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
		SavePosition(Me)

		Me.Dispose()
	End Sub

	Private Sub AddTranslatedControlsCollection()
		Translates.Add(Me)

		'add all controls



		Translates.Add(cmdClose)


		' Stores each control's current text in its tag, so this has to run before Translator.
		PopulateTagsWithObjectText(Translates)

	End Sub

	Public Sub Translator()
		TagTranslator(Translates)
		' Rebuilds the tree after translation so that group captions, setting captions and
		' tooltips use the current language.
		LoadSettings()
	End Sub

	Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
		Close()
	End Sub

	Private Sub frmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		SetPosition(Me)

		AddTranslatedControlsCollection()
		Translator()
	End Sub

	Private Sub LoadSettings()
		Dim itemName As String
		Dim node As TreeNode
		Dim Groups As New Dictionary(Of String, TreeNode)
		Dim node0 As TreeNode
		Dim Setting As String
		Dim bRead As Boolean = True

		If frmLogger.tvwBox.Nodes.Count > 0 Then
			If gDoc.DocumentElement.GetElementsByTagName("Bar_Code_Reader").Count > 0 Then
				bRead = True
			End If
		End If


		tvwBox.ShowNodeToolTips = True

		Dim f As Font

		With tvwBox
			.BeginUpdate()
			With .Nodes
				.Clear()

				f = New System.Drawing.Font(tvwBox.Font, FontStyle.Bold)

				' Moves to the last record and then back to the first so the loop walks the whole
				' recordset from the top.
				rSettings.MoveLast(0)
				rSettings.MoveFirst()
				Do While (Not rSettings.EOF)
					itemName = rSettings.Fields("Group").Value.ToString
					Select Case itemName
						Case "Barcode"
							Debug.Print(rSettings.Fields("Setting").Value.ToString())
							' Barcode rows are skipped by jumping straight to MoveNext, so the
							' loop still advances past them.
							If Not bRead Then GoTo QQ
					End Select

					' Creates each group node only once, the first time its name appears; later
					' rows for the same group reuse it through Groups.
					If Groups.ContainsKey(itemName) = False Then
						node = tvwBox.Nodes.Add(itemName, gTR(itemName))
						node.NodeFont = f
						node.Tag = itemName
						Groups.Add(itemName, node)
					End If
					node0 = Groups.Item(itemName) ' tvwBox.Nodes(itemName)

					itemName = rSettings.Fields("Setting").Value.ToString

					Dim unit As String
					unit = rSettings.Fields("Unit").Value.ToString
					If unit.Length > 0 Then unit = " (" & gTR(unit) & ")"
					Dim n1 As TreeNode

					' The caption becomes "translated name = value (unit)", for example "Reading
					' Interval = 500 (ms)" when the unit field holds ms.
					n1 = node0.Nodes.Add(gTR(itemName) & " = " & rSettings.Fields("Value").Value.ToString & unit)

					Dim tipText As String = ""

					Dim tip As String
					Dim est As String
					Dim sss() As String

					tip = rSettings.Fields("Tip").Value.ToString
					tip = Replace(tip, vbCrLf, vbCr)

					' Line breaks are normalised to CR before splitting, so the tip "A" CRLF "B"
					' becomes gTR("A") CRLF gTR("B") CRLF, with each line translated on its own.
					sss = Split(tip, vbCr)

					Dim l As Integer
					For l = 0 To sss.Length - 1
						est = sss(l)
						tipText = tipText & gTR(est) & vbCrLf

					Next

					n1.Tag = itemName

					n1.ToolTipText = tipText

QQ:
					rSettings.MoveNext()
				Loop
			End With
			.EndUpdate()
		End With
	End Sub

	Private Sub tvwBox_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwBox.NodeMouseDoubleClick
		Dim node As TreeNode = e.Node
		' Only leaf nodes, which are settings, respond; group nodes have children and are ignored.
		If node.Nodes.Count = 0 Then
			Dim itemName As String
			itemName = node.Tag.ToString

			' Single quotes are doubled so that names containing an apostrophe still form a valid
			' filter.
			rSettings.FindFirst("Group='" & Replace(node.Parent.Tag.ToString, "'", "''") & "' AND Setting='" & Replace(itemName, "'", "''") & "'")

			If rSettings.NoMatch = False Then
				Dim unit As String
				Dim caption As String
				Dim Max As Integer
				Dim Min As Integer
				Dim Value As Integer

				unit = rSettings.Fields("Unit").Value.ToString
				If unit.Length > 0 Then unit = " (" & gTR(unit) & ")"
				tvwBox.Update()

				caption = gTR("Enter new value for") & " " & node.Text

				' the limits
				Min = CShort(Val(rSettings.Fields("Min").Value))
				Max = CShort(Val(rSettings.Fields("Max").Value))
				' the current value
				Try
					Value = Val(rSettings.Fields("Value").Value)
				Catch ex As Exception
					If Not gExec Then MsgBox(ex.Message)
				End Try

				If rSettings.Fields("Password").Value Then
					If Not EnsureSupervisor(True) Then
						Exit Sub
					End If
				End If

				' Repeats the lookup so the current record is the chosen setting again when Type
				' is read and rSettings is passed to SaveInixSetting.
				rSettings.FindFirst("Group='" & Replace(node.Parent.Tag.ToString, "'", "''") & "' AND Setting='" & Replace(itemName, "'", "''") & "'")
				Dim Type As String = rSettings.Fields("Type").Value.ToString
				If Type = "ZeroOrOne" Then
					' Toggles the value: 1 becomes 0 and any other value becomes 1.
					If Value = 1 Then Value = 0 Else Value = 1
					SaveInixSetting(Value, rSettings)
					node.Text = gTR(itemName) & " = " & Value & unit
					If itemName = "Confirm barcode for baskets queue" Then
						frmLogger.cmdBarcodes.Visible = Not (Value = 0)
					End If
				ElseIf Type = "Color" Then
					' Colours are stored as ARGB integers, so the dialog opens on the current
					' colour and saves the integer form of the new one.
					colorDialog.Color = Color.FromArgb(Value)
					If colorDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
						Dim y As Color = colorDialog.Color
						Value = y.ToArgb
						SaveInixSetting(Value, rSettings)
						node.Text = gTR(itemName) & " = " & Value & unit
						Select Case itemName
							Case "Tree background color"
								frmLogger.tvwBox.BackColor = Color.FromArgb(Value)
						End Select
					End If
				ElseIf Type = "Integer" Then
					Value = GetUserIntegerInput(Min, Max, Value.ToString, caption, itemName)
					' Saves only values of at least Min; with Min 1, a result of 0 is neither
					' saved nor applied.
					If Value > (Min - 1) Then
						SaveInixSetting(Value, rSettings)
						node.Text = gTR(itemName) & " = " & Value & unit
						Select Case itemName
							Case "Request Setpoint every"
								If Value = 0 Then
									frmLogger.tmrSetpoint.Enabled = False
								Else
									' Minutes are converted to milliseconds, so 5 gives 300000;
									' the timer runs only while a transmission is in progress.
									frmLogger.tmrSetpoint.Interval = (Value * 1000 * 60)
									frmLogger.tmrSetpoint.Enabled = TransMissionOngoing
								End If
							Case "Save Value Interval"
								If Value > 0 Then frmLogger.tmrSaveValues.Interval = Value * 1000
							Case "Reading Interval"
								' This interval is used directly in milliseconds, while the
								' neighbouring intervals are seconds multiplied by 1000.
								If Value > 0 Then frmLogger.tmrTreat.Interval = Value
							Case "Check DaltaNor Device Interval"
								If Value > 0 Then frmLogger.tmrCheck.Interval = 1000 * Value
							Case "Instruments Form Refresh Interval"
								If Value > 0 Then frmInstruments.tmrRefresh.Interval = 1000 * Value
							Case "Alarms Form Refresh Interval"
								If Value > 0 Then frmAlarms.tmrRefresh.Interval = 1000 * Value
							Case "Main Form Refresh Interval"
								If Value > 0 Then frmLogger.tmrRefresh.Interval = 1000 * Value
							Case "Graph Refresh Interval"
								If Value > 0 Then frmInstruments.tmrGraph.Interval = 1000 * Value
							' VB cases do not fall through, so changing the flag number recomputes
							' the presence timer here.
							Case "Flag number for Logger presence"
								frmLogger.tmrLoggerPresent.Enabled = transmissionongoing AndAlso Value > 0
							Case "Frequency for sending Flag for Logger presence"
								If Value > 0 Then frmLogger.tmrLoggerPresent.Interval = 1000 * Value

								' Reads the stored flag number so the presence timer runs only
								' while a transmission is in progress and a positive flag is set.
								Dim FlagNumber As Integer = GetInixSetting("Logger", "Flag number for Logger presence")

								frmLogger.tmrLoggerPresent.Enabled = transmissionongoing AndAlso FlagNumber > 0

							Case "Filter instrument values"
								usb.FilterSeconds = Value
								Exit Select
						End Select
					End If
				End If

				If itemName = "Label Associations" Then
					' Runs for every type of setting and reloads the document in the main form.
					frmLogger.OpenFile(DocPath)
				End If


				tvwBox.Update()
			End If
		End If
	End Sub

	Private Sub Form_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		Select Case e.KeyChar
			' Pressing Escape closes the form, and marking the key as handled stops further
			' processing.
			Case Chr(Keys.Escape)
				Close()
				e.Handled = True
		End Select
	End Sub

	Private Sub tvwBox_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBox.AfterSelect

	End Sub
End Class
