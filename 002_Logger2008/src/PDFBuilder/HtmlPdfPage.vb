Imports System.Text

Namespace PDFBuilder

    ''' <summary>
    ''' Collects the HTML text of one page.
    ''' </summary>
    Public Class HtmlPdfPage

#Region "Properties"

        Friend _Html As StringBuilder
        Public Sub New()
            _Html = New StringBuilder()
        End Sub
#End Region

#Region "Public Methods"

        Public Overridable Sub AppendHtml(ByVal content As String, _
                                          ByVal ParamArray values() As Object)
            ' content is a composite format string, so literal braces must be written as {{ and }}
            ' or AppendFormat throws FormatException.
            _Html.AppendFormat(content, values)
        End Sub

#End Region

    End Class
End Namespace
