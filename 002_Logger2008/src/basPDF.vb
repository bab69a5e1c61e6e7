Imports iTextSharp.text
Imports System.IO
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html.simpleparser

Module basPDF

    ''' <summary>
    ''' Ends with a backslash so that file names can be appended directly.
    ''' </summary>
    Dim p As String = gAppPath & "\Reports\"
    Dim doc As iTextSharp.text.Document

    ''' <summary>
    ''' Must run before Beginning, which writes doc.pdf into this folder.
    ''' </summary>
    Public Sub Initialize()
        If Not fso.FolderExists(p) Then
            fso.CreateFolder(p)
        End If
    End Sub

    Public Sub testPdf()
        Dim input As String = gAppPath & "\Help\Español\Logger2008.htm"
        Dim output As String = gAppPath & "\Help\Español\Logger2008.pdf"
        RenderPdf(input, New iTextSharp.text.Rectangle(iTextSharp.text.PageSize.A4), output)
    End Sub

    ''' <summary>
    ''' Converts an HTML file into a PDF with iTextSharp's simple HTMLWorker parser and opens the
    ''' result. The source is read with the PublicDictionariesListsObjects.enc encoding.
    ''' </summary>
    Public Sub RenderPdf(ByVal source As String, ByVal pagesize As iTextSharp.text.Rectangle, ByVal target As String)
        ' FileMode.Create overwrites an existing target file.
        Dim stream As New FileStream(target, FileMode.Create)
        doc = New iTextSharp.text.Document(pagesize)
        Dim writer As PdfWriter = PdfWriter.GetInstance(doc, stream)
        ' The document must be open before any element is added.
        doc.Open()
        Dim htmlReader As TextReader = Nothing
        Try
            htmlReader = New StreamReader(source, PublicDictionariesListsObjects.enc)
            Dim styles As New iTextSharp.text.html.simpleparser.StyleSheet()
            Dim worker As iTextSharp.text.html.simpleparser.HTMLWorker = New iTextSharp.text.html.simpleparser.HTMLWorker(Nothing)
            Dim objects As List(Of IElement) = HTMLWorker.ParseToList(htmlReader, styles)
            For Each element As IElement In objects
                doc.Add(element)
                Debug.Print(element.ToString & " = " & element.Type)
            Next
        Catch
            Try
                doc.Close()
            Catch
            End Try
            doc = Nothing
            stream.Dispose()
            Throw
        Finally
            If htmlReader IsNot Nothing Then htmlReader.Dispose()
        End Try
        Try
            ' Close writes out the PDF, so the viewer starts only after it succeeds. If Close
            ' throws, only a message box shows. In both cases the shared doc is reset.
            doc.Close()
            Process.Start(target, "")
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            doc = Nothing
            stream.Dispose()
        End Try
    End Sub

    Private Function mmToPoints(ByVal mm As Single) As Single
        Dim inches As Single = mmToInches(mm)
        ' 72 points per inch, so 20 mm is 0.787 in, which is about 56.7 points.
        Return inches * 72
    End Function
    Private Function mmToInches(ByVal mm As Single) As Single
        Return mm / 25.4
    End Function

    ''' <summary>
    ''' Builds a sample doc.pdf in the reports folder with paragraphs, a repeated chunk, nested
    ''' bullet and roman lists, an anchor and a three-column table.
    ''' </summary>
    Public Sub Beginning()

        Dim pageSize As New iTextSharp.text.Rectangle(mmToPoints(100), mmToPoints(200))
        pageSize = New iTextSharp.text.Rectangle(iTextSharp.text.PageSize.A4)
        pageSize.BackgroundColor = New BaseColor(255, 240, 240)

        pageSize.BorderColorBottom = New BaseColor(255, 0, 0)

        ' The four margins are 20 mm each, about 56.7 points.
        doc = New iTextSharp.text.Document(pageSize, mmToPoints(20), mmToPoints(20), _
                                           mmToPoints(20), mmToPoints(20))
        ' now, this is wat you'll see on the screen--what you end up with.
        Dim pdf As String = p & "doc.pdf"
        Dim pd As PdfWriter = PdfWriter.GetInstance(doc, New FileStream(pdf, FileMode.Create))
        With doc
            .Open()

            .AddTitle("My PDF document")
            .AddHeader("MyHeader", "Header Contents")
            ' The font is not embedded, so the viewer supplies Times Roman. Cp1252 limits the text
            ' to that code page.
            Dim bf As BaseFont = BaseFont.CreateFont(BaseFont.TIMES_ROMAN, _
                                                     "Cp1252", BaseFont.NOT_EMBEDDED)
            Dim f As New Font(bf, 12, Font.ITALIC, New BaseColor(255, 0, 0))
            ' new paragraph
            .Add(New Paragraph("My first pdf document", f))
            ' chunck: piece of text
            Dim c As New Chunk("This is a piece of text. ")
            ' a new paragraph
            .Add(New Paragraph)
            ' a new phrase, which font inherits from the paragraph
            Dim ph As New Phrase("With same font", f)
            For i As Integer = 1 To 10
                ph.Add(c)
            Next
            .Add(ph)
            ' bullet-point list: 
            Dim bullets As New List(False, 10)
            ' Chr(149) is the bullet character in Windows-1252.
            bullets.SetListSymbol(Chr(149))
            bullets.IndentationLeft = 30.0F
            bullets.Add(New ListItem("One"))
            bullets.Add(New ListItem("Two"))
            bullets.Add("Roman List")
            Dim roman As New RomanList(True, 10)
            roman.Add("First")
            roman.Add("Second")
            roman.Add("Third")
            roman.Add("Fourth")
            roman.Add("Fifth")
            bullets.Add(roman)
            bullets.Add("Five")
            ' add list to document
            .Add(bullets)
            ' hyperlink
            Dim linkFont As Font = FontFactory.GetFont("Arial", 14, Font.UNDERLINE)
            Dim a As New Anchor("http://www.dralalia.com", linkFont)
            a.Reference = "http://www.dralalia.com"

            .Add(a)


            .Add(New Paragraph("Where will this one end?", f))

            .Add(New Paragraph(" "))


            Dim table As New iTextSharp.text.pdf.PdfPTable(3)
            Dim cell As New iTextSharp.text.pdf.PdfPCell(New Phrase("Header spanning three columns"))
            cell.HorizontalAlignment = Element.ALIGN_CENTER
            ' Colspan 3 fills the whole first row, so the cells added in the loop start on the
            ' next row.
            cell.Colspan = 3
            table.AddCell(cell)
            For rows As Integer = 1 To 3
                table.AddCell("Cell 1 in row " & rows)
                table.AddCell("Cell 2 in row " & rows)
                table.AddCell("Cell 3 in row " & rows)
            Next
            .Add(table)
            Try
                .Close()
                Process.Start(pdf, "")
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                doc = Nothing
            End Try
        End With
    End Sub
End Module
