''' <summary>
''' Describes one arm move: its instruction text, axis, start and destination positions, speed
''' factor, finish time and timestamped samples.
''' </summary>
Friend Class Moves
    Friend Instruction As String
    Friend Iterations As New List(Of MoveDebug)
    Friend ArmStartLocation As Integer
    Friend Ax As Integer
    Friend Destination As Integer
    Friend SpeedFactor As Integer
    Friend Finished As Double
    Friend Extreme As Boolean
End Class
