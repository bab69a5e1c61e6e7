' Shared global state and helper routines for a Windows Forms logging application. Initialize runs
' at startup: it works out whether the program runs from a source tree or a deployed folder, sets
' gAppPath and gExec from that, loads DefinedTypes.xml into xTyp and reads the supervisor
' password. Most helpers below depend on those values. Window positions, menu check states and
' list-view column order and width are saved to and restored from the registry through SaveSetting
' and GetSetting. Tree lookups map each TreeNode to its XML element through the clsNodeInfo held
' in Tag, and map back through NodesByXml. Supervisor access is granted for a sliding one-minute
' window kept by SupervisorTimer.
Imports System.Timers
Imports Scripting
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.Win32
Imports System.Xml
Imports System.Xml.Linq
Imports System.Text
Imports System.Threading
Imports System.Management

Module basGlobal
  Public BarCodesForm As frmBarcodes = Nothing
  Public gDralaliaMode As Boolean = False
  ''' <summary>
  ''' Rich text box that PrintText writes into; it must be assigned before PrintText is first
  ''' called.
  ''' </summary>
  Public gTxtBox As RichTextBox = Nothing
  Public gLatestTimeStamp As Date = Nothing
  Public gPrintout As Boolean = False
  Public IniDoc As XmlDocument = Nothing
  Public DateFormat As String = "yyyy MMM dd HH:mm"
  Public DateFormatWithSeconds As String = "yyyy MMM dd HH:mm:ss"
  ''' <summary>
  ''' Type definitions parsed from DefinedTypes.xml by Initialize; the application ends at startup
  ''' if that file is absent.
  ''' </summary>
  Public xTyp As XDocument = Nothing
  ''' <summary>
  ''' Bit masks for the flags that InternetGetConnectedState returns; TestInternetConnection checks
  ''' only the modem, LAN and proxy bits.
  ''' </summary>
  Public Const INTERNET_CONNECTION_MODEM As Long = &H1
  Public Const INTERNET_CONNECTION_LAN As Long = &H2
  Public Const INTERNET_CONNECTION_PROXY As Long = &H4
  Public Const INTERNET_RAS_INSTALLED As Long = &H10
  Public Const INTERNET_CONNECTION_OFFLINE As Long = &H20
  Public Const INTERNET_CONNECTION_CONFIGURED As Long = &H40

  Public Declare Function InternetGetConnectedState Lib "wininet" (ByRef dwFlags As Integer, ByVal dwReserved As Integer) As Integer

  ''' <summary>
  ''' While a simulation runs, elapsed stopwatch ticks, less the AccChanged and TimeCorrection
  ''' offsets, are multiplied by AccFactor and added to SimStarted. With AccFactor 60, one real
  ''' second of adjusted ticks advances the returned time by one minute. Otherwise the wall-clock
  ''' time is returned.
  ''' </summary>
  Public Function gNow() As Date
    If gExec Then On Error Resume Next Else On Error GoTo 0
    If SimulationOnGoing Then
      Dim dur As New TimeSpan(AccFactor * (RunSW.Elapsed.Ticks - AccChanged - TimeCorrection))
      gNow = SimStarted.Add(dur)
    Else
      gNow = Now
    End If
  End Function

  ''' <summary>
  ''' Plain holder for an index with a position id and description; the Byte index limits it to
  ''' 0–255.
  ''' </summary>
  Public Class Cell
    Friend index As Byte
    Friend PosId As String = ""
    Friend Description As String = ""

    Friend Sub New()
    End Sub

    Friend Sub New(ByVal i As Byte)
      index = i
    End Sub
  End Class

#Region "Find NodeInfo"
  Public Const NotAllowedCharsInFileName As String = "\/:*?<>|"
  ''' <summary>
  ''' Same set as for file names but without the slashes, because a path must keep its separators.
  ''' </summary>
  Public Const NotAllowedCharsInPathName As String = ":*?<>|"
  Public TimeServer As String = "time.windows.com"
  Public fso As New Scripting.FileSystemObject
  ''' <summary>
  ''' True when the program runs outside a \bin\debug folder. Many routines here switch on On Error
  ''' Resume Next when it is set, so errors are skipped in a deployed build and raised in a source
  ''' build.
  ''' </summary>
  Public gExec As Boolean = True
  Public gSource As Boolean = False
  Public gAppPath As String = ""

  ''' <summary>
  ''' Under ...\Proj\bin\debug, three GetParentFolderName calls give Proj\bin, then Proj, then the
  ''' folder that holds Proj, and that folder becomes gAppPath. In any other location the
  ''' executable's own folder is used. The timer is given its interval before CheckPassword, so that
  ''' EnsureSupervisor later finds it set up.
  ''' </summary>
  Public Sub Initialize()
    Dim s As String
    Dim p As String
    p = My.Application.Info.DirectoryPath
    s = "\bin\debug"
    If LCase(Right(p, Len(s))) = s Then
      p = fso.GetParentFolderName(p)
      p = fso.GetParentFolderName(p)
      p = fso.GetParentFolderName(p)
      gExec = False
    Else
      gExec = True
    End If
    gSource = Not gExec
    gAppPath = p
    ' Stores the resolved folder in the registry, under the application title's Information
    ' section.
    SaveSetting(My.Application.Info.Title, "Information", "Path", gAppPath)
    ' The mere presence of this file switches on DRALALIA mode, which also waives the supervisor
    ' password.
    p = gAppPath & "\fisamode.txt"
    gDralaliaMode = System.IO.File.Exists(p)
    p = gAppPath & "\DefinedTypes.xml"
    If Not System.IO.File.Exists(p) Then
      s = "The following file is neccessary" & vbCrLf & p & vbCrLf & vbCrLf & "The application will end"
      MsgBox(s, vbCritical, "Missing File")
      End
    End If
    xTyp = XDocument.Load(p)
    SupervisorTimer.Interval = 60000
    ' With AutoReset off the timer fires once, 60 seconds after each Start, which ends the
    ' supervisor grace period.
    SupervisorTimer.AutoReset = False
    SupervisorTimer.Stop()
    Call CheckPassword()
    FileAssociation()
  End Sub
