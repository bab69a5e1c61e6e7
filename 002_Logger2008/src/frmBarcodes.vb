''' <summary>
''' Turns scanner readings into basket loading and unloading steps for a basket line. LabelArrived
''' stores each reading in a shared field and runs DoDisplay on the UI thread, where a small state
''' machine works. With no open basket it expects a basket label; it then collects piece codes until
''' the same label is read again, which moves the basket into LoadedBaskets. A reading equal to
''' UnloadingIdentifier makes the next reading be matched against the baskets on the last position
''' node. When bypass.txt exists in the application folder, the test buttons and a scripted reading
''' queue from that file are active.
''' </summary>
Public Class frmBarcodes
  ''' <summary>
  ''' Closed baskets in the order they were closed; refreshBasketList shows them in this order and
  ''' FindLoadedBasket searches it by number.
  ''' </summary>
  Friend LoadedBaskets As New List(Of CodesInBasket)
  Private Sub frmBarcodes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    'must not allow closing, only hiding by user action only
    SavePosition(Me)
    ' Only a close by the user is cancelled and turned into a hide, so the form and its state
    ' survive; other close reasons go through, and the position is saved either way.
    e.Cancel = (e.CloseReason = CloseReason.UserClosing)
    If e.Cancel Then Me.Hide()
  End Sub
  ''' <summary>
  ''' Controls whose Tag holds the source text that TagTranslator translates.
  ''' </summary>
  Private translates As New List(Of Object)
  Private Sub frmBarcodes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    SetPosition(Me)
    lstCodes.Items.Clear()
    translates = PopulateTranslationTags(Me, Nothing, Nothing, Nothing, Nothing)
    ' The status label's current text is stored in Tag and the label is added to the list by hand
    ' so it is translated too.
    lblStatus.Tag = lblStatus.Text
    translates.Add(lblStatus)
    Translator()
    BaseFont = lstCodes.Font.Size
    loadListBaskets()
    refreshBasketList()
    Dim s = gAppPath & "\bypass.txt"
    cmdLoad.Visible = IO.File.Exists(s)
    cmdInfo.Visible = cmdLoad.Visible
    ' Sizes the columns once at load; it must run after loadListBaskets because it indexes
    ' lstBaskets columns 0 and 1, which would not exist before.
    frmBarcodes_ResizeEnd(Nothing, Nothing)
  End Sub
  Private Sub loadListBaskets()
    lstBaskets.Columns.Clear()
    Dim h = lstBaskets.Columns.Add(gTR("Basket"))
    h.Width = 300
    h.TextAlign = HorizontalAlignment.Center
    h = lstBaskets.Columns.Add(gTR("Parts"))
    ' These widths are replaced at load by the ResizeEnd call, which sets 100 and the client width
    ' minus 120.
    h.Width = lstBaskets.ClientRectangle.Width - 350
    lstBaskets.Items.Clear()
  End Sub
  Private Sub Translator()
    TagTranslator(translates)
  End Sub
  Private Sub frmBarcodes_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
    lstCodes.Columns(0).Width = lstCodes.ClientRectangle.Width
    lstBaskets.Columns(0).Width = 100
    lstBaskets.Columns(1).Width = lstBaskets.ClientRectangle.Width - 120
    lstPieces.Columns(0).Width = lstPieces.ClientRectangle.Width - 20
  End Sub
  Private Sub cmdHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHide.Click
    Me.Hide()
  End Sub

  Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
    txtUnload.Clear()
    txtUnload.Visible = False
    lstCodes.Items.Clear()
  End Sub

  Private Sub trkFont_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trkFont.ValueChanged
    ' Font size is 6 points per trackbar step plus 6, so a value of 2 gives 18 points.
    Dim f As New Font(lstCodes.Font.FontFamily, (trkFont.Value * 6) + 6)
    Dim oldFont = lstCodes.Font
    lstCodes.Font = f
    ' The old font is disposed only after the new one is assigned, so the list never holds a
    ' disposed font.
    oldFont.Dispose()
  End Sub
  Private Sub enableTransferConveyor()
    Dim s = gAppPath & "\bypass.txt"
    If IO.File.Exists(s) Then
    Else
      ' Called each time a basket is added to LoadedBaskets; with bypass.txt present the output
      ' command is not sent.
      SendOutputCommand(data_41245.address, data_41245.LB, data_41245.CommandValue)
    End If
  End Sub
  Dim BaseFont As Single = 0
  Friend Sub refreshBasketList()
    lstPieces.Items.Clear()
    'first save curent selected basket
    Dim n As Integer = -1
    ' The selection is kept by row index, not by basket, and clamped after the rebuild: if row 4
    ' was selected and only 3 rows remain, row 2 is selected, and with no selection the first row
    ' is.
    If lstBaskets.SelectedItems.Count > 0 Then n = lstBaskets.SelectedItems(0).Index
    'populate using the sorted list
    lstBaskets.Items.Clear()
    For Each b In LoadedBaskets
      Dim li = lstBaskets.Items.Add(b.number.ToString)
      li.Tag = b
      Dim li2 = li.SubItems.Add(b.Pieces.Count.ToString)
    Next
    'select previous selection
    If lstBaskets.Items.Count > 0 Then
      If n = -1 Then n = 0
      If n > lstBaskets.Items.Count - 1 Then n = lstBaskets.Items.Count - 1
      lstBaskets.Items(n).Selected = True
    End If
  End Sub
  ''' <summary>
  ''' Linear search by number that returns the first match, or Nothing when no loaded basket has
  ''' that number.
  ''' </summary>
  Friend Function FindLoadedBasket(ByVal x As Integer) As CodesInBasket
    For Each b In LoadedBaskets
      If b.number = x Then Return b
    Next
    Return Nothing
  End Function
  Dim oneReading As String = ""
  Private unloadingBasket As Integer = 0
  Dim currentBasket As CodesInBasket = Nothing
  Dim pendingUnloaded As Boolean = False
  Private Sub DoDisplay(ByVal sender As Object, ByVal e As EventArgs)
    'populate the listview to have a "log" of incoming reading
    If Not Me.Visible Then
      ' A reading that arrives while the form is hidden shows it again, owned by frmLogger.
      Me.Show(frmLogger)
    End If
    Dim one = oneReading
    Dim c As Color = Color.Red, msg As String = ""
    ' Each # in Format becomes 0, giving a numeric format string whose length is the digit count:
    ' Format "###" gives "000", so basket 7 is written "007" and the last 3 characters of a
    ' reading hold the number.
    Dim F = Replace(data_41245.Format, "#", "0")
    Dim oneC As Color = Color.Red
    If IO.File.Exists(gAppPath & "\bypass.txt") Then
      ' In bypass mode the reading "Number 18" is replaced by the next scripted line, and the
      ' queue is reloaded from the file when it is empty.
      If one = "Number 18" Then
        If testCuve.Count = 0 Then readDebug()
        one = testCuve.First
        testCuve.RemoveAt(0)
      End If
    End If
    If pendingUnloaded Then
      pendingUnloaded = False
      'this reading should be a basket number
      If one Like data_41245.LeadIdentifier & data_41245.Format Then
        Dim b As Integer = Val(Strings.Right(one, F.Length))
        Dim tr As Basket = Nothing
        ' The last entry of PositionInfosByPosIndex is taken as the unloading node.
        Dim unloadNode = PositionInfosByPosIndex.Values.ToList.Last
        Dim unloadBaskets = unloadNode.Baskets
        For Each bk In unloadBaskets
          If bk.Number = b Then
            tr = bk : Exit For
          End If
        Next
        If tr Is Nothing Then
          msg = "Could not find on unloading basket: " & b.ToString
        Else
          ' Only the first basket in the unloading node's list may be unloaded; any other is
          ' refused with a message naming the first one.
          If tr Is unloadBaskets.First Then
            If IO.File.Exists(gAppPath & "\bypass.txt") Then
              If Rnd() > 0.5 Then
                Dim r As New Alarm()
                r.Cause = "Just testing some alarm "
                tr.Alarms.Add(r)
                tr.Remark = True
              End If
            End If
            Dim nmsg = data_41245.OKmsg
            ' No remark shows OKmsg in green; a remark without alarms shows the basket
            ' Description; with alarms it shows BADmsg plus one line per alarm with its cause and
            ' Triggered value.
            If tr.Remark Then
              If tr.Alarms.Count = 0 Then
                nmsg = tr.Description
              Else
                nmsg = data_41245.BADmsg
                For Each A In tr.Alarms
                  nmsg &= vbCrLf & A.Cause & " " & A.Triggered
                Next
              End If
            Else
              c = Color.Navy
              oneC = Color.Green
            End If
            ' The basket is removed from its node's basket list, found through the node Tag, and
            ' from gBaskets only when AtNode is set.
            If tr.AtNode IsNot Nothing Then
              Dim cui As clsNodeInfo = tr.AtNode.Tag
              cui.Baskets.Remove(tr)
              gBaskets.Remove(tr)
            End If
            msg = "Basket " & one & vbCrLf & nmsg
          Else
            msg = "This basket is not first on Unloading, please unload this basket first: " & unloadBaskets.First.Number
          End If
        End If
        txtUnload.ForeColor = oneC
        txtUnload.Text = msg
        ' A matching unloading reading ends here, so its result goes only to txtUnload, and
        ' lblStatus and lstCodes stay unchanged.
        Return
      Else
        ' pendingUnloaded was already cleared, so a wrong reading here also ends the wait for an
        ' unloading basket.
        msg = "Expected basket number reading on Unloading! got: " & one
      End If
    Else
      If one = data_41245.UnloadingIdentifier Then
        ' Unloading is refused while a basket is still open on loading.
        If currentBasket IsNot Nothing Then
          msg = "Unfinished basket, please read the basket label for basket " & currentBasket.number
        Else
          pendingUnloaded = True
          msg = "Waiting for basket number on Unloading."
          c = Color.Navy
        End If
        txtUnload.Clear()
        txtUnload.Visible = pendingUnloaded
      Else
        txtUnload.Visible = False
        If currentBasket Is Nothing Then
          'normal situation, we expect the basket identifier
          If one Like data_41245.LeadIdentifier & data_41245.Format Then
            ' Mid drops the lead identifier and the rest is converted to Integer.
            Dim b As Integer = Mid(one, data_41245.LeadIdentifier.Length + 1)
            ' When loading is full, only a basket that is already loaded may be read again to
            ' refill it; any other basket number is refused.
            If LoadedBaskets.Count = MaximumBasketsOnLoading Then
              For Each cb In LoadedBaskets
                If cb.number = b Then
                  GoTo Proceed
                End If
              Next
              msg = "Maximum baskets on loading = " & MaximumBasketsOnLoading & "!"
              GoTo Comunicate
            End If
