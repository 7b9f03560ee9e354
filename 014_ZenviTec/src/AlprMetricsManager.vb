' Accumulates ALPR counters and timings in one AlprMetrics object for readers on other threads.
' Every setter and GetMetrics runs under _locker, and GetMetrics hands out a Clone taken under
' that lock, so a reader sees the fields as they stood together. Motion rate is the exception: it
' is averaged over windows of about one second before it is stored.
Imports SyriRen

Friend Class AlprMetricsManager
	Private Const PERIOD_UPDATE_MOTION_RATE As Integer = 1000
	Private _avgMotionRate As Double = 0
	Private _numMotionFrames As Integer = 0
	Private _tMotion0 As Long = 0

    ''' <summary>
    ''' Shared, so every instance of this class locks on the same object even though each has its
    ''' own _metrics.
    ''' </summary>
    Private Shared _locker As New Object
    Private _metrics As New AlprMetrics()

    Private _tPerf0 As Long = 0
	Private _numCores As Integer = 8

	Public Sub New()
		Reset()
	End Sub

	Public Sub Reset()
		SyncLock (_locker)
            _metrics.SetNumPlatesReturned(0)
            _metrics.SetNumFramesProcessed(0)
            _metrics.SetNumFramesReceived(0)
            _metrics.SetMultiplateRate(0)
            _metrics.SetOcrProcessingTime(0)
            _metrics.SetMotionRate(0)
            _avgMotionRate = 0
            _numMotionFrames = 0
            _tMotion0 = 0
        End SyncLock
    End Sub

    Public Function GetMetrics() As AlprMetrics
        SyncLock (_locker)
            Return _metrics.Clone()
        End SyncLock
    End Function

    Public Sub AddNumPlatesReturned(num_plates As Integer)
        SyncLock (_locker)
            _metrics.SetNumPlatesReturned(_metrics.GetNumPlatesReturned() + num_plates)
        End SyncLock
    End Sub

    Public Sub AddNumProcessedFrames()
        SyncLock (_locker)
            _metrics.SetNumFramesProcessed(_metrics.GetNumFramesProcessed() + 1)
        End SyncLock
    End Sub

    Public Sub AddFrameReceived()
        SyncLock (_locker)
            _metrics.SetNumFramesReceived(_metrics.GetNumFramesReceived() + 1)
        End SyncLock
    End Sub

    Public Sub SetMultiplateRate(t As Long)
        SyncLock (_locker)
            _metrics.SetMultiplateRate(t)
        End SyncLock
    End Sub

    Public Sub SetOcrProcessingTime(t As Long)
        SyncLock (_locker)
            _metrics.SetOcrProcessingTime(t)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Sums samples until more than 1000 ms have passed since the last publish, then stores their
    ''' mean times 100 and starts a new window. For example, samples 0.2, 0.4 and 0.6 give 40.
    ''' Because _tMotion0 starts at 0, the very first call publishes at once from a single sample.
    ''' </summary>
    Public Sub UpdateMotionRate(value As Double)
		Dim now = AlprGlobal.GetTime()
        _numMotionFrames += 1
        _avgMotionRate += value
        If (now - _tMotion0 > PERIOD_UPDATE_MOTION_RATE) Then
            _metrics.SetMotionRate(100 * _avgMotionRate / _numMotionFrames)
            _avgMotionRate = 0
            _numMotionFrames = 0
            _tMotion0 = now
        End If
    End Sub
End Class
