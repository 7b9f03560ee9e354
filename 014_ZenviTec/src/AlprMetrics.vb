''' <summary>
''' A snapshot of the library's counters: frames received and processed, plates returned, the size
''' of the last multi-plate group, the last OCR time in ms and the motion rate in %.
''' </summary>
Public Class AlprMetrics
    Private _numPlatesReturned As Long
    Private _numFramesProcessed As Long
    Private _numFramesReceived As Long
    Private _multiplateRate As Long
    Private _ocrProcessingTime As Long
    Private _motionRate As Double

    Public Function Clone() As AlprMetrics
        Return CType(MemberwiseClone(), AlprMetrics)
    End Function

    Public Sub SetNumPlatesReturned(ByVal value As Long)
        _numPlatesReturned = value
    End Sub

    Public Function GetNumPlatesReturned() As Long
        Return _numPlatesReturned
    End Function

    Public Sub SetNumFramesProcessed(ByVal value As Long)
        _numFramesProcessed = value
    End Sub

    Public Function GetNumFramesProcessed() As Long
        Return _numFramesProcessed
    End Function

    Public Sub SetNumFramesReceived(ByVal value As Long)
        _numFramesReceived = value
    End Sub

    Public Function GetNumFramesReceived() As Long
        Return _numFramesReceived
    End Function

    Public Sub SetMultiplateRate(ByVal value As Long)
        _multiplateRate = value
    End Sub

    Public Function GetMultiplateRate() As Long
        Return _multiplateRate
    End Function

    Public Sub SetOcrProcessingTime(ByVal value As Long)
        _ocrProcessingTime = value
    End Sub

    Public Function GetOcrProcessingTime() As Long
        Return _ocrProcessingTime
    End Function

    Public Sub SetMotionRate(ByVal value As Double)
        _motionRate = value
    End Sub

    Public Function GetMotionRate() As Double
        Return _motionRate
    End Function
End Class