#End Region

  ''' <summary>
  ''' A minimized window reports a placement that is not its normal one, so nothing is saved in that
  ''' state and the last normal bounds are kept.
  ''' </summary>
  Public Sub SavePosition(ByVal f As Form)
    If f.WindowState = FormWindowState.Minimized Then Exit Sub
    SaveSetting("Dralalia Logger 2008", f.Name, "Left", f.Location.X.ToString)
    SaveSetting("Dralalia Logger 2008", f.Name, "Top", f.Location.Y.ToString)
    SaveSetting("Dralalia Logger 2008", f.Name, "Width", f.Size.Width.ToString)
    SaveSetting("Dralalia Logger 2008", f.Name, "Height", f.Size.Height.ToString)
  End Sub

  ''' <summary>
  ''' Each stored value defaults to the form's current value, so a form with no saved entries stays
  ''' where it is. The string settings are converted implicitly to Integer.
  ''' </summary>
  Public Sub SetPosition(ByVal f As Form)
    Dim L As Integer
    Dim T As Integer
    Dim W As Integer
    Dim H As Integer
    L = GetSetting("Dralalia Logger 2008", f.Name, "Left", f.Location.X.ToString)
    T = GetSetting("Dralalia Logger 2008", f.Name, "Top", f.Location.Y.ToString)
    W = GetSetting("Dralalia Logger 2008", f.Name, "Width", f.Size.Width.ToString)
    H = GetSetting("Dralalia Logger 2008", f.Name, "Height", f.Size.Height.ToString)
    f.Location = New Point(L, T)
    f.Bounds = New Rectangle(L, T, W, H)
  End Sub

#Region "Generic input box"
  ''' <summary>
  ''' Loops until it gets a valid whole number or the user gives up. It returns Min - 1 as the "no
  ''' value" marker when the input is empty or blank, or when the user answers No to Retry. Example
  ''' with Min 1 and Max 10: "12" shows "Value out of range = 12" and asks to retry; No returns 0.
  ''' IsNumeric accepts "3.6", and CInt rounds it to 4, which is accepted.
  ''' </summary>
  Public Function GetUserIntegerInput(ByVal Min As Integer, ByVal Max As Integer, ByVal Def As String, ByVal Prompt As String, ByVal Title As String) As Integer
    Dim E As String = ""
    Dim F As String
    Dim I As String = ""
    If Prompt.Length > 0 Then Prompt &= vbCrLf
    Prompt &= E & gTR("Minimum value") & " = " & Min & vbCrLf & gTR("Maximum value") & " = " & Max & vbCrLf
    Do
      F = ""
      GetUserIntegerInput = Min - 1
      I = InputBox(Prompt, Title, Def)
      If I.Length = 0 Then Exit Function
      I = I.Trim()
      If I.Length = 0 Then Exit Function
      If IsNumeric(I) Then
        Try
          GetUserIntegerInput = CInt(I)
          If GetUserIntegerInput >= Min AndAlso GetUserIntegerInput <= Max Then Exit Function
          F = gTR("Value out of range") & " = " & I
        Catch ex As Exception
          MsgBox(ex.Message)
        End Try
      Else
        F = gTR("Non-numeric value") & " = " & I
      End If
      If F.Length > 0 Then
        F = F & vbCrLf & gTR("Retry?")
        If MsgBox(F, vbYesNo Or vbQuestion, Title) = vbNo Then
          GetUserIntegerInput = Min - 1
          Exit Function
        End If
      End If
    Loop

  End Function
#End Region

