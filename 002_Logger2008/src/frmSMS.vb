' Manages SMS subscriptions in a form: a list of subscribers backed by the shared Mobiles XML
' document, and a tree of event groups whose checkmarks show which events the selected subscriber
' gets SMS for. Each list item's Tag is its Subscriber element, and each event node's Tag is a
' source TreeNode whose own Tag is a clsNodeInfo. Checking or double-clicking an event therefore
' writes a Subscription element, matched by Group and NodeID, under the selected subscriber. Load
' reads country codes, then subscribers, then events; the loaded and CheckingByCode flags stop
' handlers from reacting to the form's own changes. Closing writes the subscriber and country-code
' documents back to files in gAppPath.
Imports System.Xml
Imports System.Xml.Linq
Public Class frmSMS

    Private NoRecursive As Boolean
    ''' <summary>
    ''' Country list loaded from CountryCodes.xml by InitializeCountryCodes. GetPhoneNumber may add
    ''' Country elements to it, and the whole document is saved again when the form closes.
    ''' </summary>
    Private CountryCodes As XDocument = Nothing
    ''' <summary>
    ''' Maps a country code string to its name; when several countries share a code, their names are
    ''' joined with " / ". GetPhoneNumber uses it to accept a code or ask for its country.
    ''' </summary>
    Private CountryByCode As New Dictionary(Of String, String)
    ''' <summary>
    ''' False while the form fills itself and while UpdateEventCheckmarks restores marks. The
    ''' selection and check handlers and AddRemoveSubscription do nothing while it is False, so
    ''' restored state is not written back into the XML.
    ''' </summary>
    Private loaded As Boolean
    Private mMsg As String
    ''' <summary>
    ''' True while code sets tree checkmarks, so tvwEvents_BeforeCheck lets group nodes change and
    ''' does not depend on a selection. Its limits apply to user clicks only while this is False.
    ''' </summary>
    Private CheckingByCode As Boolean

#Region "Form"
    ''' <summary>
    ''' Sends a fixed, translated test text through SMSobj.SendMsg to the Phone attribute of the
    ''' first selected subscriber and reports success or the exception message in a message box.
    ''' Nothing happens with no selection, or when the item's Tag holds no Subscriber element.
    ''' </summary>
    Private Sub TestSendSMS()

        '' Send an SMS to the selected subscriber

        If lstMobiles.SelectedItems.Count = 0 Then Exit Sub
        Dim Lobj = lstMobiles.SelectedItems(0)
        Dim Xmobile As XElement = Lobj.Tag
        If Xmobile Is Nothing Then Exit Sub

        Try
            Call basSMSobject.SMSobj.SendMsg(Xmobile.@Phone, _
                                             gTR("Test message from Dralalia Logger"), _
                                             "Dralalia Logger")
            MsgBox(gTR("Test message sent to") & " " & Xmobile.@Name, _
                    vbInformation, cmdTest.Text)

        Catch ex As Exception
            ' The failure box still names the subscriber, so the user knows which number failed.
            MsgBox(gTR("Error") & vbCrLf & ex.Message & vbCrLf & vbCrLf & _
                   gTR("Test message sent to") & " " & Xmobile.@Name, _
                   vbExclamation, cmdTest.Text)
        End Try

    End Sub
    Private Sub cmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest.Click
        Call TestSendSMS()
    End Sub
    ''' <summary>
    ''' Writes a plain-text report of every subscriber, with its SMS flag and its subscribed events
    ''' grouped by event group, followed by every group and event in the tree. It then opens the
    ''' file with the program the shell associates with .txt files.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        ' With gExec set, a run-time error moves on to the next statement; otherwise errors are
        ' raised normally. The same switch opens most methods in this form.
        If gExec Then On Error Resume Next Else On Error GoTo 0

        '###############################################################################
        ' Open a file intended for printing and send it to  the pintig program
        '###############################################################################

        Dim Fname As String = gAppPath & "\" & "SMS_Subscriptions.txt"

        Dim sb As New Text.StringBuilder

        sb.AppendLine(gTR("File saved as") & vbCrLf & Fname)               ' for info in the beginning of the file
        sb.AppendLine("")
        sb.AppendLine(gTR("Subscribed events per user"))
        '' specific per subscriber
        For Each Xmobile As XElement In Mobiles.Root.Elements("Subscriber")
            '' get if the user is to receive SMS or not
            Dim FlagValue As String
            ' Only a SendTo of exactly "1" counts as receiving SMS; "0", an empty value or
            ' anything else is reported as not receiving.
            If Xmobile.Attribute("SendTo").Value = "1" Then
                FlagValue = " " & gTR("gets SMS")
            Else
                FlagValue = " " & gTR("does NOT get SMS")
            End If
            sb.AppendLine("")
            sb.AppendLine(Xmobile.Attribute("Name").Value & " " & _
                          Xmobile.Attribute("Phone").Value & _
                          FlagValue)

            Dim Xsubscriptions = Xmobile.Element("Subscriptions")
            ' A subscriber without a Subscriptions element gets only its name line, without even
            ' the "no subscriptions" note.
            If Xsubscriptions Is Nothing Then
            Else '' get its subscribed events
                Dim XSubscriptionList = Xsubscriptions.Elements("Subscription")
                If XSubscriptionList.Count = 0 Then
                    sb.AppendLine(vbTab & gTR("No subscriptions on events defined."))
                Else
                    ' Collects event nodes per group, so each group heading is written once with
                    ' its events indented beneath it.
                    Dim SortedByGroup As New Dictionary(Of String, List(Of TreeNode))
                    ' Subscriptions are listed whether their Active attribute is "1" or "0".
                    For Each Xsubscription As XElement In XSubscriptionList
                        Dim GroupName As String = Xsubscription.Attribute("Group").Value
                        ' Group nodes are keyed by their untranslated name and event nodes by
                        ' their node ID text (see FillEvents). A subscription whose group or event
                        ' is not in the current tree is therefore left out of the report.
                        Dim GroupTn As TreeNode = tvwEvents.Nodes(GroupName)
                        If GroupTn Is Nothing Then
                            Continue For
                        End If
                        Dim EventNode As TreeNode = GroupTn.Nodes.Item(Xsubscription.Attribute("NodeID").Value)
                        If EventNode Is Nothing Then
                            Continue For
                        End If
                        If Not SortedByGroup.ContainsKey(GroupName) Then
                            SortedByGroup.Add(GroupName, New List(Of TreeNode))
                        End If
                        SortedByGroup.Item(GroupName).Add(EventNode)
                    Next
                    For Each GroupName As String In SortedByGroup.Keys
                        sb.AppendLine(vbTab & GroupName)
                        For Each EventNode As TreeNode In SortedByGroup.Item(GroupName)
                            sb.AppendLine(vbTab & vbTab & EventNode.Text)
                        Next
                    Next
                End If
            End If
            '' loop next subscriber
        Next
        sb.AppendLine("")
        sb.AppendLine(gTR("All available SMS-events:"))
        ' Appends the full catalogue from the tree, so the report also shows events nobody has
        ' subscribed to.
        For Each Gn As TreeNode In tvwEvents.Nodes
            sb.AppendLine(vbTab & Gn.Text)
            For Each En As TreeNode In Gn.Nodes
                sb.AppendLine(vbTab & vbTab & En.Text)
            Next
            sb.AppendLine("")
        Next

        ' Opened for writing with create set and ASCII format, so an existing report is
        ' overwritten.
        Dim pfile As Scripting.TextStream = fso.OpenTextFile(Fname, _
                                                             Scripting.IOMode.ForWriting, _
                                                             True, _
                                                             Scripting.Tristate.TristateFalse)
        pfile.Write(sb.ToString)
        pfile.Close()

        ' Process.Start on a document path opens it in its associated viewer rather than printing
        ' it directly.
        Call System.Diagnostics.Process.Start(Fname)

    End Sub
    ''' <summary>
    ''' Lists every message held in SMSs, which is keyed first by Subscriber element and then by
    ''' message key. Each message gets one tab-separated line with its sent time in DateFormat, the
    ''' recipient and the text. The file name comes from gTR, so it follows the current language.
    ''' </summary>
    Private Sub cmdSent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSent.Click
        Dim Fname = gAppPath & "\" & gTR("Sent SMS") & ".txt"
        Dim sb As New Text.StringBuilder
        sb.AppendLine("SMS-messages sent since Dralalia Logger started")
        sb.AppendLine()
        For Each Xu As XElement In SMSs.Keys
            For Each sO As basSMSobject.SMS In SMSs.Item(Xu).Values
                sb.AppendLine(sO.Sent.ToString(DateFormat) & vbTab & _
                              sO.Recipient & vbTab & sO.Message)
            Next
        Next
        Dim pfile As Scripting.TextStream = fso.OpenTextFile(Fname, _
                                                             Scripting.IOMode.ForWriting, _
                                                             True, _
                                                             Scripting.Tristate.TristateFalse)
        pfile.Write(sb.ToString)
        pfile.Close()

        Call System.Diagnostics.Process.Start(Fname)

    End Sub
    ''' <summary>
    ''' Load order matters: country codes must exist before a phone number is validated, and the SMS
    ''' object before a test send. Inside ReadMobilesAndEvents, FillMobiles runs before FillEvents
    ''' because checkmarks are restored for the selected list item.
    ''' </summary>
    Private Sub frmSMS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If gExec Then On Error Resume Next Else On Error GoTo 0

        ' The test-generator button is shown only when gExec is False.
        TestButton.Visible = Not gExec

        ' Blocks the selection and check handlers while the lists are filled.
        loaded = False

        InitializeCountryCodes()

        ' initialize SMS-object if not done already
        If SMSobj Is Nothing Then Call InitializeSMSobject()

        Call SetPosition(Me)
        Call Translate()

        Call ReadMobilesAndEvents()

        ' UpdateEventCheckmarks, reached through ReadMobilesAndEvents, ends by setting loaded to
        ' True. This selection therefore runs the selection handler, which restores checkmarks for
        ' the chosen subscriber.
        If lstMobiles.Items.Count > 0 Then lstMobiles.Items(0).Selected = True
        Call EnableControls()

        '########################################
        loaded = True
        '########################################

    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub
    ''' <summary>
    ''' Saves the subscribers, the country list (including any countries added while entering
    ''' numbers) and the window position. A failed subscriber save only shows a message; closing
    ''' continues.
    ''' </summary>
    Private Sub frmSMS_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Call SaveMobilesAndEvents()
        CountryCodes.Save(gAppPath & "\CountryCodes.xml")
        SavePosition(Me)

    End Sub
    Private Sub frmSMS_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Disable use since next time the form will reload.
        loaded = False

        ' Disposing makes the next use of the form build a new instance and run Load again.
        Me.Dispose()

    End Sub

#End Region
#Region "Local subs"

    ''' <summary>
    ''' Shows the connection test result in lblInfo, in black on success and red on failure.
    ''' </summary>
    Private Sub mTestInternetConnection()

        If TestInternetConnection() Then
            lblInfo.Text = gTR("Connection to SMS server succeeded.")
            lblInfo.ForeColor = Color.Black
        Else
            lblInfo.Text = gTR("Failed connection") & ".  " & _
                           gTR("The SMS service requires Internet connection.")
            lblInfo.ForeColor = Color.Red
        End If

    End Sub
    Private Sub Translate()

        GroupBox1.Text = gTR("Check events that generate SMS")
        GroupBox2.Text = gTR("Check mobiles that will receive SMS")
        cmdTest.Text = gTR("Test send SMS")
        cmdAdd.Text = gTR("Add")
        cmdRem.Text = gTR("Remove")
        cmdSent.Text = gTR("Show sent SMS")
        cmdPrint.Text = gTR("Print")
        cmdClose.Text = gTR("Close")
        Me.Text = gTR("Send SMS")

    End Sub
    ''' <summary>
    ''' With nothing selected it returns at once and leaves cmdTest as it was. Otherwise it enables
    ''' cmdTest when the item carries a Subscriber element and repeats the connection test, so every
    ''' selection change tests the connection again.
    ''' </summary>
    Private Sub EnableControls()
        If gExec Then On Error Resume Next Else On Error GoTo 0

        ' Enable test SMS
        If lstMobiles.SelectedItems.Count = 0 Then Exit Sub
        Dim Lobj = lstMobiles.SelectedItems(0)
        Dim Xmobile As XElement = Lobj.Tag

        cmdTest.Enabled = Xmobile IsNot Nothing
        Call mTestInternetConnection()

    End Sub
    Private Sub SaveMobilesAndEvents()
        Try
            ' Any save error is reported to the user.
            Mobiles.Save(gAppPath & "\SMS_Subscriptions.xml")

        Catch ex As Exception
            MsgBox(gTR("Error") & vbCrLf & ex.Message, vbExclamation, Me.Text)

        End Try

    End Sub
    ''' <summary>
    ''' Writes a starter subscriber document with one sample subscriber whose SendTo is "0" and
    ''' whose Subscriptions element is empty. The XML comment inside shows the attribute layout a
    ''' Subscription element uses.
    ''' </summary>
    Private Sub CreateDefaultXDocument(ByVal path As String)
        If gExec Then On Error Resume Next Else On Error GoTo 0

        Dim baseXml As XDocument = Nothing
        ' Default values
        baseXml = <?xml version="1.0" encoding="utf-8" standalone="yes"?>
                  <Root>
                      <Subscriber Name="Kim Sample" Phone="4600000001" SendTo="0">
                          <Subscriptions>
                              <!--<Subscription Group="Digital Alarms" NodeID="55555" Active="0" SMSonHigh="0" SMSonLow="0" HighValue="" LowValue="" SMSdesc=""/>-->
                          </Subscriptions>
                      </Subscriber>
                  </Root>

        baseXml.Save(path)
    End Sub
    ''' <summary>
    ''' Loads SMS_Subscriptions.xml into the shared Mobiles document, first creating a starter file
    ''' if none exists. Every other method here edits that document in place, and FormClosing saves
    ''' it. Whitespace is preserved so the saved file keeps its layout.
    ''' </summary>
    Private Sub ReadMobilesAndEvents()
        If gExec Then On Error Resume Next Else On Error GoTo 0

        Dim pathMobiles As String = gAppPath & "\" & "SMS_Subscriptions.xml"

        If Not fso.FileExists(pathMobiles) Then
            Call CreateDefaultXDocument(pathMobiles)
        End If

        Dim tmpDocMob As XDocument = XDocument.Load(pathMobiles, LoadOptions.PreserveWhitespace)
        Mobiles = tmpDocMob

        ' FillMobiles selects the last subscriber, which FillEvents then uses when it restores
        ' checkmarks.
        Call FillMobiles()

        ' highlight the events in the treeview

        Call FillEvents()

    End Sub
#End Region
#Region "Mobiles"
    ''' <summary>
    ''' Ignores deselection events and anything before loaded is set, so only a newly selected
    ''' subscriber refreshes the checkmarks and controls.
    ''' </summary>
    Private Sub lstMobiles_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lstMobiles.ItemSelectionChanged
        If gExec Then On Error Resume Next Else On Error GoTo 0

        If Not loaded Then Exit Sub
        If Not e.IsSelected Then Exit Sub

        '' edit the subscriber or event

        Call UpdateEventCheckmarks()
        Call EnableControls()

    End Sub
    Private Sub lstMobiles_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstMobiles.ClientSizeChanged
        If gExec Then On Error Resume Next Else On Error GoTo 0

        ' Gives the name column one third of the width and the phone column two thirds, using
        ' integer division; a width of 301 gives columns of 100 and 200 pixels.
        Dim w As Integer
        ' set column widths
        w = lstMobiles.ClientRectangle.Width \ 3
        lstMobiles.Columns(0).Width = w
        lstMobiles.Columns(1).Width = 2 * w
    End Sub
    ''' <summary>
    ''' Toggling a subscriber's checkbox selects that subscriber first, so the tree shows the events
    ''' of the subscriber being changed.
    ''' </summary>
    Private Sub lstMobiles_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstMobiles.ItemChecked
        If gExec Then On Error Resume Next Else On Error GoTo 0
        If Not loaded Then Exit Sub
        e.Item.Selected = True

        '' toggle subscribing
        Dim Xmobile As XElement = e.Item.Tag
        If Xmobile Is Nothing Then Exit Sub

        ' CInt(True) is -1 in Visual Basic, so Math.Abs turns a checked box into "1" and an
        ' unchecked one into "0".
        Xmobile.Attribute("SendTo").Value = Math.Abs(CInt(e.Item.Checked)).ToString
        Call UpdateEventCheckmarks()
    End Sub
    ''' <summary>
    ''' Adds a subscriber after asking for a name and a validated phone number. Empty input or a
    ''' duplicate ends without a change, and every path ends at Finished so the controls are
    ''' refreshed.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        If gExec Then On Error Resume Next Else On Error GoTo 0

        Dim newMobile As String = ""
        Dim phone As String = ""
        Dim mobile As String = ""
        ' get subscriber name
        newMobile = InputBox(gTR("Name of subscriber, eg Donald Duck"), _
                             gTR("New Subscriber"))
        ' Only this test trims; the name is stored as typed.
        If newMobile.Trim.Length = 0 Then GoTo Finished
        For Each Lobj As ListViewItem In lstMobiles.Items
            ' Names compare case-insensitively, so "Ann" duplicates "ann", but "Ann " does not
            ' match "Ann".
            If Lobj.Text.ToLower = newMobile.ToLower Then
                MsgBox(gTR("The name is already in the list!") & vbCrLf & newMobile, vbExclamation)
                GoTo Finished
            End If
        Next
        phone = GetPhoneNumber(newMobile)
        If phone.Trim.Length = 0 Then GoTo Finished
        For Each Lobj As ListViewItem In lstMobiles.Items
            ' Numbers compare as exact strings in their stored form, with the country code and
            ' number joined without the dash.
            If Lobj.SubItems(1).Text = phone Then
                MsgBox(gTR("The number is already in the list!") & vbCrLf & phone, vbExclamation)
                GoTo Finished
            End If
        Next

        Dim Root As XElement = Mobiles.Root
        ' New subscribers start with SendTo "0" and no subscriptions. FillMobiles then selects the
        ' last list item, which is this new one.
        Root.Add(<Subscriber Name=<%= newMobile %> Phone=<%= phone %> SendTo="0">
                     <Subscriptions/>
                 </Subscriber>)

        Call FillMobiles()
Finished:
        Call EnableControls()

    End Sub
    ''' <summary>
    ''' After confirmation, removes the selected subscriber and all its subscriptions from Mobiles.
    ''' For a subscriber who currently receives SMS, the question adds a hint that unchecking is
    ''' enough to stop messages.
    ''' </summary>
    Private Sub cmdRem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRem.Click

        ''######################
        If lstMobiles.SelectedItems.Count = 0 Then Exit Sub
        ''######################

        Dim Lobj As ListViewItem = lstMobiles.SelectedItems(0)
        Dim Xmobile As XElement = Lobj.Tag
        If Xmobile IsNot Nothing Then

            Dim ans As String = Xmobile.@Name & " " & _
                                Xmobile.@Phone & _
                                ControlChars.CrLf & gTR("Are you sure to remove this subscriber?")
            If Xmobile.@SendTo = "1" Then
                ans &= ControlChars.CrLf & _
                       gTR("If the subscriber should not receive SMS just uncheck him/her from the list!")
            End If

            If MsgBox(ans, vbQuestion + vbYesNo) = vbYes Then
                Xmobile.Remove()
                Call FillMobiles()
            End If

        End If

        Call EnableControls()

    End Sub
    ''' <summary>
    ''' Rebuilds the list from every Subscriber element, stores the element in each item's Tag, and
    ''' selects the last item.
    ''' </summary>
    Private Sub FillMobiles()
        If gExec Then On Error Resume Next Else On Error GoTo 0
        Dim Lobj As ListViewItem
        With lstMobiles.Items
            .Clear()
            If Mobiles Is Nothing Then Exit Sub
            For Each Xmobile As XElement In Mobiles.Descendants("Subscriber")
                Lobj = .Add(Xmobile.@Name)
                Lobj.SubItems.Add(Xmobile.@Phone)
                Lobj.Tag = Xmobile
                ' Val turns "1" or any other nonzero number into a checked box, and "", "0" or
                ' text into an unchecked one. While loaded is True, checking a box here raises
                ' ItemChecked, which selects the item and rewrites its SendTo as "1".
                Lobj.Checked = 0 <> Val(Xmobile.@SendTo)
            Next
            If lstMobiles.Items.Count > 0 Then lstMobiles.Items(lstMobiles.Items.Count - 1).Selected = True
        End With
    End Sub

    ''' <summary>
    ''' Prompts until it gets a number in the form country-code, dash, number, and returns the
    ''' digits joined without the dash. It returns an empty string if the user cancels any prompt.
    ''' </summary>
    Private Function GetPhoneNumber(ByVal Subscriber As String) As String

        If gExec Then On Error Resume Next Else On Error GoTo 0

        '############################################################
        ' Get a phone number for'a subscriber

        Dim phone As String = ""

        Dim Prompt As String = gTR("Enter subscriber's number:") & vbCrLf & _
                               gTR("Example: 46-735259810") & vbCrLf & _
                               gTR("The number must start with the country code (1 for Canada/USA).") & vbCrLf & _
                               gTR("Leading 0 for area code should not be included unless required,") & _
                               gTR("eg 39-029375351 for CM Electronics in Italy.") & vbCrLf & _
                               gTR("Any spaces will be cleared.")

        Dim s As String = ""
        While True
            While True
                ' The previous input is offered as the default, so after an error the user edits
                ' it rather than typing it again.
                s = InputBox(Prompt, Subscriber, s)
                If s.Length = 0 Then
                    Return phone
                Else
                    s = Replace(s, " ", "")
                End If
                If InStr(s, "-") = 0 Then
                    Dim msg As String = "You must separate the country code and the areacode by a '-'"
                    MsgBox(msg, vbInformation, Subscriber)
                Else
                    Exit While
                End If
            End While

            ' got something that looks like a number

            Dim parts As String() = Split(s, "-")
            ' Only the first dash separates the country code; the remaining parts are joined. For
            ' "46-735 259810" the spaces are removed, cntry is "46", area is "735259810" and the
            ' result is "46735259810"; "1-555-1234" gives "1" and "5551234".
            Dim cntry As String = parts(0)   ' coutry code
            Dim area As String = String.Join("", parts, 1, parts.Length - 1)   ' area + number

            ' An empty area, as in "46-", is not numeric and leads to the error message and a new
            ' prompt.
            If IsNumeric(area) AndAlso IsNumeric(cntry) Then
                If CountryByCode.ContainsKey(cntry) Then

                    Return cntry & area

                Else   ' validate country code

                    ' An unknown but numeric code is accepted once the user names its country. The
                    ' new Country element and dictionary entry let later numbers with this code
                    ' pass, and the element is saved with the country list on closing.
                    Dim cmsg As String = gTR("This country code is not in our list") & vbCrLf & _
                                         cntry & vbCrLf & _
                                         gTR("Please add it to the list by entering the country name.")
                    Dim lname As String
                    While True
                        lname = InputBox(cmsg, Subscriber, "")
                        ' An empty country name cancels the whole phone entry.
                        If lname.Length = 0 Then
                            Return ""
                        Else
                            Dim xe As XElement = <Country Name=<%= lname %> Code=<%= cntry %> ISO="" Population="" Area_SqKm="" GDP_USD=""/>
                            CountryCodes.Root.Add(xe)
                            CountryByCode.Add(cntry, lname)

                            Return cntry & area
                        End If
                    End While

                End If
            End If

            Dim errMsg As String = gTR("Please enter only numbers, except for '-'!") & vbCrLf & s
            MsgBox(errMsg, vbInformation, Subscriber)

        End While

        Return phone

    End Function

#End Region
#Region "Events"

#Region "Treeview"
    ''' <summary>
    ''' Double-clicking an event node, one that has a parent, opens the value dialog for it; group
    ''' nodes are ignored.
    ''' </summary>
    Private Sub tvwEvents_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles tvwEvents.MouseDoubleClick
        ' Open dialog to enter user values in the events

        Dim ht As TreeViewHitTestInfo = tvwEvents.HitTest(e.Location)
        Dim tn As TreeNode = ht.Node
        If tn Is Nothing OrElse tn.Parent Is Nothing Then Exit Sub

        Call OpenUserValues(tn)

    End Sub
    ''' <summary>
    ''' Opens frmSMSvalues for one event of the selected subscriber, first creating its Subscription
    ''' element if none exists. The event node's Tag is a source TreeNode whose Tag is a
    ''' clsNodeInfo; if either cast fails, the method returns without doing anything.
    ''' </summary>
    Private Sub OpenUserValues(ByVal n As TreeNode)

        Dim ns As TreeNode
        Dim ni As clsNodeInfo = Nothing
        Try
            ns = n.Tag
            ni = ns.Tag
        Catch ex As Exception   ' probably not defined node


        End Try
        If ni Is Nothing Then Exit Sub


        If lstMobiles.SelectedItems.Count <= 0 Then Return
        Dim Xsubscriber As XElement = lstMobiles.SelectedItems.Item(0).Tag
        If Xsubscriber Is Nothing Then Return

        ' The group node's Tag holds the untranslated group name, which is what the Group
        ' attribute stores. The lookup matches on both NodeID, compared as an unsigned 16-bit
        ' number, and Group, because the same node can appear in more than one group.
        Dim Group As String = DirectCast(n.Parent.Tag, String)

        ' locate existing with this node ID
        Dim Xsubscription As XElement = Xsubscriber.Descendants("Subscription").FirstOrDefault( _
                                            Function(p As XElement) CUShort(p.@NodeID) = ni.ID AndAlso _
                                                                    p.@Group = Group)

        If Xsubscription Is Nothing Then ' this subscription has not been set up yet

            Xsubscription = GetNewNode(ni, Group)
            ' A new element follows the node's current checkmark, so opening values on an
            ' unchecked event creates an inactive subscription.
            If n.Checked Then
                Xsubscription.@Active = "1"
            Else
                Xsubscription.@Active = "0"
            End If
            Xsubscriber.Element("Subscriptions").Add(Xsubscription)

        End If

        If Xsubscription IsNot Nothing Then
            ' set dialog values from xml node which may contain default values
            If Group = "Maintenance Prewarn" Then
                ' Subscriptions in the prewarn group are marked with Prewarn "1" each time their
                ' dialog opens.
                Xsubscription.@Prewarn = "1"
            End If

            My.Forms.frmSMSvalues.SetElements(ni, Xsubscription)
            My.Forms.frmSMSvalues.ShowDialog()
            ' A logic-wire event with neither SMSonHigh nor SMSonLow set after the dialog is
            ' unchecked. That raises AfterCheck, which marks the subscription inactive.
            If ni.LogicWire Then  ' check that both high and low are unchecked
                If Xsubscription.@SMSonHigh = "0" AndAlso _
                   Xsubscription.@SMSonLow = "0" Then
                    n.Checked = False

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the parent group's checkmark to whether any of its events is checked. CheckingByCode is
    ''' raised so BeforeCheck does not cancel the change to a node that has children. The AfterCheck
    ''' this raises for the group does nothing, because the group has child nodes.
    ''' </summary>
    Private Sub UpdateParentNode(ByVal n As TreeNode)
        ' check if any child nodes are checked in which case the 
        ' parent must be checked too

        CheckingByCode = True

        Dim ns As TreeNode = n.Parent
        If ns IsNot Nothing Then
            ns.Checked = False
            For Each ch As TreeNode In ns.Nodes
                If ch.Checked Then
                    ns.Checked = True
                    Exit For
                End If
            Next
        End If

        CheckingByCode = False

    End Sub
    ''' <summary>
    ''' For user clicks, cancels any check change when no subscriber is selected and any change to a
    ''' group node, so groups follow their events only through UpdateParentNode.
    ''' </summary>
    Private Sub tvwEvents_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwEvents.BeforeCheck
        If Not CheckingByCode Then
            e.Cancel = (0 = lstMobiles.SelectedItems.Count) OrElse (0 < e.Node.Nodes.Count)
        End If
    End Sub
    ''' <summary>
    ''' Handles a changed checkmark on an event node. If no subscriber is selected, the first one is
    ''' selected; AddRemoveSubscription then applies the change and the group mark is updated.
    ''' Changes on group nodes, and any change while the list is empty, are ignored.
    ''' </summary>
    Private Sub tvwEvents_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwEvents.AfterCheck
        If gExec Then On Error Resume Next Else On Error GoTo 0

        If lstMobiles.Items.Count > 0 Then

            If lstMobiles.SelectedItems.Count = 0 Then lstMobiles.Items(0).Selected = True
            Dim Xmobile As XElement = lstMobiles.SelectedItems(0).Tag

            Dim Ts As TreeNode = e.Node
            If Ts.Nodes.Count = 0 Then
                ' the node that was clicked is an event
                AddRemoveSubscription(Ts, Xmobile)
                Call UpdateParentNode(Ts)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Applies a checkmark to the XML. Checking creates the Subscription element when it is missing
    ''' and sets Active "1"; unchecking sets Active "0" but keeps the element, so its thresholds
    ''' survive a later re-check. Does nothing while loaded is False.
    ''' </summary>
    Private Sub AddRemoveSubscription(ByVal e As TreeNode, ByVal Xmobile As XElement)
        If loaded Then   '' avoid when populating at load time
            Dim tn As TreeNode = Nothing
            Try
                tn = e.Tag
            Catch ex As Exception
                ' Stop breaks into the debugger when gExec is False.
                If Not gExec Then Stop
            End Try
            If tn Is Nothing Then Return
            Dim Group As String = DirectCast(e.Parent.Tag, String)
            Dim ni As clsNodeInfo = tn.Tag
            ' Here NodeID is compared as text, while OpenUserValues compares it numerically.
            Dim Xsubscription As XElement = Xmobile.Descendants("Subscription").FirstOrDefault( _
                                                Function(p As XElement) p.@NodeID = ni.ID.ToString AndAlso _
                                                                        p.@Group = Group)

            If e.Checked Then
                If Xsubscription Is Nothing Then
                    Xsubscription = GetNewNode(ni, Group)
                    Xmobile.Element("Subscriptions").Add(Xsubscription)
                End If
                Xsubscription.@Active = "1"

                If ni.LogicWire Then

                    ' With both send flags off, both are turned on before the dialog opens. The
                    ' user can still clear them there, which unchecks the event again.
                    If Xsubscription.@SMSonHigh = "0" AndAlso _
                        Xsubscription.@SMSonLow = "0" Then

                        Xsubscription.@SMSonHigh = "1"
                        Xsubscription.@SMSonLow = "1"

                    End If

                    Call OpenUserValues(e)

                End If

            Else
                If Not Xsubscription Is Nothing Then
                    Xsubscription.@Active = "0"
                End If
            End If

        End If

    End Sub

#End Region
    ''' <summary>
    ''' Builds a detached Subscription element with zero thresholds, both send flags off, Active
    ''' "0", and the event's ID, group and node text; the caller attaches it. If an exception
    ''' occurs, the element is returned with the attributes set so far, and a message is shown only
    ''' when gExec is False.
    ''' </summary>
    Private Function GetNewNode(ByVal ni As clsNodeInfo, ByVal group As String) As XElement
        Dim Xsubscription As New XElement("Subscription")
        Try
            Xsubscription.@HighValue = "0"
            Xsubscription.@LowValue = "0"
            Xsubscription.@SMSonHigh = "0"
            Xsubscription.@SMSonLow = "0"
            Xsubscription.@Active = "0"
            Xsubscription.@NodeID = ni.ID.ToString
            Xsubscription.@Group = group
            Xsubscription.@SMSdesc = ni.Node.Text

        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
        End Try
        Return Xsubscription

    End Function
    ''' <summary>
    ''' Rebuilds the event tree with one group node per category, keyed and tagged with its
    ''' untranslated name and captioned through gTR. Each group is filled from the node infos for
    ''' its matching XML element name, then checkmarks are restored for the selected subscriber.
    ''' </summary>
    Private Sub FillEvents()

        If gExec Then On Error Resume Next Else On Error GoTo 0

        tvwEvents.Nodes.Clear()

        Dim Ix As Integer = 0
        ' The two lists are parallel: entry Ix of Eventelements is the XML element read for
        ' category Ix, so both the prewarn and the due groups read Maintenance elements.
        Dim Eventcategory As String = "Digital Alarms|Instrument Alarms|Maintenance Due|Maintenance Prewarn"
        Dim Eventelements As String = "Digital_Alarm|Instrument|Maintenance|Maintenance"
        ' The two logic-wire groups are added only when gExec and ProducingHelp are both False,
        ' giving six groups instead of four.
        If Not gExec AndAlso Not ProducingHelp Then
            Eventcategory &= "|Digital Logic Wires|Analog Logic Wires"
            Eventelements &= "|Digital_Alarm|Digital_Alarm"
        End If

        Dim EventcategoryList = Split(Eventcategory, "|")
        For Each Event1 As String In EventcategoryList
            Dim Gn As TreeNode = tvwEvents.Nodes.Add(Event1, gTR(Event1))
            Gn.Tag = Event1
            ' Ix > 3 marks the logic-wire groups and Ix = 5 the analog one. For "Digital Logic
            ' Wires" Ix is 4, so logicWires is True, Analog is False, and only digital logic wires
            ' are listed.
            Call FillChildNodes(Ix > 3, Gn, _
                               GetNodeInfosOfXmlName(Split(Eventelements, "|")(Ix), Nothing, False, ""), _
                           Ix = 2, Ix = 5)
            Ix += 1
        Next

        Call UpdateEventCheckmarks()

    End Sub
    ''' <summary>
    ''' Adds one event node for each node info whose source TreeNode exists. Logic-wire groups take
    ''' only logic-wire infos whose source node is checked, digital or analog according to Analog;
    ''' other groups take only infos that are not logic wires. Each node is keyed by its ID text,
    ''' which the lookups elsewhere use, and its Tag is the source node.
    ''' </summary>
    Private Sub FillChildNodes(ByVal logicWires As Boolean, _
                               ByVal group As TreeNode, _
                               ByVal elements As List(Of clsNodeInfo), ByVal Due As Boolean, _
                               ByVal Analog As Boolean)
        If elements.Count > 0 Then
            ' For each row in the node info

            Dim Xe As String = elements(0).XmlElement.Name

            ' One node per event
            For Each Ni As clsNodeInfo In elements
                Dim Ts As TreeNode = Ni.Node
                If Ts Is Nothing Then
                    Continue For
                End If
                Dim eNode As TreeNode = Nothing
                If logicWires Then ' only digital nodes belong into this list
                    If Ni.LogicWire AndAlso Ts.Checked Then
                        If Analog AndAlso Ni.Digital Then
                            '' skip digital nodes when analog
                        ElseIf Not Analog AndAlso Not Ni.Digital Then
                            '' skip analog nodes when digital
                        Else
                            eNode = group.Nodes.Add(Ni.ID.ToString, GetEventNodeText(Ni))
                            eNode.Tag = Ts
                        End If
                    End If
                Else
                    If Not Ni.LogicWire Then      ' logic wires are not allowed here
                        eNode = group.Nodes.Add(Ni.ID.ToString, GetEventNodeText(Ni))
                        eNode.Tag = Ts
                        If Not Ni.Maintenance Is Nothing Then
                            If group.Tag.ToString = "Maintenance Prewarn" Then
                            End If
                        End If
                    End If
                End If

            Next
        End If
    End Sub
    Private Function GetEventNodeText(ByVal ni As clsNodeInfo) As String
        Return ni.Text
    End Function
    ''' <summary>
    ''' Clears every checkmark and collapses the groups. It then checks each event for which the
    ''' selected subscriber has a Subscription with Active "1" and updates that event's group mark.
    ''' Subscription writes are blocked meanwhile, and loaded is set to True at the end whatever its
    ''' value was before.
    ''' </summary>
    Private Sub UpdateEventCheckmarks()
        loaded = False    ' avoid execution of SMS setup when changing values
        For Each tn As TreeNode In tvwEvents.Nodes
            RemoveCheckMarks(tn)
            tn.Collapse()
        Next
        If Mobiles IsNot Nothing Then

            If lstMobiles.SelectedItems.Count > 0 Then
                Dim Lobj As ListViewItem = lstMobiles.SelectedItems(0)
                If Lobj IsNot Nothing Then
                    Dim Xmobile As XElement = Lobj.Tag
                    If Xmobile IsNot Nothing Then
                        '' mark the already selected events with checkmarks
                        For Each Xsubscription As XElement In Xmobile.Element("Subscriptions").Elements("Subscription")
                            ' A subscription without Active is treated as active and given Active
                            ' "1" in the document, which is saved on closing.
                            If Xsubscription.@Active = "" Then
                                ' convert old structure
                                Xsubscription.@Active = "1"
                            End If
                            Dim Group As String = Xsubscription.Attribute("Group").Value
                            Dim Gn As TreeNode = tvwEvents.Nodes(Group)
                            If Gn IsNot Nothing Then
                                Dim En As TreeNode = Gn.Nodes(Xsubscription.Attribute("NodeID").Value)
                                If En IsNot Nothing Then
                                    En.Checked = Xsubscription.@Active = "1"
                                    UpdateParentNode(En)
                                End If
                            End If
                        Next
                    End If
                End If
            End If

        End If

        loaded = True

    End Sub
    ''' <summary>
    ''' Unchecks a node and all its descendants, depth-first, with CheckingByCode raised so
    ''' BeforeCheck cannot cancel.
    ''' </summary>
    Private Sub RemoveCheckMarks(ByVal n As TreeNode)
        CheckingByCode = True
        n.Checked = False
        For Each c As TreeNode In n.Nodes
            RemoveCheckMarks(c)
        Next
        CheckingByCode = False
    End Sub
#End Region
#Region "Country codes"

    ''' <summary>
    ''' Converts CountryCodes.txt, a tab-separated table, into CountryCodes.xml. It is skipped when
    ''' gExec is set or the text file is missing.
    ''' </summary>
    Private Sub PopulateCountryCodes()
        ' Read text file into table

        If gExec Then Exit Sub

        Dim Fname As String = gAppPath & "\" & "CountryCodes.txt"
        If Not fso.FileExists(Fname) Then Exit Sub
        Dim pfile As Scripting.TextStream = fso.OpenTextFile(Fname, _
                                                             Scripting.IOMode.ForReading, _
                                                             False, _
                                                             Scripting.Tristate.TristateFalse)
        ' Line feeds are dropped and lines are split on carriage returns, so both CR LF and CR
        ' line ends work.
        Dim s As String = Replace(pfile.ReadAll, Chr(10), "")
        pfile.Close()

        Dim doc As XDocument = <?xml version="1.0" encoding="utf-8" standalone="yes"?>
                               <Root></Root>
        Dim xc As XElement
        For Each r As String In Split(s, Chr(13))
            xc = <Country Name="" ISO="" Code="" Population="" Area_SqKm="" GDP_USD=""/>
            ' Lines of 10 characters or fewer after trimming are skipped.
            If r.Trim.Length > 10 Then
                Dim col As Integer = 0
                doc.Root.Add(xc)
                ' Columns map by position to Name, ISO, Code, Population, Area_SqKm and GDP_USD,
                ' and empty columns still advance the position. All spaces are removed from
                ' values, so "New Zealand" becomes "NewZealand".
                For Each c As String In Split(r, vbTab)
                    If c.Trim.Length > 0 Then
                        c = Replace(c.Trim, " ", "")
                        If c.Length > 0 Then
                            Select Case col
                                Case 0
                                    xc.Attribute("Name").SetValue(c)
                                Case 1
                                    xc.Attribute("ISO").SetValue(c)
                                Case 2
                                    xc.Attribute("Code").SetValue(c)
                                Case 3
                                    xc.Attribute("Population").SetValue(c)
                                Case 4
                                    xc.Attribute("Area_SqKm").SetValue(c)
                                Case 5
                                    xc.Attribute("GDP_USD").SetValue(c)
                            End Select
                        End If
                    End If
                    col += 1
                Next
            End If
        Next
        doc.Save(gAppPath & "\CountryCodes.xml")

    End Sub


    ''' <summary>
    ''' Writes Codes.txt with a "(flag:ISO)" tag, code and name for each country that has an ISO
    ''' value. Only the part before the first "/" is used, so "SE/SWE" gives "(flag:SE)".
    ''' </summary>
    Private Sub ListAllCountries()

        If gExec Then On Error Resume Next Else On Error GoTo 0


        Dim sb As New Text.StringBuilder
        For Each Xc As XElement In CountryCodes.Root.Elements("Country")

            Dim s As String() = Split(Xc.Attribute("ISO").Value, "/")
            If s(0).Trim.Length > 0 Then
                Dim code As String = Xc.Attribute("Code").Value.Trim
                sb.AppendLine("(flag:" & s(0).Trim & ")" & vbTab & code & vbTab & _
                              Xc.Attribute("Name").Value)
            End If
        Next
        Dim pfile As Scripting.TextStream = fso.OpenTextFile(gAppPath & _
                                                             "\Codes.txt", Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateFalse)
        pfile.Write(sb.ToString)
        pfile.Close()

    End Sub

    ''' <summary>
    ''' Ensures CountryCodes.xml exists, writing the embedded resource text when it does not, then
    ''' loads it and rebuilds CountryByCode.
    ''' </summary>
    Private Sub InitializeCountryCodes()

        If gExec Then On Error Resume Next Else On Error GoTo 0

        ' Read XML to table
        Dim fname As String = gAppPath & "\CountryCodes.xml"
        If Not fso.FileExists(fname) Then
            Dim pfile As Scripting.TextStream = fso.OpenTextFile(fname, _
                                                             Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateFalse)
            pfile.Write(My.Resources.CountryCodes)
            pfile.Close()
        End If

        CountryCodes = XDocument.Load(fname)
        CountryByCode = New Dictionary(Of String, String)
        For Each xc As XElement In CountryCodes.Root.Elements("Country")
            Dim cc As String = xc.Attribute("Code").Value
            ' Countries with an empty code are left out. A repeated code appends the further name,
            ' so two countries with code "1" map to "A / B"; only the first name is trimmed.
            If cc.Length > 0 Then
                If CountryByCode.ContainsKey(cc) Then
                    CountryByCode.Item(cc) &= " / " & xc.Attribute("Name").Value
                Else
                    CountryByCode.Add(cc, xc.Attribute("Name").Value.Trim)
                End If
            End If
        Next
    End Sub
#End Region
#Region "Testing"

    Private Sub TestButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TestButton.Click
        Call ProduceSMSs()
    End Sub
    ''' <summary>
    ''' Test generator that swaps in three sample subscribers and subscribes them at random to
    ''' events in the tree. With TestingSMS set, it asks Test_SMS_Required to produce SMS for each
    ''' generated subscription, then files the resulting PendingSMS into SMSs. The original Mobiles
    ''' document is restored at the end, but SMSs keeps the test messages, so "Show sent SMS" lists
    ''' them.
    ''' </summary>
    Private Sub ProduceSMSs()
        Dim Xmobiles As XDocument = basSMSobject.Mobiles
        Dim pathMobiles As String = gAppPath & "\Test_SMS.xml"

        ' create virtual SMSs
        Mobiles = <?xml version="1.0" encoding="utf-8" standalone="yes"?>
                  <Root>
                      <Subscriber Name="Kim Sample" Phone="4600000001" SendTo="1">
                          <Subscriptions/>
                      </Subscriber>
                      <Subscriber Name="Robin Sample" Phone="4600000002" SendTo="1">
                          <Subscriptions/>
                      </Subscriber>
                      <Subscriber Name="Alex Sample" Phone="4600000003" SendTo="1">
                          <Subscriptions/>
                      </Subscriber>
                  </Root>
        SMSs = New Dictionary(Of XElement, Dictionary(Of String, SMS))
        PendingSMS = New List(Of SMS)
        Dim Mobs As New List(Of XElement)
        For Each Xm As XElement In Mobiles.Root.Elements("Subscriber")
            Mobs.Add(Xm)
        Next

        Randomize()
        Dim pendingElements As New List(Of XElement)
        For Each tn As TreeNode In tvwEvents.Nodes   ' for all event groups
            Dim grp As String = tn.Tag.ToString
            For Each ts As TreeNode In tn.Nodes        ' for all events in the group
                Dim ni As clsNodeInfo = Nothing
                Try
                    ni = DirectCast(DirectCast(ts.Tag, TreeNode).Tag, clsNodeInfo)
                Catch ex As Exception   ' probably not defined node


                End Try
                ' Each event is picked with about even odds, and each picked subscription is given
                ' to each subscriber with about even odds.
                If ni IsNot Nothing AndAlso Rnd() > 0.5 Then
                    Dim eNode As XElement
                    eNode = GetNewNode(ni, grp)

                    eNode.@SMSdesc = ni.Node.Text
                    eNode.@Active = "1"
                    If Rnd() > 0.5 Then
                        eNode.@SMSonHigh = "1"
                    End If
                    If Rnd() > 0.5 Then
                        eNode.@SMSonLow = "1"
                    End If
                    ' Fixed thresholds are 90 high and 40 low; the test values below (20, 30, 90,
                    ' 100, 110) fall on either side of them.
                    eNode.@HighValue = "90"
                    eNode.@LowValue = "40"

                    pendingElements.Add(eNode)

                    For Each Xm As XElement In Mobs
                        If Rnd() > 0.5 Then
                            Xm.Element("Subscriptions").Add(eNode)
                        End If
                    Next

                End If

            Next
        Next

        TestingSMS = True

        ' create SMSs for all pending subscriptions
        For Each Xn As XElement In pendingElements

            ' find the node
            Dim tn As TreeNode = PublicDictionariesListsObjects.NodesByNodeID.Item(CUShort(Xn.@NodeID))
            ' add alarm with a random value or state
            Dim ni As clsNodeInfo = tn.Tag
            ' Digital logic wires get value 1 and analog ones 100 or 20. Other digital nodes get
            ' value 0 with a failure status. Other analog nodes get one of four value and status
            ' pairs, each with a half chance of NoAlarm instead. Maintenance nodes get prewarn or
            ' due at random.
            If ni.LogicWire Then
                If ni.Digital Then
                    Test_SMS_Required(ni, 1, basEnums.dralaliaAlarmStatus.dralalia_00_NoAlarm)
                ElseIf Rnd() > 0.5 Then
                    Test_SMS_Required(ni, 100, basEnums.dralaliaAlarmStatus.dralalia_00_NoAlarm)
                Else
                    Test_SMS_Required(ni, 20, basEnums.dralaliaAlarmStatus.dralalia_00_NoAlarm)
                End If
            Else
                If ni.Maintenance Is Nothing Then
                    If ni.Digital Then
                        Test_SMS_Required(ni, 0, basEnums.dralaliaAlarmStatus.dralalia_08_Failure)
                    ElseIf Rnd() > 0.5 Then
                        If Rnd() > 0.5 Then
                            Dim status = basEnums.dralaliaAlarmStatus.dralalia_03_PrewarnHigh
                            If Rnd() > 0.5 Then status = basEnums.dralaliaAlarmStatus.dralalia_00_NoAlarm
                            Test_SMS_Required(ni, 90, status)
                        Else
                            Dim status = basEnums.dralaliaAlarmStatus.dralalia_04_Exceeding
                            If Rnd() > 0.5 Then status = basEnums.dralaliaAlarmStatus.dralalia_00_NoAlarm
                            Test_SMS_Required(ni, 110, status)
                        End If
                    Else
                        If Rnd() > 0.5 Then
                            Dim status = basEnums.dralaliaAlarmStatus.dralalia_02_PrewarnLow
                            If Rnd() > 0.5 Then status = basEnums.dralaliaAlarmStatus.dralalia_00_NoAlarm
                            Test_SMS_Required(ni, 30, status)
                        Else
                            Dim status = basEnums.dralaliaAlarmStatus.dralalia_01_Insufficient
                            If Rnd() > 0.5 Then status = basEnums.dralaliaAlarmStatus.dralalia_00_NoAlarm
                            Test_SMS_Required(ni, 20, status)
                        End If
                    End If
                Else
                    If Rnd() > 0.5 Then
                        Test_SMS_Required(ni, 0, basEnums.dralaliaAlarmStatus.dralalia_06_MaintenancePrewarn)
                    Else
                        Test_SMS_Required(ni, 0, basEnums.dralaliaAlarmStatus.dralalia_07_MaintenanceDue)

                    End If
                End If
            End If

        Next ' subscription

        For Each smsItem As SMS In PendingSMS
            smsItem.Sent = gNow()
            Dim sx As XElement = smsItem.Subscription
            ' The subscription's grandparent (Subscription, then Subscriptions, then Subscriber)
            ' is the subscriber element used as the outer key.
            Dim su As XElement = sx.Parent.Parent
            If Not SMSs.ContainsKey(su) Then SMSs.Add(su, New Dictionary(Of String, SMS))

            ' A clashing key gets the current tick count appended, so both messages are kept.
            If SMSs(su).ContainsKey(smsItem.Key) Then
                smsItem.Key &= Now.Ticks
            End If

            SMSs(su).Add(smsItem.Key, smsItem)

            System.Diagnostics.Debug.Print(smsItem.Recipient & " - " & smsItem.Message)

        Next


        ' Clears the queue so these test messages are not handled again.
        PendingSMS = New List(Of SMS)

        TestingSMS = False

        Mobiles = Xmobiles  ' restore

    End Sub

#End Region

End Class
