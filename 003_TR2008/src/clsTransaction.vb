' Records one edit of the XML tree: its kind, the element and tree node touched, old and new
' values, the neighbouring and parent elements, a timestamp set at creation, and a list of nested
' transactions. GetTime formats that timestamp, and Remove drops the references.
Imports System.Xml
Public Class clsTransaction
    Public Type As String ' The type, like "Add", "Edit"
    Public Element As XmlElement = Nothing
    Public Node As TreeNode = Nothing
    'Used for "EditAttribute"
    Public Attribute As XmlAttribute = Nothing
    Public OldValue As String = ""
    Public NewValue As String = ""
    Public xmlNext As XmlElement = Nothing
    Public xmlParent As XmlElement = Nothing
    Public Time As Date = Now
    'used for "MultiLine"
    Public Caption As String = ""
    Public Note As String = ""
    Public Complex As New List(Of clsTransaction)

    Public Function GetTime() As String
        ' Builds a 24-hour, zero-padded time, so 9:05:03 gives "09:05:03".
        Return Time.Hour.ToString("00") & ":" & Time.Minute.ToString("00") & ":" & Time.Second.ToString("00")
    End Function
    Public Sub Remove()
        'Release Object
        Me.Time = Nothing
        Me.Element = Nothing
        Me.Attribute = Nothing
        Me.xmlNext = Nothing
        Me.xmlParent = Nothing
        Me.Element = Nothing
        Me.Node = Nothing
    End Sub


End Class