#Region "Menu Item"
  ''' <summary>
  ''' Toggles the item and stores its new state as an Integer string. True is stored as "-1" and
  ''' False as "0", the forms that RestoreMenuSetting reads back with CBool.
  ''' </summary>
  Public Sub CheckMenuAndSaveSetting(ByVal m As ToolStripMenuItem)
    m.Checked = Not m.Checked
    SaveSetting("Dralalia Logger 2008", "OptionMenus", m.Name, CType(m.Checked, Integer).ToString)
  End Sub

  Public Sub RestoreMenuSetting(ByVal m As ToolStripMenuItem, Optional ByVal Def As Boolean = False)
    m.Checked = CBool(GetSetting("Dralalia Logger 2008", "OptionMenus", m.Name, CType(Def, Integer).ToString))
  End Sub

  ''' <summary>
  ''' Hex-codes each character as two hex digits of its Asc code, so "AB" becomes "4142". With
  ''' Decrypt set, it reads the string back two digits at a time into characters. Character codes
  ''' above 255 give more than two digits and would not read back in step.
  ''' </summary>
  Public Function Encrypt(ByVal S As String, Optional ByVal Decrypt As Boolean = False) As String
    Dim I As Integer
    Dim A As String
    Dim L As Integer
    Dim M As String

    Encrypt = ""
    If Decrypt Then
      I = 1
      L = Len(S)
      While I <= L
        A = Mid$(S, I, 2)
        M = "&H" & A
        Encrypt = Encrypt & Chr(M)
        I = I + 2
      End While
    Else
      I = 1
      L = Len(S)
      While I <= L
        A = Hex(Asc(Mid$(S, I, 1)))
        If Len(A) = 1 Then A = "0" & A
        Encrypt = Encrypt & A
        I = I + 1
      End While
    End If
  End Function
#End Region

#Region "Page Header"
  ''' <summary>
  ''' Builds "Version Major.Minor", adds ".Revision" when asked (the Build part is skipped) and
  ''' appends " (develop)" in a source build. Title prefixes the application name; MonthYear is not
  ''' read.
  ''' </summary>
  Public Function GetVersionString(Optional ByVal Revision As Boolean = False, Optional ByVal MonthYear As Boolean = False, Optional ByVal Title As Boolean = True) As String
    Dim v As System.Version = My.Application.Info.Version
    GetVersionString = ""
    If Title Then GetVersionString = "Dralalia Logger 2008 "
    GetVersionString &= gTR("Version") & " " & v.Major & "." & v.Minor
    If Revision Then GetVersionString &= "." & v.Revision
    If gExec = False Then GetVersionString &= " (develop)"
  End Function

  ''' <summary>
  ''' Returns "Version Major.Minor.Revision" from the application info.
  ''' </summary>
  Public Function GetVersionString0() As String
    Dim ThisVersion As System.Version
    Dim vdate As Date
    GetVersionString0 = ""
    vdate = System.IO.File.GetCreationTime(My.Application.Info.DirectoryPath)
    With My.Application.Info.Version
      GetVersionString0 = "Version " & .Major & "." & .Minor & "." & .Revision
    End With
    ThisVersion = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
  End Function
#End Region

  ''' <summary>
  ''' Turns a space-separated list of numbers into sorted ranges. "1 2 3 5 7 8" gives "1-3, 5, 7-8".
  ''' Tokens that are not numbers and repeated numbers are dropped. Every number is zero-padded to
  ''' the length of the first non-empty token, so "01 02 03" gives "01-03". Empty input gives "".
  ''' </summary>
  Public Function CompactEnumerationString(ByVal s As String) As String
    Dim arr() As Integer
    Dim t() As String
    Dim orig As String
    Dim v As String = ""
    Dim i As Integer
    Dim x As Integer
    Dim u As Integer
    Dim k As Integer
    Dim m As Integer
    Dim c As New Dictionary(Of Integer, Integer)

    t = Split(s, " ")
    i = 0
    While i < t.Length
      orig = t(i)
      ' v is set from the first non-empty token only, because an empty token leaves the length at
      ' zero and the next token is tried.
      If v.Length = 0 Then v = StrDup(orig.Length, "0")
      If IsNumeric(orig) Then
        x = CInt(orig)
        If Not c.ContainsKey(x) Then c.Add(x, x)
      End If
      i += 1
    End While
    ReDim arr(c.Count - 1)
    i = 0
    For Each x In c.Keys
      arr(i) = x
      i += 1
    Next
    ' Insertion sort: each key is swapped leftwards until its left neighbour is not larger.
    For i = 1 To UBound(arr)
      u = i
      Do While u > 0
        If arr(u) < arr(u - 1) Then
          x = arr(u)
          arr(u) = arr(u - 1)
          arr(u - 1) = x
        Else
          Exit Do
        End If
        u -= 1
      Loop
    Next
    CompactEnumerationString = ""
    For i = 0 To UBound(arr)
      x = arr(i)
      ' k equals m only while a run is in progress. A break in the sequence closes the run with
      ' "-m" before ", x" starts a new entry.
      If Len(CompactEnumerationString) = 0 Then
        CompactEnumerationString = Format(x, v)
        k = x - 1
      Else
        If x = m + 1 Then
          k = x
        Else
          If k = m Then
            CompactEnumerationString &= "-" & Format(m, v)
          End If
          CompactEnumerationString &= ", " & Format(x, v)
          k = x - 1
        End If
      End If
      ' The loop ends without a following break, so a run that reaches the last element is closed
      ' here.
      If i = UBound(arr) And i > 0 And x = m + 1 Then
        CompactEnumerationString = CompactEnumerationString & "-" & Format(x, v)
      End If
      m = x
    Next
  End Function

  ''' <summary>
  ''' Appends s with the requested style, a size offset (Sizer) from the current selection font, and
  ''' a colour by name. It then restores the previous selection font and scrolls to the end, so
  ''' later plain appends are not styled.
  ''' </summary>
  Public Sub PrintText(ByVal s As String, Optional ByVal Sizer As Integer = 0, Optional ByVal Bold As Boolean = False, Optional ByVal Italics As Boolean = False, Optional ByVal Under As Boolean = False, Optional ByVal Color As String = "Black", Optional ByVal Hanging As Integer = 0)
    Dim O As Font
    Dim F As Font
    Dim P As FontStyle
    With gTxtBox
      If Bold Then P = P Or FontStyle.Bold
      If Italics Then P = P Or FontStyle.Italic
      If Under Then P = P Or FontStyle.Underline
      O = .SelectionFont
      F = New Font(O.FontFamily, .SelectionFont.Size + Sizer, P)
      .SelectionFont = F
      .SelectionColor = System.Drawing.Color.FromName(Color)
      .AppendText(s)
      .SelectionFont = O
      .SelectionStart = Len(.Text)
      .ScrollToCaret()
      .Refresh()
    End With
  End Sub

  ''' <summary>
  ''' Counts the digits of the integer part and rounds to Significant minus that count decimals.
  ''' Example: 123.456 with 4 gives 3 digits, 1 decimal and 123.5. 0.0456 with 2 has an integer part
  ''' of 0 and no digits, so it rounds to 2 decimals and gives 0.05. An integer part already as long
  ''' as Significant or longer is rounded to a whole number. If an exception is raised, the value
  ''' comes back unrounded.
  ''' </summary>
  Public Function RoundDoubleToSignificantDigits(ByVal Value As Double, ByVal Significant As Byte) As Double
    Dim I As Integer
    Dim N As Integer
    Dim S As Integer = Significant
    Dim R As Double = Value
    Try
      N = Math.Abs(CInt(R))
      If N >= Math.Pow(10, S) Then
        S = 0
      Else
        For I = 0 To CInt(Significant)
          If N < Math.Pow(10, I) Then
            S = S - I
            Exit For
          End If
        Next
      End If
      R = Math.Round(R, S)
    Catch ex As Exception
      If gExec = False Then
        MsgBox(ex.Message)
      End If
    End Try
    RoundDoubleToSignificantDigits = R
  End Function

  ''' <summary>
  ''' Writes a table of sample values and their rounded results for 0 to 4 significant digits to a
  ''' text file in gAppPath. It then opens the file with its associated program.
  ''' </summary>
  Public Sub TestRoundDoubleToSignificantDigits()
    Dim sb As New System.Text.StringBuilder
    Dim i As Byte
    Dim d As Double

    For i = 0 To 4
      sb.AppendLine("")
      sb.AppendLine("Significant digits = " & CStr(i))
      d = -1000
      Do While d <= -100
        sb.AppendLine("" & CStr(d) & " = " & CStr(RoundDoubleToSignificantDigits(d, i)))
        d += 0.1

      Loop
      d = -100
      Do While d <= -10
        sb.AppendLine("" & CStr(d) & " = " & CStr(RoundDoubleToSignificantDigits(d, i)))
        d += 0.01

      Loop
      d = -10
      Do While d <= 10
        sb.AppendLine("" & CStr(d) & " = " & CStr(RoundDoubleToSignificantDigits(d, i)))
        d += 0.001
      Loop
      d = 10
      Do While d <= 100
        sb.AppendLine("" & CStr(d) & " = " & CStr(RoundDoubleToSignificantDigits(d, i)))
        d += 0.01
      Loop
      d = 100
      Do While d <= 1000
        sb.AppendLine("" & CStr(d) & " = " & CStr(RoundDoubleToSignificantDigits(d, i)))
        d += 0.1
      Loop
    Next
    Dim fn As String = gAppPath & "\TestRoundDoubleToSignificantDigits.txt"
    Dim ts As Scripting.TextStream = fso.OpenTextFile(fn, Scripting.IOMode.ForWriting, True)
    ts.Write(sb.ToString)
    ts.Close()
    System.Diagnostics.Process.Start(fn)
  End Sub

  ''' <summary>
  ''' The list is split on spaces into \ / : * ? &lt; &gt; | and the double quote, and each is
  ''' replaced by Replacer. The one-argument overload uses a space.
  ''' </summary>
  Public Function ReplaceInvalidPathCharacters(ByVal Path As String, ByVal Replacer As String) As String
    Dim S As String = Path
    Dim C As String
    Dim I As Integer
    For Each C In Split("\ / : * ? < > | """, " ")
      S = Replace(S, C, Replacer)
    Next
    Return S
  End Function
  Public Function ReplaceInvalidPathCharacters(ByVal Path As String) As String
    ReplaceInvalidPathCharacters = ReplaceInvalidPathCharacters(Path, " ")
  End Function

  ''' <summary>
  ''' The ToolTip is returned so the caller can keep it and change or remove the tip later.
  ''' </summary>
  Public Function AddDefaultToolTip(ByVal c As Control, ByVal Caption As String, Optional ByVal Title As String = "", Optional ByVal Type As ToolTipIcon = ToolTipIcon.Info, Optional ByVal Balloon As Boolean = True) As ToolTip
    Dim b As New ToolTip
    b.ToolTipIcon = Type
    b.ShowAlways = True
    b.UseFading = False
    b.IsBalloon = Balloon
    b.ForeColor = Color.Blue
    Dim s As String = Caption
    b.SetToolTip(c, s)
    b.ToolTipTitle = Title
    AddDefaultToolTip = b
  End Function

  ''' <summary>
  ''' Type is compared with the short type name, such as "TextBox", not the full name. The search
  ''' goes depth-first through every nested container.
  ''' </summary>
  Public Function GetAllControls(ByVal f As Form, ByVal Type As String) As List(Of Control)
    Dim c As Control
    GetAllControls = New List(Of Control)
    For Each c In f.Controls
      If c.GetType.Name = Type Then GetAllControls.Add(c)
      GetChildControls(c, Type, GetAllControls)
    Next
  End Function

  Public Sub GetChildControls(ByVal p As Control, ByVal Type As String, ByRef LL As List(Of Control))
    Dim c As Control
    For Each c In p.Controls
      If c.GetType.Name = Type Then LL.Add(c)
      GetChildControls(c, Type, LL)
    Next
  End Sub

  ''' <summary>
  ''' Overwrites each control's Tag with its current Text, so that text can be read back later; any
  ''' earlier Tag value is lost.
  ''' </summary>
  Public Sub AddChildControls(ByVal p As Control, ByRef cc As List(Of Object))
    Dim c As Control
    For Each c In p.Controls
      cc.Add(c)
      c.Tag = c.Text
      AddChildControls(c, cc)
    Next
  End Sub

  ''' <summary>
  ''' Walks Min to Max and keeps the values that occur in LL. The result comes out sorted, without
  ''' duplicates, and without values outside the range. Formatted output pads to the digit count of
  ''' Max. Example: {12, 3, 7} over 1..20 with ", " gives "03, 07, 12".
  ''' </summary>
  Public Function MakeOrderedList(ByVal LL As List(Of Integer), ByVal Min As Integer, ByVal Max As Integer, ByVal Delimiter As String, Optional formatted As Boolean = True) As String
    Dim I As Integer
    Dim S As String = ""
    Dim F As String = ""
    Dim G As String = StrDup(Max.ToString.Length, "0")
    For I = Min To Max
      If LL.Contains(I) Then
        If formatted Then
          F = I.ToString(G)
        Else
          F = I.ToString
        End If
        S &= F & Delimiter
      End If
    Next
    If S.Length > Delimiter.Length Then S = Left(S, S.Length - Delimiter.Length)
    MakeOrderedList = S
  End Function

  ''' <summary>
  ''' 3725 seconds gives 62 minutes, 5 seconds and 1 hour. "hh:mm:ss" then yields "01:02:05" and
  ''' "hh:mm" yields "01:02". "mm:ss" or any other format yields "02:05", and the hours are dropped.
  ''' The format is compared in lower case.
  ''' </summary>
  Public Function SecondsToTimeString(ByVal s As Long, ByVal Format As String) As String
    Dim ss As String = ""
    Dim mm As Long
    Dim hh As Long
    Dim ts As Long
    Dim tm As Long
    tm = s \ 60
    ts = s Mod 60
    hh = tm \ 60
    mm = tm Mod 60
    ss = Strings.Format(mm, "00") & ":" & Strings.Format(ts, "00")
    Select Case Format.ToLower
      Case "hh:mm:ss"
        ss = Strings.Format(hh, "00") & ":" & ss
      Case "hh:mm"
        ss = Strings.Format(hh, "00") & ":" & Strings.Format(mm, "00")
      Case "mm:ss"
    End Select
    SecondsToTimeString = ss
  End Function

  Public Function IsFormOpen(ByVal FormName As String) As Boolean
    IsFormOpen = False
    For Each f As Form In My.Application.OpenForms
      If f.Name = FormName Then
        IsFormOpen = True
        Exit Function
      End If
    Next
  End Function

  ''' <summary>
  ''' Restores a minimized form before activating it. A form that has not been created yet, or is
  ''' hidden, is simply shown.
  ''' </summary>
  Public Sub ShowOrActivateForm(ByVal f As Form)
    If f.Created Then
      If f.Visible Then
        If f.WindowState = FormWindowState.Minimized Then f.WindowState = FormWindowState.Normal
        f.Activate()
      Else
        f.Show()
      End If
    Else
      f.Show()
    End If
  End Sub

  ''' <summary>
  ''' Columns is a "|"-separated list of untranslated names. The order comes from saved display
  ''' positions, and each header shows the translated text while its key and Tag keep the
  ''' untranslated name. A width not yet saved defaults to the client width divided by the column
  ''' count plus one, so 600 pixels and 5 columns give 100.
  ''' </summary>
  Public Sub LoadColumns(ByVal LV As ListView, ByVal Columns As String, ByVal f As Form)
    Dim ColWidth As Integer
    Dim Cx As ColumnHeader
    Dim V As String
    Dim Arr() As String = PopulateColumnsOrder(LV, Columns, f)
    ColWidth = LV.ClientSize.Width \ (Arr.Length + 1)
    With LV.Columns
      .Clear()
      For Each V In Arr
        Cx = .Add(V, gTR(V))
        Cx.Tag = V
        Cx.Width = CInt(GetSetting(My.Application.Info.Title, "Columns Width " & f.Name & "-" & LV.Name, V, ColWidth.ToString))
        If V = "Code" Then Cx.TextAlign = HorizontalAlignment.Right
      Next
    End With
  End Sub

  ''' <summary>
  ''' Stores display position to name, and name to width, under keys built from the form and
  ''' list-view names. LoadColumns then adds the columns back in their last displayed order.
  ''' </summary>
  Public Sub SaveColumnOrderAndWidth(ByVal LV As ListView, ByVal f As Form)
    For Each c As ColumnHeader In LV.Columns
      SaveSetting(My.Application.Info.Title, "Columns Display " & f.Name & "-" & LV.Name, c.DisplayIndex.ToString, c.Tag.ToString)
      SaveSetting(My.Application.Info.Title, "Columns Width " & f.Name & "-" & LV.Name, c.Tag.ToString, c.Width.ToString)
    Next
  End Sub

  ''' <summary>
  ''' Only the order section is removed, so saved widths survive and the next LoadColumns falls back
  ''' to the order of its Columns argument.
  ''' </summary>
  Public Sub ClearColumnsOrder(ByVal LV As ListView, ByVal f As Form)
    DeleteSetting(My.Application.Info.Title, "Columns Display " & f.Name & "-" & LV.Name)
  End Sub

  ''' <summary>
  ''' Slot i takes the name saved for display position i, and defaults to the i-th entry of Columns.
  ''' </summary>
  Public Function PopulateColumnsOrder(ByVal LV As ListView, ByVal Columns As String, ByVal f As Form) As String()
    Dim Arr() As String
    Dim T() As String
    Dim I As Integer
    Dim Q As String
    T = Split(Columns, "|")
    ReDim Arr(T.Length - 1)
    For I = 0 To T.Length - 1
      Q = GetSetting(My.Application.Info.Title, "Columns Display " & f.Name & "-" & LV.Name, I.ToString, T(I))
      Arr(I) = Q
    Next
    Return Arr
  End Function

