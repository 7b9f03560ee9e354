' Wraps one VaxAlprApi OCR engine: it configures the engine from an AlprConfigDoc, feeds it frames
' and collects the plates it reports. InitializeOCR calls init_ocr, which turns country and state
' names into engine codes, registers the plate callback, initializes the engine and sets up
' multi-plate reading, the ROI polygon and motion detection. FindPlateOCR clears the result list
' and passes a frame to the engine. OnNewPlateDelegate converts each reported plate into an
' AlprPlate and appends it, and get_plates hands that list out. ShutdownOCR releases the engine id
' once initialization has succeeded.
Option Strict On
Imports vaxocr_api_dotnet
Imports SyriRen
Imports BeldeNix
Class VaxAlprOper
    ''' <summary>
    ''' Kept in a field so the delegate registered in init_ocr stays referenced for as long as this
    ''' object lives.
    ''' </summary>
    Dim _fnt_callback As VaxAlprApi.OnNewPlateDelegate = New VaxAlprApi.OnNewPlateDelegate(AddressOf OnNewPlateDelegate)
    Dim _engine As VaxAlprApi = VaxAlprApi.GetOcrInstance()
    Dim _isRunning As Boolean = False
    Private _plates_result As List(Of AlprPlate) = New List(Of AlprPlate)()
    ''' <summary>
    ''' Id returned by the engine at initialization and passed to every later engine call; -1 means
    ''' no engine id has been obtained.
    ''' </summary>
    Dim _ocrAsyncID As Integer = -1
    Dim _ptrCfg As AlprConfigDoc = Nothing

    Public Sub New()
        Me._isRunning = False
    End Sub

    ''' <summary>
    ''' init_ocr registers _fnt_callback through the same engine method, so a delegate passed here
    ''' before InitializeOCR may be overridden by that registration.
    ''' </summary>
    Public Sub ocr_set_new_plate_results_callback(ByVal function_delegate As VaxAlprApi.OnNewPlateDelegate)
        Me._engine.ocr_set_new_plate_results_callback(function_delegate)
    End Sub

    ''' <summary>
    ''' init_ocr throws VaxAlprException when the engine rejects the configuration. Any id of 0 or
    ''' above counts as running.
    ''' </summary>
    Public Function InitializeOCR(ByVal obj_config As AlprConfigDoc) As Boolean
        ' The config is stored before init_ocr so that plates built by the callback can read
        ' InstanceId and the ROI mapping. _isRunning is cleared first, so if init_ocr throws, the
        ' object stays not running and ShutdownOCR does nothing.
        Me._ptrCfg = obj_config
        Me._isRunning = False

        Me._ocrAsyncID = init_ocr(obj_config)
        Me._isRunning = (Me._ocrAsyncID >= 0)

        Return Me._isRunning
    End Function

    ''' <summary>
    ''' Acts only after a successful InitializeOCR. _isRunning is cleared first, so FindPlateOCR
    ''' stops sending frames and a second call only logs.
    ''' </summary>
    Public Sub ShutdownOCR()
        If (Not Me._isRunning) Then
            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "VaxALPR is not running")
            Return
        End If

        TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Shutting down OCR...")
        Me._isRunning = False

        If (Me._ocrAsyncID > -1) Then
            Me._engine.shutdown(Me._ocrAsyncID)
        End If
    End Sub

    ''' <summary>
    ''' Results of the previous frame are discarded first, so get_plates reflects only plates the
    ''' callback reports after this call starts. In SYNCHRO_SIGNALED mode, or when not running, no
    ''' frame is sent and the list stays empty.
    ''' </summary>
    Public Sub FindPlateOCR(ByVal vx_image As VxImage, ByVal engine_mode As AlprConfigDoc.EnumSynchroMode)
        Me._plates_result.Clear()
        If (Me._isRunning) Then
            If (engine_mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_FREE_FLOW Or engine_mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_BOTH) Then
                find_plate_ocr(Me._ocrAsyncID, vx_image)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses the engine reader by image format: raw gray8 and RGB need the width and height,
    ''' while JPEG is passed as bytes only. Any other image type sends nothing.
    ''' </summary>
    Private Sub find_plate_ocr(ByVal id_ocr As Integer, ByVal vx_image As VxImage)

        Select Case vx_image.GetImageType
            Case VxImage.ImageType.VX_GRAY8
                Me._engine.read_plate_gray8(id_ocr, vx_image.Width, vx_image.Height, vx_image.GetImageBytes, vx_image.GetTimeStamp)
            Case VxImage.ImageType.VX_RGB
                Me._engine.read_plate_rgb(id_ocr, vx_image.Width, vx_image.Height, vx_image.GetImageBytes, vx_image.GetTimeStamp)
            Case VxImage.ImageType.VX_JPEG
                Me._engine.read_plate_jpeg(id_ocr, vx_image.GetImageBytes, vx_image.GetTimeStamp)
        End Select

    End Sub

    ''' <summary>
    ''' Returns the live result list, not a copy, so its contents change when the next FindPlateOCR
    ''' clears it or the callback adds to it. Nothing means no plates.
    ''' </summary>
    Public Function get_plates() As List(Of AlprPlate)
        If Me._plates_result.Count > 0 Then
            Return Me._plates_result
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the engine id, which is 0 or above. Every failure, including a negative result from
    ''' initialize, is rethrown as VaxAlprException with ERROR_CANNOT_INIT_OCR and the original
    ''' message, so the start value of -1 is never returned.
    ''' </summary>
    Private Function init_ocr(obj_config As AlprConfigDoc) As Integer
        Dim errorcode As Integer = -1

        Try
            Dim id_country() As Integer = Nothing
            Dim num_countries As Integer = obj_config.GetNumAlprCountries
            Dim myCountries As List(Of Country) = obj_config.GetAlprCountries
            Dim myStatesUSA As List(Of String) = obj_config.GetAlprStatesUSA
            Dim num_states As Integer = obj_config.GetNumAlprStatesUSA
            Dim max_num_chars As Integer = obj_config.MaxNumberCharacters
            Dim id_state() As Integer = Nothing

            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Initializing OCR engine...")

            ' Country names map one-to-one to engine codes; if any selected country is China, the
            ' character limit passed to the engine becomes 13 regardless of MaxNumberCharacters.
            If num_countries > 0 Then
                ReDim id_country(num_countries - 1)
                For idx As Integer = 0 To num_countries - 1
                    id_country(idx) = Me._engine.get_world_country_state_code(New String(myCountries(idx).Name.ToCharArray))
                    If (id_country(idx) = VaxAlprApi.CHINA) Then
                        max_num_chars = 13
                    End If
                Next
            End If
            ' With no states, or no countries, the array stays Nothing and a count of 0 is passed
            ' with it.
            If (num_states > 0) Then
                ReDim id_state(num_states - 1)
                For idx As Integer = 0 To num_states - 1
                    id_state(idx) = Me._engine.get_world_country_state_code(myStatesUSA(idx))
                Next
            End If

            ' Registered before initialize, so the callback is in place before the engine starts.
            Me._engine.ocr_set_new_plate_results_callback(Me._fnt_callback)

            errorcode = CInt(Me._engine.initialize(id_country, num_countries,
                                       id_state, num_states,
                                       obj_config.RemoveFromDuplicateListTimeOut,
                                       2,
                                       obj_config.MinimumHeight,
                                       obj_config.MaximumHeight,
                                       obj_config.NumericUpDownMinConf,
                                       obj_config.AlprMinCharConfidence,
                                       obj_config.CountryGrammarStrict,
                                       obj_config.MinNumberCharacters,
                                       max_num_chars,
                                       obj_config.MaxSlopAngle,
                                       obj_config.BackgroundMode,
                                       obj_config.EnableReadDoubleLinePlate,
                                       obj_config.OcrComplexity,
                                       obj_config.FindPlateDepth,
                                       0))

            If (errorcode >= 0) Then
                ' Configure multi-plate
                Me._engine.configure_multiplate_reader(errorcode,
                                                       obj_config.MinNumOccurrences,
                                                       obj_config.MaxNumOccurrences,
                                                       obj_config.MPRecognitionPeriod,
                                                       obj_config.MultiPlateImageReport)

                ' Only the first ROI in the collection is applied, and only for ROI_ALPR or
                ' ROI_ALL; any other ROI type removes the polygon instead.
                If (obj_config.TypeROI = AlprConfigDoc.EnumTypeROI.ROI_ALPR Or obj_config.TypeROI = AlprConfigDoc.EnumTypeROI.ROI_ALL) Then
                    If (obj_config.GetROICollection.Count > 0) Then
                        Dim myPoint As PointsList = obj_config.GetROICollection(0)
                        ' Points are flattened into an interleaved X,Y array. For example, the
                        ' points (10,20), (30,20), (30,40) and (10,40) fill indices 0 to 7 with
                        ' 10,20,30,20,30,40,10,40, and the count passed is the point count 4, not
                        ' the array length.
                        If myPoint.Count > 2 Then
                            ' No degenerated paths
                            Dim num_coordinates As Integer = myPoint.Count
                            Dim coordinates As Integer() = New Integer((2 * num_coordinates) + 1 - 1) {}
                            For j As Integer = 0 To num_coordinates - 1
                                coordinates((2 * j)) = myPoint.Item(j).X
                                coordinates((2 * j) + 1) = myPoint.Item(j).Y
                            Next
                            Me._engine.add_polygon_roi(errorcode, coordinates, num_coordinates, 1)
                        End If
                    End If
                Else
                    ' No ROIs or ROI by Lanes detection
                    Me._engine.remove_polygon_roi(errorcode, 1)
                End If

                ' Set global motion detection threshold
                If (obj_config.ThresholdMotionDetection > 0) Then
                    ' Motion detection is configured only for a positive threshold, which is
                    ' converted with CInt, so it is rounded to the nearest integer.
                    Me._engine.set_motion_detection(errorcode, 32, CInt(obj_config.ThresholdMotionDetection))
                End If

                TraceLog.AddLog(VaxLogLevel.LOG_INFO, "OCR engine initialization... OK")
            Else
                TraceLog.AddLog(VaxLogLevel.LOG_INFO, "OCR engine initialization... FAILED")
                Throw New Exception("Error code: " & errorcode.ToString)
            End If
        Catch ex As Exception
            Throw New VaxAlprException(EnumVaxAlprException.ERROR_CANNOT_INIT_OCR, ex.Message)
        End Try

        Return errorcode
    End Function

    ''' <summary>
    ''' Each engine report becomes one AlprPlate appended to _plates_result, with no source image
    ''' attached.
    ''' </summary>
    Private Sub OnNewPlateDelegate(ByVal alpr_plate As VaxEventPlateInfo)
        Me._plates_result.Add(create_alpr_plate(alpr_plate.TimeStamp, Nothing, alpr_plate.PlateInfo, alpr_plate.ImageInfo, alpr_plate.AnalyticsInfo))
    End Sub

    ''' <summary>
    ''' Copies the engine's plate and analytics data into an AlprPlate tagged with this instance's
    ''' AlprId and with the ROI that matches the plate's bounding box. Fields this engine does not
    ''' supply (images, speed, make, model, colour) are set to empty defaults, and Signaled is set
    ''' to False.
    ''' </summary>
    Private Function create_alpr_plate(ByVal time_stamp As Int64, ByVal src_image As VxImage, ByVal res_plate As VaxPlateInfo, ByVal res_image As VaxImageInfo, ByVal res_analytics As VaxAnalytics) As AlprPlate
        Dim new_plate As New AlprPlate(time_stamp)
        Dim vehicle_country As Country = Nothing
        Dim confidences() As Double

        new_plate.AlprId = Me._ptrCfg.InstanceId

        ' Set LPR results
        new_plate.PlateNumber = res_plate.PlateNumber
        new_plate.ProcessingTimeOCR = res_plate.OcrProcessingTime
        new_plate.AvgDigitsHeight = res_plate.AverageCharsHeight
        new_plate.PlatePosition = res_plate.PlateBoundingBox
        new_plate.NumCharacters = res_plate.PlateNumChars
        new_plate.MultiplateRate = res_plate.MultiplateRate
        new_plate.Signaled = False
        new_plate.RoiId = Me._ptrCfg.GetRoiID(res_plate.PlateBoundingBox)

        ' Set LPR confidence
        new_plate.GlobalConfidence = res_plate.PlateConfidence
        confidences = res_plate.PlateCharsConfidence
        ' One confidence is copied per reported character, so PlateCharsConfidence must hold at
        ' least PlateNumChars entries.
        For idx As Integer = 0 To new_plate.NumCharacters - 1
            new_plate.SetCharacterConfidence(idx, CSng(confidences(idx)))
        Next

        ' Set Country Code LPR detection
        vehicle_country = AlprConfigDoc.GetSupportedCountries.GetCountry(res_plate.PlateCountry)
        ' An unrecognised country code leaves PlateCountry at its default.
        If vehicle_country IsNot Nothing Then
            new_plate.PlateCountry = vehicle_country.CodeDigits3
        End If

        ' Report processing images
        new_plate.ImageOcr = Nothing
        new_plate.ImageEnvironment = Nothing

        ' Set analytic results
        new_plate.VehicleDirection = CType(res_analytics.VehicleDirection, TypeVehicleDirection)
        new_plate.PlateCharactersColor = res_analytics.PlateCharactersColor
        new_plate.PlateBackgroundColor = res_analytics.PlateBackgroundColor

        new_plate.VehicleSpeed = 0.0
        new_plate.VehicleMake = ""
        new_plate.VehicleModel = ""
        new_plate.VehicleColor = ""

        Return new_plate

    End Function

End Class
