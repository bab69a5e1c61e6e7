' Converts between a robot's received program text and its XML form. ChangeXmlContent decodes the
' stored ReceivedFile text, cuts it into instruction rows, messages and procedure names, and
' rebuilds the matching child groups in gDoc. SplitSection groups rows by their leading seed
' character. ToCme serialises the R/I and D elements back into the braced text, and
' AreContentsDifferent compares that with the stored text. ToCmex recreates the shared mDoc on
' each call, which the mDoc-based builders fill, and saves it through a dialog.
Imports System.Xml

Module basCmeToCmex

    Private sb As New System.Text.StringBuilder
    ''' <summary>
    ''' ToCmex replaces this with a fresh document, so anything built in it earlier is discarded.
    ''' </summary>
    Private mDoc As New XmlDocument
    Private XProject As XmlElement
    Private xMachine As XmlElement

    ''' <summary>
    ''' Returns True only when the decoded text contains "){"; the groups present under xre are
    ''' rebuilt only in that case.
    ''' </summary>
    Public Function ChangeXmlContent(ByVal xre As XmlElement) As Boolean

        Dim result As Boolean = False

        Dim xne As XmlNode
        xne = xre.SelectSingleNode("ReceivedFile")
        If Not xne Is Nothing Then

            Dim Trolley As String = ""
            Dim Robot As String = xne.InnerText.Trim

            Robot = XMLEncodeDecodeReceivedFile(Robot, False)

            Dim i As Integer = InStr(Robot, "){")
            If i > 0 Then
                ' With "(AB){xyz}", i is 4, and Robot becomes "xyz}" and then "xyz" once the final
                ' brace is dropped.
                Dim Header As String = Mid(Robot, 2, i - 1).Trim
                Robot = Mid(Robot, i + 2)
                Robot = Left(Robot, Robot.Length - 1).Trim
                For Each AA As String In Split("Descriptions CoordinatesX CoordinatesY", " ")
                    xne = xre.SelectSingleNode("child::" + AA)
                    If Not xne Is Nothing Then
                        Dim Node As TreeNode = NodePerXML(CType(xne, XmlElement))
                        Node.Remove()
                        Node = Nothing
                    End If
                Next
                frmMain.Refresh()
                ' The last "R\", or failing that "J\", separates the instructions from the
                ' trailing text. Robot keeps everything through the R or J, and Trolley gets what
                ' follows the backslash.
                i = InStrRev(Robot, "R\")
                If i = 0 Then i = InStrRev(Robot, "J\")
                If i > 0 Then
                    Trolley = Mid(Robot, i + 2)
                    Robot = Left(Robot, i)
                End If

                ' Procedure names start at the first line beginning with "P", or at the start when
                ' Trolley itself begins with "P"; anything before that is message text.
                i = InStr(Trolley, vbCr + "P")
                If i = 0 Then
                    If Trolley Like "P*" Then
                        i = 1
                    End If
                End If
                Dim ProcedureNames As String = ""
                If i > 0 Then
                    ProcedureNames = Mid(Trolley, i)
                    Trolley = Left(Trolley, i - 1)
                End If
                If i = 0 Then i = Trolley.Length + 1

                xne = xre.SelectSingleNode("child::Messages")
                If Not xne Is Nothing Then
                    AddDescriptionElements(CType(xne, XmlElement), Trolley)
                End If
                xne = xre.SelectSingleNode("child::PrcNames")
                If Not xne Is Nothing Then
                    AddDescriptionElements(CType(xne, XmlElement), ProcedureNames)
                End If

                ' Other elements split on "#" only, while a "Robot" element also has "<", ">", "="
                ' and "?" sections; those keys exist in LL only in the Robot case, where they are
                ' read.
                Dim Seed As String = "#"
                If xre.Name = "Robot" Then Seed = "#<>=?"

                Dim LL As Dictionary(Of String, List(Of String)) = SplitSection(Robot, Seed)
                xne = xre.SelectSingleNode("child::Programs")
                If Not xne Is Nothing Then
                    AddRoutines(CType(xne, XmlElement), LL("#"), "Prg", "#")
                End If
                If xre.Name = "Robot" Then
                    xne = xre.SelectSingleNode("child::Subroutines")
                    If Not xne Is Nothing Then
                        AddRoutines(CType(xne, XmlElement), LL("<"), "Sub", "<")
                    End If
                    xne = xre.SelectSingleNode("child::Indirect_Call_Subroutines")
                    If Not xne Is Nothing Then
                        AddRoutines(CType(xne, XmlElement), LL(">"), "SbX", ">")
                    End If
                    xne = xre.SelectSingleNode("child::Procedures")
                    If Not xne Is Nothing Then
                        AddRoutines(CType(xne, XmlElement), LL("="), "Prc", "=")
                    End If
                    xne = xre.SelectSingleNode("child::Reserved_Subroutines")
                    If Not xne Is Nothing Then
                        AddRoutines(CType(xne, XmlElement), LL("?"), "SbR", "?")
                    End If

                End If
                result = True
            End If

        End If

        Return result

    End Function

    ''' <summary>
    ''' Splits on Chr(2) and files each nonempty piece under the latest key character that began a
    ''' piece, dropping pieces before the first one. With Keys "#&lt;", pieces "#01", "A", "&lt;02",
    ''' "B" give "#"→{"#01","A"} and "&lt;"→{"&lt;02","B"}. Every key gets a list, even an empty
    ''' one, and a repeated key character makes Dictionary.Add throw.
    ''' </summary>
    Private Function SplitSection(ByVal Section As String, ByVal Keys As String) As Dictionary(Of String, List(Of String))
        Dim Result As New Dictionary(Of String, List(Of String))
        Dim Code As String
        Dim SplitCode As String = ""

        For i As Integer = 1 To Keys.Length
            Result.Add(Mid(Keys, i, 1), New List(Of String))
        Next
        For Each s As String In Split(Section, Chr(2))
            If s.Length > 0 Then
                Code = Left(s, 1)
                ' Any piece starting with a key character switches the section, including a body
                ' row that happens to begin with one.
                If InStr(Keys, Code) > 0 AndAlso SplitCode <> Code Then
                    SplitCode = Code
                End If
                If SplitCode.Length > 0 Then Result(SplitCode).Add(s)
            End If
        Next

        Return Result
    End Function

    Private Sub AddRoutines(ByVal xge As XmlElement, ByVal LL As List(Of String), ByVal Type As String, ByVal Seed As String)

        Dim xre As XmlElement = Nothing
        Dim Node As TreeNode = NodePerXML(CType(xge, XmlElement))
        RemoveAllChildNodesOfAParent(Node)
        Node.Remove()
        Node = Nothing
        frmMain.Refresh()

        ' LineCount starts at 2, so the first header never stops; a later header that comes after
        ' only one body row stops in the debugger unless gExec is set.
        Dim LineCount As Integer = 2
        For Each Row As String In LL
            Dim Comment As String = ""
            Dim p As Integer = InStr(Row, ";")
            If p > 0 Then
                Comment = Mid(Row, p + 1).Trim
                Row = Left(Row, p - 1).Trim
            End If
            Dim xie As XmlElement
            If Left(Row, 1) = Seed Then
                xre = gDoc.CreateElement("R")
                xge.AppendChild(xre)
                xre.SetAttribute("X", Mid(Row, 2))
                xre.SetAttribute("T", Type)
                xie = gDoc.CreateElement("I")
                xre.AppendChild(xie)
                If LineCount < 2 And Not gExec Then Debugger.Break()
                LineCount = 0
            Else
                xie = gDoc.CreateElement("I")
                xre.AppendChild(xie)
                LineCount += 1
            End If
            xie.SetAttribute("A", Row)
            xie.SetAttribute("C", Comment)
        Next
    End Sub

    ''' <summary>
    ''' For a nonempty row "*05Hello", X is "05" and D is "Hello"; the leading marker character is
    ''' not stored.
    ''' </summary>
    Private Sub AddDescriptionElements(ByVal xte As XmlElement, ByVal Content As String)
        Dim N As TreeNode = NodePerXML(xte)
        RemoveAllChildNodesOfAParent(N)
        N.Remove()
        N = Nothing
        frmMain.Refresh()
        For Each row As String In Split(Content, vbCr)
            If row.Length > 0 Then
                Dim xre As XmlElement
                xre = CType(xte.AppendChild(gDoc.CreateElement("D")), XmlElement)
                xre.SetAttribute("X", Mid(row, 2, 2))
                xre.SetAttribute("D", Mid(row, 4))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Chr(2) is not a valid XML 1.0 character, so encoding maps it to "Ö" and drops Chr(27).
    ''' Decoding turns every "Ö" back into Chr(2) but cannot restore Chr(27).
    ''' </summary>
    Public Function XMLEncodeDecodeReceivedFile(ByVal f As String, ByVal Encode As Boolean) As String

        Dim result As String = f

        If Encode Then
            result = Replace(result, Chr(27), "")
            result = Replace(result, Chr(2), "Ö")
        Else
            result = Replace(result, "Ö", Chr(2))
        End If

        Return result

    End Function

    ''' <summary>
    ''' Returns True when there is no ReceivedFile at any depth. Otherwise the stored text from its
    ''' first "{" is compared with an encoded ToCme result, so comment changes are not counted.
    ''' </summary>
    Public Function AreContentsDifferent(ByVal xRobot As XmlElement) As Boolean



        Dim impCMX As String = ""
        Dim cme As String = ""

        Dim xne As XmlNode

        xne = xRobot.SelectSingleNode("descendant::ReceivedFile")

        If xne Is Nothing Then
            Return True
        End If

        cme = xne.InnerText
        Dim i As Integer = InStr(cme, "{")
        If i > 0 Then
            cme = Mid(cme, i).Trim
        End If
        impCMX = ToCme(xRobot)
        impCMX = XMLEncodeDecodeReceivedFile(impCMX, True)


        Return impCMX <> cme

    End Function




    ''' <summary>
    ''' Only "(…){…}" text goes to ReceivedFileToCmex. The second pattern, which in Like syntax
    ''' starts with a literal "*", is accepted without further steps, and anything else returns
    ''' False before any dialog appears.
    ''' </summary>
    Public Function ToCmex(ByVal Cme As String) As Boolean


        mDoc = New XmlDocument
        mDoc.AppendChild(mDoc.CreateXmlDeclaration("1.0", "utf-16", Nothing))
        Cme = Cme.Trim
        If Cme Like "(*){*}" Then
            ReceivedFileToCmex(Cme)
        ElseIf Cme Like "[*]{*\*}*}" Then
        Else
            Return False
        End If

        ValidateDocumentXML(mDoc)


        Dim xFD As SaveFileDialog = frmMain.SaveFileDialog1
        xFD.Filter = gTR("Dralalia TR2008 files") + " (*.cmex)|*.cmex|" + _
                        gTR("All files") + " (*.*)|*.*"

        ' The last chosen path is written before saving, so it is updated even when mDoc.Save
        ' fails; the function still returns True after showing the error.
        Dim f As String = GetSetting("TR2008", "Options", "LatestConverted", "")
        If f.Length = 0 Then
            f = gAppPath + "\Programs"
        End If
        xFD.FileName = f
        xFD.Title = CurrentPath()

        If xFD.ShowDialog <> Windows.Forms.DialogResult.OK Then Return False
        Try
            SaveSetting("TR2008", "Options", "LatestConverted", xFD.FileName)
            mDoc.Save(xFD.FileName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "")
        End Try

        xFD = Nothing
        Return True

    End Function

    Private Function ReceivedFileToCmex(ByVal Cmr As String) As String

        Return ""

    End Function

    ''' <summary>
    ''' Builds in mDoc the R/I layout that AddRoutines builds in gDoc. The seeds map by position:
    ''' "#"→Programs/Prg, "&lt;"→Subroutines/Sub, "&gt;"→Indirect_Call_Subroutines/SbX,
    ''' "="→Procedures/Prc and "?"→Reserved_Subroutines/SbR. A block is appended even for a seed
    ''' with no rows, and each block's first row must be a header.
    ''' </summary>
    Private Sub AddRoutineBlocksAndInstructions(ByVal xRobot As XmlElement, ByVal cmr As String)

        Dim Sections As New Dictionary(Of String, String)
        Dim Keys As String = "#"
        If xRobot.Name = "Robot" Then Keys = "#<>=?"
        Dim LL As Dictionary(Of String, List(Of String)) = SplitSection(cmr, Keys)

        Dim counter As Integer = 0
        Dim KK() As String = Split("Programs Subroutines Indirect_Call_Subroutines Procedures Reserved_Subroutines", " ")
        For Each String1 As String In Split("# < > = ?", " ")
            Sections.Add(String1, KK(counter))
            counter += 1
        Next

        Dim SuperSections As New Dictionary(Of String, String)
        KK = Split("Prg Sub SbX Prc SbR", " ")
        counter = 0
        For Each String1 As String In Split("# < > = ?", " ")
            SuperSections.Add(String1, KK(counter))
            counter += 1
        Next

        For Each k As String In LL.Keys


            Dim xBlock As XmlElement = mDoc.CreateElement(Sections(k))
            xRobot.AppendChild(xBlock)
            Dim xInstruction As XmlElement = Nothing
            Dim xInfo As XmlElement
            For Each Row As String In LL(k)
                Dim Comment As String = ""
                Dim p As Integer = InStr(Row, ";")
                If p > 0 Then
                    Comment = Mid(Row, p + 1).Trim
                    Row = Left(Row, p - 1).Trim
                End If
                If Left(Row, 1) = k Then
                    xInstruction = mDoc.CreateElement("R")
                    xBlock.AppendChild(xInstruction)
                    xInstruction.SetAttribute("X", Mid(Row, 2))

                    xInstruction.SetAttribute("T", SuperSections(k))
                    xInfo = mDoc.CreateElement("I")
                    xInstruction.AppendChild(xInfo)
                Else
                    xInfo = mDoc.CreateElement("I")
                    xInstruction.AppendChild(xInfo)
                End If
                xInfo.SetAttribute("A", Row)
                xInfo.SetAttribute("C", Comment)
            Next

        Next


    End Sub

    ''' <summary>
    ''' Rows split on Chr(2) are grouped by a leading "*" or "P". Messages and then PrcNames are
    ''' always appended, because SplitSection creates both keys.
    ''' </summary>
    Private Sub AddPrcNamesAndMessages(ByVal xRobot As XmlElement, ByVal Messages As String)

        Dim Database As Dictionary(Of String, List(Of String)) = SplitSection(Messages, "*P")

        Dim xElement As XmlElement
        Dim xInfo As XmlElement = Nothing
        Dim xMessages As XmlElement = Nothing
        Dim xPrcNames As XmlElement = Nothing


        For Each k As String In Database.Keys
            If k = "*" Then
                xMessages = mDoc.CreateElement("Messages")
                xRobot.AppendChild(xMessages)
            End If
            If k = "P" Then
                xPrcNames = mDoc.CreateElement("PrcNames")
                xRobot.AppendChild(xPrcNames)
            End If
        Next
        For Each k As String In Database.Keys
            If k = "P" Then
                xElement = xPrcNames
            Else
                xElement = xMessages
            End If

            For Each Row As String In Database(k)
                xInfo = mDoc.CreateElement("D")
                xElement.AppendChild(xInfo)
                xInfo.SetAttribute("D", Mid(Row, 4))
                xInfo.SetAttribute("X", Mid(Row, 2, 2))
            Next
        Next

    End Sub

    ''' <summary>
    ''' The version comes from characters 4–5 and 6–7, so "abc0312…" gives "03.12". In the last 32
    ''' characters, from the first "r", the next two characters give Trolley. Any "j", "p" or "s"
    ''' after that gives UsePrg65, Password (five characters) and AccessLevel, with "07" becoming
    ''' "7". A Configuration child must exist, and CInt throws on non-digits.
    ''' </summary>
    Private Sub AddConfigurationItems(ByVal xRobot As XmlElement, ByVal Config As String)
        If Not XProject Is Nothing Then
            XProject.SetAttribute("PUversion", Mid(Config, 4, 2) + "." + Mid(Config, 6, 2))
        End If

        Config = Right(Config, 32)

        Dim p1 As Integer = InStr(1, Config, "r")
        If p1 = 0 Then Exit Sub
        Config = Mid(Config, p1)
        Dim xMachine As XmlElement = CType(xRobot.SelectSingleNode("Configuration"), XmlElement)
        Dim xInfo As XmlElement = mDoc.CreateElement("Trolley")
        xMachine.AppendChild(xInfo)
        xInfo.SetAttribute("V", Mid(Config, 2, 2))

        p1 = InStr(1, Config, "j")
        If p1 > 0 Then
            xInfo = mDoc.CreateElement("UsePrg65")
            xMachine.AppendChild(xInfo)
            xInfo.SetAttribute("V", CInt(Mid(Config, p1 + 1, 2)).ToString)
        End If


        p1 = InStr(1, Config, "p")
        If p1 > 0 Then
            xInfo = mDoc.CreateElement("Password")
            xMachine.AppendChild(xInfo)
            xInfo.SetAttribute("V", Mid(Config, p1 + 1, 5))
        End If

        p1 = InStr(1, Config, "s")
        If p1 > 0 Then
            xInfo = mDoc.CreateElement("AccessLevel")
            xMachine.AppendChild(xInfo)
            xInfo.SetAttribute("V", CInt(Mid(Config, p1 + 1, 2)).ToString)
        End If

    End Sub

    ''' <summary>
    ''' Writes "{", then each instruction prefixed with Chr(2), then "\", then each message ("*")
    ''' and procedure-name ("P") row with its X after a vbCr, then vbCr and "}", as received.
    ''' Comments (C) are not written. GetElementsByTagName returns all descendants in document
    ''' order.
    ''' </summary>
    Public Function ToCme(ByVal xRobot As XmlElement) As String

        Dim sb As New System.Text.StringBuilder
        Dim Bksl As String = Chr(2)


        Dim xie As XmlElement

        sb.Append("{")
        Dim xre As XmlElement
        ' Instructions from all groups are concatenated with no group marker; the seed character
        ' at the start of each header row distinguishes them.
        For Each xre In xRobot.GetElementsByTagName("R")
            For Each xie In xre.GetElementsByTagName("I")
                sb.Append(Bksl + xie.GetAttribute("A"))
            Next
        Next

        sb.Append("\")
        For Each xre In xRobot.GetElementsByTagName("Messages")
            For Each xie In xre.GetElementsByTagName("D")
                sb.Append(vbCr + "*" + xie.GetAttribute("X") + xie.GetAttribute("D"))
            Next
        Next

        For Each xre In xRobot.GetElementsByTagName("PrcNames")
            For Each xie In xre.GetElementsByTagName("D")
                sb.Append(vbCr + "P" + xie.GetAttribute("X") + xie.GetAttribute("D"))
            Next
        Next

        sb.Append(vbCr + "}")

        Return sb.ToString
    End Function

End Module