#Region "Supervisor Password"
  ''' <summary>
  ''' Reads the supervisor password, kept hex-coded in the registry (Information\Supervisor), into
  ''' basData.pwd. None set gives "". frmNewPassword changes it.
  ''' </summary>
  Public Sub CheckPassword()
    pwd = Encrypt(GetSetting(My.Application.Info.Title, "Information", "Supervisor", ""), True)
  End Sub

  ''' <summary>
  ''' Returns True only when the dialog is confirmed and the entered text matches pwd; a cancelled
  ''' dialog returns False. Both outcomes of a confirmed entry are logged.
  ''' </summary>
  Private Function SupervisorPassword(Optional ByVal Force As Boolean = False) As Boolean
    If frmPassword.ShowDialog = System.Windows.Forms.DialogResult.OK Then
      If pwd = frmPassword.Password Then
        LogEvent("Supervisor password correct")
        SupervisorPassword = True
      Else
        LogEvent("Supervisor password incorrect")
        MsgBox(gTR("Incorrect password"), MsgBoxStyle.Exclamation)
        SupervisorPassword = False
      End If
    Else
      Exit Function
    End If
  End Function

  ''' <summary>
  ''' Stopping the timer makes Enabled false, which ends the grace period that EnsureSupervisor
  ''' checks.
  ''' </summary>
  Private Sub SupervisorTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles SupervisorTimer.Elapsed
    SupervisorTimer.Stop()
  End Sub

  Private WithEvents SupervisorTimer As New System.Timers.Timer

  ''' <summary>
  ''' After a successful check, the timer is restarted rather than left running. So each granted
  ''' call extends the password-free period to a full 60 seconds from that call. While the timer
  ''' runs, no password is asked even when Force is set.
  ''' </summary>
  Public Function EnsureSupervisor(Optional ByVal Force As Boolean = False) As Boolean
    Dim Ask As Boolean = False
    EnsureSupervisor = False
    Ask = GetInixSetting("Supervisor", "Enforce use of supervisor password") = CheckState.Unchecked
    ' With enforcement unchecked, DRALALIA mode or a source build, access is granted without asking
    ' unless Force is set.
    If (Ask Or gDralaliaMode Or Not gExec) And Not Force Then
      EnsureSupervisor = True
    Else
      EnsureSupervisor = SupervisorTimer.Enabled
      If Not EnsureSupervisor Then EnsureSupervisor = SupervisorPassword(Force)
    End If
    If EnsureSupervisor Then
      If SupervisorTimer.Enabled Then SupervisorTimer.Stop()
      SupervisorTimer.Start()
    End If
  End Function
#End Region

  ''' <summary>
  ''' Returns the clsNodeInfo objects whose XML element has the given name, starting at Parent or at
  ''' the first root node. OnlyChildren checks the direct children only. Otherwise Parent itself and
  ''' its whole subtree are searched. An empty tree or an empty name gives an empty list.
  ''' </summary>
  Public Function GetNodeInfosOfXmlName(ByVal XmlName As String, Optional ByVal Parent As TreeNode = Nothing, Optional ByVal OnlyChildren As Boolean = False, Optional ByVal Exclusions As String = "") As List(Of clsNodeInfo)
    Dim ni As clsNodeInfo
    Dim n As TreeNode
    If gExec Then On Error Resume Next Else On Error GoTo 0
    GetNodeInfosOfXmlName = New List(Of clsNodeInfo)
    If frmLogger.tvwBox.Nodes.Count = 0 Then Exit Function
    If XmlName.Length = 0 Then Exit Function
    If Parent Is Nothing Then Parent = frmLogger.tvwBox.Nodes(0)
    If OnlyChildren Then
      ni = Nothing
      For Each n In Parent.Nodes
        ni = CType(n.Tag, clsNodeInfo)
        If ni.XmlElement.Name = XmlName Then GetNodeInfosOfXmlName.Add(ni)
      Next
    Else
      mGetNodeInfosOfXmlName(Parent, XmlName, GetNodeInfosOfXmlName, Exclusions)
    End If
  End Function

  Private Sub mGetNodeInfosOfXmlName(ByVal Parent As TreeNode, ByVal XmlName As String, ByRef nn As List(Of clsNodeInfo), Optional ByVal Exclusions As String = "")
    Dim ni As clsNodeInfo
    Dim n As TreeNode
    If gExec Then On Error Resume Next Else On Error GoTo 0
    ni = CType(Parent.Tag, clsNodeInfo)
    If ni.XmlElement Is Nothing Then Exit Sub
    If ni.XmlElement.Name = XmlName Then nn.Add(ni)
    ' Exclusions is matched as a substring, so a node whose element name appears in it is still
    ' collected, but its subtree is not searched.
    If InStr(Exclusions, ni.XmlElement.Name) Then Exit Sub
    For Each n In Parent.Nodes
      mGetNodeInfosOfXmlName(n, XmlName, nn, Exclusions)
    Next
  End Sub

  ''' <summary>
  ''' Walks up the XML parents from the node's own element. The first element with the name decides
  ''' the result: its tree node, or Nothing if NodesByXml has no entry for it. The walk stops at the
  ''' document, whose ParentNode is Nothing.
  ''' </summary>
  Public Function NodeAncestorOrSelfOfXmlName(ByVal XmlName As String, ByVal Node As TreeNode) As TreeNode
    Dim x As XmlElement
    Dim Y As XmlNode
    If gExec Then On Error Resume Next Else On Error GoTo 0
    NodeAncestorOrSelfOfXmlName = Nothing
    If gDoc Is Nothing Then Exit Function
    x = CType(Node.Tag, clsNodeInfo).XmlElement
    Y = x
    While Not Y Is Nothing
      If Y.Name = XmlName Then
        x = CType(Y, XmlElement)
        If NodesByXml.ContainsKey(x) Then NodeAncestorOrSelfOfXmlName = NodesByXml(x)
        Exit Function
      End If
      Y = Y.ParentNode
    End While
  End Function

  ''' <summary>
  ''' 0 is Sunday through 6 for Saturday, the same numbering as DayOfWeek. Any other value gives "".
  ''' </summary>
  Public Function GetDayOfWeekName(ByVal day As Integer) As String
    If gExec Then On Error Resume Next Else On Error GoTo 0
    GetDayOfWeekName = ""
    Select Case day
      Case 0
        GetDayOfWeekName = gTR("Sunday")
      Case 1
        GetDayOfWeekName = gTR("Monday")
      Case 2
        GetDayOfWeekName = gTR("Tuesday")
      Case 3
        GetDayOfWeekName = gTR("Wednesday")
      Case 4
        GetDayOfWeekName = gTR("Thursday")
      Case 5
        GetDayOfWeekName = gTR("Friday")
      Case 6
        GetDayOfWeekName = gTR("Saturday")
    End Select
  End Function

  ''' <summary>
  ''' Only the flags output is used. The result is True when any of the modem, LAN or proxy bits is
  ''' set.
  ''' </summary>
  Friend Function TestInternetConnection() As Boolean
    Dim Flags As Integer = 0
    Dim x As Integer
    If gExec Then On Error Resume Next Else On Error GoTo 0
    x = InternetGetConnectedState(Flags, 0)
    TestInternetConnection = ((Flags And INTERNET_CONNECTION_MODEM) = INTERNET_CONNECTION_MODEM) Or ((Flags And INTERNET_CONNECTION_LAN) = INTERNET_CONNECTION_LAN) Or ((Flags And INTERNET_CONNECTION_PROXY) = INTERNET_CONNECTION_PROXY)
  End Function

  ''' <summary>
  ''' Runs a descendant XPath query from gDoc's root element. It returns, in document order, the
  ''' tree nodes of those matching elements that have an entry in NodesByXml.
  ''' </summary>
  Public Function DescendantNodesOfXmlName(ByVal XmlName As String, ByVal p As TreeNode) As List(Of TreeNode)
    Dim x As XmlElement
    If gExec Then On Error Resume Next Else On Error GoTo 0
    DescendantNodesOfXmlName = New List(Of TreeNode)
    If gDoc Is Nothing Then Exit Function
    For Each Y As XmlNode In gDoc.DocumentElement.SelectNodes("descendant::" & XmlName)
      x = Y
      If NodesByXml.ContainsKey(x) Then DescendantNodesOfXmlName.Add(NodesByXml(x))
    Next
  End Function

  Private Sub mDescendantNodesOfType(ByVal n As TreeNode, ByRef nn As List(Of TreeNode))
  End Sub

  ''' <summary>
  ''' Repeats the replacement until Find no longer occurs, so matches formed by earlier replacements
  ''' are replaced too. Example: four spaces, with "  " replaced by " ", become two spaces and then
  ''' one.
  ''' </summary>
  Public Sub gReplace(ByRef Source As String, ByVal Find As String, ByVal Replacement As String)
    If gExec Then On Error Resume Next Else On Error GoTo 0
    While InStr(Source, Find)
      Source = Replace(Source, Find, Replacement)
    End While
  End Sub

  ''' <summary>
  ''' Captures the primary screen at full size into screenGrab.jpg in gAppPath, replacing any
  ''' earlier capture.
  ''' </summary>
  Public Sub SaveScreen()
    If gExec Then On Error Resume Next Else On Error GoTo 0
    Dim sz As New Size(My.Computer.Screen.Bounds.Width, My.Computer.Screen.Bounds.Height)
    Dim bm As New Bitmap(My.Computer.Screen.Bounds.Width, My.Computer.Screen.Bounds.Height)
    Dim gr As Graphics = Graphics.FromImage(bm)
    Dim lo As New Point(0, 0)
    gr.CopyFromScreen(lo, lo, sz)
    bm.Save(gAppPath & "\screenGrab.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
    gr.Dispose()
    bm.Dispose()
  End Sub

#Region "Checking and Activating MS Office Applications"

  ''' <summary>
  ''' Checks whether the ProgID key exists under HKEY_CLASSES_ROOT. Only "ACCES", "EXCEL" and "WORD"
  ''' map to a ProgID.
  ''' </summary>
  Public Function isInstalled(ByVal App As String) As Boolean
    If gExec Then On Error Resume Next Else On Error GoTo 0
    Dim reg As RegistryKey
    Dim key As RegistryKey
    Dim prgID As String
    Select Case App
      Case "ACCES"
        prgID = "Access.Application"
      Case "EXCEL"
        prgID = "Excel.Application"
      Case "WORD"
        prgID = "Word.Application"
    End Select
    reg = Registry.ClassesRoot
    key = reg.OpenSubKey(prgID)
    isInstalled = key IsNot Nothing
    reg.Close()
  End Function

  Public Function GetApplication(ByVal App As String) As Object
    GetApplication = Nothing
  End Function
#End Region

  ''' <summary>
  ''' Splits the missing length into a left half (rounded down) and a right part. Example: "ab" to 7
  ''' with "*" gives 2 and 3. BothSides gives "**ab***". Before puts all five first, and the default
  ''' puts all five after. Before takes precedence over BothSides.
  ''' </summary>
  Friend Function PadString(ByVal s As String, ByVal TotalLength As Integer, ByVal PadChar As String, Optional ByVal Before As Boolean = False, Optional ByVal BothSides As Boolean = False) As String
    Dim n, l, r As Integer
    Dim pl, pr As String
    If gExec Then On Error Resume Next Else On Error GoTo 0
    n = TotalLength - s.Length
    l = n \ 2
    r = n - l
    PadString = ""
    pl = StrDup(l, PadChar)
    pr = StrDup(r, PadChar)
    If Before Then
      PadString = pl & pr & s
    Else
      If BothSides Then
        PadString = pl & s & pr
      Else
        PadString = s & pr & pl
      End If
    End If
  End Function

  ''' <summary>
  ''' Reads the decimal digits as two hex nibbles, so 45 becomes &amp;H45, which is 69. Values of
  ''' one digit pass through unchanged. Three-digit values match neither branch and give 0.
  ''' </summary>
  Public Function ConvertByteToBinaryHex(ByVal number As Byte) As Byte
    Dim s As String = number.ToString
    If s.Length = 2 Then
      ConvertByteToBinaryHex = CByte(16 * Val(Left(s, 1)) + Val(Right(s, 1)))
    ElseIf s.Length = 1 Then
      ConvertByteToBinaryHex = CByte(Val(s))
    End If
  End Function

  ''' <summary>
  ''' The parameter is reused as the loop variable. When gGraphics is not set, an open frmGraphics
  ''' is closed before the default instance is shown again.
  ''' </summary>
  Public Sub ShowGraphics(ByVal f As Form)
    If Not gGraphics Is Nothing Then frmGraphics.Visible = False
    For Each f In My.Application.OpenForms
      If f.Name = "frmGraphics" And gGraphics Is Nothing Then
        f.Close()
        Exit For
      End If
    Next
    frmGraphics.Show()
    gGraphics.Hide()
    gGraphics.Show()
  End Sub

