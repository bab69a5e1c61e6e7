' Defines a callback taking a PdfWriter and its iTextSharp Document.
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace PDFBuilder
Public Delegate Sub RenderEvent(ByVal writer As PdfWriter, ByVal document As Document)
End Namespace
