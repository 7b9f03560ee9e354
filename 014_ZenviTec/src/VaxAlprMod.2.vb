Option Strict On
Imports SyriRen
Imports BeldeNix

''' <summary>
''' Module-level state, so one metrics manager and one OCR object serve the whole process.
''' </summary>
Module VaxAlprMod
    ''' <summary>
    ''' Created once and never replaced. Reset clears it instead.
    ''' </summary>
    Private _alprMetrics As AlprMetricsManager = New AlprMetricsManager()
    Private _ocr As VaxOcr1 = Nothing

    Public ReadOnly Property GetMetricsMng As AlprMetricsManager
        Get
            Return _alprMetrics
        End Get
    End Property

    Public Function CloneMetrics() As AlprMetrics
        Return _alprMetrics.GetMetrics()
    End Function

    Public Sub CreateOCRProc()
        _ocr = New VaxOcr1
    End Sub

    ''' <summary>
    ''' Returns False when CreateOCRProc has not been called or the OCR was already shut down.
    ''' </summary>
    Public Function InitializeOCRProc() As Boolean
        If _ocr IsNot Nothing Then
            Return _ocr.InitializeOCR()
        End If
        Return False
    End Function

    ''' <summary>
    ''' Clearing _ocr makes later calls no-ops and makes FindPlateOCR return Nothing.
    ''' </summary>
    Public Sub ShutdownOCRProc()
        If _ocr IsNot Nothing Then
            _ocr.ShutdownOCR()
            _ocr = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when no OCR exists or the image type is not JPEG, RGB or GRAY8. ocr_time is
    ''' set by the OCR call.
    ''' </summary>
    Public Function FindPlateOCR(ByVal vx_image As VxImage, ByRef ocr_time As Double) As List(Of AlprPlate)
        Dim alpr_plate_results As List(Of AlprPlate)

        If _ocr IsNot Nothing Then
            Select Case vx_image.GetImageType
                Case VxImage.ImageType.JPEG

                    alpr_plate_results = _ocr.FindPlateJPEG(vx_image.GetImageBytes,
                                                            vx_image.Width,
                                                            vx_image.Height,
                                                            ocr_time)
                    Return alpr_plate_results

                Case VxImage.ImageType.RGB

                    alpr_plate_results = _ocr.FindPlateRGB(vx_image.GetImageBytes,
                                                           vx_image.Width,
                                                           vx_image.Height,
                                                           ocr_time)
                    Return alpr_plate_results

                Case VxImage.ImageType.GRAY8

                    alpr_plate_results = _ocr.FindPlateGray8(vx_image.GetImageBytes,
                                                             vx_image.Width,
                                                             vx_image.Height,
                                                             ocr_time)
                    Return alpr_plate_results

            End Select
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 0.0 while no OCR exists.
    ''' </summary>
    Public Function GetMotionDetectionPercentage() As Double
        Return If(_ocr IsNot Nothing, _ocr.GetMotionDetectionPercentage(), 0.0)
    End Function

End Module