Proceed:
            'check with in use baskets
            If data_41245.BasketsInUse.Contains(b) Then
              'if the currentBasket is on loaded baskets then remove it to wait for recompletion
              Dim lb = FindLoadedBasket(b)
              ' Reading a loaded basket again takes it off the list, so it is added back with its
              ' new pieces when it is closed.
              If lb IsNot Nothing Then LoadedBaskets.Remove(lb)
              refreshBasketList()
              currentBasket = New CodesInBasket(b)
              msg = "Basket waiting for pieces: " & one
              c = Color.Navy
            Else
              msg = "The basket is not in use: " & one
              GoTo Comunicate
            End If
          Else
            msg = "Expected basket number reading on Loading! got: " & one
            GoTo Comunicate
          End If
        Else
          Dim currBasketNum = currentBasket.number
          Dim currBasket = data_41245.LeadIdentifier & currBasketNum.ToString(F)
          If one Like data_41245.LeadIdentifier & data_41245.Format Then
            ' Only the open basket's own label closes it; a different basket label while one is
            ' open is refused.
            If one = currBasket Then
              'basket close
              Dim lb = FindLoadedBasket(currBasketNum)
              If lb IsNot Nothing Then LoadedBaskets.Remove(lb)
              ' With RejectZeroPieces set, an empty basket is dropped, yet currentBasket is still
              ' cleared below.
              If currentBasket.Pieces.Count = 0 AndAlso data_41245.RejectZeroPieces Then
                msg = "The current basket is not added because no pieces have been read: " & currBasketNum
              Else
                LoadedBaskets.Add(currentBasket)
                refreshBasketList()
                enableTransferConveyor()
                msg = "Added basket to list: " & currBasketNum
                c = Color.Navy
              End If
              currentBasket = Nothing
              ' Removes log entries from the end back to and including this basket's opening
              ' label, then skips adding the closing label; if that label is not found, the whole
              ' log is cleared and the closing reading is then logged.
              If chkClear.Checked Then
                While lstCodes.Items.Count > 0
                  Dim lvi = lstCodes.Items(lstCodes.Items.Count - 1)
                  Dim l = lvi.Text
                  lstCodes.Items.Remove(lvi)
                  If l = one Then GoTo Comunicate
                End While
              End If
            Else
              msg = "Unfinished basket, please read the basket label for basket " & currBasketNum
              GoTo Comunicate
            End If
          Else
            If one Like data_41245.PiecePattern Then
              If currentBasket.ContainsPieceCode(one) Then
                msg = "Duplicate piece reading discarded: " & one
                GoTo Comunicate
              Else
                ' When no piece is returned, msg as it stands after the call is shown on the
                ' status label.
                Dim pp = CheckIfPieceAllowed(one, currentBasket, msg)
                If pp Is Nothing Then
                  GoTo Comunicate
                Else
                  currentBasket.Pieces.Add(pp)
                  msg = "Basket " & currBasketNum & ". Total pieces = " & currentBasket.Pieces.Count
                  c = Color.Navy
                End If
              End If
            Else
              msg = "Unrecognized reading!: " & one
              GoTo Comunicate
            End If
          End If
        End If
        ' Only loading readings that pass the checks above reach the log, coloured by the outcome.
        Dim li = lstCodes.Items.Add(one)
        li.EnsureVisible()
        li.ForeColor = c
      End If
    End If
