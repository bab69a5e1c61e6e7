' Produces the screenshots used by the help pages. Each help language gets its own folder under
' Help, and the bundled Help.cmgx file is loaded into the main form. Forms, menus, popups, message
' boxes and controls are then shown one at a time and captured from the screen into the current
' language's folder. Each capture fills the shared imgInfo, and WaitingForImage starts a 500 ms
' timer and pumps messages until GetImageEvent works out the screen rectangle and SaveTheImage
' writes the file and sets imageTaken. AbortRecreation sets Abort, which ends any wait and makes
' the capture helpers return False. A registry setting records a completed run, and TranslateNode
' separately rewrites tree captions into the current language.
Imports System.Xml
Imports System.Threading
Imports System.Timers

Partial Module basDocumentation
    Partial Private Class ImageInfo
        ''' <summary>
        ''' Name and Extension form the output file name Name.Extension in the current language's
        ''' help folder; Extension also selects the image encoder.
        ''' </summary>
        Friend Name As String
        Friend Extension As String
        ''' <summary>
        ''' When Form is set, the capture area is the form's bounds grown by 20 pixels on each side;
        ''' when it is Nothing, Rectangle is used instead.
        ''' </summary>
        Friend Form As Form
        Friend Control As Windows.Forms.Control
        Friend Size As Size
        Friend Rectangle As Rectangle
        Friend Type As String
        Friend Menu As Windows.Forms.ToolStripMenuItem
    End Class

    ''' <summary>
    ''' True while the help file is loaded for capturing, from opening Help.cmgx until the user's
    ''' file is reopened.
    ''' </summary>
    Public ProducingHelp As Boolean
    Dim MainForm As frmLogger
    Public MyMsgBoxForm As frmMsgBox
    Dim imgInfo As ImageInfo
    Dim tree As Windows.Forms.TreeView = frmLogger.tvwBox
    ''' <summary>
    ''' Handshake flag: the timer side sets it after a capture, or after skipping an empty one, and
    ''' WaitingForImage clears it once it sees it.
    ''' </summary>
    Dim imageTaken As Boolean
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread unless SynchronizingObject is
    ''' set, so imageTaken and imgInfo are shared between that handler and the waiting UI loop.
    ''' </summary>
    Private WithEvents ImageTimer As New System.Timers.Timer
    ''' <summary>
    ''' Amount added to the progress bar for each captured image.
    ''' </summary>
    Private ProgressDelta As Integer
    Dim imageCount As Integer
    ''' <summary>
    ''' Set by AbortRecreation and cleared at the start of each image run; every wait loop checks
    ''' it, and the capture helpers return its negation.
    ''' </summary>
    Dim Abort As Boolean
    Dim sw As Stopwatch

    Dim CurL As String = CurrentLanguage

    Friend Sub AbortRecreation()
        Abort = True
    End Sub
    ''' <summary>
    ''' Creates Help\&lt;language&gt; for each language that has no folder yet and fills it from the
    ''' files in Help itself. A file whose lower-case three-character prefix matches the language
    ''' (first two letters plus "_") is copied without that prefix, files with another known prefix
    ''' are skipped, and unprefixed files are copied as they are. Existing folders are left
    ''' untouched.
    ''' </summary>
    Friend Sub CreateHelpFoldersAndCopyImages()
        ' With gExec, errors are ignored and execution continues; otherwise they are raised to the
        ' caller. The same switch heads most routines here.
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        Dim HelpFolder As String
        Dim langFolder As String
        Dim L As String

        HelpFolder = gAppPath & "\Help\"
        langFolder = ""
        L = ""
        For Each lang As String In GetLanguages()
            langFolder = Left$(lang, 2).ToLower & "_"   'en_ ,  sw_ , de_
            If Not fso.FolderExists(HelpFolder & lang) Then '  like help\enu
                fso.CreateFolder(HelpFolder & lang)    ' make a directory help\enu, help\swe,help\deu
                'Copy the files to the new folder
                'Only copy the files for the new language, not unneeded languages.
                For Each fl As Scripting.File In fso.GetFolder(HelpFolder).Files
                    Dim ext As String = fso.GetExtensionName(fl.Path).ToLower
                    ' The extension is tested as a substring of this list, so any extension found
                    ' in it is left out. A file without an extension gives an empty string, which
                    ' InStr reports at position 1, so that file is skipped too.
                    If InStr("htm cmgx cmex mdb png", ext) = 0 Then
                        Dim fn As String = fso.GetFileName(fl.Path)
                        ' Files whose names begin with an underscore are never copied into
                        ' language folders.
                        If fn.StartsWith("_") Then Continue For
                        L = Left$(fn.ToLower, 3) ' get the language of the file
                        If L = langFolder Then
                            fso.CopyFile(fl.Path, HelpFolder & lang & "\" & Mid(fn, 4), True) ' Copy files with matching names 'en_Logger.cmex => Logger.cmex
                        Else
                            ' This is also a substring test, so any three characters spanning two
                            ' entries, such as "n_s", count as a language prefix as well.
                            If InStr("en_sw_de_it_es_fr_", L) = 0 Then ' Copy files without a language prefix under their own names
                                fso.CopyFile(fl.Path, HelpFolder & lang & "\" & fn, True)
                            End If
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Forces a full rebuild of the help. It clears the ImagesProduced flag so that
    ''' CheckAndProduceImages captures again, removes the language folders (under gExec), recreates
    ''' and fills them, captures the images and then opens the help window.
    ''' </summary>
    Friend Sub RecreateHelp()
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        SaveSetting(My.Application.Info.Title, "Help", "ImagesProduced", "NO")
        'Delete directories.
        Dim HelpFolder As String = gAppPath & "\Help\"
        'did not remove english or other base language instructions and images
        Dim langFolder As String = ""

        ' Without this deletion, CreateHelpFoldersAndCopyImages would skip every existing folder
        ' and copy nothing into it.
        If gExec Then           'No need to delete as the folder will be overwritten
            For Each lang As String In GetLanguages()
                Dim L As String = HelpFolder & lang
                If fso.FolderExists(L) Then
                    fso.DeleteFolder(L, True)
                End If
            Next
        End If

        'Create help folders for all languages except base.
        'The base should exist with all files in the main folder
        CreateHelpFoldersAndCopyImages()

        CheckAndProduceImages()

        frmHelp.Show()
    End Sub
    ''' <summary>
    ''' Captures only while the ImagesProduced setting reads "NO", which is also the default when
    ''' the setting is missing.
    ''' </summary>
    Friend Sub CheckAndProduceImages()
        If GetSetting(My.Application.Info.Title, "Help", "ImagesProduced", "NO") = "NO" Then

            ' canProduce repeats the two conditions under which produceImages actually captures,
            ' and is evaluated before the run.
            Dim canProduce As Boolean = Not TransMissionOngoing AndAlso fso.FileExists(gAppPath & "\Help\Help.cmgx")
            produceImages()

            ' Written only when produceImages could run and was not aborted.
            If canProduce AndAlso Not Abort Then
                SaveSetting(My.Application.Info.Title, "Help", "ImagesProduced", "YES")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Closes one non-main form per pass and then restarts the enumeration, because closing a form
    ''' changes OpenForms while it is being enumerated. The loop ends when one form remains; the
    ''' form named frmLogger is then stored in MainForm.
    ''' </summary>
    Private Sub CloseForms()
        On Error Resume Next
        Do Until My.Application.OpenForms.Count = 1
            For Each f As Form In My.Application.OpenForms
                If f Is frmLogger Then Continue For   'The original main form
                f.Close()
                Exit For          'get a new collection with one less
            Next
        Loop
        For Each frm As Windows.Forms.Form In My.Application.OpenForms
            If frm.Name = "frmLogger" Then
                MainForm = frm
            End If
        Next
    End Sub
    ''' <summary>
    ''' Main capture run. It fixes the main form's size and place and turns off Dralalia mode and
    ''' the supervisor password requirement. It then loads Help.cmgx and runs the capture sequences.
    ''' Finally it restores the user's file, the password setting and Dralalia mode. Nothing happens
    ''' while a transmission is ongoing.
    ''' </summary>
    Private Sub produceImages()
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        If TransMissionOngoing Then Exit Sub
        CloseForms()   'Close all forms except the main form.

        'Try to get the logger form at the same absolute point on the screen for all
        ' produced images
        Dim mainFormLocation As Point = New Point(100, 100)
        frmLogger.Size = New Size(900, 600)
        frmLogger.Location = mainFormLocation
        Dim isInDralaliaMode As Boolean = False

        ' The Dralalia-mode state and the licence menu are switched back at the end of this routine.
        If gDralaliaMode Then  'In Dralalia mode the licence menu will not drop down. It is hidden.
            isInDralaliaMode = True
            frmLogger.mnuLicence.Visible = False
        End If
        gDralaliaMode = False

        sw = Stopwatch.StartNew

        Dim path As String = CurrentPath()
        ' The current file, or failing that the most recent one, is reopened after capturing; an
        ' empty path means nothing is reopened.
        If path.Length = 0 Then path = frmLogger.LatestRecent
        Dim Msg As String
        Dim superPasswordReq As Boolean = False
        Dim defaultHelpFile As String = gAppPath & "\Help\Help.cmgx"

        ImageTimer.Interval = 500
        Const nImages As Integer = 174   'measured manually.
        Msg = ""

        If fso.FileExists(defaultHelpFile) Then
            Abort = False
            frmBlank.Show()
            ' 1.5 × 174 × 500 / 1000 = 130.5, which CInt rounds to the even 130 seconds, shown as
            ' "02:10".
            Dim estim As Integer = CInt((1.5 * nImages * ImageTimer.Interval / 1000))
            frmBlank.Estimated((estim \ 60).ToString("00") & ":" & (estim Mod 60).ToString("00"))
            imageCount = 0
            ImageTimer.Interval = 500
            frmBlank.ProgressBar1.Value = 0

            If gExec = False Then
                frmBlank.BackColor = System.Drawing.Color.White
            End If

            ' Integer division: with a Maximum of 1000, each image adds 5 (870 after all 174). A
            ' Maximum below 174 gives 0, and the bar does not move.
            ProgressDelta = frmBlank.ProgressBar1.Maximum \ nImages

            If gExec Then
                Msg = gTR("Will now produce some images for the help.") & vbCrLf & _
                gTR("Please do not interrupt this process, which will take some minutes.") & vbCrLf & _
                gTR("Current Language") & " = " & CurrentLanguage
                MsgBox(Msg, vbInformation, gTR("Preparing Help Images"))
            End If

            ' The requirement is turned off for the run and set back to 1 afterwards only if it
            ' was 1 here.
            If GetInixSetting("Supervisor", "Enforce use of supervisor password") = 1 Then
                superPasswordReq = True
                SaveInixSetting(0, "Supervisor", "Enforce use of supervisor password")
            End If
            ProducingHelp = True
            frmLogger.OpenFile(defaultHelpFile)
            ' Moves the mouse pointer to the top-left screen corner, away from the form placed at
            ' (100,100).
            Cursor.Position = (New System.Drawing.Point(0, 0))

            frmLogger.LoadListBox() ' Refills the dictionaries with standard barcodes as per help file.

            Documents()

            LongListOfImages()

            ProducingHelp = False
            If path.Length > 0 Then
                frmLogger.OpenFile(path)
            End If
            If superPasswordReq = True Then
                SaveInixSetting(1, "Supervisor", "Enforce use of supervisor password")
            End If

            frmBlank.Close()

            ' Outside gExec, a summary of the image count and elapsed seconds is shown.
            If gExec = False Then
                MsgBox("Image count = " & imageCount & vbCrLf & _
                "Elapsed = " & Math.Round(sw.Elapsed.TotalSeconds) & " seconds")
            End If
            If Abort Then
                Msg = gTR("Help creation was aborted by the user.") & vbCrLf & _
                gTR("Please start recreation of help at another time!")
                MsgBox(Msg, vbInformation, frmLogger.RecreateHelpMenu.Text)
            End If
        Else
            Msg = gTR("File not found!") & vbCrLf & _
            defaultHelpFile & vbCrLf & _
            gTR("Cannot recreate help files.") & vbCrLf & _
            gTR("Contact Dralalia!")

            MsgBox(Msg, vbExclamation, frmLogger.RecreateHelpMenu.Text)

        End If
        ' Outside gExec, any error still recorded in Err halts at Stop here.
        If Err.Number > 0 AndAlso gExec = False Then Stop

        If isInDralaliaMode Then
            gDralaliaMode = True
            frmLogger.mnuLicence.Visible = True
        End If
        SetPosition(frmLogger)
    End Sub

    ''' <summary>
    ''' Writes LabelAssociations.xml into the current language's help folder only when it is
    ''' missing; an existing file is kept.
    ''' </summary>
    Private Sub Documents()
        Dim DocumentsFile As String = gAppPath & "\Help\" & CurrentLanguage & "\LabelAssociations.xml"
        If Not fso.FileExists(DocumentsFile) Then
            ProduceAssociationsFile(DocumentsFile)
        End If
    End Sub
    ''' <summary>
    ''' Shows a fixed series of message boxes for the given group and captures each one. It returns
    ''' False as soon as a capture reports an abort. An unknown type captures nothing and returns
    ''' True.
    ''' </summary>
    Private Function Messages(ByVal type As String) As Boolean
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        Dim Msg As String = ""
        Select Case type
            Case "LoggerStart"
                frmLogger.MustReadParametersMessage()
                If MessageImage("MustReadParametersMessage", type) = False Then Return False
                frmLogger.AskToContinueAnywayMessage(RobotAndLiftoutNodesByAddress(160).Text)
                If MessageImage("AskToContinueAnywayMessage", type) = False Then Return False
                frmLogger.CouldNotStartNewSessionMessage()
                If MessageImage("CouldNotStartNewSessionMessage", type) = False Then Return False
                frmLogger.OperatorMustBeLoggedInMessage()
                If MessageImage("OperatorMustBeLoggedInMessage", type) = False Then Return False
                ' The first instrument's node info supplies the bus id and name shown in the
                ' subscriptions message.
                Dim iNich As clsNodeInfo = DirectCast(gInstruments(0).Tag, clsNodeInfo)
                frmLogger.RemovedSubscriptionsMessage(" (" & iNich.DralaliaBusId & " " & gInstruments(0).Text & ")")
                If MessageImage("RemovedSubscriptionsMessage", type) = False Then Return False

            Case "BarcodeAss"
                Dim s As String = gTR("Reading file") & " LabelAssociations.xml"
                Dim lines As New List(Of Integer)
                For i As Integer = 1 To 5
                    lines.Add(i)
                Next
                UndefinedMessage(s, lines)
                If MessageImage("Undefined Programs", type) = False Then Return False
                ' The list already holds 1 to 5; appending 11 to 15 gives the skipped message ten
                ' numbers: 1–5 and 11–15.
                For i As Integer = 11 To 15
                    lines.Add(i)
                Next
                SkippedMessage(s, lines)
                If MessageImage("Skipped Programs", type) = False Then Return False
                EditFileMessage()
                If MessageImage("Edit File", type) = False Then Return False
                ProgramAlreadDefinedMessage(7, "ABC")
                If MessageImage("Program defined", type) = False Then Return False
        End Select

        Return True
    End Function
    ''' <summary>
    ''' Captures the form held in MyMsgBoxForm as a jpg under the given name, closes it, advances
    ''' the progress bar and returns False once the run is aborted.
    ''' </summary>
    Private Function MessageImage(ByVal name As String, ByVal type As String) As Boolean
        Dim w As Form = MyMsgBoxForm
        imgInfo = New ImageInfo(w, name, "jpg", w.Size, type, Nothing)
        WaitingForImage()
        w.Close()
        ' From here errors are ignored, so a progress value that would pass Maximum leaves the bar
        ' unchanged instead of failing.
        On Error Resume Next
        frmBlank.ProgressBar1.Value += ProgressDelta
        frmBlank.UpdateElapsed(sw)
        Return Not Abort
    End Function
    ''' <summary>
    ''' Sets up one screen capture and waits for it. With no form, Type selects a region: a tree
    ''' popup, a dropped-down main menu, the menu bar, tool bar or tree view, or a fixed location.
    ''' With a form, the form is shown, prepared for its name, captured and closed unless it is the
    ''' main form. Returns False once aborted.
    ''' </summary>
    Private Function prepareImage(ByVal f As Form, ByVal name As String, ByVal extension As String, ByVal s As Size, ByVal Type As String, Optional ByVal mnui As ToolStripMenuItem = Nothing) As Boolean
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        imgInfo = New ImageInfo(f, name, extension, s, Type, Nothing)

        If f Is Nothing Then
            Dim w As ToolStripItem = Nothing
            Select Case Type
                Case "Popup"
                    Dim n As TreeNode = tree.SelectedNode
                    frmLogger.PrepareContextMenu(n)
                    ' The popup opens 50 pixels right of the selected node and halfway down it; a
                    ' node at screen (200,300) that is 16 pixels high opens it at (250,308).
                    Dim p As Point = tree.PointToScreen(n.Bounds.Location)
                    p.Offset(50, n.Bounds.Height \ 2)
                    frmLogger.mnuPopup.Show(p)

                    ' Each name highlights one popup item and moves the capture origin up and left
                    ' of the opening point. For _addMaintenance, the example above gives an origin
                    ' of (180,278), captured at imgInfo.Size.
                    Select Case name
                        Case "_addMaintenance"
                            w = frmLogger.mnuPopup.Items("AddMaintenanceMenu")
                            p.Offset(-70, -30)
                        Case "_viewMaintenance"
                            w = frmLogger.mnuPopup.Items("EditMaintenanceMenu")
                            p.Offset(-120, -30)
                        Case "_removeMaintenance"
                            w = frmLogger.mnuPopup.Items("RemoveMaintenanceMenu")
                            p.Offset(-120, -30)
                    End Select
                    w.Select()
                    Dim f1 As New Rectangle(p, imgInfo.Size)
                    imgInfo.Rectangle = f1
                    WaitingForImage()
                    frmLogger.mnuPopup.Close()
                Case "Main Menus"
                    mnui.ShowDropDown()
                    Dim ll As New Point(mnui.Bounds.Left, mnui.Bounds.Top)
                    ' The pause lets the drop-down lay out before its item bounds are read.
                    Threading.Thread.Sleep(200)
                    ' Drop-down item bounds are relative to the drop-down. The bottom is therefore
                    ' the menu item's bottom plus the last item's bottom, and the right edge is
                    ' the menu item's left plus the first item's right, in menu-strip coordinates.
                    ' A menu item at (40,2)-(90,24) with last bottom 150 and first right 200 gives
                    ' corner (240,174) and a 200 × 172 capture.
                    Dim L As Integer = mnui.Bounds.Bottom + mnui.DropDownItems.Item(mnui.DropDownItems.Count - 1).Bounds.Bottom
                    Dim r As Integer = ll.X + mnui.DropDownItems.Item(0).Bounds.Right
                    Dim m As New Point(r, L)
                    m = frmLogger.mnuStrip.PointToScreen(m)
                    ll = frmLogger.mnuStrip.PointToScreen(ll)
                    Dim r3 As New Rectangle(ll, New Size(m.X - ll.X, m.Y - ll.Y))
                    imgInfo.Rectangle = r3
                    WaitingForImage()
                    mnui.HideDropDown()
                Case "Menu Bar"
                    MakeImageFromControl(frmLogger.mnuStrip, frmLogger)
                Case "Tool Bar"
                    MakeImageFromControl(frmLogger.ToolStripMain, frmLogger)
                Case "Enter Licence Key"
                    ' Only the location is set; the size already held in imgInfo.Rectangle is
                    ' kept.
                    imgInfo.Rectangle.Location = New Point(80, 80)
                    WaitingForImage()
                Case "Tree View"
                    MakeImageFromControl(tree, tree.Parent)
            End Select
        Else
            ' Placing forms at (100,100) keeps their 20-pixel capture margin on screen.
            f.Location = New Point(100, 100)
            f.Show()
            Select Case f.Name
                Case "frmMsgBox"
                    f.Show()
                    ' A width of 0 keeps the message box's own size.
                    If s.Width > 0 Then
                        imgInfo.Form.Size = s
                    End If
                Case "frmSettings"
                    ' For any image name other than "Settings", the settings group of that name is
                    ' expanded before capturing.
                    If imgInfo.Name <> "Settings" Then
                        frmSettings.HelperExpandGroup(imgInfo.Name) ' This routine should work in any language.
                    End If
                Case "frmNewPassword"
                Case "frmSMS"

                Case "frmMaintenances"
                    f.Location = New Point(100, 100)
                Case "Form"
                Case "frmIcons"
                    'Expand all  icon groups for miscellaneous
                    With DirectCast(f, frmIcons).tvwIcons
                        With .Nodes(0).Nodes
                            .Item("Tank").Expand()
                            .Item("RobotRun").Expand()
                            .Item("RdYellow").Expand()
                            .Item("SqGreen").Expand() ' To make the center images visible.
                        End With
                    End With
            End Select

            ' Sample entries fill the password form; the readable variant unchecks chkHide so the
            ' typed text shows.
            Select Case name
                Case "Supervisor Password", "Supervisor Password Readable"
                    If name = "Supervisor Password Readable" Then
                        frmNewPassword.chkHide.Checked = False
                    End If
                    frmNewPassword.txtOldPassword.Text = "Old Password"
                    frmNewPassword.txtNewPassword.Text = "New@1Pass"
                    frmNewPassword.txtConfirmPassword.Text = "New@1Pass"
            End Select
            WaitingForImage()
            ' The main form stays open; every other form is closed after its capture.
            If f.Name = "frmLogger" Then
            Else
                f.Close() 'close this form
            End If
        End If
        On Error Resume Next
        frmBlank.ProgressBar1.Value += ProgressDelta
        frmBlank.UpdateElapsed(sw)

        Return Not Abort
    End Function


    ''' <summary>
    ''' Converts the control's top-left and bottom-right corners, given in its container's client
    ''' coordinates, to screen points. A strip at (0,24) of size 900 × 25, in a form whose client
    ''' origin is at screen (108,131), gives (108,155) to (1008,180), a 900 × 25 capture.
    ''' </summary>
    Private Sub MakeImageFromControl(ByVal c As Windows.Forms.Control, ByVal Container As Windows.Forms.Control)
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        If Container Is Nothing Then
            Container = c.Container
        End If
        Dim p1 As Point = Container.PointToScreen(c.Location)
        Dim p2 As Point = Container.PointToScreen(New Point(c.Right, c.Bottom))
        Dim r3 As New Rectangle(p1, New Size(p2.X - p1.X, p2.Y - p1.Y))
        imgInfo.Rectangle = r3
        WaitingForImage()
    End Sub
    ''' <summary>
    ''' Starts the timer and keeps the UI responsive with DoEvents until the capture side sets
    ''' imageTaken, so the shown form or menu gets 500 ms to paint first. An abort stops the timer
    ''' and ends the wait without a capture. The flag is cleared afterwards for the next capture.
    ''' </summary>
    Private Sub WaitingForImage()
        ImageTimer.Start()
        Do Until imageTaken
            Application.DoEvents()
            If Abort Then
                ImageTimer.Stop()
                Exit Do
            End If
        Loop
        imageTaken = False
    End Sub
    ''' <summary>
    ''' Stops the timer so each wait yields one capture, picks the encoder from the extension (jpg
    ''' when unmatched), then works out the screen rectangle and saves it.
    ''' </summary>
    Private Sub GetImageEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImageTimer.Elapsed
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        ImageTimer.Stop()
        ' After an abort nothing is captured and imageTaken stays False; WaitingForImage ends
        ' through its own Abort check.
        If Abort Then Exit Sub
        Dim r As New Rectangle
        Dim t As System.Drawing.Imaging.ImageFormat = Drawing.Imaging.ImageFormat.Jpeg
        Select Case imgInfo.Extension
            Case "jpg"
                t = Drawing.Imaging.ImageFormat.Jpeg
            Case "gif"
                t = Drawing.Imaging.ImageFormat.Gif
            Case "bmp"
                t = Drawing.Imaging.ImageFormat.Bmp
        End Select

        If imgInfo.Form Is Nothing Then
            r = imgInfo.Rectangle
            ' An empty rectangle saves nothing but still sets imageTaken so the wait ends;
            ' imageCount is not increased. Outside gExec, it halts at Stop first.
            If r.Size.IsEmpty Then
                If gExec Then
                Else
                    Stop
                End If
                imageTaken = True
                Exit Sub
            End If
        Else
            Dim p As Point = imgInfo.Form.Location
            r = New Rectangle(p, imgInfo.Form.Size)
            ' A 400 × 300 form at (100,100) becomes a 440 × 340 capture at (80,80).
            r = Rectangle.Inflate(r, 20, 20)
            ' Halts at Stop when the margin would reach past the left or top screen edge.
            If p.X - 20 < 0 Or p.Y - 20 < 0 Then Stop
        End If
        SaveTheImage(r, t)
    End Sub
    ''' <summary>
    ''' Copies the screen area r into a bitmap of the same size and saves it as
    ''' Help\&lt;CurrentLanguage&gt;\&lt;Name&gt;.&lt;Extension&gt; in format t. It then signals
    ''' WaitingForImage through imageTaken and counts the image.
    ''' </summary>
    Private Sub SaveTheImage(ByVal r As Rectangle, ByVal t As System.Drawing.Imaging.ImageFormat)
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If
        Dim b1 As New Bitmap(r.Width, r.Height)
        Dim g As Graphics = System.Drawing.Graphics.FromImage(b1)
        g.CopyFromScreen(New System.Drawing.Point(r.Left, r.Top), New System.Drawing.Point(0, 0), r.Size)

        b1.Save(gAppPath & "\Help\" & CurrentLanguage & "\" & imgInfo.Name & "." & imgInfo.Extension, t)
        g.Dispose()
        b1.Dispose()
        ' Under gExec, a failed step above is skipped, so imageTaken is still set and the wait
        ' ends even without a file.
        imageTaken = True
        imageCount += 1
    End Sub

    Private Sub TranslateNodes()
        TranslateNode(frmLogger.tvwBox.Nodes.Item(0))
    End Sub
    ''' <summary>
    ''' Rewrites a node's caption from its type and translated strings, then recurses into its
    ''' children. Parents are handled before children, so captions built from parent.Text use the
    ''' already translated parent. The root keeps its text. A Logic_Wires node returns early,
    ''' leaving its whole subtree untouched. Unlisted types keep their text.
    ''' </summary>
    Private Sub TranslateNode(ByVal n As System.Windows.Forms.TreeNode)
        If gExec Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        Dim iniNich As clsNodeInfo = DirectCast(n.Tag, clsNodeInfo)
        Dim x As XmlElement = iniNich.XmlElement

        If n.Parent IsNot Nothing Then
            Dim parent As TreeNode = n.Parent
            Dim pInfo As clsNodeInfo = DirectCast(parent.Tag, clsNodeInfo)
            Dim s As String = n.Text
            Dim newText As String = n.Text
            Dim i As Integer = InStr(s, " ")
            Dim name As String = ""
            If i > 0 Then
                name = Left(s, i - 1)
            End If
            Dim address As String = Left(s, 3)

            Select Case iniNich.Type
                Case "Master_Basket"
                Case "Logic_Wires"
                    Exit Sub
                Case "Position"
                    ' Only captions beginning with two digits and a space are rebuilt. "12 Rinse
                    ' tank" keeps "12 " plus "Rinse tank", giving the same text. "12 Rinse" has no
                    ' further space, so it becomes "12 " plus the translated position type.
                    If address Like "## " Then
                        newText = address
                        s = Mid(s, 4)
                        i = InStr(s, " ")
                        If i > 0 Then
                            name = Left(s, i - 1)
                            newText += s
                        Else
                            newText += gTR(iniNich.PositionType)
                        End If
                    End If
                Case "Instrument"
                    ' Built from the translated Type attribute followed by the parent's caption.
                    newText = gTR(x.GetAttribute("Type")) & ", " & parent.Text
                Case "Accessory"
                    newText = gTR(x.GetAttribute("Type")) & ", " & parent.Text
                Case "Control_Panel"
                    newText = gTR("Electrical Cabinet")
                ' "M3 Loader arm" becomes the translated Type, a space and "Loader arm", because
                ' Mid from the first space yields " Loader arm" before trimming.
                Case "Module"
                    newText = gTR(x.GetAttribute("Type"))
                    i = InStr(s, " ")
                    If i > 0 Then
                        ' Appends a space and the text after the first space with the surrounding
                        ' spaces trimmed.
                        newText += " " & Mid(s, i).Trim
                    End If
                ' Same rule as Module: translated Type followed by the trimmed text after the
                ' first space.
                Case "Robot"
                    newText = gTR(x.GetAttribute("Type"))
                    i = InStr(s, " ")
                    If i > 0 Then
                        newText += " " & Mid(s, i).Trim
                    End If
                Case "Cleaning_Line"
                    newText = gTR("Cleaning Line")
                Case "Liquid"
                    newText = gTR(x.GetAttribute("Type")) & ", " & parent.Text
                Case "Bar_Code_Reader"
                    newText = gTR("Barcode Reader")
            End Select
            n.Text = newText
        End If

        For Each tn As TreeNode In n.Nodes
            TranslateNode(tn)
        Next

    End Sub

End Module
