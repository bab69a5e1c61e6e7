' Coordinate holds one named coordinate parsed from text fields. The constructor converts each
' non-empty string with Val and keeps the defaults for empty ones. It links a PositionIndex above
' zero to its position info from the shared lookup.
Imports zvb
Friend Class Coordinate
    Friend Name As String = ""
    Friend Type As dralaliaCoordinates
    Friend Location As Integer
    Friend PositionIndex As Integer
    Friend Position As clsNodeInfo = Nothing
    Friend UserModified As Boolean
    Friend Description As String = ""
    Friend Sub New(ByVal named As String, ByVal typed As String, ByVal posIndex As String, ByVal desc As String, Optional ByVal loc As String = "")
        If named.Length > 0 Then Name = named
        ' Val reads only a leading number, so "3x" gives 3 and non-numeric text gives 0.
        If typed.Length > 0 Then Type = CType(CInt(Val(typed)), dralaliaCoordinates)
        If posIndex.Length > 0 Then
            PositionIndex = CInt(Val(posIndex))
            ' An index of zero or less leaves Position as Nothing.
            If PositionIndex > 0 Then Position = PublicDictionariesListsObjects.PositionInfosByPosIndex(PositionIndex)
        End If
        If loc.Length > 0 Then Location = CInt(Val(loc))
        If desc.Length > 0 Then Description = desc
    End Sub
End Class
