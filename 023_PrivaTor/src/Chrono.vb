' Measures elapsed milliseconds since construction or since the last CheckTime. It uses the
' Windows performance counter when its frequency is known and falls back to the wall clock
' otherwise.
Imports System.Threading
Class Chrono
    Private _startTime As Long = 0
    Private _chronoFrequency As Long = 0

    Public Declare Function QueryPerformanceCounter Lib "kernel32" (ByRef lpPerformanceCount As Long) As Short

    Public Declare Function QueryPerformanceFrequency Lib "kernel32" (ByRef lpFrequency As Long) As Short

    Public Sub New()

        Me._chronoFrequency = 0

        ' A zero frequency after this call selects the GetTime fallback in both CheckTime and
        ' GetElapsedTime.
        QueryPerformanceFrequency(Me._chronoFrequency)

        Me.CheckTime()

    End Sub

    Public Sub CheckTime()

        Thread.Sleep(0)

        If Me._chronoFrequency = 0 Then
            Me._startTime = GetTime()
        Else
            QueryPerformanceCounter(Me._startTime)
        End If
    End Sub


    Public Function GetElapsedTime() As ULong

        If Me._chronoFrequency = 0 Then

            Return CULng(GetTime() - Me._startTime)

        End If

        Dim endTime As Long

        QueryPerformanceCounter(endTime)

        ' Counts divided by counts per second, scaled to milliseconds: a difference of 25,000,000
        ' counts at 10,000,000 per second gives 2500.
        Dim elapsedTime As Double = 1000.0 * (endTime - Me._startTime) / Me._chronoFrequency 'msecs

        Return CULng(elapsedTime)
    End Function

    Public Function GetTime() As Long

        Return CLng(DateTime.Now.Ticks / 10000.0)

    End Function
End Class
