' Moves program data between this application and an external programmer over USB, through a
' LoggerDevice held in the module. USB_Transfer_PRG_PC pulls a listing from the device into the
' element's ReceivedFile child and returns it. USB_Transfer_PC_PRG pushes the checked pages of a
' robot or lift-out element, framing each line with a NUL and a rolling sequence byte. Both call
' FindLogger when no device is known yet, then set mAddress from the element's Number before
' sending, because SendWithWait, SendWithRet and GetPassword all address mAddress on the shared
' device. Progress and errors go to the main form's text box through PrintText.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Text
Imports DaltaNor
Imports System.Xml

Module basUSB
   ''' <summary>
   ''' Set by FindLogger; each transfer repeats the search while it is False and gives up if it
   ''' stays False.
   ''' </summary>
   Public FoundUSBdevice As Boolean
   ''' <summary>
   ''' Raised while a transfer runs; the push path lowers it again on completion or abort.
   ''' </summary>
   Public TransMissionOngoing As Boolean

   Private sb As New StringBuilder
   ''' <summary>
   ''' Device shared by every send and receive below; each FindLogger call replaces it.
   ''' </summary>
   Private mc As LoggerDevice
   Private Const cr = vbCrLf
   ''' <summary>
   ''' Bus address used by SendWithWait, derived from the element type and Number at the start of
   ''' each transfer, so the send helpers depend on a transfer having set it first.
   ''' </summary>
   Private mAddress As Byte

   Private BusyMsg As String = ""

   '****************************************************************************
   '*
   '*
   '* USB Procedures
   '*
   '*
   '****************************************************************************

   Public Function FindLogger() As Boolean
      ' A fresh device object replaces any earlier one, and its search result becomes the
      ' module-wide flag.
      mc = New LoggerDevice
      FoundUSBdevice = mc.lookForLogger
      Return FoundUSBdevice
   End Function

   Public Sub Initialize()
      ' Built once so both transfer directions can show the same not-responding advice when
      ' nothing arrives.
      BusyMsg = gTR("The Programmer is not responding") &
         cr & gTR("Maybe it is busy") &
         cr & gTR("Wait until the current program has finished") &
         cr &
         cr & gTR("Otherwise check that the Programmer is connected and switched on") &
         cr & gTR("Check the DaltaNor Device and cable!")
   End Sub

   ''' <summary>
   ''' Receives data until a chunk ends with "}", or until timeout seconds pass with no new chunk,
   ''' and returns the accumulated text with control codes 8 and 9 mapped back to Å and Ä. Returns
   ''' an empty string when no device is found, gDoc or mc is Nothing, Number is not numeric, or the
   ''' user cancels. Silent skips the confirmation and error boxes and leaves the text box
   ''' uncleared.
   ''' </summary>
   Public Function USB_Transfer_PRG_PC(ByVal xRobot As XmlElement,
     Optional ByVal Silent As Boolean = False) As String

      Dim f As Boolean = False
      Dim XMLText As String = ""
      Dim msg As String = ""
      Dim ans, CheckMessage As String
      Dim [iN] As Integer
      Dim TimeDateStarted As Date
      Dim timerStart As Double
      Dim tiniziato As Integer
      Dim Title As String = ""

      ans = ""
      If FoundUSBdevice = False Then FindLogger()
      ' Checked again because FindLogger may still fail.
      If FoundUSBdevice = False Then Return ""

      If gDoc Is Nothing Then Return ""

      If mc Is Nothing Then
         Return ""
      End If

      Title = frmMain.mnuProgrammerPC.Text

      XMLText = xRobot.GetAttribute("Number")
      ' A non-numeric Number stops before any traffic, since the bus address depends on it.
      If IsNumeric(XMLText) Then
         [iN] = xRobot.GetAttribute("Number")
      Else
         MsgBox(NodePerXML.Item(xRobot).Text & vbCrLf & gTR("Has no number assigned"), vbExclamation, Title)
         Return ""
      End If

      Dim strOut As New StringBuilder
      Dim ReceivedFile As XmlElement = xRobot.SelectSingleNode("ReceivedFile")
      ' The child is created up front so the received text can be stored without further checks;
      ' it stays in the document even when nothing arrives.
      If ReceivedFile Is Nothing Then
         ReceivedFile = xRobot.AppendChild(gDoc.CreateElement("ReceivedFile"))
      End If

      If Not Silent Then
         frmMain.txtBox.Text = ""
      End If
      frmMain.txtBox.ForeColor = Color.Navy

      If xRobot.Name = "Robot" Then
         XMLText = gTR("Robot")
      Else
         XMLText = gTR("Lift-out")
      End If

      ' [iN].ToString("00") pads the number, so 3 is shown as 03.
      msg = gTR("Please confirm") & vbCrLf & Title &
         vbCrLf & XMLText & " " & [iN].ToString("00") &
         vbCrLf & NodePerXML.Item(xRobot).Text

      If Silent Then
         PrintText(XMLText & vbCrLf, 0, False, False, False, "Blue", 0)
      Else
         ' vbDefaultButton2 puts the focus on Cancel, so pressing Enter aborts.
         If MsgBox(msg, vbQuestion + vbOKCancel + vbCritical + vbDefaultButton2, Title) = vbCancel Then
            Return ""
         End If
      End If

      ' Each element takes two addresses: Robot 1 gives 160, Robot 3 gives 160 + 2*2 = 164,
      ' Liftout 1 gives 128. The result must fit in a Byte, which holds for Robot numbers up to 48
      ' and Liftout numbers up to 64.
      If xRobot.Name = "Robot" Then
         mAddress = 160 + 2 * ([iN] - 1)
      ElseIf xRobot.Name = "Liftout" Then
         mAddress = 128 + 2 * ([iN] - 1)
      End If

      TransMissionOngoing = True
      Cursor.Current = Cursors.WaitCursor

      ' Timer counts seconds since midnight. timerStart is reset by every non-empty chunk, so
      ' timeout measures idle time rather than total time.
      timerStart = Microsoft.VisualBasic.Timer

      ' Clean Buffers
      XMLText = mc.getFileNoWait()
      SendWithWait(Chr(&H1B) & "%" & Chr(0))

      Dim lastSeq As Integer = -1
      Dim seq As Integer = 0
      CheckMessage = ""
      ' Five idle seconds normally. A lift-out gets 180 until the opening "{" arrives, then drops
      ' back to 5.
      Dim timeout As Integer = 5

      tiniziato = Microsoft.VisualBasic.Timer
      If xRobot.Name = "Liftout" Then timeout = 180
      Do
         XMLText = ""
         ' Until anything arrives for a lift-out, each pass sleeps a second and shows the
         ' countdown; for example, 12 seconds after starting it shows 180 - 12 = 168.
         If xRobot.Name = "Liftout" AndAlso strOut.ToString.Length = 0 Then
            System.Threading.Thread.Sleep(1000)
            frmMain.txtBox.Text = gTR("Waiting for Lift-out to finish") & "..."
            PrintText(vbCrLf & gTR("Seconds remaining for timeout:") & " " & (timeout - CInt(Microsoft.VisualBasic.Timer - tiniziato)).ToString, 0, False, False, False, "Black", 0)
            frmMain.Refresh()
         End If

         Try
            ' A failing read leaves XMLText empty, and the pass counts as idle.
            XMLText = mc.getString()
         Catch ex As Exception
         End Try

         ' Keep-alive: the device's PING is answered with "192PING" and adds nothing to the
         ' output.
         If XMLText = "   PING" Then
            XMLText = "192" & "PING"
            SendWithWait(XMLText & vbNullChar)
            XMLText = ""
         ElseIf XMLText.Length > 0 Then
            ' A lone "\" sets f, which turns off sequence checking for later chunks; any other
            ' single character clears it.
            If XMLText.Length = 1 Then
               f = (XMLText = "\")
            Else
               If Not f Then
                  ' A chunk whose second-last character is NUL carries a sequence byte last. Both
                  ' are stripped and lastSeq advances, wrapping 255 to 0. A chunk ending in a bare
                  ' NUL only loses the NUL and keeps the previous seq. Either kind resets timeout
                  ' to 5.
                  If Mid(XMLText, XMLText.Length - 1, 1) = Chr(0) Then
                     timeout = 5
                     If lastSeq = 255 Then
                        lastSeq = 0
                     Else
                        lastSeq = lastSeq + 1
                     End If
                     seq = Asc(Right(XMLText, 1))
                     XMLText = Left(XMLText, XMLText.Length - 2)
                  ElseIf Right(XMLText, 1) = Chr(0) Then
                     timeout = 5
                     XMLText = Left(XMLText, XMLText.Length - 1)
                  End If

                  ' Trace: with lastSeq 4, a chunk with seq 5 raises lastSeq to 5 and matches. A
                  ' repeat of 5 raises lastSeq to 6; seq = lastSeq - 1, so the text is dropped and
                  ' lastSeq returns to 5. Any other mismatch is shown in red unless Silent, the
                  ' text is kept, and lastSeq resyncs to seq.
                  If seq <> lastSeq Then
                     ' A 255 arriving while 0 is expected is a repeat across the wrap-around.
                     If lastSeq = 0 And seq = 255 Then
                        lastSeq = 255
                        XMLText = ""
                     ElseIf seq = lastSeq - 1 Then
                        lastSeq = seq
                        XMLText = ""
                     Else
                        If Not Silent Then
                           msg = vbCrLf & seq & "<>" & lastSeq &
                              " (" & XMLText & ")"
                           PrintText(msg, 0, True, False, False, Color.Red.Name, 0)
                        End If
                        lastSeq = seq
                     End If
                  End If
               End If
            End If
         End If
         ' Year 1 is the default Date value, meaning the start has not been seen yet. The first
         ' "{" in the buffer plus this chunk starts the clock and clears the box.
         If TimeDateStarted.Year = 1 AndAlso
            InStr(strOut.ToString() & XMLText, "{") > 0 Then
            frmMain.txtBox.Text = ""
            TimeDateStarted = Now

            msg = gTR("Transfer Started") & " " &
               frmMain.mnuProgrammerPC.Text & vbCrLf &
               gTR(xRobot.Name) & " "

            msg &= gTR("Number") & " " & [iN] &
               ", " & xRobot.GetAttribute("N") & vbCrLf

            PrintText(msg, 0, False, False, False, Color.Blue.Name, 0)
            frmMain.txtBox.Refresh()
            If xRobot.Name = "Liftout" Then timeout = 5
         End If
         strOut.Append(XMLText)

         If XMLText.Length > 0 Then
            timerStart = Microsoft.VisualBasic.Timer
            ' One dot per chunk once started; Year > 2000 shows that TimeDateStarted has been set.
            If TimeDateStarted.Year > 2000 Then PrintText(". ", 0, False, False, False, "Black", 0)
            ' A chunk ending in "}" is the end marker and stops receiving at once.
            If Right(XMLText, 1) = "}" Then Exit Do
         End If
         If xRobot.Name = "Liftout" Then
            ' After an idle timeout with nothing received, a lift-out is sent the same
            ' escape-backslash sequence that the push path sends when the user stops, and the loop
            ' then ends.
            If strOut.ToString.Length = 0 AndAlso
               Microsoft.VisualBasic.Timer > timerStart + timeout Then
               SendWithWait(Chr(&H1B) & "\" & Chr(0))
            End If
         End If
      Loop While Microsoft.VisualBasic.Timer < timerStart + timeout

      ' Ending by timeout rather than "}" prints a warning, but whatever arrived is still
      ' returned.
      If Right(XMLText, 1) <> "}" Then
         PrintText(vbCrLf & vbCrLf & gTR("Some problems encountered in transmission"),
            0, True, False, False, Color.Red.Name, 0)
      End If
      Cursor.Current = Cursors.Default

      ' When nothing was received at all, the busy advice is printed, and it is also shown in a
      ' box unless Silent.
      If strOut.ToString = "" Then
         PrintText(vbCrLf & BusyMsg, 0, True, False, False, Color.Red.Name, 0)
         If Not Silent Then MsgBox(gTR("Some problems encountered in transmission") &
            vbCrLf & vbCrLf & BusyMsg, vbInformation, Title)
      Else
         ' The text is stored in ReceivedFile with a timestamp only when the start marker was
         ' seen.
         If TimeDateStarted.Year > 2000 Then
            ans = vbCrLf & gTR("Duration") & " = " &
            Math.Round(Now.Subtract(TimeDateStarted).TotalSeconds, 1).ToString & " " &
            gTR("seconds") & vbCrLf
            PrintText(vbCrLf & vbCrLf & Title & " " & gTR("End of Transfer") & ans, 0, True, False, False, Color.Blue.Name, 0)

            ReceivedFile.SetAttribute("DateTime", Now.ToString)
            ReceivedFile.InnerText = strOut.ToString
         End If
      End If

      XMLText = strOut.ToString
      ' Reverses the mapping in USB_Transfer_PC_PRG, where a leading Å or Ä is replaced by control
      ' code 8 or 9.
      XMLText = Replace(XMLText, Chr(&H8), "Å")
      XMLText = Replace(XMLText, Chr(&H9), "Ä")

      Cursor.Current = Cursors.Default
      Return XMLText

   End Function

   ''' <summary>
   ''' Sends every checked "R" page of xRobot to the device, plus its checked Messages and, for
   ''' robots only, PrcNames, after confirmations and an edit handshake. Each page goes out as
   ''' sequenced frames followed by a save command. Pages confirmed with "}" are unticked in the
   ''' tree and dropped, and the rest are resent in further passes until none remain or the stop
   ''' button is hidden.
   ''' </summary>
   Public Sub USB_Transfer_PC_PRG(ByVal xRobot As XmlElement)
      Dim NextString As String
      Dim PageStartTime As Date
      Dim [iN] As Integer
      Dim msg, ans As String

      If FoundUSBdevice = False Then FindLogger()
      If FoundUSBdevice = False Then Exit Sub

      If gDoc Is Nothing Then Exit Sub

      If mc Is Nothing Then
         Exit Sub
      End If

      ' A missing or non-numeric Number makes the Integer conversion throw; its message is shown
      ' and nothing is sent.
      Try
         [iN] = xRobot.GetAttribute("Number")
      Catch ex As Exception
         MsgBox(ex.Message)
         Exit Sub
      End Try

      frmMain.txtBox.Text = ""
      Dim title As String = frmMain.mnuPCProgrammer.Text
      Dim MessagesPage As New List(Of String)
      ' Keyed by page name and holding that page's framed lines; this is the queue that the send
      ' loop drains.
      Dim codeChecksums As New Dictionary(Of String, List(Of String))
      ' Tree node for each page name, used to untick the page after a confirmed save.
      Dim PageToProcess As New Dictionary(Of String, TreeNode)
      Dim pageName As String = ""
      ' Item counts per type for the confirmation box: R pages are counted by their T attribute,
      ' and Messages and PrcNames by line.
      Dim NumberOfPages As New Dictionary(Of String, Integer)
      Dim type As String = ""
      Dim ModifiedItems As New List(Of TreeNode)
      Dim selNode As XmlElement = CType(frmMain.tvwBox.SelectedNode.Tag, clsNodeInfo).XMLelement
      Dim CommentedInstructions As New List(Of XmlElement)
      Dim SelectionFile As XmlElement

      If selNode.Name = "I" Or selNode.Name = "D" Then
         selNode = selNode.ParentNode
      End If

      ' Page names come from tree node text and feed PageToProcess.Add, so two checked pages with
      ' the same text would throw on the duplicate key.
      For Each SelectionFile In xRobot.GetElementsByTagName("R")
         Dim nodo As TreeNode = NodePerXML.Item(SelectionFile)
         type = SelectionFile.GetAttribute("T")
         If SelectionFile.GetAttribute("Checked") = "1" Then
            If Not NumberOfPages.ContainsKey(type) Then NumberOfPages.Add(type, 0)
            NumberOfPages(type) += 1

            Dim ProgramPage As New List(Of String)
            pageName = nodo.Text
            PageToProcess.Add(pageName, nodo)

            For Each xElem As XmlElement In SelectionFile.GetElementsByTagName("I")
               ' Commented instructions are left out of the page and counted for a later warning;
               ' lines starting with § are dropped without notice.
               If xElem.GetAttribute("Commented") <> "1" Then
                  Dim strtmp As String = xElem.GetAttribute("A")
                  If Left(strtmp, 1) <> "§" Then
                     ' A leading Å or Ä becomes control code 8 or 9, and the receiving side maps
                     ' them back. Each line is prefixed with STX (Chr 2).
                     If strtmp.StartsWith("Å") Then Mid(strtmp, 1, 1) = Chr(&H8)
                     If strtmp.StartsWith("Ä") Then Mid(strtmp, 1, 1) = Chr(&H9)
                     ProgramPage.Add(Chr(&H2) & strtmp)
                  End If
               Else
                  CommentedInstructions.Add(xElem)
               End If
            Next

            If Not codeChecksums.ContainsKey(pageName) Then
               codeChecksums.Add(pageName, ProgramPage)
            End If
         End If
      Next

      ' now the Messages
      Dim msgPage As New List(Of String)
      Dim fileUp As String

      ' Messages is processed for both element types, and PrcNames only for "Robot". Lines of both
      ' go into the single msgPage: STX, then "*" or "P", the X attribute, the cleaned text and a
      ' CR.
      For Each fileUp In Split("Messages PrcNames", " ")
         If fileUp = "Messages" OrElse
            xRobot.Name = "Robot" Then
            If fileUp = "Messages" Then
               type = "*"
            Else
               type = "P"
            End If
            Dim ThisPage As XmlNode = xRobot.SelectSingleNode("descendant::" & fileUp)
            If Not ThisPage Is Nothing Then
               SelectionFile = CType(ThisPage, XmlElement)
               Dim nodo As TreeNode = NodePerXML.Item(SelectionFile)
               If SelectionFile.GetAttribute("Checked") = "1" Then
                  PageToProcess.Add(fileUp, nodo)
                  If Not NumberOfPages.ContainsKey(fileUp) Then NumberOfPages.Add(fileUp, 0)

                  For Each xElem As XmlElement In SelectionFile.GetElementsByTagName("D")
                     Dim msgtmp As String = xElem.GetAttribute("D")
                     ' The text passes through the cleaner before framing; a True result records
                     ' the node so the user can be warned and shown which items changed.
                     If CleanFromUnsupportedCharactersAndTruncate(msgtmp, True) Then
                        ModifiedItems.Add(nodo)
                     End If
                     msgPage.Add(Chr(&H2) & type & xElem.GetAttribute("X") & msgtmp & Chr(&HD))
                     NumberOfPages(fileUp) += 1
                  Next
               End If
            Else
               If Not gExec Then Stop
            End If
         End If
      Next

      ' Messages and PrcNames travel together under the one "Messages" key.
      If msgPage.Count > 0 Then codeChecksums.Add("Messages", msgPage)

      If codeChecksums.Count = 0 Then
         msg = gTR("Nothing to Transfer") & " " & frmMain.mnuPCProgrammer.Text &
         vbCrLf & gTR(xRobot.Name) & " "

         msg &= gTR("Number") & " " & [iN] & ", " &
            xRobot.GetAttribute("N") & vbCrLf
         msg &= gTR("To select items to transfer, use") & vbCrLf &
            frmMain.mnuToggle.Text & " Ctrl + Y"

         PrintText(msg & vbCrLf, 0, False, False, False, Color.Red.Name, 0)
      Else
         msg = ""
         ' For example, two checked pages of one type and 12 message lines give "type: 2 Items"
         ' and "Messages: 12 Items".
         For Each tmp As String In NumberOfPages.Keys
            msg &= vbCrLf & tmp &
               ": " & NumberOfPages.Item(tmp) &
               " " & gTR("Items")
         Next

         msg = gTR("Please confirm") & vbCrLf & title & vbCrLf &
            gTR(xRobot.Name) & " " &
               gTR("Number") & " " & [iN] & ", " &
               xRobot.GetAttribute("N") & vbCrLf & msg

         If MsgBox(msg, vbQuestion + vbOKCancel + vbCritical + vbDefaultButton2, title) = vbCancel Then
            GoTo aborted
         End If

         ' Answering No shows the commented instructions in the form before aborting.
         If CommentedInstructions.Count > 0 Then
            msg = gTR("There are commented lines in the routine/s selected for transfer") &
            " = " & CommentedInstructions.Count.ToString
            msg &= vbCrLf & gTR("Continue?")
            If MsgBox(msg, vbQuestion + vbYesNo + vbCritical + vbDefaultButton2) = vbNo Then
               frmMain.ShowCommentedInstructions()
               GoTo aborted
            End If
         End If

         If ModifiedItems.Count > 0 Then
            msg = gTR("Messages and/or PrcNames have been modifed") & " = " & ModifiedItems.Count.ToString
            msg &= vbCrLf & gTR("Continue?")
            If MsgBox(msg, vbQuestion + vbYesNo + vbCritical + vbDefaultButton2) = vbNo Then
               ' Refusing brings every modified node into view and highlights it in magenta.
               For Each one As TreeNode In ModifiedItems
                  one.EnsureVisible()
                  one.BackColor = Color.Magenta
               Next
               GoTo aborted
            End If
         End If

         TransMissionOngoing = True

         If xRobot.Name = "Robot" Then
            mAddress = 160 + 2 * ([iN] - 1)
         ElseIf xRobot.Name = "Liftout" Then
            mAddress = 128 + 2 * ([iN] - 1)
         End If

         ' The visible stop button doubles as the run flag: once it is hidden, each loop below
         ' treats that as a user abort.
         If Not frmMain.cmdStop.Visible Then
            PrintText(vbCrLf & gTR("Transfer aborted by User"), 0, True, False, True, Color.Red.Name, 0)
            GoTo aborted
         End If