#Region "Message Box"
  ''' <summary>
  ''' Every overload fills the unused arguments with False, "" and zero points and goes through
  ''' GetMsgBoxAnswer.
  ''' </summary>
  Public Function MyMsgBox(ByVal msg As String) As DialogResult
    Return GetMsgBoxAnswer(msg, MsgBoxStyle.OkOnly, My.Application.Info.Title, False, "", New Point(0, 0), New Point(0, 0))
  End Function

  Public Function MyMsgBox(ByVal msg As String, ByVal but As MsgBoxStyle) As DialogResult
    Return GetMsgBoxAnswer(msg, but, My.Application.Info.Title, False, "", New Point(0, 0), New Point(0, 0))
  End Function

  Public Function MyMsgBox(ByVal msg As String, ByVal but As MsgBoxStyle, ByVal tit As String) As DialogResult
    Return GetMsgBoxAnswer(msg, but, tit, False, "", New Point(0, 0), New Point(0, 0))
  End Function

  Public Function MyMsgBox(ByVal msg As String, ByVal but As MsgBoxStyle, ByVal tit As String, ByVal remb As Boolean) As DialogResult
    Return GetMsgBoxAnswer(msg, but, tit, remb, "", New Point(0, 0), New Point(0, 0))
  End Function

  Public Function MyMsgBox(ByVal msg As String, ByVal but As MsgBoxStyle, ByVal tit As String, ByVal help As String) As DialogResult
    Return GetMsgBoxAnswer(msg, but, tit, False, help, New Point(0, 0), New Point(0, 0))
  End Function

  Public Function MyMsgBox(ByVal msg As String, ByVal but As MsgBoxStyle, ByVal tit As String, ByVal help As String, ByVal Unload As Integer) As DialogResult
    Return GetMsgBoxAnswer(msg, but, tit, False, help, New Point(0, 0), New Point(0, 0))
  End Function

  Public Function MyMsgBox(ByVal msg As String, ByVal but As MsgBoxStyle, ByVal tit As String, ByVal remb As Boolean, ByVal help As String) As DialogResult
    Return GetMsgBoxAnswer(msg, but, tit, remb, help, New Point(0, 0), New Point(0, 0))
  End Function

  Public Function MyMsgBox(ByVal msg As String, ByVal but As MsgBoxStyle, ByVal tit As String, ByVal remb As Boolean, ByVal help As String, ByVal pos As Point) As DialogResult
    Return GetMsgBoxAnswer(msg, but, tit, remb, help, pos, New Point(0, 0))
  End Function

  Public Function MyMsgBox(ByVal msg As String, ByVal but As MsgBoxStyle, ByVal tit As String, ByVal remb As Boolean, ByVal help As String, ByVal pos As Point, ByVal siz As Point, ByVal Unload As Integer) As DialogResult
    Return GetMsgBoxAnswer(msg, but, tit, remb, help, pos, siz)
  End Function

  ''' <summary>
  ''' A new frmMsgBox is created for each call, and its Display result is returned as the answer.
  ''' </summary>
  Private Function GetMsgBoxAnswer(ByVal msg As String, ByVal but As MsgBoxStyle, ByVal tit As String, ByVal remb As Boolean, ByVal help As String, ByVal pos As Point, ByVal siz As Point) As DialogResult
    Dim x As frmMsgBox
    If gExec Then On Error Resume Next Else On Error GoTo 0
    x = New frmMsgBox
    GetMsgBoxAnswer = x.Display(msg, but, tit, remb, help, pos, siz, 0)
  End Function

  ''' <summary>
  ''' Shows msg above err on a new line, with the application title when no title is given.
  ''' </summary>
  Public Sub GiveErrorMessage(ByVal err As String, Optional ByVal msg As String = "", Optional ByVal Tit As String = "")
    If Tit.Length = 0 Then Tit = My.Application.Info.Title
    MyMsgBox(msg & vbCrLf & err, MsgBoxStyle.Exclamation, Tit)
  End Sub
#End Region

  ''' <summary>
  ''' Starts at the parent, so n itself is never returned. It compares the Type of each ancestor's
  ''' clsNodeInfo and returns Nothing once the root has been passed.
  ''' </summary>
  Friend Function getAncestor(ByVal n As TreeNode, ByVal type As String) As TreeNode
    Do
      n = n.Parent
      If n Is Nothing Then getAncestor = Nothing : Exit Function
      If CType(n.Tag, clsNodeInfo).Type = type Then getAncestor = n : Exit Function
    Loop
  End Function

End Module
