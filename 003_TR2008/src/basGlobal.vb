Option Explicit On

Imports System.IO
Imports DaltaNor

Module basGlobal

    Public gExec As Boolean               'true if TR2008 is not running from its development folder
    Public gDralaliaMode As Boolean           'is true if TR2008 detects the file DralaliaMode.txt in its own folder
    Public gAppPath As String             'path to TR2008.exe
    Public Const MAX_LENGTH As Integer = 31 '  Max lenght of a RTML instruction
    Public Const SEP As String = " - "      'Separator used in build the Menu Shortcuts Label


    Public UseMoveInstructions As Boolean           'global setting for using move instead of moves instruction
    Private ReplacementCharacters As New Dictionary(Of String, String) 'tabel used for replacing unsopported charcters

    Public fso As New Scripting.FileSystemObject
    Public OneLetterTypes As New Dictionary(Of String, String)    'dictionary used to convert letters into variable types
    Public Meridian As Boolean = False              'If true Tr2008 works with Meridian
    Public Declare Function InternetGetConnectedState Lib "wininet" _
(ByRef dwFlags As Integer, _
ByVal dwReserved As Integer) _
As Integer

    ''' <summary>
    ''' Held in lower case. Initialize replaces it with a different share when running from a
    ''' development build.
    ''' </summary>
    Public MeridianFolder As String = "\\fileserver.example\share\vault".ToLower

    Public Sub Initialize()

        Dim s As String
        Dim sp As String
        '' remove \ bin \ debug from the path
        Dim a As String = My.Application.Info.DirectoryPath

        Dim suppress As String = "\bin\Debug"
        ' Running from a \bin\Debug build output, the path moves three levels up, past the project
        ' folder, e.g. C:\src\TR2008\bin\Debug gives C:\src. The match is exact and
        ' case-sensitive, so any other folder counts as an installed executable.
        If Right(a, Len(suppress)) = suppress Then
            a = fso.GetParentFolderName(a)
            a = fso.GetParentFolderName(a)
            a = fso.GetParentFolderName(a)
            gExec = False
        Else
            gExec = True
        End If

        gAppPath = a

        If Not gExec Then
            MeridianFolder = "\\devpc.example\share".ToLower
        End If


        ' This folder must exist because liftout printouts are written into it when Meridian is
        ' set.
        a = gAppPath & "\Temp Meridian"
        If Not fso.FolderExists(a) Then
            fso.CreateFolder(a)
        End If

        ' create the dictionary of one letter types
        Dim letterTypes() As String = Split("R D X T K I V N", " ")
        ' Both lists must keep the same count and order, since letter n maps to type n. Add throws
        ' on a repeated key, so Initialize must run only once.
        Dim types() As String = Split("Routine Description Index Type Coordinate Instruction Value Name", " ")
        For n As Integer = 0 To UBound(types)
            OneLetterTypes.Add(letterTypes(n), types(n))
        Next

        'detect if dralalia mode
        gDralaliaMode = fso.FileExists(gAppPath & "\fisamode.txt")

        'create the dictionary of prohibited charaters

        Dim w As String
        Dim ws As String
        Dim m As String


        ' Each space-separated entry is a character, a dash, then its replacement, e.g. ä-ae maps
        ' ä to ae.
        s = "å-aa ä-ae ö-oe ñ-n á-a à-a â-a é-e è-e ê-e í-i ì-i î-i ï-i ú-u ù-u û-u ü-u ó-o ò-o ô-o ç-c Ð-d Æ-ae ß-ss"
        Dim words() As String = Split(s)
        For Each w In words
            ws = Left(w, 1)
            sp = Mid(w, 3).Trim
            ReplacementCharacters.Add(ws, sp)
            m = UCase(ws)
            ' The upper-case form is added only when it is a new key. UCase leaves letters such as
            ' ß, Ð and Æ unchanged, and adding them again would throw on a duplicate key.
            If Not ReplacementCharacters.ContainsKey(m) Then
                ReplacementCharacters.Add(m, UCase(sp))
            End If
        Next



    End Sub

    ''' <summary>
    ''' used to get user input (integer)
    ''' </summary>
    ''' <param name="Min">minimum value</param>
    ''' <param name="Max">Maximum value</param>
    ''' <param name="Def">Default value</param>
    ''' <param name="Prompt">User prompt (limit to 4-5 lines)</param>
    ''' <param name="Title">Form title</param>
    ''' <returns>the integer value inserted by the user or Min-1 if he/she hits cancel</returns>
    ''' <remarks></remarks>
    Public Function GetUserIntegerInput(ByVal Min As Integer, ByVal Max As Integer, ByVal Def As String, ByVal Prompt As String, ByVal Title As String) As Integer
        Dim i As Integer
        Dim s As String
        Dim tmp As String
        ' Min - 1 is the cancel result, so callers detect cancel by a result below Min.
        GetUserIntegerInput = Min - 1
        Dim S1 As String = ""
        If Prompt.Length > 0 Then
            Prompt = Prompt & vbCrLf
        End If
        S1 = S1 & gTR("Minimum value") & " = " & Min & vbCrLf
        S1 = S1 & gTR("Maximum value") & " = " & Max & vbCrLf
        Prompt = Prompt & S1
        Do
            tmp = ""
            i = Min - 1
            ' InputBox returns an empty string on Cancel, so Cancel and a blank entry both end the
            ' loop with Min - 1.
            s = InputBox(Prompt, Title, Def)
            If s.Length = 0 Then Exit Do
            s = s.Trim()
            If s.Length = 0 Then Exit Do
            ' IsNumeric also accepts decimals, which CInt rounds to even: 2.5 gives 2 and 3.5
            ' gives 4. A value too large for Integer throws. The message is then shown and the
            ' prompt appears again without the retry question.
            If IsNumeric(s) Then
                Try
                    i = CInt(s)
                    If i < Min Or i > Max Then
                        tmp = gTR("Value out of range") & " = " & s
                    Else
                        Exit Do
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Else
                tmp = gTR("Non-numeric value") & " = " & s
            End If
            If tmp.Length > 0 Then
                tmp = tmp & vbCrLf & gTR("Retry?")
                ' Answering No returns Min - 1, the same as Cancel.
                If MsgBox(tmp, MsgBoxStyle.YesNo + MsgBoxStyle.Question, Title) = MsgBoxResult.No Then
                    i = Min - 1
                    Exit Do
                End If
            End If

        Loop
        GetUserIntegerInput = i
    End Function

    ''' <summary>
    ''' it toggle the checked Property and change Settings
    ''' </summary>
    ''' <param name="m"></param>
    ''' <remarks></remarks>
    Public Sub CheckMenuAndSaveSetting(ByVal m As ToolStripMenuItem)
        m.Checked = Not (m.Checked)
        ' CInt(True) is -1, so the setting is stored as "-1" or "0", which CBool reads back in
        ' RestoreMenuSetting. The key is the item name, so option items need distinct names.
        SaveSetting("TR2008", "OptionMenus", m.Name, CInt(m.Checked).ToString)
    End Sub

    ''' <summary>
    ''' Used in Main form to initialize the check of the menu items that are also options att the startup of TR2008
    ''' </summary>
    ''' <param name="m"></param>
    ''' <remarks>m the menuitem to be, false defualt</remarks>
    Public Sub RestoreMenuSetting(ByVal m As ToolStripMenuItem, Optional ByVal Def As Boolean = False)
        ' The default is written in the same -1/0 form, so before anything is saved the item gets
        ' Def.
        m.Checked = CBool(GetSetting("TR2008", "OptionMenus", m.Name, CInt(Def).ToString))
    End Sub

