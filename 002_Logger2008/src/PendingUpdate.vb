''' <summary>
''' Pairs an update type name with an untyped value for later application.
''' </summary>
Friend Class PendingUpdate
    Friend Type As String = ""
    Friend Value
    Public Sub New(ByVal typ As String, ByVal v As Object)
        Type = typ
        Value = v
    End Sub

End Class
