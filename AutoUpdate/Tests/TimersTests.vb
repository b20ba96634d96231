Imports AutoUpdate.Timers

Public Class TimersTests

    <Fact>
    Public Sub PauseWaitsAtLeastTheGivenTime()
        Dim lo_Watch As Stopwatch = Stopwatch.StartNew()

        Pause(300)

        ' The upper bound of 3000 leaves room for a slow or busy machine.
        Assert.InRange(lo_Watch.ElapsedMilliseconds, 300L, 3000L)
    End Sub

    <Fact>
    Public Sub IsTimeOutIsStrictlyPastTheLimit()
        Dim lo_Now As Integer = Environment.TickCount
        Assert.False(IsTimeOut(lo_Now, 10000))
        ' A start 20000 ms back is past the 10000 limit, while a start at the current tick is not.
        Assert.True(IsTimeOut(lo_Now - 20000, 10000))
    End Sub

End Class
