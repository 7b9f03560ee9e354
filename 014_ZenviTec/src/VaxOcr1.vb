' Runs a native plate-reading engine instance. InitializeOCR turns the configured countries and US
' states into engine codes, starts the engine and keeps the id it returns, then sets up a polygon
' ROI and motion detection. Each FindPlate method hands a frame in one pixel format to the engine,
' reads the processing time, and passes the plate count to ProcFindPlateResult. That method
' fetches each plate's details and builds AlprPlate objects through CreatePlate. The engine id and
' running flag are shared by all methods; every read and motion call uses the id set by
' InitializeOCR.
Imports SyriRen
Imports BeldeNix
Imports vaxocr_api_dotnet

Friend Class VaxOcr1
    ''' <summary>
    ''' One engine object is taken at construction, and every later call goes through it.
    ''' </summary>
    Private _engine As VaxAlprApi = VaxAlprApi.GetOcrInstance
    Private _isRunning As Boolean = False
    ''' <summary>
    ''' Holds the id returned by initialize; a negative value means startup failed, and every later
    ''' engine call passes this id.
    ''' </summary>
    Private _ocrID As Integer = 0

    Sub New()
        _isRunning = False
    End Sub

    Public Function InitializeOCR() As Boolean
        Try
            Dim c_codes As Integer() = Nothing
            Dim num_countries As Integer = GetCfg.GetNumAlprCountries
            Dim ar_countries As List(Of Country) = GetCfg.GetAlprCountries
            Dim states_usa As List(Of String) = GetCfg.GetAlprStatesUSA
            Dim num_states_usa As Integer = GetCfg.GetNumAlprStatesUSA
            Dim max_chars As Integer = GetCfg.MaxNumberCharacters
            Dim c_states As Integer() = Nothing
            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Initializing OCR engine...")
            _isRunning = False
            ' With no countries configured, c_codes stays Nothing and a count of zero is passed to
            ' initialize.
            If num_countries > 0 Then
                ReDim c_codes(num_countries - 1)
                For i As Integer = 0 To num_countries - 1
                    c_codes(i) = _engine.get_world_country_state_code((ar_countries(i).Name.ToCharArray))
                    ' If any configured country maps to code 1237, the maximum character count
                    ' becomes 13, whatever the configured value.
                    If c_codes(i) = 1237 Then
                        max_chars = 13
                    End If
                Next
            End If
            If (num_states_usa > 0) Then
                ReDim c_states(num_states_usa - 1)
                For i As Integer = 0 To num_states_usa - 1
                    c_states(i) = _engine.get_world_country_state_code(states_usa(i))
                Next
            End If
            Dim gpu_index As Integer = 0
            ' The result is both the instance id and the success indicator checked just below.
            _ocrID = _engine.initialize(c_codes, num_countries, c_states, num_states_usa,
                                        0, 2,
                      GetCfg.MinimumHeight, GetCfg.MaximumHeight,
                      GetCfg.NumericUpDownMinConf, GetCfg.AlprMinCharConfidence,
                      GetCfg.CountryGrammarStrict, GetCfg.MinNumberCharacters,
                      max_chars, GetCfg.MaxSlopAngle, GetCfg.BackgroundMode,
                        GetCfg.EnableReadDoubleLinePlate, GetCfg.OcrComplexity,
                        GetCfg.FindPlateDepth, gpu_index)
            If _ocrID >= 0 Then
                _isRunning = True
                ' The ROI is set up only when the engine started, and only when the ROI type is
                ' ALPR or ALL.
                If GetCfg.TypeROI = AlprConfigDoc.EnumTypeROI.ROI_ALPR Or GetCfg.TypeROI = AlprConfigDoc.EnumTypeROI.ROI_ALL Then
                    If GetCfg.GetROICollection.Count > 0 Then
                        Dim my_list As PointsList = GetCfg.GetROICollection(0)
                        ' A polygon needs at least three corners, and only the first ROI in the
                        ' collection is used.
                        If my_list.Count > 2 Then
                            Dim num_corners As Integer = my_list.Count
                            ' Corners are packed as X,Y pairs; with three corners, indices 0 to 5
                            ' are filled and index 6, the extra slot from the upper bound, stays
                            ' 0.
                            Dim c_array(2 * num_corners) As Integer
                            For i As Integer = 0 To num_corners - 1
                                c_array(2 * i) = my_list(i).X
                                c_array(2 * i + 1) = my_list(i).Y
                            Next
                            _engine.add_polygon_roi(_ocrID, c_array, num_corners, 1)
                        End If
                    End If
                Else
                    ' For other ROI types, polygon 1 is removed so a region from an earlier setup
                    ' does not limit reading.
                    _engine.remove_polygon_roi(_ocrID, 1)
                End If
                If GetCfg.ThresholdMotionDetection > 0.0 Then
                    ' CInt rounds the threshold to the nearest integer, so 12.6 becomes 13.
                    _engine.set_motion_detection(_ocrID, 32, CInt(GetCfg.ThresholdMotionDetection))
                End If

            End If
            If _isRunning Then
                TraceLog.AddLog(VaxLogLevel.LOG_INFO, "OCR engine initialization... OK")
            Else
                TraceLog.AddLog(VaxLogLevel.LOG_ERROR, "OCR engine initialization... FAILED")
                ' This throw is caught below, so every failure, including configuration lookups,
                ' reaches the caller as VaxAlprException code 5 with the original message.
                Throw New Exception("Error code: " & _ocrID.ToString)
            End If
        Catch ex As Exception
            Throw New VaxAlprException(5, ex.Message)
        End Try
        ' Only reached when _isRunning is True, because failure always throws.
        Return _isRunning
    End Function

    Public Sub ShutdownOCR()

        ' A second call, or a call after a failed start, only logs and does not touch the engine.
        If _isRunning = False Then
            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "VaxALPR is not running")
            Exit Sub
        End If
        TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Shutting down OCR...")
        ' The flag is cleared before the engine shutdown call.
        _isRunning = False
        _engine.shutdown(_ocrID)
    End Sub

    Public Function FindPlateGray8(proc_frame As Byte(), width As Integer, height As Integer, ByRef ocr_time As Double) As List(Of AlprPlate)
        ' The engine returns the number of plates it found; their details are read afterwards by
        ' index.
        Dim num_plates As Integer = _engine.read_plate_gray8(_ocrID, width, height, proc_frame, 0)
        ocr_time = _engine.get_ocr_proc_time(_ocrID)
        Return ProcFindPlateResult(num_plates, width, height, ocr_time)
    End Function

    Public Function FindPlateRGB(proc_frame As Byte(), width As Integer, height As Integer, ByRef ocr_time As Double) As List(Of AlprPlate)
        Dim num_plates As Integer = _engine.read_plate_rgb(_ocrID, width, height, proc_frame, 0)
        ocr_time = _engine.get_ocr_proc_time(_ocrID)
        Return ProcFindPlateResult(num_plates, width, height, ocr_time)
    End Function

    Public Function FindPlateJPEG(proc_frame As Byte(), width As Integer, height As Integer, ByRef ocr_time As Double) As List(Of AlprPlate)
        ' Only the encoded bytes go to the engine; width and height are just forwarded to
        ' ProcFindPlateResult.
        Dim num_plates As Integer = _engine.read_plate_jpeg(_ocrID, proc_frame, 0)
        ocr_time = _engine.get_ocr_proc_time(_ocrID)
        Return ProcFindPlateResult(num_plates, width, height, ocr_time)
    End Function


    ''' <summary>
    ''' Returns Nothing rather than an empty list when no plate is kept, for example when num_plates
    ''' is zero.
    ''' </summary>
    Private Function ProcFindPlateResult(num_plates As Integer, img_width As Integer, img_height As Integer, ocr_time As Double) As List(Of AlprPlate)
        ' This function processes data returned by the read_plate functions called from FindPlate functions.
        '  It processes data from one instance and returns a list of AlprPlate objects.
        Dim plates As List(Of AlprPlate) = Nothing
        ' These two objects are refilled by get_plate_info for each index rather than created per
        ' plate.
        Dim plate_info As New VaxPlateInfo()
        Dim analytics_info As New VaxAnalytics()
        For plate_index = 0 To num_plates - 1
            ' Extract plate information from the recent read_plate call
            _engine.get_plate_info(_ocrID, plate_index, plate_info, analytics_info)
            ' Readings shorter than three characters, such as "AB", are dropped.
            If plate_info.PlateNumber.Length < 3 Then Continue For
            If plates Is Nothing Then
                plates = New List(Of AlprPlate)
            End If
            plates.Add(CreatePlate(plate_index, img_width, img_height, ocr_time, plate_info, analytics_info))
        Next
        Return plates
    End Function

    Private Function CreatePlate(plate_index_ocr As Integer, width As Integer, height As Integer,
                                 ocr_proc_time As Double, plate_info As VaxPlateInfo,
                                 analytics_info As VaxAnalytics) As AlprPlate

        Dim NewPlate As New AlprPlate(0)
        NewPlate.AlprId = GetCfg.InstanceId
        NewPlate.PlateNumber = plate_info.PlateNumber
        NewPlate.ProcessingTimeOCR = ocr_proc_time
        NewPlate.AvgDigitsHeight = plate_info.AverageCharsHeight
        NewPlate.PlatePosition = plate_info.PlateBoundingBox
        NewPlate.GlobalConfidence = plate_info.PlateConfidence
        NewPlate.NumCharacters = plate_info.PlateNumChars
        NewPlate.RoiId = GetRoiID(plate_info.PlateBoundingBox)
        NewPlate.PlateCharactersColor = analytics_info.PlateCharactersColor
        NewPlate.PlateBackgroundColor = analytics_info.PlateBackgroundColor
        ' If the engine's country is not in the supported list, PlateCountry is left unset.
        Dim vax_country As Country = AlprConfigDoc.GetSupportedCountries.GetCountry(plate_info.PlateCountry)
        ' Get the plate country
        If vax_country IsNot Nothing Then
            NewPlate.PlateCountry = vax_country.CodeDigits3
        End If
        ' Get State Or Province (i.e USA State)
        NewPlate.PlateRegion = plate_info.PlateState
        Dim charsConfidence As Double() = plate_info.PlateCharsConfidence
        ' Requires the confidence array to have at least NumCharacters entries.
        For i = 0 To NewPlate.NumCharacters - 1
            NewPlate.SetCharacterConfidence(i, CSng(charsConfidence(i)))
        Next
        Return NewPlate
    End Function

    Public Function GetMotionDetectionPercentage() As Double
        ' Divides the engine value by 100, so 45 becomes 0.45.
        Return (1.0 / 100) * _engine.get_motion_detection_percentage(_ocrID)
    End Function

End Class
