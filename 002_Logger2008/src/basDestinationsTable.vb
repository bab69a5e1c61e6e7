''' <summary>
''' Builds, for each basket number, a map from every position to the positions after it
''' (destinations) and before it (origins), taken from the sequence text of each Master_Basket
''' element in gDoc. prepareTableOfDestinations cleans each sequence. It then calls
''' removeTransferPositions and identifyLoadingsUnloadings, which flags end positions in
''' NodeInfosByPosID, and walks the remaining tokens. The lists are written back as Destinations and
''' Origins attributes and gDoc is saved, so gDoc must be loaded before the call.
''' </summary>
Module basDestinationsTable

  ''' <summary>
  ''' Basket number to per-position successor lists; several basket numbers can share one inner
  ''' dictionary instance.
  ''' </summary>
  Public BasketDests As Dictionary(Of Integer, Dictionary(Of String, String)) = New Dictionary(Of Integer, Dictionary(Of String, String))
  Public BasketOrigs As Dictionary(Of Integer, Dictionary(Of String, String)) = New Dictionary(Of Integer, Dictionary(Of String, String))


  Sub prepareTableOfDestinations()
    ' Replaced on every call so reruns start empty; when gDoc is Nothing both stay empty and
    ' nothing is saved.
    BasketDests = New Dictionary(Of Integer, Dictionary(Of String, String))
    BasketOrigs = New Dictionary(Of Integer, Dictionary(Of String, String))

    If gDoc Is Nothing Then Exit Sub
    For Each aBasket As Xml.XmlElement In gDoc.GetElementsByTagName("Master_Basket")
      Dim sNodePath As String = aBasket.GetAttribute("Text")
      ' Only texts like "03-05: A(BC)D" are handled: from = 3, inc = 5, path from character 7;
      ' other elements get no basket entries.
      If sNodePath Like "##-##:*" Then
        Dim from As Integer = CInt(Val(Mid(sNodePath, 1, 2)))
        Dim inc As Integer = CInt(Val(Mid(sNodePath, 4, 2)))
        sNodePath = Mid(sNodePath, 7).Trim()

        For Each s As String In New String() {" ", "*", "[", "]"}
          sNodePath = Replace(sNodePath, s, "")
        Next

        sNodePath = Replace(sNodePath, "]*", "*]")
        sNodePath = removeTransferPositions(sNodePath)
        identifyLoadingsUnloadings(sNodePath)
        Dim Dests As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim Origs As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim origsCumulatedList As String = ""
        Dim destsCumulatedList As String = ""
        Dim p As String = ""
        Dim prev_p As String = ""
        Dim q As Integer = 0



        ' Double parentheses mean nested groups the walk cannot resolve, so the lists come from
        ' the element's own attributes, each entry being a position character followed by its
        ' list, e.g. "A(BC)" gives key A, value (BC).
        If InStr(sNodePath, "((") > 0 OrElse InStr(sNodePath, "))") > 0 Then

          '' Trying to understand this part may break your mind!
          Static bWarnedAboutNestedFIFOs As Boolean = False
          If Not aBasket.HasAttribute("Destinations") Then aBasket.SetAttribute("Destinations", "")
          If Not aBasket.HasAttribute("Origins") Then aBasket.SetAttribute("Origins", "")

          Dim sDestins As String = aBasket.GetAttribute("Destinations")
          If sDestins.Length > 0 Then
            sDestins = Replace(sDestins, " ", "")
            For Each sDes As String In Split(sDestins, ",")
              Dests.Add(Left(sDes, 1), Mid(sDes, 2))
            Next
          End If
          sDestins = aBasket.GetAttribute("Origins")
          If sDestins.Length > 0 Then
            sDestins = Replace(sDestins, " ", "")
            For Each sDes As String In Split(sDestins, ",")
              Origs.Add(Left(sDes, 1), Mid(sDes, 2))
            Next
          End If

          If Origs.Count > 0 AndAlso Dests.Count > 0 Then
          Else
            ' The Static flag shows this message once per run, across all calls and elements.
            If Not bWarnedAboutNestedFIFOs Then
              Dim s As String = "Nested FIFO detected" & vbCrLf & _
                "Manual table of Destinations and Origins must be " & _
                "prepared in the Sequences of the cmgx-file!"
              MsgBox(s, vbInformation, "Reading sequences")
            End If
            bWarnedAboutNestedFIFOs = True
          End If

        Else


          ' A token is one position or a parenthesised group; each position of the previous token
          ' gains the current token as destination, and each position of the current token gains
          ' the previous one as origin. For "A(BC)D": A→(BC), B→D, C→D; origins B→A, C→A, D→(BC).
          For i As Integer = 1 To sNodePath.Length

            If i > 1 Then prev_p = p
            p = Mid(sNodePath, i, 1)

            If p = "(" Then
              q = InStr(i + 1, sNodePath, ")")
              If q = 0 Then If Not gExec Then Stop
              Dim p1 As String = Mid(sNodePath, i + 1, q - i - 1)
              If InStr(p1, "(") > 0 OrElse InStr(p1, ")") > 0 Then
                If Not gExec Then Stop
                ' Emptied maps mean no attributes are written for this element.
                Dests.Clear()
                Origs.Clear()
                Exit For
              ElseIf InStr(p1, "*") > 0 Then
                If Not gExec Then Stop
              Else
                p = "(" & p1 & ")"
                ' The loop increment then steps past ")", and the whole group becomes prev_p.
                i = q
              End If
            ElseIf p = "*" Then
            End If

            If prev_p.Length > 0 Then
              Dim Lst As String = prev_p
              If Lst.StartsWith("(") Then Lst = Mid(Lst, 2, Lst.Length - 2)
              For j As Integer = 1 To Lst.Length
                Dim c As String = Mid(Lst, j, 1)
                If Dests.ContainsKey(c) Then
                  ' A position visited twice collects every successor: in "ABAC", A gets "BC".
                  Dests(c) = Dests(c) + p
                Else
                  Dests.Add(c, p)
                End If
              Next
              Lst = p
              If Lst.StartsWith("(") Then Lst = Mid(Lst, 2, Lst.Length - 2)
              For j As Integer = 1 To Lst.Length
                Dim c As String = Mid(Lst, j, 1)
                If Origs.ContainsKey(c) Then
                  Origs(c) = Origs(c) + prev_p
                Else
                  Origs.Add(c, prev_p)
                End If
              Next
            End If

          Next

        End If
        prev_p = ""

        For Each key As String In Dests.Keys()
          destsCumulatedList &= key & Dests(key) & ","
        Next key

        For Each key As String In Origs.Keys()
          origsCumulatedList &= key & Origs(key) & ","
        Next key

        ' Destinations is written only when empty, so hand-made entries survive; Origins is
        ' overwritten.
        If destsCumulatedList.Length > 0 Then
          destsCumulatedList = Left(destsCumulatedList, destsCumulatedList.Length - 1)
          If aBasket.GetAttribute("Destinations").Length = 0 Then
            aBasket.SetAttribute("Destinations", destsCumulatedList)
          End If
          If origsCumulatedList.Length > 0 Then
            origsCumulatedList = Left(origsCumulatedList, origsCumulatedList.Length - 1)
          End If
          aBasket.SetAttribute("Origins", origsCumulatedList)
        End If

        ' All numbers in the range share the same two dictionaries; Dictionary.Add throws if an
        ' earlier element already added a number, and from greater than inc adds nothing.
        For b As Integer = from To inc
          BasketDests.Add(b, Dests)
          BasketOrigs.Add(b, Origs)
        Next b
      End If
    Next aBasket
    gDoc.Save(CurrentPath())
  End Sub


  ''' <summary>
  ''' Marks the first token's positions Loading and the last token's Unloading: for "(AB)CD", A and
  ''' B load and D unloads; characters missing from NodeInfosByPosID are ignored.
  ''' </summary>
  Private Sub identifyLoadingsUnloadings(ByVal s As String)
    Dim x As String = Left(s, 1)
    Dim a As Integer
    Dim b As Integer
    Dim i As Integer
    If x = "(" Then
      a = InStr(s, ")")
      If a > 0 Then
        For i = 2 To a - 1
          x = Mid(s, i, 1)
          If NodeInfosByPosID.ContainsKey(x) Then
            NodeInfosByPosID(x).Loading = True
          End If
        Next i
      End If
    Else
      If NodeInfosByPosID.ContainsKey(x) Then
        NodeInfosByPosID(x).Loading = True
      End If
    End If
    x = Right(s, 1)
    If x = ")" Then
      b = InStrRev(s, "(")
      If b > 0 Then
        For i = b + 1 To s.Length - 1
          x = Mid(s, i, 1)
          If NodeInfosByPosID.ContainsKey(x) Then
            NodeInfosByPosID(x).Unloading = True
          End If
        Next i
      End If
    Else
      If NodeInfosByPosID.ContainsKey(x) Then
        NodeInfosByPosID(x).Unloading = True
      End If
    End If
  End Sub
  ''' <summary>
  ''' Deletes each "-" with the single position or parenthesised group right after it: "A-BC"
  ''' becomes "AC", "A-(BC)D" becomes "AD".
  ''' </summary>
  Private Function removeTransferPositions(ByVal b As String) As String
    Dim i As Integer = 0, ii As Integer
    Dim sLst As String
    Do
      i = InStr(i + 1, b, "-")
      If i = 0 Then Exit Do
      If Mid(b, i + 1, 1) = "(" Then
        ii = InStr(i + 2, b, ")")
        sLst = Mid(b, i + 2, ii - i - 2)
        If InStr(sLst, "(") > 0 OrElse InStr(sLst, ")") > 0 Then
          If Not gExec Then Stop
        End If
        b = Left(b, i - 1) & Mid(b, ii + 1)
      Else
        b = Left(b, i - 1) & Mid(b, i + 2)
      End If
    Loop
    removeTransferPositions = b
  End Function
  
End Module
