''' <summary>
''' Holds one timestamped sample of a move's remaining distance and speed; the Double arguments are
''' rounded into Integer fields.
''' </summary>
Friend Class MoveDebug
    Friend Timestamp As Double
    Friend Remaining As Integer
    Friend Speed As Integer
    Friend Sub New(ByVal ts As Double, ByVal remain As Double, ByVal sp As Double)
        Timestamp = ts
        Remaining = remain
        Speed = sp
    End Sub

End Class
