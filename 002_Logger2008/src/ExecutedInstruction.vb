''' <summary>
''' Holds one executed XML instruction element with its timestamp, plus lists linking it to child
''' and caller instructions.
''' </summary>
Friend Class ExecutedInstruction
    Friend Children As New List(Of ExecutedInstruction)
    Friend element As XElement
    Friend timeStamp As Double
    Friend Callers As New List(Of ExecutedInstruction)
    Sub New(ByVal e As XElement, ByVal t As Double)
        timeStamp = t
        element = e
    End Sub
End Class