#Region "Form Position"
    Public Sub SavePosition(ByVal f As Form)
        SaveSetting("TR2008", f.Name, "Left", f.Location.X.ToString)
        SaveSetting("TR2008", f.Name, "Top", f.Location.Y.ToString)
        SaveSetting("TR2008", f.Name, "Width", f.Size.Width.ToString)
        SaveSetting("TR2008", f.Name, "Height", f.Size.Height.ToString)
    End Sub
    Public Sub SetPosition(ByVal f As Form)
        ' Each default is the form's current value, so a form that was never saved keeps its
        ' designer position and size.
        Dim x As Integer = CInt(GetSetting("TR2008", f.Name, "Left", f.Location.X.ToString))
        Dim y As Integer = CInt(GetSetting("TR2008", f.Name, "Top", f.Location.Y.ToString))
        Dim w As Integer = CInt(GetSetting("TR2008", f.Name, "Width", f.Size.Width.ToString))
        Dim h As Integer = CInt(GetSetting("TR2008", f.Name, "Height", f.Size.Height.ToString))
        f.Location = New Point(x, y)
        f.Bounds = New Rectangle(x, y, w, h)

    End Sub

#End Region

    Public Function GetVersionString(Optional ByVal Revision As Boolean = False, Optional ByVal MonthYear As Boolean = False, Optional ByVal Title As Boolean = True) As String

        Dim s As String = ""
        Dim ver As System.Version = My.Application.Info.Version
        If Title Then
            s = "TR2008 "
        End If
        s = s & gTR("Version") & " " & ver.Major & "." & ver.Minor
        If Revision Then
            s = s & "." & ver.Revision
        End If

        If MonthYear Then

        End If

        ' gExec is set in Initialize, which must run first for this tag to be right.
        If Not gExec Then
            s = s & " (develop)"

        End If

        ver = Nothing
        Return s
    End Function


