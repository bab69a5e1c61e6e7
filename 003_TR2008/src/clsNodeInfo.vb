Imports System.Xml 'to have xmlinnertext and all
Public Class clsNodeInfo
    Public XMLelement As System.Xml.XmlElement ' all nodes have an XML element attached

    'Status in program for the element
    Public SelectedAsMultiple As Boolean
    Public Cut As Boolean
    Public Commented As Boolean

    'Compare
    Public CompareStatus As String = "Equal"
    Public RoutineChecked As Boolean = False ' Checkmark for the entire routine
    Public XmlCompare As XmlElement = Nothing
    Public NodeCompare As TreeNode
    'Printing
    Public LineNumber As Integer
    Public MovedNode As TreeNode
    Public RemoveAtFirstPaste As Boolean


    Public Sub ClearCompareStatus()
        Me.CompareStatus = "Equal"
        Me.XmlCompare = Nothing
        Me.LineNumber = Nothing
    End Sub
    ''' <summary>
    ''' Coordinate names lose the two characters before the last one, e.g. "Coordinates12" becomes
    ''' "Coordinates2".
    ''' </summary>
    Public Function GetNodeType(Optional ByVal ClearFromUnderscores As Boolean = False) As String
        Dim NodeType = XMLelement.Name
        'commented is when the last position is a "2" or something for indicators
        If Left(NodeType, Len("Coordinates")) = "Coordinates" Then
            NodeType = Left(NodeType, Len(NodeType) - 2) & Right(NodeType, 1)
        End If

        Dim ParentNode As XmlElement = Nothing
        Try
            ' The root element's parent is the XmlDocument, not an XmlElement, so this cast
            ' throws; ParentNode then stays Nothing and the plain name is returned.
            ParentNode = XMLelement.ParentNode
        Catch ex As Exception
            'normally doesnt reach this point but sometimes it does very weird
        End Try
        If ParentNode Is Nothing Then
            Return NodeType
        End If

        ' "R" elements are named after their container, with underscores turned into spaces first.
        If XMLelement.Name = "R" Then
            NodeType = RoutinesContainerToThreeLetterName(Replace(ParentNode.Name, "_", " "))
        End If
        If ClearFromUnderscores Then
            NodeType = Replace(NodeType, "_", " ")
        End If
        Return NodeType 'return the name of the node
    End Function

    Public Function IsDirty() As Boolean
        'An element is dirty if the inner-xml is changed.

        If gDoc_To_mDoc_Map.ContainsKey(XMLelement) Then
            Dim mElement As XmlElement = gDoc_To_mDoc_Map(XMLelement) 'The element in memory (not the treeview).
            ' Compares OuterXml, so attribute changes count as dirty too. Elements not in the map
            ' fall through and return False.
            Return mElement.OuterXml <> XMLelement.OuterXml
        Else
        End If
    End Function
    ''' <summary>
    ''' An element with no entry in gDoc_To_mDoc_Map counts as new.
    ''' </summary>
    Public Function IsNew() As Boolean
        'This function says whether the element is new == whether it can be saved.
        Return Not gDoc_To_mDoc_Map.ContainsKey(XMLelement)
    End Function

End Class
