' Shows the baskets held in the shared gBaskets list and, when a basket's selection changes, the
' visits of that basket with their entry, exit and elapsed time. On load the form restores its
' position, stores each control's design-time text in its Tag, translates from those tags, then
' fills the basket list. Closing saves both lists' column order and widths and the window
' position.
Option Explicit On
Imports System.Windows.Forms

Public Class frmCurrent

    Private cc As New List(Of Control)
    Private Loaded As Boolean = False
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub frmCurrent_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Dispose()
    End Sub

    Private Sub frmCurrent_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        basGlobal.SaveColumnOrderAndWidth(BasketsList, Me)
        basGlobal.SaveColumnOrderAndWidth(VisitsList, Me)
        basGlobal.SavePosition(Me)
    End Sub

    Private Sub frmCurrent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPosition(Me)
        LoadTranslationTags()
        Translate()

        LoadBaskets()
        Loaded = True
    End Sub

    Private Sub AddControlWithTextProperty(ByVal c As Control, ByVal cc As List(Of Control))
        Try
            c.Tag = c.Text
            cc.Add(c)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Collects only direct children of the form and of the four split panels; controls nested
    ''' deeper are not collected, so they are not translated. This must run before Translate,
    ''' because Tag must still hold the untranslated text.
    ''' </summary>
    Private Sub LoadTranslationTags()
        For Each c As Control In Me.Controls
            AddControlWithTextProperty(c, cc)
        Next

        For Each c As Control In SplitContainer1.Panel1.Controls
            AddControlWithTextProperty(c, cc)
        Next

        For Each c As Control In SplitContainer1.Panel2.Controls
            AddControlWithTextProperty(c, cc)
        Next

        For Each c As Control In SplitContainer2.Panel1.Controls
            AddControlWithTextProperty(c, cc)
        Next

        For Each c As Control In SplitContainer2.Panel2.Controls
            AddControlWithTextProperty(c, cc)
        Next

    End Sub

    ''' <summary>
    ''' Reads the source text from Tag rather than Text, so calling it again re-translates from the
    ''' original wording instead of from an earlier translation.
    ''' </summary>
    Friend Sub Translate()
        For Each c As Control In cc
            c.Text = gTR(c.Tag.ToString)
        Next
        basGlobal.LoadColumns(BasketsList, "N°|Code|Barcode|Description", Me)
        basGlobal.LoadColumns(VisitsList, "Position|Entered|Exited|Duration|Remark", Me)
    End Sub
    Private Sub LoadBaskets()
        BasketsList.Items.Clear()
        For Each Bask As Basket In PublicDictionariesListsObjects.gBaskets
            Dim i As ListViewItem = BasketsList.Items.Add(Bask.Number.ToString)
            ' LoadVists reads this Basket back from Tag, so each basket row must carry its Basket.
            i.Tag = Bask
            Dim si As ListViewItem.ListViewSubItem = i.SubItems.Add(Bask.Code.ToString)
            si = i.SubItems.Add(Bask.BarcodeLabel)
            si = i.SubItems.Add(Bask.Description)
        Next
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        LoadBaskets()
    End Sub


    Private Sub LoadVists(ByVal Bask As ListViewItem)
        Dim Basket As Basket = Bask.Tag
        Me.VisitsList.Items.Clear()
        For Each Visit As Visit In Basket.Visits
            Dim ListV As ListViewItem = Me.VisitsList.Items.Add(Visit.Position.Text)
            ListV.Tag = Visit.Position
            Dim lvi As ListViewItem.ListViewSubItem = ListV.SubItems.Add(Visit.Entered.ToString(basGlobal.DateFormat))
            Dim d As DateTime = basGlobal.gNow
            Dim t As String = ""
            ' A year above 1 means an exit time is set; otherwise the duration runs up to gNow.
            If Visit.Exited.Year > 1 Then
                d = Visit.Exited
                t = d.ToString("HH:mm:ss")
            Else
                t = basTranslator.gTR("not finished")
            End If
            lvi = ListV.SubItems.Add(t)
            t = ""
            Dim ts As TimeSpan = d - Visit.Entered
            ' Any positive span takes this branch, so hours always appear and may exceed 24: 90
            ' minutes gives TotalHours 1.5, floored to 1, showing "01:30:00".
            If ts.TotalHours > 0 Then
                Dim h As Double = Math.Floor(ts.TotalHours)
                t = h.ToString("00") & ":"
            ElseIf ts.Hours > 0 Then
                Dim h As Integer = ts.Hours
                t = h.ToString("00") & ":"
            End If
            Dim m As Integer = ts.Minutes
            t = t & m.ToString("00") & ":"
            Dim s As Integer = ts.Seconds
            t = t & s.ToString("00")
            lvi = ListV.SubItems.Add(t)
        Next
    End Sub

    ''' <summary>
    ''' The event also fires when an item is deselected, and e.Item is passed either way.
    ''' </summary>
    Private Sub BasketsList_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles BasketsList.ItemSelectionChanged
        LoadVists(e.Item)
    End Sub


End Class
