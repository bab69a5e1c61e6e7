' Measures simulated time. Elapsed real seconds are scaled by AccFactor, and Reinitialize folds
' the time so far into a running total, so a new factor applies only from that point on. Ends
' separately marks a real-time deadline against gNow.
Imports System.Math
Imports System.Timers
Imports System.Threading.Thread

Imports System.Diagnostics
Class SimTimer
    Friend Ends As Date
    Friend Output As Integer = 0
    Friend Flag As Integer
    Friend Interval As Double
    Friend sw As Stopwatch

    Private mElapsed As Double = 0.0#
    Sub New(ByVal RealTimeSeconds As Double)
        Interval = RealTimeSeconds
        ' A TimeSpan tick is 100 ns, so 10,000,000 ticks make one second; for example, 2.5 s
        ' becomes 25,000,000 ticks.
        Ends = gNow.Add(New TimeSpan(RealTimeSeconds * 10000000))
        sw = Stopwatch.StartNew()
    End Sub

    Friend Function Remains() As Double
        ' CLng rounds to whole seconds, so the value is negative once Ends has passed.
        Remains = CLng(Ends.Subtract(gNow).TotalSeconds)
    End Function

    Friend Function ElapsedSeconds() As Double
        ElapsedSeconds = mElapsed + (sw.Elapsed.TotalSeconds * AccFactor)
    End Function

    Friend Sub Reinitialize()
        ' Call this before AccFactor changes. For example, 10 s at factor 1 and then 5 s at factor
        ' 2 gives 20 simulated seconds.
        mElapsed += (sw.Elapsed.TotalSeconds * AccFactor)
        sw = Stopwatch.StartNew()
    End Sub
End Class
