' Shows flag indexes 01 to 64 against each Robot and Liftout element of the loaded XML document,
' in a mode that callers set through the shared Mode field before opening the form. GetFlags
' builds a dictionary per element keyed by two-digit index, and LoadFlags turns it into ListView
' rows and sized columns. A mouse-down records the row and cell under the cursor, and both
' EnableControls and the double-click handler read them. In "Select" mode a double-click stores
' the row's index in SelectedIndex and closes with OK only when that index is free for the Robot
' element. Otherwise it selects the flag's node in the main tree.
Option Explicit On

Imports System.Xml

Public Class frmFlags

    ''' <summary>
    ''' Shared so callers set it before showing the form. "Select" picks a free index, "Show"
    ''' enables OK as a close button, and any other value browses with OK disabled.
    ''' </summary>
    Friend Shared Mode As String

    ''' <summary>
    ''' Only flags belonging to this element can be picked in Select mode.
    ''' </summary>
    Friend Robot As XmlElement
    ''' <summary>
    ''' The two-digit index picked in Select mode; it is cleared on load and on cancel.
    ''' </summary>
    Friend Shared SelectedIndex As String

	''' <summary>
	''' Stays False during Load, so the chkHide change made there does not reload the list and
	''' EnableControls does nothing.
	''' </summary>
	Private Loaded As Boolean
    ''' <summary>
    ''' Both CurrLi and CurrLsi are reset on every mouse press, so a click on empty space clears
    ''' them.
    ''' </summary>
    Private CurrLi As System.Windows.Forms.ListViewItem
    Private CurrLsi As System.Windows.Forms.ListViewItem.ListViewSubItem

    ''' <summary>
    ''' Rebuilt by each LoadFlags; EnableControls reads the Robot's flags from here.
    ''' </summary>
    Private ff As Dictionary(Of XmlElement, Dictionary(Of String, clsFlag)) = GetFlags()
    Private c As Color

	Public Sub New()
		' This call is required by the Windows Form Designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.
	End Sub

	Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

		' In Select mode the form is not closed here.
		SelectedIndex = ""

		If Mode <> "Select" Then
			Me.Close()
		End If

	End Sub

	Private Sub frmFlags_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

	End Sub

	Private Sub frmFlags_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

		' Pairs with SetPosition in Load.
		SavePosition(Me)

	End Sub

	Private Sub frmFlags_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

		' Cleared first so that setting chkHide below does not trigger a second LoadFlags.
		Loaded = False

		SetPosition(Me)

		' In Select mode every index is listed, used or not, and the filter cannot be turned on.
		chkHide.Checked = Mode <> "Select"
		chkHide.Enabled = Mode <> "Select"

		Translate()
		LoadFlags()

		SelectedIndex = ""

		Loaded = True

		' Runs after Loaded is set, because EnableControls returns early while Loaded is False.
		EnableControls()

	End Sub

	Friend Sub Translate()

		If Mode = "Select" Then
			Me.Text = gTR("Double-click to select a flag index")
		Else
			Me.Text = gTR("Defined Flags") & " - " & gTR("Double-click to show a flag")
		End If

		' Each control's Tag holds the key passed to gTR.
		chkHide.Text = gTR(chkHide.Tag.ToString)
		cmdRefresh.Text = gTR(cmdRefresh.Tag.ToString)
		cmdCancel.Text = gTR(cmdCancel.Tag.ToString)

	End Sub

	Private Sub LoadFlags()

		Dim Line As String
		Dim f As clsFlag
		Dim g As Graphics
		Dim i As Integer

		' Without a document the list keeps its previous contents.
		If gDoc Is Nothing Then Return

		ff = GetFlags()

		' Used only to measure text for the column widths, and disposed at the end.
		g = Graphics.FromHwnd(lstFlags.Handle)

		lstFlags.Visible = False

		Dim cc As System.Windows.Forms.ListView.ColumnHeaderCollection = lstFlags.Columns
		With cc

			.Clear()

			.Add("Flag", gTR("Flag"))

			' The Sharing column exists only when there is more than one element, and the subitem
			' order below follows the same condition.
			If ff.Keys.Count > 1 Then .Add("Sharing", gTR("Sharing"))

			Dim h As String
			For Each Data As XmlElement In ff.Keys
				' E.g. a Robot with Number 2 gives the header "R2".
				h = Strings.Left(Data.Name, 1) & Data.GetAttribute("Number")
				.Add(h, h)
			Next

		End With

		Dim Lx As String = ""
		Dim li As System.Windows.Forms.ListViewItem
		Dim lsi As System.Windows.Forms.ListViewItem.ListViewSubItem

		With lstFlags.Items

			.Clear()

			' Matches the keys "01" to "64" that GetFlags creates for every element.
			For i = 1 To 64

				Line = ""

				' Line becomes the first non-empty description any element has for this index. It
				' only decides hiding and the Select marker.
				For Each Data As XmlElement In ff.Keys
					f = ff(Data)(i.ToString("00"))
					If f.Element IsNot Nothing Then Line &= f.Desc
					If Line.Length > 0 Then Exit For
				Next

				If chkHide.Checked AndAlso Line.Length = 0 Then Continue For

				' In Select mode unused indexes get a trailing "*", e.g. "07*"; otherwise the row
				' text is just the index.
				If Mode = "Select" Then
					If Line.Length = 0 Then
						Line = "*"
					Else
						Line = ""
					End If
				Else
					Line = ""
				End If

				Line = i.ToString("00") & Line

				li = .Add(i.ToString("00"), Line, "")
				' Needed so the per-cell colours set below take effect.
				li.UseItemStyleForSubItems = False

				Lx = ""
				Line = ""

				If ff.Keys.Count > 1 Then

					' A non-empty sharing text turns the whole row red.
					Line = SharedString(ff, i.ToString("00"))
					lsi = li.SubItems.Add(Line)
					li.ToolTipText = Line

					If Line.Length > 0 Then
						li.ForeColor = Color.Red
						lsi.ForeColor = Color.Red
					End If

				End If

				' Adds one cell per element, in the same key order as the headers. Its Tag keeps
				' the clsFlag for the double-click handler and EnableControls.
				For Each Data As XmlElement In ff.Keys
					f = ff(Data)(i.ToString("00"))
					If f.Element IsNot Nothing Then
						Line = f.Desc
					Else
						Line = ""
					End If
					lsi = li.SubItems.Add(Line)
					lsi.Tag = f
				Next

			Next

		End With

		Dim ft As New Font(lstFlags.Font, FontStyle.Regular)
        Dim ln As Integer
        Dim c As Color
        Dim n As Integer

        ' Column 0 is skipped and keeps its width. Every other column is at least 65 pixels wide
        ' (50 plus 15 padding).
        For n = 1 To lstFlags.Columns.Count - 1

            ln = 50

            Dim a As Integer = 0

            ' Rows cycle through light cyan, beige and white: row 1 has a Mod 3 = 1, row 2 has 2,
            ' row 3 has 0.
            For Each li In lstFlags.Items
                a = a + 1
                If a Mod 3 = 0 Then c = Color.White
                If a Mod 3 = 1 Then c = Color.LightCyan
                If a Mod 3 = 2 Then c = Color.Beige

                Line = li.SubItems(n).Text
                li.BackColor = c
                li.SubItems(n).BackColor = c

                Dim tsz As SizeF = g.MeasureString(Line, ft)
                Dim textWidth As Single = tsz.Width
                If textWidth > ln Then ln = CInt(textWidth)
            Next

            lstFlags.Columns(n).Width = ln + 15

        Next

		ft.Dispose()
		g.Dispose()

		lstFlags.Visible = True

	End Sub

	''' <summary>
	''' Joins the Shares entries of this index's flags across all elements with ", ". The result is
	''' empty when only one element exists.
	''' </summary>
	Friend Function SharedString(ByVal ff As Dictionary(Of XmlElement, Dictionary(Of String, clsFlag)), ByVal FlagIndex As String) As String

		SharedString = ""

		Dim Txt As String = ""
		Dim Line As String = ""
		Dim f As clsFlag
		Dim s As String, sx As String

		If ff.Keys.Count > 1 Then

			For Each Data As XmlElement In ff.Keys
				f = ff(Data)(FlagIndex)
				If f.Element IsNot Nothing Then
					For Each s In f.Shares
						' A "<=>" pair is skipped when its reverse, built from the last and first
						' three characters, is already present. E.g. "R01 <=> L02" is checked as
						' "L02 <=> R01". Plain entries are always appended.
						If InStr(s, " <=> ") > 0 Then
							sx = Strings.Right(s, 3) & " <=> " & Strings.Left(s, 3)
							If InStr(Txt, sx) = 0 Then
								Txt &= Line & s
								Line = ", "
							End If
						Else
							Txt &= Line & s
							Line = ", "
						End If
					Next
				End If
			Next

		End If

		SharedString = Txt

	End Function

    ''' <summary>
    ''' Robot elements come first, then Liftout, in document order. Each gets a clsFlag for every
    ''' key "01" to "64", which LoadFlags and SharedString rely on.
    ''' </summary>
    Friend Function GetFlags() As Dictionary(Of XmlElement, Dictionary(Of String, clsFlag))

        Dim c As XmlNodeList

        GetFlags = New Dictionary(Of XmlElement, Dictionary(Of String, clsFlag))
        For Each LiftOut As String In Split("Robot Liftout", " ")
            c = gDoc.GetElementsByTagName(LiftOut)
            For Each Robot As XmlElement In c
                GetFlags.Add(Robot, New Dictionary(Of String, clsFlag))
                For FlagIndex As Integer = 1 To 64
                    GetFlags.Item(Robot).Add(FlagIndex.ToString("00"), New clsFlag(Robot, FlagIndex.ToString("00")))
                Next
            Next
        Next

    End Function

	Private Sub chkHide_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHide.CheckedChanged
		If Loaded = False Then Exit Sub
		LoadFlags()
	End Sub

	Private Sub lstFlags_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFlags.DoubleClick

		EnableControls()

		If Mode <> "Select" Then

			' Browse mode uses the clicked cell's clsFlag. If it has an element, the matching tree
			' node is selected and scrolled into view.
			If CurrLsi IsNot Nothing Then

				Try

					If CurrLsi.Tag IsNot Nothing Then

						Dim f As clsFlag = CurrLsi.Tag

						If f.Element IsNot Nothing Then
							Dim n As TreeNode = NodePerXML(f.Element)
							If n IsNot Nothing Then
								frmMain.tvwBox.SelectedNode = n
								n.EnsureVisible()
							End If
						End If

					End If

				Catch ex As Exception
					' Errors are shown only when gExec is False.
					If gExec = False Then MsgBox(ex.Message)
				End Try

			End If

		Else

			' Reuses the OK logic to store the index, then closes with OK only if EnableControls
			' left the button enabled for this row.
			cmdOK_Click(cmdOK, New System.EventArgs)
            EnableControls()

            If cmdOK.Enabled Then
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If

		End If

	End Sub

	Private Sub lstFlags_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstFlags.MouseDown

        Dim ht As ListViewHitTestInfo = lstFlags.HitTest(e.Location)

        CurrLi = Nothing
		CurrLsi = Nothing

        If ht.Item IsNot Nothing Then
			CurrLi = ht.Item
		End If
        If ht.SubItem IsNot Nothing Then
			CurrLsi = ht.SubItem
		End If

		EnableControls()

	End Sub

	Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
		LoadFlags()
	End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		If Mode <> "Select" Then
			Me.Close()
		Else
			' The first two characters drop the "*" marker from the row text.
			SelectedIndex = Strings.Left(CurrLi.Text, 2)
		End If
	End Sub

	Private Sub EnableControls()

		If Loaded = False Then
			Return
		End If

		If gDoc Is Nothing Then
			Return
		End If

		' By default OK is enabled only in Show mode; Select mode enables it below only for a free
		' index.
		cmdOK.Enabled = Mode = "Show"
		cmdOK.Text = gTR("OK")

		If Mode = "Select" Then

			' An element cell qualifies only when it belongs to Robot and has no flag element at
			' this index.
			If CurrLsi IsNot Nothing AndAlso CurrLsi.Tag IsNot Nothing Then
				Dim f As clsFlag = CurrLsi.Tag
				If f.Parent Is Robot Then
					If f.Element Is Nothing Then
						cmdOK.Enabled = True
						cmdOK.Text = gTR("Flag") & " " & f.Index
					End If
				End If
            Else
                ' Without a tagged cell, such as the index or Sharing column, the row's index is
                ' looked up in Robot's dictionary instead.
                If CurrLi IsNot Nothing Then
                    'CurrLi.Text is the two-digit flag index
                    If ff.ContainsKey(Robot) Then
                        Dim t As String = Strings.Left(CurrLi.Text, 2)
                        Dim f As clsFlag = ff(Robot)(t)
                        If f.Element Is Nothing Then
                            cmdOK.Enabled = True
                            cmdOK.Text = gTR("Flag") & " " & f.Index
                        End If
                    End If
                End If
            End If

		End If

	End Sub

	Private Sub lstFlags_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFlags.SelectedIndexChanged

	End Sub

End Class
