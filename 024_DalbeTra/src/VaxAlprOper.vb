' Wraps a license-plate OCR engine instance that runs in asynchronous mode. InitializeOCR keeps
' the configuration, points the engine's new-plate callback at OnNewPlateDelegate and lets
' init_ocr turn the configuration into engine calls, storing the returned id; an id of -1 means
' not initialized. FindPlateOCR empties the shared result list and hands an image to the engine
' according to its format. Each plate the engine reports through the callback is converted by
' create_alpr_plate and appended to that list, which get_plates returns as the same instance.
' ShutdownOCR releases the id and drops the callback.
Imports vaxocr_api_dotnet
Imports SyriRen
Imports BeldeNix
Imports Pelrarix.plugin.PostNotification

Friend Class VaxAlprOper

  Private _fnt_callback As VaxAlprApi.OnNewPlateDelegate = Nothing
  Private _engine As VaxAlprApi = vaxocr_api_dotnet.VaxAlprApi.GetOcrInstance
  Private _plates_result As List(Of AlprPlate) = New List(Of AlprPlate)()
  Private _ocrAsyncID As Integer = -1
  Private _ptrCfg As ConfigDoc = Nothing

  Public Sub New()

  End Sub

  ''' <summary>
  ''' Must run before FindPlateOCR; the callback delegate is assigned first because init_ocr
  ''' registers it with the engine. An exception from init_ocr propagates and leaves the previous id
  ''' in place.
  ''' </summary>
  Public Function InitializeOCR(ByVal obj_config As ConfigDoc) As Integer
    _ptrCfg = obj_config
    _fnt_callback = AddressOf Me.OnNewPlateDelegate
    _ocrAsyncID = init_ocr()
    Return _ocrAsyncID
  End Function

  Public Function ShutdownOCR() As Integer
    _fnt_callback = Nothing
    ' Only a live id is shut down, so a second call does nothing to the engine.
    If _ocrAsyncID > -1 Then
      _engine.shutdown(_ocrAsyncID)
      _ocrAsyncID = -1
    End If
    ' Always -1, the same value that marks the instance as not initialized.
    Return -1
  End Function

  Public ReadOnly Property IsInitialized() As Boolean
    Get
      Return _ocrAsyncID > -1
    End Get
  End Property

  ' Find plate OCR
  Public Sub FindPlateOCR(ByVal vx_image As VxImage)
    Dim alpr_plate As New VaxPlateInfo()
    Dim alpr_analytics As New VaxAnalytics()
    ' The list is emptied in place, so callers holding the reference from get_plates see it
    ' cleared. The count returned by find_plate_ocr is not used, since plates arrive through
    ' OnNewPlateDelegate.
    _plates_result.Clear()
    find_plate_ocr(_ocrAsyncID, vx_image)
  End Sub

  Public Function get_plates() As List(Of AlprPlate)
    Return _plates_result
  End Function

  ''' <summary>
  ''' Picks the engine reader by image format; JPEG data goes without dimensions, and any other
  ''' format returns 0 without calling the engine. The image timestamp is passed for both timestamp
  ''' arguments.
  ''' </summary>
  Private Function find_plate_ocr(ByVal id_ocr As Integer, ByVal vx_image As VxImage) As Integer
    GC.Collect()
    Dim number_of_plates As Integer = 0
    Select Case vx_image.GetImageType()

      Case VxImage.ImageType.VX_GRAY8
        number_of_plates = _engine.read_plate_gray8(id_ocr, vx_image.Width, vx_image.Height, vx_image.GetImageBytes(), vx_image.GetTimeStamp(), vx_image.GetTimeStamp())
        Exit Select

      Case VxImage.ImageType.VX_RGB
        number_of_plates = _engine.read_plate_rgb(id_ocr, vx_image.Width, vx_image.Height, vx_image.GetImageBytes(), vx_image.GetTimeStamp(), vx_image.GetTimeStamp())
        Exit Select

      Case VxImage.ImageType.VX_JPEG
        number_of_plates = _engine.read_plate_jpeg(id_ocr, vx_image.GetImageBytes(), vx_image.GetTimeStamp(), vx_image.GetTimeStamp())
        Exit Select

      Case Else
        number_of_plates = 0

    End Select
    Return number_of_plates
  End Function


  ''' <summary>
  ''' Engine callback: each plate is converted with synchro_mode False, so Signaled is False on
  ''' every plate added here.
  ''' </summary>
  Private Sub OnNewPlateDelegate(ByVal alpr_plate As VaxEventPlateInfo)
    _plates_result.Add(create_alpr_plate(alpr_plate.TimeStamp, False, alpr_plate.PlateInfo, alpr_plate.ImageInfo, alpr_plate.AnalyticsInfo))
  End Sub

  Private Function init_ocr() As Integer
    ' Initialize OCR ********************************
    Dim id_ocr As Integer = -1
    Try

      ' Create countries codes array and init ALPR
      Dim list_world_countries_states() As Integer = Nothing
      Dim number_of_world_countries As Integer = _ptrCfg.AlprCountries.Count()
      Dim countries_set As List(Of String) = _ptrCfg.AlprCountries
      Dim states_set As List(Of String) = _ptrCfg.AlprStates
      Dim number_of_states As Integer = _ptrCfg.AlprStates.Count()
      Dim max_characters As Integer = _ptrCfg.MaxNumberCharacters
      Dim list_continents() As Integer = Nothing
      ' States only for United States
      If Not countries_set.Contains("United States") Then
        number_of_states = 0
        states_set = Nothing
      End If

      ' Prepare the cars countries codes list 
      If number_of_world_countries > 0 Then
        ' ReDim with count-1 gives one slot per configured country; with no countries the array
        ' stays Nothing and a count of 0 is passed to initialize.
        ReDim list_world_countries_states(number_of_world_countries - 1)
        For i As Integer = 0 To number_of_world_countries - 1
          list_world_countries_states(i) = _engine.get_world_country_state_code(countries_set(i))
          ' A country code of 1237 raises the character limit to 13, overriding
          ' MaxNumberCharacters for the whole engine.
          If list_world_countries_states(i) = 1237 Then max_characters = 13
        Next
      End If

      ' Prepare cars states list if preconfigured
      If number_of_states > 0 Then
        ReDim list_continents(number_of_states - 1)
        For j As Integer = 0 To number_of_states - 1
          list_continents(j) = _engine.get_world_country_state_code(states_set(j))
        Next
      End If

      ' Set the ALPR event for new plates
      _engine.ocr_set_new_plate_results_callback(_fnt_callback)

      ' Disable OCR debug unless specifically requested
      Dim config_debug_mode As Integer = 0
      ' Debug mode changes the last initialize argument from 0 to 512.
      If _ptrCfg.OcrDebugMode Then config_debug_mode = 512

      ' Do the OCR initialization
      id_ocr = _engine.initialize(VaxAlprApi.enumOperMode.OCR_OPER_MODE_ASYNCHRONOUS, list_world_countries_states, number_of_world_countries, list_continents, number_of_states, _ptrCfg.RemoveFromDuplicateListTimeOut, _ptrCfg.DifferentPlatesDistance, _ptrCfg.MinCharsHeight, _ptrCfg.MaxCharsHeight, _ptrCfg.MinGlobalConfidence, _ptrCfg.AlprMinCharConfidence,
                                  _ptrCfg.CountryGrammarStrict, _ptrCfg.MinNumberCharacters, max_characters, _ptrCfg.MaxSlopAngle, _ptrCfg.BackgroundMode, _ptrCfg.OcrComplexity, _ptrCfg.FindPlateDepth, True, False, config_debug_mode)

      ' Everything ok configure OCR
      If id_ocr >= 0 Then

        ' Initialize the multiple plates reader
        _engine.configure_multiplate_reader(id_ocr, _ptrCfg.MinNumOccurrences, _ptrCfg.MaxNumOccurrences, _ptrCfg.MPRecognitionPeriod, _ptrCfg.MultiPlateImageReport)

        ' Get and set the regions of interest
        If _ptrCfg.RoiList.Count() = 0 Then
          _engine.remove_polygon_roi(id_ocr, -1)
        Else
          For Each currentRoi As Roi In _ptrCfg.RoiList
            Dim roiPointsArray() As Integer = currentRoi.PointsIntegerArray()
            Dim resultevent As Integer = _engine.add_polygon_roi(id_ocr, CInt(currentRoi.RoiID), roiPointsArray, currentRoi.GetNumPoints, CInt(currentRoi.RoiType))
            If resultevent < 1 Then
              Throw New Exception("Error description: Invalid Region of Interest configuration. Code: " & resultevent.ToString())
            End If
          Next
        End If

        ' Enable or disable motion detection
        _engine.enable_motion_detection(id_ocr, _ptrCfg.EnableMotionDetection)
        _engine.enable_multiple_countries_balance(id_ocr, _ptrCfg.EnableMultipleCountriesBalance)

        ' Set the vehicle direction filter
        Dim filter_enter As Boolean = False
        Dim filter_exit As Boolean = False
        Dim filter_store As Boolean = False
        ' The three flags start False, are passed to DecodeVehicleDirection, and are then
        ' forwarded to the engine in store, enter, exit order.
        AnalyticsDoc.DecodeVehicleDirection(_ptrCfg.VideoAnalytics.FilterByVehicleDirection, filter_store, filter_enter, filter_exit)
        _engine.ocr_filter_plate_result_by_vehicle_direction(id_ocr, filter_store, filter_enter, filter_exit)

        ' set the  image rotation
        Dim imageRotationCode As Integer = 0
        ' Maps the configured degrees to an engine code: 90 gives 1, 180 gives 2, 270 gives 3, and
        ' any other value, including 0, gives 0.
        If _ptrCfg.ImageRotation = 90 Then
          imageRotationCode = 1
        ElseIf _ptrCfg.ImageRotation = 180 Then
          imageRotationCode = 2
        ElseIf _ptrCfg.ImageRotation = 270 Then
          imageRotationCode = 3
        End If
        _engine.apply_image_rotation(id_ocr, CInt(imageRotationCode))

        ' Set iSpeed parameters
        If _ptrCfg.VideoAnalytics.EnableVehicleSpeedCalculation Then
          Dim int_ret_ispeed As Integer
          Dim camera_calibration_values() As Double = New Double(0 To 3) {}
          Dim camera_calibration_row_delta() As Double = New Double(0 To 9) {}
          Dim camera_calibration_col_delta() As Double = New Double(0 To 9) {}
          Dim camera_calibration_lateral_start() As Double = New Double(0 To 9) {}
          ' SpeedCalibrationValues is read as a flat array of at least 30 values: indices 0-2 are
          ' the three base values, 3-11 the row deltas, 12-20 the column deltas and 21-29 the
          ' lateral starts. Each delta array has ten slots but receives nine values, so its last
          ' slot stays 0, and the fourth base slot is never passed.
          Dim calibrationArray() As Double = _ptrCfg.VideoAnalytics.SpeedCalibrationValues

          For ic As Integer = 0 To 3 - 1
            camera_calibration_values(ic) = calibrationArray(ic)
          Next
          For ica As Integer = 3 To 12 - 1
            camera_calibration_row_delta(ica - 3) = calibrationArray(ica)
          Next
          For icc As Integer = 12 To 21 - 1
            camera_calibration_col_delta(icc - 12) = calibrationArray(icc)
          Next
          For icc As Integer = 21 To 30 - 1
            camera_calibration_lateral_start(icc - 21) = calibrationArray(icc)
          Next

          int_ret_ispeed = _engine.ocr_config_ispeed(id_ocr, camera_calibration_values(0), camera_calibration_values(1), camera_calibration_values(2), camera_calibration_row_delta, camera_calibration_col_delta, camera_calibration_lateral_start)
          If int_ret_ispeed < 0 Then
            Throw New Exception("Error description: Cannot initialize VXPlates iSpeed plugin. Error code: " & int_ret_ispeed.ToString())
          End If
        End If

      Else
        Throw New Exception("Error code: " & id_ocr.ToString())
      End If
    Catch e As Exception
      ' A failure after a successful initialize shuts that engine id down before rethrowing; the
      ' rethrown exception is a plain Exception carrying the same message.
      If id_ocr >= 0 Then _engine.shutdown(id_ocr)
      Throw New Exception(e.Message)
    End Try
    Return id_ocr
  End Function

  ' Create ALPR plate object from result objects
  Private Function create_alpr_plate(ByVal time_stamp As Long, ByVal synchro_mode As Boolean, ByVal res_plate As VaxPlateInfo, ByVal res_image As VaxImageInfo, ByVal res_analytics As VaxAnalytics) As AlprPlate

    ' Create ALPR object
    Dim alpr_plate As New AlprPlate(time_stamp)
    ' Fills the plate from the engine's plate, image and analytics records; the id is taken from
    ' the configuration's instance id.
    alpr_plate.AlprId = _ptrCfg.InstanceID

    ' Definig plate reading info
    alpr_plate.PlateNumber = res_plate.PlateNumber
    alpr_plate.ProcessingTimeOCR = res_plate.OcrProcessingTime

    alpr_plate.AvgDigitsHeight = res_plate.AverageCharsHeight
    alpr_plate.PlatePosition = res_plate.PlateBoundingBox
    alpr_plate.NumCharacters = res_plate.PlateNumChars
    alpr_plate.MultiplateRate = res_plate.MultiplateRate
    alpr_plate.Signaled = synchro_mode
    alpr_plate.RoiId = res_plate.RoiID

    ' Definig plate confidences
    alpr_plate.GlobalConfidence = res_plate.PlateConfidence
    Dim char_conf() As Double = res_plate.PlateCharsConfidence
    ' Reads one confidence per reported character, so PlateCharsConfidence must hold at least
    ' PlateNumChars values.
    For idx As Integer = 0 To alpr_plate.NumCharacters - 1
      alpr_plate.SetCharacterConfidence(idx, CSng(char_conf(idx)))
    Next
    ' Defininf plate analytics
    alpr_plate.PlateCountry = res_plate.PlateCountry
    alpr_plate.PlateRegion = res_plate.PlateState
    alpr_plate.PlateCategory = res_plate.PlateCategory

    ' Defining plate image
    Select Case res_image.ImageFormat

      ' An unknown image format leaves ImageOcr as Nothing, and ImageEnvironment is never filled
      ' here.
      Case VaxImageInfo.OcrImageFormat.IMAGE_FORMAT_JPEG
        alpr_plate.ImageOcr = VxImage.vxCreateFromJPEG(res_image.ImageData, res_image.ImageWidth, res_image.ImageHeight, time_stamp)
        Exit Select

      Case VaxImageInfo.OcrImageFormat.IMAGE_FORMAT_GRAY8
        alpr_plate.ImageOcr = VxImage.vxCreateFromGray8(res_image.ImageData, res_image.ImageWidth, res_image.ImageHeight, time_stamp, False)
        Exit Select

      Case VaxImageInfo.OcrImageFormat.IMAGE_FORMAT_COLOR
        alpr_plate.ImageOcr = VxImage.vxCreateFromRGB(res_image.ImageData, res_image.ImageWidth, res_image.ImageHeight, time_stamp, False)
        Exit Select

      Case Else
        alpr_plate.ImageOcr = Nothing
        Exit Select

    End Select
    alpr_plate.ImageEnvironment = Nothing

    ' Set vehicle analytic information
    alpr_plate.VehicleDirection = CType(res_analytics.VehicleDirection, TypeVehicleDirection)
    alpr_plate.VehicleSpeed = res_analytics.VehicleSpeed

    Return alpr_plate

  End Function

  ''' <summary>
  ''' Reads license status from the shared VaxOcrApi property rather than from this instance's
  ''' engine.
  ''' </summary>
  Public Function GetLicenseStatus() As LicenseStatus()
    Return vaxocr_api_dotnet.VaxOcrApi.license_status
  End Function

End Class
