' Stand-in for timeGetTime of winmm.dll, which this host does not have: milliseconds since a fixed
' point (here the first call), for callers that take the difference of two readings.
Module WinMM
    Private ReadOnly Clock As Stopwatch = Stopwatch.StartNew()

    Public Function timeGetTime() As Long
        Return Clock.ElapsedMilliseconds
    End Function
End Module
