''' <summary>
''' One Programming Unit version as XMLPUVersions.ReadPUVersion builds it from PUVersions2008.cmsx:
''' instructions keyed by MakeKey of their mask, arguments and configurations by name and mask.
''' </summary>
Public Class Version
    Public Instructions As New Dictionary(Of String, Instruction)
    Public Arguments As New Dictionary(Of String, Argument)
    Public Configurations As New Dictionary(Of String, Configuration)
    Public Groups As New Dictionary(Of String, String)
    Public QuickHelpParagraphs As New Dictionary(Of String, QuickHelpParagraph)
    Public Ver As String = ""
    Public Year As Integer
    Public Month As Integer
End Class

Public Class Instruction
    Public Arguments As New Dictionary(Of Integer, Argument)
    Public Groups As New Dictionary(Of Integer, String)
    Public Code As String = ""
    Public Description As String = ""
    Public Display As String = ""
    Public Group As String = ""
    Public Help As String = ""
    Public Key As String = ""
    Public Mask As String = ""
    ''' <summary>
    ''' Bit 1: robots may use the instruction; bit 2: lift-outs may.
    ''' </summary>
    Public Use As Integer

    Public Function FirstChar(ByVal Liftout As Boolean) As Boolean
        Return (Use And If(Liftout, 2, 1)) <> 0
    End Function
End Class

''' <summary>
''' An argument stands in a mask as a run of "#", one for each digit of Max.
''' </summary>
Public Class Argument
    Public Name As String = ""
    Public Heading As String = ""
    Public Min As Integer
    Public Max As Integer
    Public OptionalArg As Boolean
    Public TextBox As TextBox

    Public ReadOnly Property Mask() As String
        Get
            Return New String("#"c, Max.ToString.Length)
        End Get
    End Property

    Public ReadOnly Property FormatString() As String
        Get
            Return New String("0"c, Max.ToString.Length)
        End Get
    End Property
End Class

Public Class Configuration
    Public Mask As String = ""
    Public Name As String = ""
    Public Help As String = ""
    Public Min As Integer
    Public Max As Integer
End Class

Public Class QuickHelpParagraph
    Public Name As String = ""
    Public Text As String = ""
End Class
