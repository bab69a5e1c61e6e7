' Builds an HTML program listing from the global XML document gDoc, writes it to disk, opens it
' and returns the HTML. SaveProgramListing puts a heading for each Robot and Liftout element and
' hands that element to ListRobot. ListRobot adds one table per command group and then a
' Descriptions section. All three routines share the module-level StringBuilder sb, so the listing
' is built by appending to that one builder in call order.
Imports System.Text

Module basListing

    ''' <summary>
    ''' Shared output buffer that Starter, SaveProgramListing and ListRobot all append to or
    ''' replace.
    ''' </summary>
    Dim sb As StringBuilder

    ReadOnly Property Starter(ByVal PageTitle As String) As String

        Get
            ' Starter replaces the shared builder, so text appended to sb before a call is no
            ' longer in the field afterwards.
            sb = New StringBuilder
            sb.AppendLine("<!DOCTYPE html PUBLIC '-//W3C//DTD XHTML 1.1//EN' 'http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd'>")
            sb.AppendLine("<html xmlns='http://www.w3.org/1999/xhtml' >")
            sb.AppendLine("<head>")
            sb.AppendLine("<title>" & PageTitle & "</title>")
            sb.AppendLine("</head>")
            sb.AppendLine("<body style ='font-family:Courier New'>")
            Return sb.ToString
        End Get

    End Property

    Function SaveProgramListing() As String

        ' With no loaded document, nothing is written and no file is created.
        If gDoc Is Nothing Then Return ""

        Dim fPath As String
        Dim dtt As Date = Now
        sb = New StringBuilder
        sb.AppendLine(Starter(gTR("Program Listing")))
        ' Split yields the tag names "Robot" and "Liftout", so all Robot elements are listed
        ' before any Liftout element.
        For Each s As String In Split("Robot Liftout", " ")
            For Each xRobot As Xml.XmlElement In gDoc.GetElementsByTagName(s)
                Dim nd As TreeNode = NodePerXML(xRobot)
                sb.AppendLine("<h1>" & nd.Text & "</h1>")
                ListRobot(xRobot)
            Next
        Next
        sb.AppendLine("</body></html>")

        fPath = CurrentPath() & ".html"
        ' In Meridian mode, only the file name part of the current path is kept and the file goes
        ' under the Temp Meridian folder of the application path.
        If Meridian Then fPath = gAppPath & "\Temp Meridian\" & fso.GetFileName(CurrentPath) & ".html"
        Try
            Dim fhtm As Scripting.TextStream = fso.OpenTextFile(fPath, Scripting.IOMode.ForWriting, True)
            fhtm.Write(sb.ToString)
            fhtm.Close()
            ' A failure to open the file in its default viewer is ignored. Write failures are
            ' shown in a message box instead.
            Try
                Process.Start(fPath)
            Catch ex As Exception

            End Try
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' The HTML is returned even when writing the file failed.
        Return sb.ToString

    End Function

    Private Sub ListRobot(ByVal xRobot As Xml.XmlElement)

        Dim Nd As TreeNode
        Dim s As String = ""
        Dim prg As New List(Of Xml.XmlElement)
        For Each child As Xml.XmlNode In xRobot
            If TypeOf child Is Xml.XmlElement Then
                If child.SelectNodes("descendant::I").Count > 0 Then
                    Dim e As Xml.XmlElement = child
                    sb.AppendLine("<h2>" & gTR(e.Name) & "</h2>")
                    For Each ch As Xml.XmlNode In e
                        If TypeOf ch Is Xml.XmlElement Then
                            Dim sx As Xml.XmlElement = ch
                            ' Each element inside a section gets its own table, and each element
                            ' child of it becomes one row.
                            sb.AppendLine("<p /><table cellpadding='1' cellspacing='0'>")
                            For Each scmd As Xml.XmlNode In sx
                                If TypeOf scmd Is Xml.XmlElement Then
                                    Dim xi As Xml.XmlElement = scmd
                                    Nd = NodePerXML(xi)
                                    ' The comment that ends the node text is cut off, then the rest is trimmed.
                                    s = Left(Nd.Text, Len(Nd.Text) - Len(xi.GetAttribute("C"))).Trim
                                    ' The first command under its tree parent is shown in bold,
                                    ' which marks the start of each group.
                                    If Nd Is Nd.Parent.FirstNode Then
                                        s = "<strong>" & s & "</strong>"
                                    End If
                                    ' For node text "MOVE P1 go" with C = "go", the first cell
                                    ' holds "MOVE P1" and the second holds "go".
                                    sb.AppendLine("<tr><td style='padding-right :2em'>" & s & "</td><td>" & xi.GetAttribute("C") & "</td></tr>")

                                End If
                            Next
                            sb.AppendLine("</table>")
                        End If
                    Next
                End If
            End If
        Next

        Dim SubLists As List(Of Xml.XmlElement) = GetAllParentXmlElementsWithDescriptionChildren(xRobot)
        ' The Descriptions heading appears only when the helper finds elements. Each element child
        ' then prints as one line of its tree node text.
        If SubLists.Count > 0 Then
            sb.AppendLine("<h1>" & gTR("Descriptions") & "</h1>")
            For Each prgx As Xml.XmlElement In SubLists
                sb.AppendLine("<h2>" & gTR(prgx.Name) & "</h2>")
                For Each ch As Xml.XmlNode In prgx.ChildNodes
                    If TypeOf ch Is Xml.XmlElement Then sb.AppendLine(NodePerXML(ch).Text & "<br />")
                Next
            Next
        End If

    End Sub

End Module
