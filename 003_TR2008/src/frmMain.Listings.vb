' Builds read-only reports and help text from the loaded project XML held in gDoc, and tracks
' which tree node is selected. The report handlers each walk the robot elements, collect text in a
' StringBuilder, and write it through the Scripting fso to a file named from CurrentPath(). In
' Meridian mode that file goes to the application's Temp Meridian folder instead, and it is then
' opened with the shell. The help handlers only fill txtBox. The tree handlers keep CurrentNode,
' CurrentImpNode, CurrentRobot and ActiveTree current, which other form code reads.
Option Compare Binary
Option Explicit On
Imports System.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.Xml
Imports System.Drawing.Printing
Imports System.Deployment.Application
Imports Scripting
Partial Public Class frmMain
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Builds an HTML table per description category listing, for each index, every distinct
   ''' description text and the robots that define it. Descriptions marked "Reserved" are left out.
   ''' </summary>
   Private Sub mnuSummaryOfDescriptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSummaryOfDescriptions.Click
      If gDoc Is Nothing Then Exit Sub
      Dim TextPart As String, Desc As String
      Dim Robot As String, Key As String = ""
      Dim TextStream As TextStream, NameOfFile As String
      Dim Icol As Integer, K As Char, Index As Integer
      Dim ElDesc As XmlElement

      ' Nesting is category, then index key such as "F 05", then description text, then robot ids.
      ' A robot id is "R" or "L" followed by the element's Number attribute.
      Dim DescDict As New Generic.Dictionary(Of String, Generic.Dictionary(Of String, Generic.Dictionary(Of String, Generic.List(Of String))))   ' type, desc, indexes
      Dim Ok As Boolean, Otm As String
      For Each TextPart In Split("Messages PrcNames Inputs Outputs Flags Cells Timers Numbers Cases Auxiliaries CoordinatesX CoordinatesY")
         DescDict.Add(TextPart, New Generic.Dictionary(Of String, Generic.Dictionary(Of String, Generic.List(Of String))))
         ' M 10 Description
         For Each Robot In Split("Robot Liftout ")
            For Each ElRobot As XmlElement In gDoc.GetElementsByTagName(Robot)
               If ElRobot.Name = "Robot" Then
                  ' The loop variable is reused to hold the id prefix: "R" for Robot elements and
                  ' "L" for Liftout elements.
                  Robot = "R"
               Else
                  Robot = "L"
               End If
               ' A robot with no Descriptions child contributes nothing to any category, even to
               ' those read directly from the robot element.
               ElDesc = ElRobot("Descriptions")
               If Not ElDesc Is Nothing Then
                  ' K is the key letter, normally the first letter of the category. Cases become S
                  ' so they do not clash with Cells, and the coordinate categories take their last
                  ' letter, X or Y.
                  K = Strings.Left(TextPart, 1)
                  If TextPart = "Cases" Then K = "S"
                  If Strings.Left(TextPart, "Coordinates".Length) = "Coordinates" Then K = Strings.Right(TextPart, 1)
                  ' Messages (M), PrcNames (P) and the coordinate categories (X, Y) are read from
                  ' a child of the robot element itself; the other categories are read from inside
                  ' Descriptions.
                  If InStr("MPXY", K) > 0 Then
                     ElDesc = ElRobot.Item(TextPart)
                  Else
                     ElDesc = ElDesc(TextPart)
                  End If
                  If Not ElDesc Is Nothing Then
                     For Each ThisDesc As XmlNode In ElDesc.ChildNodes
                        If ThisDesc.NodeType = XmlNodeType.Element Then
                           Dim ElDescription As XmlElement = ThisDesc
                           If ElDescription.GetAttribute("D") <> "Reserved" Then
                              Otm = K & " " & ElDescription.GetAttribute("X")
                              Desc = ElDescription.GetAttribute("D")
                              ' A description shared by several robots lands in one list. For
                              ' example, Flags "F 05" with the same D text on Robot 1 and Liftout
                              ' 2 gives the list {"R1", "L2"}.
                              If Not DescDict(TextPart).ContainsKey(Otm) Then
                                 DescDict(TextPart).Add(Otm, New Generic.Dictionary(Of String, Generic.List(Of String)))
                              End If
                              If Not DescDict(TextPart)(Otm).ContainsKey(Desc) Then
                                 DescDict(TextPart)(Otm).Add(Desc, New Generic.List(Of String))
                              End If

                              DescDict(TextPart)(Otm)(Desc).Add(Robot & ElRobot.GetAttribute("Number"))
                           End If
                        End If
                     Next
                  End If
               End If
            Next
         Next
      Next
      Dim sb As New System.Text.StringBuilder
      sb.AppendLine(Starter(mnuSummaryOfDescriptions.Text))
      sb.AppendLine("<h1>" & mnuSummaryOfDescriptions.Text & "</h1>")
      sb.AppendLine(gTR("List of all descriptions defined, by Index"))
      sb.AppendLine("<br />" & gTR("This is not a test of use of descriptions."))
      sb.AppendLine("<p />" & CurrentPath())
      Dim Situ As String, Sep As String, Sep1 As String
      ' Categories come out in the order they were added above, since each was inserted in
      ' sequence into an otherwise unchanged dictionary.
      For Each TextPart In DescDict.Keys
         ' one part : 
         Situ = TextPart.Substring(0, 1)
         ' Cases use S and coordinates use X or Y, matching the keys stored while collecting.
         If TextPart = "Cases" Then Situ = "S"
         If Strings.Left(TextPart, "Coordinates".Length) = "Coordinates" Then Situ = Strings.Right(TextPart, 1)
         sb.AppendLine("<h2>" & gTR(TextPart) & "</h2>")
         sb.AppendLine("<table cellpadding=5px cellspacing=0 border=1>")

         Icol = 1
         ' Only indexes 1 to 63 are printed, or 1 to 98 for messages. Keys outside that range, or
         ' whose X attribute is not written as two digits, are collected but never shown.
         Dim ColMax As Integer = 63

         If Situ = "M" Then ColMax = 98
         For Index = Icol To ColMax
            Otm = Situ & " " & Index.ToString("00")

            ' a row with index col and descriptions col
            If DescDict(TextPart).ContainsKey(Otm) Then
               Ok = True
               Sep = ""
               Sep1 = ""
               Dim ColDescs = "", IColDesc

               ' for each different description
               For Each Key In DescDict(TextPart)(Otm).Keys
                  ' Each description is followed by a line holding its robot ids, and descriptions
                  ' are separated by line breaks. For example, "Door open" used by R1 and L2 gives
                  ' "Door open<br />R1, L2".
                  ColDescs &= Sep & Key
                  IColDesc = "<br />"
                  Sep1 = ""
                  ' for each robot where used
                  For Each IndexVisit In DescDict(TextPart)(Otm)(Key)
                     IColDesc &= Sep1 & IndexVisit
                     Sep1 = ", "
                  Next
                  ColDescs &= IColDesc
                  Sep = "<br />"
               Next
               sb.AppendLine("<tr><td>" & Otm & "</td><td>" & ColDescs & "</td></tr>")
            End If
         Next
         sb.AppendLine("</table>")
      Next

      sb.AppendLine("</body></html>")

      ' The report file is named by appending " Summary.html" to the current project path.
      NameOfFile = CurrentPath() & " Summary.html"

      If Meridian Then
         NameOfFile = gAppPath & "\Temp Meridian\" & fso.GetFileName(NameOfFile)
      End If

      Try
         TextStream = fso.OpenTextFile(NameOfFile, IOMode.ForWriting, True)
         TextStream.Write(sb.ToString)
         TextStream.Close()
         ' A failure to launch the viewer is ignored because the file has already been written;
         ' only write errors reach the message box.
         Try
            Process.Start("""" & NameOfFile & """")
         Catch ex As Exception
         End Try
      Catch ex As Exception
         MsgBox(ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Writes a text file that lists, for each Robot element, its inputs and then its outputs, using
   ''' the tree text NodePerXML gives for each node.
   ''' </summary>
   Private Sub ListIOs(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListIOs.Click, cmdIOs.Click
      If gDoc Is Nothing Then Exit Sub
      Dim Ref As String
      Dim NameOfFile As String = CurrentPath()
      Try
         Dim Ts As TextStream
         Dim sb As New StringBuilder
         Dim Ext As String
         Ext = fso.GetExtensionName(NameOfFile)
         sb.AppendLine(NameOfFile)
         For Each RobotElement As XmlElement In gDoc.DocumentElement.GetElementsByTagName("Robot")
            sb.AppendLine("")
            For involt As Byte = 0 To 1
               Ref = "Inputs"
               If involt = 1 Then Ref = "Outputs"
               sb.AppendLine("")
               sb.AppendLine(NodePerXML(RobotElement).Text & " " & gTR(Ref))
               ' in each root, input/output list
               Dim XMLList As XmlElement = RobotElement.SelectSingleNode("descendant::" & Ref)
               ' for each element found in the input list
               For Each XMLelement As XmlNode In XMLList.ChildNodes
                  If XMLelement.NodeType = XmlNodeType.Element Then
                     sb.AppendLine(NodePerXML(XMLelement).Text)
                  End If
               Next
            Next
         Next

         ' Replaces the extension but keeps its dot, so "plant.xml" becomes "plant.txt". This
         ' relies on the extension read before the path was changed.
         NameOfFile = Strings.Left(NameOfFile, NameOfFile.Length - Ext.Length) & "txt"
         If Meridian Then
            NameOfFile = gAppPath & "\Temp Meridian\" & fso.GetFileName(NameOfFile)
         End If
         Ts = fso.OpenTextFile(NameOfFile, IOMode.ForWriting, True)
         ' then can also be printed
         Ts.Write(sb.ToString)
         Ts.Close()

         Process.Start(NameOfFile)

      Catch ex As Exception
         MsgBox(ex.Message & vbNewLine & NameOfFile, MsgBoxStyle.Exclamation)
      End Try
   End Sub

   Private Sub ListPrg66(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListPrg66.Click, cmdPrg66.Click
      If gDoc Is Nothing Then Exit Sub
      Dim NameOfFile As String = CurrentPath()
      Try
         Dim Ts As TextStream
         Dim sb As New StringBuilder
         Dim Ext As String
         Ext = fso.GetExtensionName(NameOfFile)
         sb.AppendLine(NameOfFile)
         For Each RobotElement As XmlElement In gDoc.DocumentElement.GetElementsByTagName("Robot")
            sb.AppendLine("")
            sb.AppendLine(NodePerXML(RobotElement).Text)
            Dim XMLList As XmlNode = RobotElement.SelectSingleNode("descendant::I[@A='#66']")
            ' for each instruction #66
            If Not XMLList Is Nothing Then
               ' After the first match, sibling elements are listed whatever their A attribute,
               ' until the parent's children run out. Text and comment nodes are skipped by the
               ' inner loop.
               Do
                  sb.AppendLine(NodePerXML(XMLList).Text)
                  Do
                     XMLList = XMLList.NextSibling
                     If XMLList Is Nothing Then Exit Do
                     If XMLList.NodeType = XmlNodeType.Element Then
                        Exit Do
                     End If
                  Loop
               Loop Until XMLList Is Nothing
            End If
         Next
         NameOfFile = Strings.Left(NameOfFile, NameOfFile.Length - Ext.Length) & "txt"
         If Meridian Then
            NameOfFile = gAppPath & "\Temp Meridian\" & fso.GetFileName(NameOfFile)
         End If
         Ts = fso.OpenTextFile(NameOfFile, IOMode.ForWriting, True)
         ' then can also be printed
         Ts.Write(sb.ToString)
         Ts.Close()
         Process.Start(NameOfFile)
      Catch ex As Exception
         MsgBox(ex.Message & vbNewLine & NameOfFile, MsgBoxStyle.Exclamation)
      End Try
   End Sub


   ''' <summary>
   ''' Fills txtBox with help on the one-character parameter codes in messages, ending with a 10 by
   ''' 10 table that maps a position index to its argument character.
   ''' </summary>
   Private Sub ParameterInMessage(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuParameterInMessage.Click
      Dim out As String, alpha As String = ""
      Dim i As Integer, j As Integer
      alpha = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ¿ÀÁÂÃÄÅÆÇÈÉÊËÌÍÎÏÐÑÒÓÔÕÖ×ØÙÚÛ^_`~‚ƒ„…†‡‰Š‹ŒŽ‘’""•–—™›Ÿ¡¢¤¥¦§¨©ª«¬®¯°±´µ¶·º»"
      alpha = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyzÁÉÍÓÚÀÈÌÒÙÄËÏÖÜÂÊÎÔÛáéíóúàèìòùäëïöüâêîôû†‡‰Š"
      out = gTR("A message with parameter starts with 4 characters: [Ca]") & " "
      out &= vbNewLine & "(" & gTR("Example") & ": *55=[T9]Take basket from position 9)"
      out &= vbNewLine & gTR("where 'C' stands for an alphanumerical code and 'a' is the argument.")
      out &= "  " & gTR("The parameter is used by Logger for different purposes:")
      out &= vbNewLine
      out &= vbNewLine & gTR("Code") & "  " & gTR("Description")
      out &= vbNewLine & "B " & gTR("Start new visit without releasing the basket") & " *"
      out &= vbNewLine & "b " & gTR("Robot takes Basket without ending visit") & " *"
      out &= vbNewLine & "C " & gTR("Assign basket code to basket/s in a position")
      out &= vbNewLine & "c " & gTR("Assign basket code to basket/s carried by the robot")
      out &= vbNewLine & "L " & gTR("Load the basket/s on position")
      out &= vbNewLine & "P " & gTR("Put basket/s on position and start new visit") & " *"
      out &= vbNewLine & "p " & gTR("Machine Put basket/s on position and start new visit") & " *"
      out &= vbNewLine & "T " & gTR("Take basket/s from position and end visit") & " *"
      out &= vbNewLine & "t " & gTR("Machine Take basket/s from position and end visit") & " *"
      out &= vbNewLine & "U " & gTR("Unload (save) and destroy basket/s")
      out &= vbNewLine & "u " & gTR("Unload (save) without destroying basket/s")
      out &= vbNewLine & "V " & gTR("Kill basket/s without saving")
      out &= vbNewLine & "W " & gTR("Reset baskets numbering")
      out &= vbNewLine & "H0 " & gTR("End visit for basket carried by robot")

      out &= vbNewLine
      out &= vbNewLine & gTR("Internally, positions are numbered starting with index 0 for the first loading position.")
      out &= vbNewLine & gTR("The indexing continues in the physical order of the positions until reaching the last loading position.")
      out &= vbNewLine & gTR("The argument is represented by one character as in the table below:")
      out &= vbNewLine & gTR("")
      out &= vbNewLine & "* " & gTR("If 'Use Move Instructions' setting is active these parameters are obsolete")
      out &= vbNewLine & vbNewLine & "   0 1 2 3 4 5 6 7 8 9"
      For i = 0 To 9
         out &= vbNewLine & i
         If i < 10 Then
            out &= " "
         End If
         For j = 0 To 9
            ' Row i and column j show the character at 1-based position 10*i+j+1 of alpha, which
            ' is the one for index 10*i+j. Index 45, for example, is row 4, column 5 and character
            ' 46.
            out &= " " & Mid(alpha, 10 * i + j + 1, 1)
         Next
      Next
      out &= vbNewLine & vbNewLine & gTR("Example") & ": " & gTR("Position index 45 corresponds to 'j'")
      txtBox.Text = out
   End Sub

   ''' <summary>
   ''' Replaces the text box content with a note that the starred parameters of the message help no
   ''' longer apply.
   ''' </summary>
   Private Sub UseMoveInstructions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUseMoveInstructions.Click
      ' Shown only for a project that uses move instead of moves instructions
      Dim out As String
      out = gTR("'Use Move Instructions' setting is active in this project")
      out &= vbNewLine & gTR("The robots use move instead of moves instructions")
      out &= vbNewLine & gTR("The parameters marked * in Parameter in Message are obsolete")
      txtBox.Text = out
   End Sub


#Region "selezione di un nodo in Tree"
   ''' <summary>
   ''' Records the node selected in tvwImp and makes that tree the active one for later commands.
   ''' </summary>
   Private Sub tvwImp_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwImp.AfterSelect
      Dim ThisNode As TreeNode = e.Node
      Dim Inf As clsNodeInfo = ThisNode.Tag
      CurrentImpNode = ThisNode
      ActiveTree = tvwImp
   End Sub

   Private Sub tvwBox_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBox.AfterSelect
      Dim ThisNode As TreeNode = e.Node
      Dim Inf As clsNodeInfo = ThisNode.Tag
      ' CurrentNode is updated before the transmission check, so during a transmission only the
      ' selection is tracked. The robot, navigation and text box are then left unchanged.
      CurrentNode = ThisNode
      If TransMissionOngoing Then Exit Sub
      ' Assumes every node's Tag holds a clsNodeInfo with an XMLelement, since the element name is
      ' read without checks.
      CurrentRobot = GetParentRobot(ThisNode)
      UpdateNavigation()
      If Inf.XMLelement.Name = "GeneralInfo" Then
         txtBox.Text = Inf.XMLelement.InnerText
      End If
      txtBox.ReadOnly = False
      ActiveTree = tvwBox
   End Sub

   ''' <summary>
   ''' On a right-click, selects the node under the pointer before building its context menu, so
   ''' AfterSelect has already updated the current node and robot. No menu is shown when
   ''' PreparePopup returns Nothing.
   ''' </summary>
   Private Sub Tree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwBox.MouseDown
      Dim ThisNode As TreeNode = tvwBox.GetNodeAt(e.Location)
      If ThisNode IsNot Nothing Then
         Dim Inf As clsNodeInfo = ThisNode.Tag
         If e.Button = Windows.Forms.MouseButtons.Right Then
            tvwBox.SelectedNode = ThisNode
            Dim popUp As ContextMenuStrip = PreparePopup(ThisNode)
            If popUp IsNot Nothing Then
               popUp.Show(tvwBox, e.Location)
            End If
         End If
      End If
   End Sub

#End Region
End Class