#Region "Enumerations Management"
    ''' <summary>
    ''' this sub in the string shorten duplicated consecutive numbers eg 2 3 4 5 6 7 8 --> 2-8
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CompactEnumerationString(ByVal s As String) As String
        Dim n As Integer
        Dim m As Integer
        Dim j As Integer
        Dim t As Integer
        Dim f As String = ""
        Dim rs As String

        Dim k As Integer 'previouse
        Dim l As Integer  'ending
        Dim a As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

        Dim ss() As String = Split(s)
        For Each r As String In ss
            ' Numbers are zero-padded to the width of the first non-empty token, e.g. "01 2 3"
            ' gives width 2 and prints "01-03".
            If f.Length = 0 Then f = StrDup(r.Length, "0")
            ' Non-numeric tokens are skipped and the dictionary drops duplicates. With no numbers
            ' the array is empty and an empty string is returned.
            If IsNumeric(r) Then
                n = CInt(r)
                If Not a.ContainsKey(n) Then
                    a.Add(n, n)
                End If

            End If
        Next

        Dim b(a.Count - 1) As Integer
        j = 0
        For Each k2 As Integer In a.Keys
            b(j) = k2
            j = j + 1
        Next

        ' sort
        For t = 1 To UBound(b)
            j = t
            Do While b(j) < b(j - 1)
                m = b(j)
                b(j) = b(j - 1)
                b(j - 1) = m
                j = j - 1
                If j <= 0 Then Exit Do
            Loop
        Next

        ' compact
        rs = ""
        ' A run of consecutive values prints as first-last, and separate values are joined by ",
        ' ". For example, 1 2 3 5 gives "1-3, 5" and 1 3 4 gives "1, 3-4". Here l is the previous
        ' value and k marks a growing run.
        For t = 0 To UBound(b)
            n = b(t)
            If Len(rs) = 0 Then
                rs = Format(CInt(n), f)
                k = n - 1
            Else
                If n = l + 1 Then
                    k = n
                Else
                    If k = l Then
                        rs = rs & "-" & Format(CInt(l), f)
                    End If
                    rs = rs & ", " & Format(CInt(n), f)
                    k = n - 1
                End If
            End If
            ' The last value closes an open run here, since no later gap will.
            If t = UBound(b) And t > 0 And n = l + 1 Then
                rs = rs & "-" & Format(CInt(n), f)
            End If
            l = n
        Next

        Return rs

    End Function