' Every path that does not return early shows msg here, red unless a step set another colour.
Comunicate:
    lblStatus.Text = msg
    lblStatus.ForeColor = c
  End Sub

  Private Sub cmdLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdLoad.Click
    'we have to use this button to simulate loading 
    If LoadedBaskets.Count = 0 Then Return
    ' Feeds the first loaded basket through a fixed sequence of instructions to one node, with
    ' 5-second pauses; the UI thread is blocked during each Sleep and DoEvents lets the lists
    ' repaint in between.
    Cursor.Current = Cursors.WaitCursor
    Dim basket = LoadedBaskets.First
    Dim Node = RobotAndLiftoutNodesByAddress(&HA0)
    setLatestReadCode(basket.number)
    InterpretParameterInstruction(Node, "[C0]", Now, False)
    InterpretParameterInstruction(Node, "[T0]", Now, False)
    InterpretParameterInstruction(Node, "[P1]", Now, False)
    refreshBasketList()
    Application.DoEvents()
    Threading.Thread.Sleep(5000)
    InterpretParameterInstruction(Node, "[T1]", Now, False)
    InterpretParameterInstruction(Node, "[P2]", Now, False)
    Application.DoEvents()
    Threading.Thread.Sleep(5000)
    InterpretParameterInstruction(Node, "[T2]", Now, False)
    InterpretParameterInstruction(Node, "[P3]", Now, False)
    Application.DoEvents()
    Threading.Thread.Sleep(5000)
    InterpretParameterInstruction(Node, "[T3]", Now, False)
    InterpretParameterInstruction(Node, "[P4]", Now, False)
    Application.DoEvents()
    Threading.Thread.Sleep(5000)
    InterpretParameterInstruction(Node, "[T4]", Now, False)
    InterpretParameterInstruction(Node, "[P5]", Now, False)
    Application.DoEvents()
    Threading.Thread.Sleep(5000)
    InterpretParameterInstruction(Node, "[T5]", Now, False)
    InterpretParameterInstruction(Node, "[P6]", Now, False)
    InterpretParameterInstruction(Node, "[u6]", Now, False)
    Application.DoEvents()
    lblStatus.Text = " Unloaded w/o destroying"
    Cursor.Current = Cursors.Default
  End Sub

  Private Sub lstBaskets_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBaskets.ItemSelectionChanged
    'populate the pieces list
    If lstBaskets.SelectedItems.Count > 0 Then
      Dim lvi = lstBaskets.SelectedItems(0)
      ' Tag holds the CodesInBasket set in refreshBasketList.
      Dim b = DirectCast(lvi.Tag, CodesInBasket)
      lstPieces.Items.Clear()
      For Each p In b.Pieces
        lstPieces.Items.Add(p.Barcode)
      Next
    End If
  End Sub

  Private Sub cmdInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInfo.Click
    ' Returns when CurrentPath is empty; otherwise the scripted reading queue is reloaded.
    If CurrentPath().Length = 0 Then Return
    Dim sb As New Text.StringBuilder
    Dim s = IO.Path.GetDirectoryName(CurrentPath()) & "\Info.txt"
    readDebug()
  End Sub
  Private Sub readDebug()
    Dim s = gAppPath & "\bypass.txt"
    If IO.File.Exists(s) Then
      Dim f = IO.File.ReadAllText(s)
      ' Line feeds are removed and the text is split on carriage returns, so CRLF and CR line ends
      ' both work; blank lines stay as empty entries, and a missing file leaves the queue
      ' unchanged.
      f = Replace(f, Chr(10), "")
      testCuve = New List(Of String)
      For Each c In Split(f, Chr(13))
        testCuve.Add(c.Trim)
      Next
    End If
  End Sub
  Friend Sub LabelArrived(ByVal s As String)
    oneReading = s
    ' Invoke waits until DoDisplay has finished on the UI thread, so oneReading is not replaced by
    ' the caller while it is being handled.
    Me.Invoke(New EventHandler(AddressOf DoDisplay))
  End Sub
  Friend Sub CheckUnloadedBasket(ByVal n As Integer)
    unloadingBasket = n
  End Sub
  ''' <summary>
  ''' testCuve is the scripted reading queue, taken from the front by DoDisplay.
  ''' </summary>
  Private testCuve, testCouvercle, testConnectique As New List(Of String)

End Class
