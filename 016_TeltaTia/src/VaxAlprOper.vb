' Wraps one ALPR engine set for plate reading in one or both of two modes from the configuration.
' In signaled mode a frame is read synchronously, and only after SignalAlpr has been called. In
' free-flow mode frames are fed to the engine and plates arrive later through a callback.
' InitializeOCR must run first; it creates one engine instance per active mode through init_ocr
' and keeps their ids. FindPlateOCR feeds each frame to the active instances, and both signaled
' and callback results land in one shared list that get_plates hands out, the next FindPlateOCR
' clears, and ShutdownOCR follows by releasing whichever instances were created.
Imports SyriRen
Imports BeldeNix
Imports vaxocr_api_dotnet
Imports vaxocr_api_dotnet.VaxAlprApi

Friend Class VaxAlprOper

    ''' <summary>
    ''' Delegate handed to the engine for free-flow results; set only in free-flow or both modes,
    ''' and cleared on shutdown.
    ''' </summary>
    Private _fnt_callback As vaxocr_api_dotnet.VaxAlprApi.OnNewPlateDelegate = Nothing
    Private _engine As vaxocr_api_dotnet.VaxAlprApi = vaxocr_api_dotnet.VaxAlprApi.GetOcrInstance()
    ''' <summary>
    ''' Shared result list: filled by signaled reads in FindPlateOCR and by OnNewPlateDelegate,
    ''' cleared at the start of each FindPlateOCR, and returned by reference from get_plates.
    ''' </summary>
    Private _plates_result As New List(Of AlprPlate)

    ''' <summary>
    ''' Engine instance ids; -1 means the instance was never created, which ShutdownOCR relies on to
    ''' skip it.
    ''' </summary>
    Private _ocrAsyncID As Integer = -1
    Private _ocrSyncID As Integer = -1
    Private _ptrCfg As AlprConfigDoc = Nothing
    Private _engine_mode As AlprConfigDoc.EnumSynchroMode
    ''' <summary>
    ''' One-shot request flag: SignalAlpr sets it, and the next FindPlateOCR in signaled or both
    ''' mode runs a synchronous read and clears it.
    ''' </summary>
    Private _signaled As Boolean = False

    Public Sub SignalAlpr()
        Me._signaled = True
    End Sub

    Private Sub ocr_set_new_plate_results_callback(ByVal function_delegate As vaxocr_api_dotnet.VaxAlprApi.OnNewPlateDelegate)
        Me._engine.ocr_set_new_plate_results_callback(function_delegate)
    End Sub

    ''' <summary>
    ''' Creates the free-flow instance first and then the signaled instance, as the mode requires.
    ''' init_ocr throws rather than returning a negative id, so a failure surfaces as a
    ''' VaxAlprException and False is returned only when the mode matches none of the three cases.
    ''' </summary>
    Public Function InitializeOCR(ByVal obj_config As AlprConfigDoc) As Boolean
        Dim res As Boolean = False
        Me._fnt_callback = Nothing
        Me._ptrCfg = obj_config
        Me._engine_mode = Me._ptrCfg.AlprSynchroMode

        If (Me._engine_mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_FREE_FLOW) Or (Me._engine_mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_BOTH) Then
            ' Must be set before init_ocr, which registers _fnt_callback with the engine for the
            ' asynchronous instance.
            Me._fnt_callback = AddressOf OnNewPlateDelegate
            Me._ocrAsyncID = init_ocr(obj_config, False)
            res = (Me._ocrAsyncID >= 0)
        End If

        If (Me._engine_mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_SIGNALED) Or (Me._engine_mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_BOTH) Then
            Me._ocrSyncID = init_ocr(obj_config, True)
            res = (Me._ocrSyncID >= 0)
        End If

        Return res
    End Function

    Public Sub ShutdownOCR()
        If Me._ocrAsyncID > -1 Then
            Me._engine.shutdown(Me._ocrAsyncID)
        End If

        If Me._ocrSyncID > -1 Then
            Me._engine.shutdown(Me._ocrSyncID)
        End If

        Me._fnt_callback = Nothing
    End Sub

    ''' <summary>
    ''' Runs a synchronous read only when a signal is pending, and feeds every frame to the
    ''' free-flow instance when that mode is active.
    ''' </summary>
    Public Sub FindPlateOCR(ByVal vx_image As VxImage)
        Dim plate_info As New VaxPlateInfo
        Dim video_obj_info As New VaxAnalytics
        Dim num_plates_found As Integer

        ' Clearing here drops any callback plates not yet collected through get_plates since the
        ' previous frame.
        Me._plates_result.Clear()

        If Me._signaled And (Me._engine_mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_SIGNALED Or Me._engine_mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_BOTH) Then
            num_plates_found = find_plate_ocr(Me._ocrSyncID, vx_image)

            ' With no plate found, a placeholder plate "NONE" is still reported, so a signaled
            ' request always yields a result; its four character confidences match PlateNumChars =
            ' 4, keeping create_alpr_plate's per-character loop in range.
            If (num_plates_found = 0) Then
                plate_info.PlateNumber = "NONE"
                plate_info.PlateCountry = "UNK"
                plate_info.AverageCharsHeight = 20.0
                plate_info.MultiplateRate = 1
                plate_info.OcrProcessingTime = 20.0
                plate_info.PlateBoundingBox = New Integer(0) {}
                plate_info.PlateCharsConfidence = New Double(3) {100.0, 100.0, 100.0, 100.0}
                plate_info.PlateConfidence = 100.0
                plate_info.PlateNumChars = 4
                plate_info.PlateNumRows = 1
                plate_info.PlateState = ""
                plate_info.RoiID = -1
                video_obj_info.VehicleDirection = 0
                video_obj_info.VehicleSpeed = -1.0
                Me._plates_result.Add(create_alpr_plate(vx_image.GetTimeStamp, True, vx_image, plate_info, video_obj_info))
            End If

            ' Indices run from 0 to count-1; a plate whose info cannot be fetched is skipped
            ' rather than ending the loop.
            For index As Integer = 0 To num_plates_found - 1
                If Me._engine.get_plate_info(Me._ocrSyncID, index, plate_info, video_obj_info) Then Me._plates_result.Add(create_alpr_plate(vx_image.GetTimeStamp, True, vx_image, plate_info, video_obj_info))
            Next

            Me._signaled = False
        End If

        ' The returned count is not used here; plates from this instance arrive through
        ' OnNewPlateDelegate.
        If (Me._engine_mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_FREE_FLOW) Or (Me._engine_mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_BOTH) Then
            num_plates_found = find_plate_ocr(Me._ocrAsyncID, vx_image)
        End If
    End Sub

    ''' <summary>
    ''' Returns the internal list itself rather than a copy, or Nothing when it is empty, so the
    ''' caller's reference is emptied by the next FindPlateOCR.
    ''' </summary>
    Public Function get_plates() As List(Of AlprPlate)
        Dim result As List(Of AlprPlate)

        If Me._plates_result.Count > 0 Then
            result = Me._plates_result
        Else
            result = Nothing
        End If

        Return result
    End Function

    ''' <summary>
    ''' Dispatches on pixel format and passes the frame's time stamp for both time-stamp arguments.
    ''' Unsupported formats give 0, which in signaled mode leads to the NONE placeholder.
    ''' </summary>
    Private Function find_plate_ocr(ByVal id_ocr As Integer, ByVal vx_image As VxImage) As Integer
        Dim num_plates_found As Integer

        Select Case vx_image.GetImageType
            Case VxImage.ImageType.VX_GRAY8
                num_plates_found = Me._engine.read_plate_gray8(id_ocr, vx_image.Width, vx_image.Height, vx_image.GetImageBytes(), vx_image.GetTimeStamp(), vx_image.GetTimeStamp())

            Case VxImage.ImageType.VX_RGB
                num_plates_found = Me._engine.read_plate_rgb(id_ocr, vx_image.Width, vx_image.Height, vx_image.GetImageBytes(), vx_image.GetTimeStamp(), vx_image.GetTimeStamp())

            Case VxImage.ImageType.VX_JPEG
                num_plates_found = Me._engine.read_plate_jpeg(id_ocr, vx_image.GetImageBytes(), vx_image.GetTimeStamp(), vx_image.GetTimeStamp())

            Case Else
                num_plates_found = 0
        End Select

        Return num_plates_found
    End Function

    ''' <summary>
    ''' Engine callback for free-flow results. It rebuilds a VxImage from the attached data when the
    ''' format is RGB8, JPEG or gray8, and otherwise, or without image info, leaves it Nothing; the
    ''' plate is appended with Signaled = False.
    ''' </summary>
    Private Sub OnNewPlateDelegate(ByVal alpr_plate As vaxocr_api_dotnet.VaxEventPlateInfo)
        Dim img_environment As VxImage = Nothing

        Dim img_info As vaxocr_api_dotnet.VaxImageInfo = alpr_plate.ImageInfo

        If img_info IsNot Nothing Then
            Select Case img_info.ImageFormat
                Case vaxocr_api_dotnet.VaxImageInfo.OcrImageFormat.OCR_IMAGE_RGB8
                    img_environment = VxImage.vxCreateFromRGB(img_info.ImageData, img_info.ImageWidth, img_info.ImageHeight)

                Case vaxocr_api_dotnet.VaxImageInfo.OcrImageFormat.OCR_IMAGE_JPG
                    img_environment = VxImage.vxCreateFromJPEG(img_info.ImageData, img_info.ImageWidth, img_info.ImageHeight)

                Case vaxocr_api_dotnet.VaxImageInfo.OcrImageFormat.OCR_IMAGE_GRAY8
                    img_environment = VxImage.vxCreateFromGray8(img_info.ImageData, img_info.ImageWidth, img_info.ImageHeight)

                Case Else
                    img_environment = Nothing
            End Select

        End If

        Me._plates_result.Add(create_alpr_plate(alpr_plate.TimeStamp, False, img_environment, alpr_plate.PlateInfo, alpr_plate.AnalyticsInfo))
    End Sub

    ''' <summary>
    ''' Builds and configures one engine instance and returns its id (0 or more). Any failure,
    ''' including a negative id from initialize, shuts down a created instance and is rethrown as
    ''' VaxAlprException with code 5, so a negative id is never returned.
    ''' </summary>
    Private Function init_ocr(ByVal obj_config As AlprConfigDoc, ByVal synchro_mode As Boolean) As Integer
        Dim alpr_id As Integer = -1

        Try
            Dim country_list() As Integer = Nothing
            Dim num_countries As Integer = obj_config.GetNumAlprCountries()
            Dim collection_countries As List(Of Country) = obj_config.GetAlprCountries
            Dim collection_usa_states As List(Of String) = obj_config.GetAlprStatesUSA
            Dim num_usa_states As Integer = obj_config.GetNumAlprStatesUSA
            Dim max_number_chars As Integer = obj_config.MaxNumberCharacters
            Dim states_list() As Integer = Nothing

            If num_countries > 0 Then
                ReDim country_list(num_countries - 1)

                For index As Integer = 0 To num_countries - 1
                    ' Each configured country name becomes an engine code; if any code equals
                    ' 1237, the maximum character count passed to initialize becomes 13,
                    ' overriding the configured value.
                    country_list(index) = Me._engine.get_world_country_state_code(New String(collection_countries(index).Name.ToCharArray))
                    If country_list(index) = 1237 Then max_number_chars = 13
                Next
            End If


            If num_usa_states > 0 Then
                ReDim states_list(num_usa_states - 1)

                For index As Integer = 0 To num_usa_states - 1
                    states_list(index) = Me._engine.get_world_country_state_code(collection_usa_states(index))
                Next
            End If

            Dim oper_mode As vaxocr_api_dotnet.VaxAlprApi.enumOperMode = vaxocr_api_dotnet.VaxAlprApi.enumOperMode.OCR_OPER_SYNCHRO
            ' Only the asynchronous instance registers the result callback.
            If Not synchro_mode Then

                Me._engine.ocr_set_new_plate_results_callback(Me._fnt_callback)

                oper_mode = vaxocr_api_dotnet.VaxAlprApi.enumOperMode.OCR_OPER_ASYNCHRO
            End If

            ' The debug-mode setting selects a different thread affinity value for the engine.
            Dim thread_affinity As Integer = 33554432
            If obj_config.OcrDebugMode Then thread_affinity = 512

            alpr_id = Me._engine.initialize(oper_mode, country_list, num_countries, states_list, num_usa_states, obj_config.RemoveFromDuplicateListTimeOut(), obj_config.DifferentPlatesDistance(), obj_config.MinimumHeight(), obj_config.MaximumHeight(), obj_config.NumericUpDownMinConf(), obj_config.AlprMinCharConfidence(), obj_config.CountryGrammarStrict(), obj_config.MinNumberCharacters(), max_number_chars, obj_config.MaxSlopAngle(), obj_config.BackgroundMode(), obj_config.OcrComplexity(), obj_config.FindPlateDepth(), True, False, thread_affinity)

            If alpr_id >= 0 Then
                ' Multiplate occurrence settings apply only to the asynchronous instance.
                If oper_mode = vaxocr_api_dotnet.VaxAlprApi.enumOperMode.OCR_OPER_ASYNCHRO Then
                    Me._engine.configure_multiplate_reader(alpr_id, obj_config.MinNumOccurrences(), obj_config.MaxNumOccurrences(), obj_config.MPRecognitionPeriod(), obj_config.MultiPlateImageReport())
                End If

                Dim roi_kind As AlprConfigDoc.EnumRoiKind = obj_config.GetROIKind()

                If obj_config.GetROICollection.Count > 0 Then
                    For Each alpr_roi As PointsList In obj_config.GetROICollection()
                        If alpr_roi.Count > 2 Then
                            Dim num_vertices As Integer = alpr_roi.Count
                            ' The flat array holds X,Y pairs, so its length is twice the vertex
                            ' count; a 4-point ROI gives 8 entries x0,y0,x1,y1 and so on. Polygons
                            ' with 2 or fewer points are skipped.
                            Dim polygon As Integer() = New Integer((2 * num_vertices) + 1 - 1) {}

                            For point As Integer = 0 To num_vertices - 1
                                polygon((2 * point) + 0) = alpr_roi(point).X
                                polygon((2 * point) + 1) = alpr_roi(point).Y
                            Next

                            Me._engine.add_polygon_roi(alpr_id, alpr_roi.Id, polygon, num_vertices, CInt(roi_kind))
                        End If
                    Next
                Else
                    ' With no ROI configured, remove_polygon_roi is called with -1 on the new
                    ' instance.
                    Me._engine.remove_polygon_roi(alpr_id, -1)
                End If

                Me._engine.enable_multiple_countries_balance(alpr_id, obj_config.EnableMultipleCountriesBalance())
                Me._engine.ocr_filter_plate_result_by_vehicle_direction(alpr_id, obj_config.FilterVehiclesDirectionMovingAway, obj_config.FilterVehiclesDirectionMovingApproaching, obj_config.FilterVehiclesDirectionUnknown)
                ' Motion detection is enabled only when configured and the instance is
                ' asynchronous.
                Me._engine.enable_motion_detection(alpr_id, obj_config.EnableMotionDetection() And (oper_mode = vaxocr_api_dotnet.VaxAlprApi.enumOperMode.OCR_OPER_ASYNCHRO))
                Dim selected_rotation_option As Integer = 0
                ' Rotation maps 90 to 1, 180 to 2 and 270 to 3; any other angle, including 0,
                ' gives option 0.
                If obj_config.ImageRotation = 90 Then
                    selected_rotation_option = 1
                ElseIf obj_config.ImageRotation = 180 Then
                    selected_rotation_option = 2
                ElseIf obj_config.ImageRotation = 270 Then
                    selected_rotation_option = 3
                End If
                Me._engine.apply_image_rotation(alpr_id, selected_rotation_option)

                ' The speed switch and calibration values come from the global configuration, not
                ' from obj_config.
                If RunnerGlobals.GetCfg.EnableVehicleSpeedCalculation Then

                    Dim cfg_params(3) As Double
                    Dim cfg_roi(9) As Double
                    Dim cfg_distance(9) As Double
                    Dim cfg_time(9) As Double

                    ' The list must hold at least 30 values: 0–2 are the three scalar parameters,
                    ' and 3–11, 12–20 and 21–29 fill the first nine slots of the ROI, distance and
                    ' time arrays, whose tenth slot stays 0. A shorter list throws, which the
                    ' Catch turns into VaxAlprException.
                    Dim speed_calibration_values As List(Of Double) = RunnerGlobals.GetCfg.SpeedCalibrationValues

                    For index As Integer = 0 To 2
                        cfg_params(index) = speed_calibration_values(index)
                    Next

                    For index As Integer = 3 To 11
                        cfg_roi(index - 3) = speed_calibration_values(index)
                    Next

                    For index As Integer = 12 To 20
                        cfg_distance(index - 12) = speed_calibration_values(index)
                    Next

                    For index As Integer = 21 To 29
                        cfg_time(index - 21) = speed_calibration_values(index)
                    Next

                    Dim error_code As Integer = Me._engine.ocr_config_ispeed(alpr_id, cfg_params(0), cfg_params(1), cfg_params(2), cfg_roi, cfg_distance, cfg_time)

                    If error_code < 0 Then
                        Throw New System.Exception("Error description: Cannot initialize VaxALPR iSpeed plugin. Error code: " & error_code.ToString)
                    End If
                End If
            Else
                Throw New Exception("Error code: " & alpr_id.ToString)
            End If

        Catch exc As Exception
            ' Only an instance that was actually created is shut down, so a failed configuration
            ' step after initialize releases it before rethrowing.
            If alpr_id >= 0 Then Me._engine.shutdown(alpr_id)
            Throw New VaxAlprException(5, exc.Message)
        End Try

        Return alpr_id
    End Function

    ''' <summary>
    ''' Copies engine plate data into an AlprPlate stamped with this configuration's InstanceId,
    ''' storing synchro_mode as Signaled.
    ''' </summary>
    Private Function create_alpr_plate(ByVal time_stamp As Int64, ByVal synchro_mode As Boolean, ByVal src_image As VxImage, ByVal res_plate As VaxPlateInfo, ByVal res_analytics As VaxAnalytics) As AlprPlate
        Dim res As New AlprPlate(time_stamp)
        res.AlprId = Me._ptrCfg.InstanceId

        res.PlateNumber = res_plate.PlateNumber
        res.ProcessingTimeOCR = res_plate.OcrProcessingTime
        res.AvgDigitsHeight = res_plate.AverageCharsHeight
        res.PlatePosition = res_plate.PlateBoundingBox
        res.NumCharacters = res_plate.PlateNumChars
        res.MultiplateRate = res_plate.MultiplateRate
        res.PlateCategory = res_plate.PlateCategory
        res.Signaled = synchro_mode
        res.RoiId = res_plate.RoiID
        res.GlobalConfidence = res_plate.PlateConfidence

        Dim arr_charconfidence As Double() = res_plate.PlateCharsConfidence
        ' PlateCharsConfidence must hold at least NumCharacters entries; each is narrowed to
        ' Single.
        For index As Integer = 0 To res.NumCharacters - 1
            res.SetCharacterConfidence(index, CSng(arr_charconfidence(index)))
        Next

        ' The engine's country string is looked up among the supported countries and stored as its
        ' three-digit code, or "UNK" when not found; the placeholder's "UNK" goes through the same
        ' lookup.
        Dim country_detected As Country = AlprConfigDoc.GetSupportedCountries().GetCountry(res_plate.PlateCountry)

        If country_detected IsNot Nothing Then
            res.PlateCountry = country_detected.CodeDigits3
        Else
            res.PlateCountry = "UNK"
        End If

        res.ImageOcr = Nothing
        res.ImageEnvironment = Nothing

        ' The engine's direction value is cast directly to TypeVehicleDirection, so the two
        ' numbering schemes must agree.
        res.VehicleDirection = CType(res_analytics.VehicleDirection, TypeVehicleDirection)
        res.VehicleSpeed = res_analytics.VehicleSpeed

        Return res
    End Function

End Class
