''' <summary>
''' Measures the milliseconds elapsed since construction. When QueryPerformanceFrequency reports a
''' counter, the start is a counter reading, and the nonzero _chronoFrequency makes GetElapsedTime
''' use the counter too. Otherwise both readings come from GetTime.
''' </summary>
Friend Class Chrono
    Private _startTime As Long = 0
    Private _chronoFrequency As Long = 0

    Public Declare Function QueryPerformanceCounter Lib "kernel32" (ByRef lpPerformanceCount As Long) As Short
    Public Declare Function QueryPerformanceFrequency Lib "kernel32" (ByRef lpFrequency As Long) As Short

    Public Sub New()
        _chronoFrequency = 0
        If QueryPerformanceFrequency(_chronoFrequency) <> 0 Then
            System.Threading.Thread.Sleep(0)
            QueryPerformanceCounter(_startTime)
        Else
            _startTime = GetTime()
        End If
    End Sub

    Public Function GetElapsedTime() As ULong
        Dim currentTime As Long
        If _chronoFrequency <> 0 Then
            QueryPerformanceCounter(currentTime)
            ' Counts divided by frequency give seconds: 25,000,000 counts at 10,000,000 per second
            ' is 2500 ms.
            Return CULng(1000.0 * (currentTime - _startTime) / _chronoFrequency)
        Else
            Return CULng(GetTime() - _startTime)
        End If
    End Function

    Public Function GetTime() As Long
        ' Ticks are 100 ns units, so dividing by 10000 gives milliseconds of the local clock.
        Return CLng(DateTime.Now.Ticks / 10000.0)
    End Function
End Class
