' Rewrites an HTML file so it loads as XML, then writes a processed copy. CreateHTML calls
' PrepareDocument to fix the source file in place. It then loads the file, lets ParseElement
' replace the text of each lang="TR" element with gTR's result, and writes the output with an
' XHTML 1.1 DOCTYPE to the target path. Option Compare Text makes the attribute test and InStr
' searches case-insensitive, so lang="tr" also matches.
Option Compare Text

Imports System.Resources
Imports Logger2008.My.Resources
Imports System.Windows.Forms.HtmlElement
Imports System.Xml

Public Class HTMLtranslator


    ''' <summary>
    ''' Replaced by a fresh document on each CreateHTML call.
    ''' </summary>
    Dim doc As New XmlDocument
    Private Sub ParseElement(ByVal he As HtmlElement)
        Dim he1 As HtmlElement
        Dim str As String

        If he.GetAttribute("lang") = "TR" Then
            str = he.InnerText
            If Not str Is Nothing Then he.InnerText = gTR(str.Trim)
        End If
        For Each he1 In he.Children

            ParseElement(he1)

        Next
    End Sub

    ''' <summary>
    ''' Setting InnerText replaces child markup with a single text node, so elements nested inside a
    ''' matched element are lost and never visited; non-element children are skipped.
    ''' </summary>
    Private Sub ParseElement(ByVal xe As XmlElement)

        Dim n As XmlNode
        Dim str As String

        If xe.GetAttribute("lang") = "TR" Then
            str = xe.InnerText
            If Not str Is Nothing Then xe.InnerText = gTR(str.Trim)
        End If
        For Each n In xe.ChildNodes
            If n.NodeType = XmlNodeType.Element Then ParseElement(CType(n, XmlElement))
        Next
    End Sub

    Private Sub PrepareDocument(ByVal source As String)
        'I do two things
        'remove double blank lines
        'ensure that it starts with <xml tag
        Dim ts As Scripting.TextStream = Nothing
        Dim tw As Scripting.TextStream = Nothing
        Try
            ts = fso.OpenTextFile(source, Scripting.IOMode.ForReading)
        Catch ex As Exception
            ' Errors are swallowed; Stop breaks into the debugger only when gExec is false.
            If Not gExec Then Stop
        End Try
        If Not ts Is Nothing Then
            Try
                Dim bUpdate As Boolean = False
                If Not ts.AtEndOfStream Then
                    Dim str As String = ts.ReadAll
                    ts.Close()
                    ' Replace does not overlap matches, so it loops: three CRLFs become two, then
                    ' one.
                    Do While InStr(str, vbCrLf & vbCrLf, CompareMethod.Text) <> 0
                        str = Replace(str, vbCrLf & vbCrLf, vbCrLf)
                        bUpdate = True
                    Loop
                    Dim BOM As String = "<?xml version='1.0' encoding='windows-1252'?>" & vbCrLf
                    ' If no <html is found, the declaration is not added, but the file is still
                    ' rewritten.
                    If Not str.StartsWith(BOM & "<html") Then
                        bUpdate = True
                        Dim i As Integer = InStr(str, "<html", CompareMethod.Text)
                        If i > 0 Then str = BOM + Mid(str, i)
                    End If
                    If bUpdate Then
                        Try
                            tw = fso.OpenTextFile(source, Scripting.IOMode.ForWriting)
                            tw.Write(str)
                        Catch ex As Exception
                            If Not gExec Then Stop
                        Finally
                            tw.Close()
                        End Try
                    End If
                End If
            Catch ex As Exception
                If Not gExec Then Stop
            Finally
                ts.Close()
            End Try
        End If
    End Sub

    Public Function CreateHTML(ByVal Source As String, ByVal T As String, Optional ByVal L As String = "English") As Boolean
        Cursor.Current = Cursors.WaitCursor

        PrepareDocument(Source)
        doc = New XmlDocument
        doc.PreserveWhitespace = True
        ' With no resolver, external DTDs or entities referenced by the source are not fetched
        ' during Load.
        doc.XmlResolver = Nothing
        Try
            doc.Load(Source)

            ParseElement(doc.DocumentElement)


            Dim str As String
            str = doc.OuterXml
            Dim dt As String = "<!DOCTYPE html PUBLIC '-//W3C//DTD XHTML 1.1//EN' 'http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd'>"
            If str.StartsWith("<?xml") Then
                ' Puts the DOCTYPE on its own line right after the closing ?> of the declaration.
                str = str.Insert(str.IndexOf("?>") + 2, vbCrLf & dt)
            Else
                str = dt + str
            End If
            Dim ts As Scripting.TextStream
            ' The file is created if missing and written as ASCII (TristateFalse).
            ts = fso.OpenTextFile(T, Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateFalse)
            Try
                ts.Write(str)
            Finally
                ts.Close()
            End Try
            ' The result stays False when Load or the write throws; the message is shown only when
            ' gExec is false.
            CreateHTML = True
        Catch ex As Exception
            If Not gExec Then MsgBox(ex.Message)
        End Try
        Cursor.Current = Cursors.Default
    End Function
End Class