' The edit request is resent from here after a wrong password; if it cannot be sent, the method
' ends with a message.
retry:   If SendWithWait(Chr(&H1B) & "/" & Chr(0)) Then
            PrintText(gTR("Sent request to edit"), 0, False, False, False, Color.Blue.Name, 0)
            frmMain.txtBox.Refresh()
         Else
            msg = gTR("Could not send request to edit!")
            PrintText(msg, 0, False, False, False, Color.Red.Name, 0)
            MsgBox(msg, vbExclamation + vbOKOnly, title)
            Exit Sub
         End If

         ' Ok, now the robot is in EOC thus we can send the memory
         msg = ""
         PrintText(vbCrLf & gTR("Waiting for End of Cycle") & "..." & vbCrLf, 0, False, False, False, Color.Blue.Name, 0)
         frmMain.txtBox.Refresh()

         ' Polls until the device either asks for a password (ESC "?p") or answers with "{" to
         ' show it is ready; stopping sends ESC "\" first. This wait has no time limit.
         Do
            Application.DoEvents()
            If Not frmMain.cmdStop.Visible Then
               SendWithWait(Chr(&H1B) & "\" & Chr(0))
               TransMissionOngoing = False
               GoTo aborted
            End If

            msg = mc.getFile()

            If msg = Chr(&H1B) & "?p" Then
               ' A correct password ends the wait; otherwise the user may either retry the whole
               ' edit request or abort.
               If GetPassword() Then Exit Do
               ans = gTR("Bad Password") & vbCrLf & gTR("Retry?")
               If MsgBox(ans, vbQuestion + vbYesNo, gTR("Bad Password")) = vbNo Then
                  GoTo aborted
               Else
                  GoTo retry
               End If
            Else
               If InStr(msg, "{") > 0 Then
                  PrintText(gTR("Programmer is ready to receive"), 0, False, False, False, "Blue", 0)
                  Exit Do
               End If
            End If
         Loop
         frmMain.txtBox.Refresh()

         ' Each pass tries every page still queued. Only pages whose save is confirmed are removed
         ' afterwards, so failed ones are retried until all succeed or the user stops.
         While True
            Dim pagesTransferred As New List(Of String)

            Dim pageSeq As Integer = 0 ' progressive number of pages
            For Each pageType As String In codeChecksums.Keys
               MessagesPage = codeChecksums(pageType)
               Dim playCRC As Boolean = False
               If pageType = "Messages" Then
                  playCRC = SendWithRet(Chr(&H1B) & "/" & "*" & Chr(0), "{")
               Else
                  playCRC = SendWithRet(Chr(&H1B) & "/" & Chr(0), "{")
               End If

               If playCRC Then
                  ' Messages send a header frame with sequence 1, so their lines start at 2, while
                  ' other pages start at 1. A failed header send ends this pass.
                  If pageType = "Messages" Then
                     pageSeq = 1
                     If Not SendWithWait(Chr(&H2) & "*" & vbCr & Chr(0) & Chr(pageSeq)) Then
                        Exit For
                     End If
                  Else
                     pageSeq = 0
                  End If
                  For Each NextString In MessagesPage
                     ' Year 1 means the clock has not started; the first frame of the whole
                     ' transfer starts it.
                     If PageStartTime.Year = 1 Then
                        PageStartTime = Now

                        msg = vbCrLf & gTR("Transfer Started") & " " &
                           frmMain.mnuPCProgrammer.Text & vbCrLf &
                           gTR(xRobot.Name) & " "

                        msg &= gTR("Number") & " " & [iN] &
                        ", " & xRobot.GetAttribute("N") & vbCrLf

                        PrintText(msg, 0, False, False, False, Color.Blue.Name, 0)
                     End If

                     ' The sequence byte wraps from 255 to 0, matching the count kept on the
                     ' receiving side.
                     If pageSeq = 255 Then
                        pageSeq = 0
                     Else
                        pageSeq += 1
                     End If

                     ' A frame is the line, a NUL and the sequence byte; a failed send abandons
                     ' the rest of this pass.
                     If Not SendWithWait(NextString & Chr(0) & Chr(pageSeq)) Then
                        Exit For
                     End If
                     Application.DoEvents()

                     If gDralaliaMode Then
                        PrintText(vbCrLf & vbTab & pageSeq & vbTab & NextString, 0, False, False, False, "Black", 0)
                     End If

                     If pageType = "Messages" Then
                        PrintText(Mid(NextString, 2), 0, False, False, False, Color.DarkGreen.Name, 0)
                     End If
                  Next
                  ' Save command; a "}" reply within two seconds confirms it.
                  If SendWithRet(Chr(&H1) & "D" & vbCr & Chr(0), "}") Then
                     If gDralaliaMode Then
                        PrintText(vbCrLf & vbTab & "Successful Save Command", 0, False, False, False, "Black", 0)
                     End If
                     ' Now I know is ok so I can untick
                     pagesTransferred.Add(pageType)
                     ' Unticking one of Messages and PrcNames unticks the other too.
                     If pageType = "Messages" AndAlso Not PageToProcess.ContainsKey(pageType) Then
                        frmMain.ToggleCheckmark(PageToProcess.Item("PrcNames"))
                     Else
                        frmMain.ToggleCheckmark(PageToProcess.Item(pageType))
                     End If
                     If pageType <> "Messages" Then
                        PrintText(vbCrLf & pageType, 0, False, False, False, Color.DarkGreen.Name, 0)
                     End If
                  Else
                     If gDralaliaMode Then
                        PrintText(vbCrLf & vbTab & "Unsuccessful Save Command", 0, False, False, False, "Black", 0)
                     End If
                     PrintText(vbCrLf & pageType, 0, False, False, False, Color.Red.Name, 0)
                     msg = " " & gTR("Programmer did not confirm saving")
                     PrintText(msg, 0, True, False, False, Color.Red.Name, 0)
                     ' When the save is not confirmed, Chr(1) "C" is sent and the page stays
                     ' queued for the next pass.
                     SendWithWait(Chr(&H1) & "C" & Chr(0))
                  End If
               End If
               Application.DoEvents()
               If Not frmMain.cmdStop.Visible Then Exit For
            Next
            Application.DoEvents()

            If Not frmMain.cmdStop.Visible Then
               Exit While
            End If

            ' Removal waits until the pass ends, because a Dictionary's keys cannot change while
            ' they are being enumerated.
            For Each pag As String In pagesTransferred
               codeChecksums.Remove(pag)
            Next

            If codeChecksums.Count > 0 Then
            Else
               ' Duration measured from the first frame sent, rounded to a tenth of a second.
               msg = vbCrLf & gTR("Duration") & " = " & Math.Round(Now.Subtract(PageStartTime).TotalSeconds, 1) & " " & gTR("seconds")
               If codeChecksums.Count = 0 Then
                  ans = gTR("End of Transfer") & msg
                  PrintText(vbCrLf & vbCrLf & title & " " & ans, 0, True, False, False, Color.Blue.Name, 0)
               Else
                  ans = gTR("Some problem was encountered during Transfer!") & msg
                  PrintText(vbCrLf & vbCrLf & title & " " & ans, 0, True, False, False, Color.Red.Name, 0)
                  MsgBox(ans, vbExclamation + vbOKOnly, title)
               End If

               TransMissionOngoing = False
               Exit Sub
            End If
         End While

' Reached on cancel, refusal, stop or an abandoned password; clears the flag and reports the
' abort.
aborted:
         TransMissionOngoing = False
         PrintText(vbCrLf & gTR("Transfer aborted by User"), 0, True, False, True, Color.Red.Name, 0)
         frmMain.txtBox.Refresh()
      End If
   End Sub

   ''' <summary>
   ''' Sends Sent, then polls the device for up to two seconds for a reply equal to ExpectedAnswer.
   ''' Returns False on a failed send, a different reply or a timeout; matching is exact, so a reply
   ''' with extra characters counts as a failure.
   ''' </summary>
   Private Function SendWithRet(ByVal Sent As String, ByVal ExpectedAnswer As String) As Boolean
      Dim rec As String
      Dim timerStart As Double

      rec = ""
      timerStart = Microsoft.VisualBasic.Timer
      SendWithRet = False
      If SendWithWait(Sent) Then
         If gDralaliaMode And Sent = Chr(&H1) & "D" & Chr(&HD) & Chr(0) Then
            PrintText(vbCrLf & vbTab & "Save Command Sent", 0, False, False, False, "Black", 0)
         End If

         Do
            rec = mc.getFile
            If rec = ExpectedAnswer Then
               SendWithRet = True
               Exit Do
            ElseIf Microsoft.VisualBasic.Timer > timerStart + 2 Then
               SendWithRet = False
               Exit Do
            End If
         Loop
      End If
   End Function

   ''' <summary>
   ''' Appends a NUL unless Sent already ends in one, and waits up to about a second for the device
   ''' to report ready. It then returns the result of sending to mAddress; if the ready wait times
   ''' out, it returns False without sending.
   ''' </summary>
   Private Function SendWithWait(ByVal Sent As String) As Boolean
      If Right(Sent, 1) <> Chr(0) Then Sent &= Chr(0)
      Dim start As Double
      start = Microsoft.VisualBasic.Timer
      SendWithWait = False
      Do
         If mc.waitForReadyToSend(True) Then
            SendWithWait = mc.sendFile(mAddress, Sent)
            Exit Do
         ElseIf Microsoft.VisualBasic.Timer - start > 1 Then
            Exit Do
         End If
      Loop
   End Function

   ''' <summary>
   ''' Shows the password dialog and sends STX "p" plus the entry. Returns True if any reply within
   ''' two seconds contains "{".
   ''' </summary>
   Private Function GetPassword() As Boolean
      Dim Rec As String

      GetPassword = False
      frmPassword.ShowDialog()
      Dim pw As String = frmPassword.Password
      frmPassword.Close()
      SendWithWait(Chr(&H2) & "p" & pw)
      Dim timerStart As Double = Microsoft.VisualBasic.Timer
      Do
         Rec = mc.getFile
         If InStr(Rec, "{") > 0 Then
            GetPassword = True
            Exit Do
         End If
      Loop While Microsoft.VisualBasic.Timer - timerStart < 2
   End Function

End Module