#End Region

    ''' <summary>
    ''' Output string to Main form with formatting
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="Sizer"></param>
    ''' <param name="Bold"></param>
    ''' <param name="Italics"></param>
    ''' <param name="Under"></param>
    ''' <param name="Color"></param>
    ''' <remarks></remarks>
    Public Sub PrintText(ByVal a As String, Optional ByVal Sizer As Integer = 0, Optional ByVal Bold As Boolean = False, Optional ByVal Italics As Boolean = False, Optional ByVal Under As Boolean = False, Optional ByVal Color As String = "Black", Optional ByVal Hanging As Integer = 0)

        With frmMain.txtBox
            Dim s As Integer
            If Bold Then s = s Or FontStyle.Bold
            If Italics Then s = s Or FontStyle.Italic
            If Under Then s = s Or FontStyle.Underline
            ' Only the appended text gets the new style, because the old selection font is
            ' restored afterwards. Sizer is added to the current size, e.g. 10 with Sizer 2 gives
            ' 12.
            Dim old As Font = .SelectionFont
            Dim f As Font = New Font(old.FontFamily, .SelectionFont.Size + Sizer, CType(s, FontStyle))
            .SelectionFont = f
            ' Color must be a known colour name such as "Red".
            .SelectionColor = System.Drawing.Color.FromName(Color)
            .AppendText(a)
            .SelectionFont = old
            ' Moving the caret to the end and scrolling keeps the latest output visible.
            .SelectionStart = Len(.Text)
            .ScrollToCaret()
            .Refresh()
        End With

    End Sub

    Public Function IsFormOpen(ByVal FormName As String) As Boolean
        Dim flag As Boolean = False
        For Each f As Form In My.Application.OpenForms
            ' This matches the form's Name, not its caption, with a case-sensitive compare.
            If f.Name = FormName Then
                flag = True
                Exit For
            End If
        Next
        Return flag
    End Function

    ''' <summary>
    ''' convert a datetime in a time string in the form "hh:mm:ss" 
    ''' </summary>
    ''' <param name="Time"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTimeString(ByVal Time As System.DateTime) As String
        ' Uses the 24-hour clock with two digits each, e.g. 2:05:09 PM gives "14:05:09".
        Return Time.Hour.ToString("00") & ":" & Time.Minute.ToString("00") & ":" & Time.Second.ToString("00")
    End Function


    ''' <summary>
    ''' replace unsupported characters in the message and truncate them to 40 characters
    ''' second version 
    ''' </summary>
    ''' <param name="s">in input lenght is checked up to 44 (for icc) and up to 40 for ecc</param>
    ''' <param name="Silent">if Silent no messages are printed</param>
    ''' <returns>true if changed or truncated</returns>
    ''' <remarks></remarks>
    Public Function CleanFromUnsupportedCharactersAndTruncate(ByRef s As String, Optional ByVal Silent As Boolean = False) As Boolean
        Dim c As String
        Dim L As Integer = 40 'here is fixed the maximum message lenght
        Dim msg As String, t As String, a As String
        Dim F As Integer = 1
        t = s
        msg = ""
        ' A leading four-character tag such as "[ab]" is left untouched and counted in the length.
        ' It raises the limit to 44, and the scan starts at the fifth character.
        If [Left](s, 4) Like "[[]??[]]" Then
            L = 44
            F = 5
        End If
        ' Len(s) is read on each pass, so expanded text is scanned too, and the scan stops at the limit.
        Dim k As Integer = F
        Do While k <= Len(s)
            If k > L Then Exit Do
            c = Mid(s, k, 1)
            ' Any character outside printable ASCII 32-126 becomes its table value, or "*" when it
            ' has none. A lower-case source forces lower case, so Ö gives OE and ö gives oe.
            If Asc(c) < 32 Or Asc(c) > 126 Then
                a = "*"
                If ReplacementCharacters.ContainsKey(c) Then
                    a = ReplacementCharacters.Item(c)
                End If
                If LCase(c) = c Then
                    a = LCase(a)
                End If
                s = Left(s, k - 1) & a & Mid(s, k + 1)
            End If
            k = k + 1
        Loop

        ' Truncation happens only here, so with Silent set characters are replaced but the string
        ' is not cut to the limit.
        If Not Silent Then
            If t <> s Then
                msg = gTR("Replaced characters in string") & vbCrLf & t & vbCrLf & s & vbCrLf & vbCrLf
            End If


            If s.Length > L Then
                Dim st As String = s
                s = [Left](s, L)
                msg = msg & gTR("Truncated message to 40 characters")
                msg = msg & vbCrLf & st & vbCrLf & s

            End If

            If msg.Length > 0 Then
                MsgBox(msg, MsgBoxStyle.Information, gTR("Messages and Procedure Names"))
            End If
        End If
        ' True when replacement or truncation changed the string.
        Return t <> s


    End Function

    ''' <summary>
    ''' read Shortcut of all submenu and build the appropriate string in the StringBuilder
    ''' </summary>
    ''' <param name="m"></param>
    ''' <param name="a"></param>
    ''' <remarks></remarks>
    Public Sub ListShortCuts(ByVal m As ToolStripMenuItem, ByVal a As System.Text.StringBuilder)

        For Each x As ToolStripItem In m.DropDownItems
            ' The exact type name is compared, so separators and other item types are skipped
            ' along with their children.
            If x.GetType.Name = "ToolStripMenuItem" Then
                Dim s As ToolStripMenuItem = CType(x, ToolStripMenuItem)
                ' Only items with an explicit display string are listed, as shortcut, tab, parent
                ' text, SEP, item text, e.g. "Ctrl+S<tab>File - Save". Sub-menus are searched even
                ' when their own item has no shortcut.
                If Not (s.ShortcutKeyDisplayString Is Nothing) Then
                    If s.ShortcutKeyDisplayString.Length > 0 Then
                        a.AppendLine(s.ShortcutKeyDisplayString + vbTab + m.Text + SEP + s.Text)
                    End If
                End If
                ListShortCuts(s, a)
            End If
        Next
    End Sub

    ''' <summary>
    ''' adds spaces to s to get a string total characters wide
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="Total">lenght wanted for the returned string</param>
    ''' <param name="Align">0 left, 1 centered,  2 right</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PadString(ByVal s As String, ByVal Total As Integer, ByVal Align As Integer) As String
        Dim r As String = s
        ' m is the number of spaces to add. With Align 1 an odd count puts the extra space on the
        ' right, e.g. "ab" at width 5 gives " ab  ". Any other Align returns s unchanged.
        Dim m As Integer = Math.Max(0, Total - r.Length)
        Select Case Align
            Case 0
                ' Spaces go before the text here and after it in case 2.
                r = StrDup(m, " ") & r
            Case 1
                r = StrDup(m \ 2, " ") & r & StrDup(m - m \ 2, " ")
            Case 2
                r = r & StrDup(m, " ")
        End Select
        Return r

    End Function

    Friend Function TestInternetConnection() As Boolean
        Dim connType As Integer
        Dim isOnline As Integer
        connType = 0
        isOnline = InternetGetConnectedState(connType, 0)
        ' Online is judged only from the modem (1), LAN (2) and proxy (4) flags that WinINet sets
        ' in dwFlags.
        TestInternetConnection = ((connType And 1) = 1) Or _
                                 ((connType And 2) = 2) Or _
                                 ((connType And 4) = 4)
    End Function

End Module
