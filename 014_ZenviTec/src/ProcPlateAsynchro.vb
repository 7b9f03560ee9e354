Imports SyriRen
Imports BeldeNix

''' <summary>
''' The asynchronous thread's frame processing: takes the latest frame, reads its plates with the
''' OCR, groups the readings of each mode into its multi-plate manager and extracts the best plate
''' of each finished group, counting all of it in the metrics.
''' </summary>
Friend Class ProcPlateAsynchro
    Private _newFrame As New ProcNewFrame
    Private _multiPlateFreeFlow As New MultiplePlateManager(GetCfg.DifferentPlatesDistance, AlprConfigDoc.EnumSynchroMode.SYNCHRO_FREE_FLOW)
    Private _multiPlateSignaled As New MultiplePlateManager(GetCfg.DifferentPlatesDistance, AlprConfigDoc.EnumSynchroMode.SYNCHRO_SIGNALED)

    ''' <summary>
    ''' Set by a signal; the thread clears it once it has opened the signaled window.
    ''' </summary>
    Public Property Signaled As Boolean
    Public Property ForceMotionDetectionOff As Boolean

    Public Sub SetVideoFrameSource(ByVal vx_image As VxImage)
        GetMetricsMng.AddFrameReceived()
        _newFrame.AddFrame(vx_image, Not ForceMotionDetectionOff)
    End Sub

    Public Function GetVideoFrame() As VxImage
        Return _newFrame.GetFrame()
    End Function

    ''' <summary>
    ''' The plates read in the frame, or Nothing when there are none.
    ''' </summary>
    Public Function ProcessOcr(ByVal vx_image As VxImage) As List(Of AlprPlate)
        Dim ocr_time As Double = 0
        Dim plates As List(Of AlprPlate) = FindPlateOCR(vx_image, ocr_time)
        GetMetricsMng.AddNumProcessedFrames()
        GetMetricsMng.SetOcrProcessingTime(CLng(ocr_time))
        Return plates
    End Function

    ''' <summary>
    ''' Gives each reading its frame's time stamp and image, then adds it to the mode's groups.
    ''' </summary>
    Public Sub AddToMultiPlate(ByVal vx_image As VxImage, ByVal plates As List(Of AlprPlate), ByVal mode As AlprConfigDoc.EnumSynchroMode)
        For Each plate As AlprPlate In plates
            plate.TimeStamp = vx_image.GetTimeStamp
            plate.ImageOcr = vx_image
            If mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_SIGNALED Then
                _multiPlateSignaled.AddPlateSynchro(plate)
            Else
                _multiPlateFreeFlow.AddPlateAsynchro(plate)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The best plates of the groups that are finished: in signaled mode the window's one group,
    ''' its plate marked Signaled.
    ''' </summary>
    Public Function ExtractMultiplePlates(ByVal mode As AlprConfigDoc.EnumSynchroMode, ByVal t_begin_signaled As Long) As AlprFrame
        Dim multiplate_rate As Integer = 0
        Dim plates As List(Of AlprPlate)

        If mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_SIGNALED Then
            plates = _multiPlateSignaled.ExtractMultiplatesSynchro(multiplate_rate)
            plates.ForEach(Sub(p) p.Signaled = True)
        Else
            plates = _multiPlateFreeFlow.ExtractMultiplatesAsynchro(multiplate_rate)
        End If

        If plates.Count > 0 Then
            GetMetricsMng.AddNumPlatesReturned(plates.Count)
            GetMetricsMng.SetMultiplateRate(multiplate_rate)
        End If
        Return New AlprFrame(plates)
    End Function
End Class
