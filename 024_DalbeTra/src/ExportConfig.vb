' Writes a configuration object out in two places: a plain text key:value file for an external
' recognition service, and notification records in the application datastore. Save drives the
' sequence, first writing the file through save_alpr_file_info, then replacing the XML and JSON
' notification records, and it stops at the first step that reports failure. The text file is
' built in four sections in a fixed order: OCR, analytics, results, video. Every section method
' writes through the shared _file writer via save_entry, so they only work between the open in
' save_alpr_file_info and its Close.
Imports System.IO
Imports Pelrarix.Common
Imports Pelrarix.plugin.PostNotification
Imports Pelrarix.plugin.JSONNotification
Imports Pelrarix.Common.LoadMessages
Imports vaxocr_api_dotnet
Imports TorneRo
Imports Pelrarix.Core.Datastore
Imports Pelrarix.Host

Public Class ExportConfig

    ''' <summary>
    ''' Writer shared by every save_entry call; it is set only by save_alpr_file_info, so writing a
    ''' section before that open fails on a null writer.
    ''' </summary>
    Private _file As StreamWriter

    ' Store all configuration values in a file compatible with Vaxalpr service
    Private Function save_alpr_file_info(ByVal file_name As String, ByVal ptr_config As ConfigDoc, ByRef str_error As String) As Boolean

        ' The prefix is set before any work so that the open failure below can append the
        ' exception text to it.
        str_error = "Cannot export " + Path.GetFileName(file_name)

        Try
            ' Passing False for append truncates an existing file, so each export replaces the
            ' whole file instead of adding to it.
            _file = My.Computer.FileSystem.OpenTextFileWriter(file_name, False)
        Catch ex As Exception
            str_error &= " Error: " + ex.Message
            Return False
        End Try

        ' 1. first entry ALPR/OCR
        If export_ocr(ptr_config) = False Then
            Return False
        End If

        ' 2. second entry analytics
        If export_analytics(ptr_config) = False Then
            Return False
        End If

        ' 3. third entry results
        If export_results(ptr_config) = False Then
            Return False
        End If


        ' 4. fourth entry video
        If export_video(ptr_config) = False Then
            Return False
        End If

        ' Closing flushes the buffered text to disk; the file is complete only once all four
        ' sections have been written in order.
        _file.Close()
        Return True

    End Function

    ''' <summary>
    ''' Runs only when HTTP XML publishing is enabled and otherwise returns True untouched, so a
    ''' disabled setting leaves any stored XML record in place. When enabled, it keeps at most one
    ''' XML record per InstanceID by deleting the one found for it before inserting a fresh one.
    ''' </summary>
    Public Function save_db_xml(ByVal ptr_config As ConfigDoc, ByRef str_error As String) As Boolean
        If ptr_config.ResultsPublish.EnablehHttpXML Then

            ' The service comes from the global container, and a Nothing result is turned into a
            ' False return with a message instead of an exception.
            Dim service = FuncsGlobal._container.Resolve(Of IPostNotificationService)

            If service Is Nothing Then
                str_error = "Internal error saving XML notification"
                Return False
            End If

            Dim model = service.FindByPlateReaderId(ptr_config.InstanceID)

            If Not model Is Nothing Then
                service.Delete(model.Id)
            End If

            Try
                Dim uri = New Uri(ptr_config.ResultsPublish.UrlHttpXML)

                ' The scheme comparison ignores case, so "HTTP" passes, while "https" is rejected
                ' by throwing into the Catch below, which returns False with the message.
                If Not uri.Scheme.Equals("http", StringComparison.InvariantCultureIgnoreCase) Then
                    Throw New Exception("XML notification only allows http")
                End If

                model = New PostNotificationModel()
                ' Id 0 marks the record as new for Insert.
                model.Id = 0
                model.Host = uri.Host
                model.Port = uri.Port
                model.Path = uri.PathAndQuery
                model.CameraId = ptr_config.ResultsPublish.CameraIdHttpXML
                model.PlateReaderId = ptr_config.InstanceID
                service.Insert(model)
            Catch ex As Exception
                str_error = "Error storing configuration: " & ex.Message
                Return False
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Does the JSON counterpart of save_db_xml, but the service is asynchronous, and every record
    ''' found for the InstanceID is removed, not just one. The URL is stored as typed, with no
    ''' parsing or scheme check.
    ''' </summary>
    Public Function save_db_jason(ByVal ptr_config As ConfigDoc, ByRef str_error As String) As Boolean
        If ptr_config.ResultsPublish.EnablehHttpJSON Then

            Dim service = FuncsGlobal._container.Resolve(Of IJSONService)

            If service Is Nothing Then
                str_error = "Internal error saving JSON notification"
                Return False
            End If

            ' GetAwaiter().GetResult() blocks until each task finishes and rethrows the original
            ' exception, not an AggregateException.
            Dim models = service.FindByPlateReaderId(ptr_config.InstanceID).GetAwaiter().GetResult()

            If Not models Is Nothing Then
                For Each model In models
                    service.Delete(model.Id).GetAwaiter().GetResult()
                Next
            End If

            Try
                Dim model = New JSONModel()
                model.Id = 0
                model.URL = ptr_config.ResultsPublish.UrlHttpJSON
                model.CameraId = ptr_config.ResultsPublish.CameraIdHttpJSON
                model.PlateReaderId = ptr_config.InstanceID
                service.Insert(model).GetAwaiter().GetResult()
            Catch ex As Exception
                str_error = "Error storing configuration: " & ex.Message
                Return False
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Entry point: reports the first failure in a message box and returns False, so later steps do
    ''' not run; for example, a file open error means no datastore record is touched.
    ''' </summary>
    Public Function Save(ByVal file_name As String, ByVal ptr_config As ConfigDoc) As Boolean
        Dim str_error As String = ""

        If save_alpr_file_info(file_name, ptr_config, str_error) = False Then
            MsgBox(str_error, MsgBoxStyle.Exclamation)
            Return False
        End If

        If save_db_xml(ptr_config, str_error) = False Then
            MsgBox(str_error, MsgBoxStyle.Exclamation)
            Return False
        End If

        If save_db_jason(ptr_config, str_error) = False Then
            MsgBox(str_error, MsgBoxStyle.Exclamation)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Builds one text line from up to two values, keyed on Nothing: with no values it writes param
    ''' alone, with one it writes "param:value", and with two it writes "param:value1,value2", so
    ''' ("AnalyticsComplexity", "2", "5") gives "AnalyticsComplexity:2,5".
    ''' </summary>
    Private Overloads Sub save_entry(ByVal param As String, Optional ByVal value1 As String = Nothing, Optional ByVal value2 As String = Nothing)
        If value1 Is Nothing Then
            _file.WriteLine(param)
        ElseIf value2 Is Nothing Then
            _file.WriteLine(param + ":" + value1)
        Else
            _file.WriteLine(param + ":" + value1 + "," + value2)
        End If
    End Sub

    ''' <summary>
    ''' Joins the array after a single colon and puts a comma only between elements, so three values
    ''' give "param:a,b,c" and an empty array gives "param:". Each number is formatted by
    ''' FuncsGlobal.DoubleToString with 12 as its second argument.
    ''' </summary>
    Private Overloads Sub save_entry(ByVal param As String, ByVal values As Double())

        Dim str_values As String = ""

        For i = 0 To values.Length - 1
            If i < values.Length - 1 Then
                str_values &= FuncsGlobal.DoubleToString(values(i), 12) + ","
            Else
                str_values &= FuncsGlobal.DoubleToString(values(i), 12)
            End If
        Next

        _file.WriteLine(param + ":" + str_values)
    End Sub

    Private Function export_ocr(ByVal ptr_config As ConfigDoc) As Boolean
        Dim tm As Date = Now
        ' Pads day, month and time fields to two digits and the year to four, giving a stamp in
        ' the form dd-MM-yyyy at HH:mm:ss for the header.
        Dim fecha As String = String.Format("{0:00}-{1:00}-{2:0000} at {3:00}:{4:00}:{5:00}", tm.Day, tm.Month, tm.Year, tm.Hour, tm.Minute, tm.Second)

        ' Header lines all start with "#" and have no colon, so they are written as bare lines.
        save_entry("###########################################################################################################", Nothing, Nothing)
        save_entry("#", Nothing, Nothing)
        save_entry("# Copyright ©  2018 Northwind Labs", Nothing, Nothing)
        save_entry("#", Nothing, Nothing)
        save_entry("# File generated by DaldedexALPR Lite on " & fecha, Nothing, Nothing)
        save_entry("#", Nothing, Nothing)
        save_entry("###########################################################################################################", Nothing, Nothing)
        save_entry("", Nothing, Nothing)

        save_entry("###### ALPR / OCR Section #################################################################################", Nothing, Nothing)
        save_entry("", Nothing, Nothing)
        save_entry("InstanceId", ptr_config.InstanceID.ToString, Nothing)
        save_entry("InstanceDescription", ptr_config.AlprVideoSource.VideoDescription, Nothing)
        save_entry("RemoveFromDuplicateListTimeOut", ptr_config.RemoveFromDuplicateListTimeOut.ToString, Nothing)
        save_entry("AlprConfidence", ptr_config.MinGlobalConfidence.ToString, Nothing)
        save_entry("AlprMinCharConfidence", ptr_config.AlprMinCharConfidence.ToString, Nothing)
        save_entry("MinimumHeight", ptr_config.MinCharsHeight.ToString, Nothing)
        save_entry("MaximumHeight", ptr_config.MaxCharsHeight.ToString, Nothing)
        save_entry("BackgroundMode", ptr_config.BackgroundMode.ToString, Nothing)
        save_entry("MinNumberCharacters", ptr_config.MinNumberCharacters.ToString, Nothing)
        save_entry("MaxNumberCharacters", ptr_config.MaxNumberCharacters.ToString, Nothing)
        save_entry("MaxSlopAngle", ptr_config.MaxSlopAngle.ToString, Nothing)
        save_entry("ImageRotation", ptr_config.ImageRotation.ToString, Nothing)
        save_entry("EnableMotionDetection", ptr_config.EnableMotionDetection.ToString, Nothing)
        save_entry("EnableImageContrastEnhancement", ptr_config.EnableImageContrastEnhancement.ToString, Nothing)
        save_entry("EnableMultipleCountriesBalance", ptr_config.EnableMultipleCountriesBalance.ToString, Nothing)
        save_entry("EnableSlantCorrection", ptr_config.EnableSlantCorrection.ToString, Nothing)
        save_entry("EnableGPU", ptr_config.EnableGPU.ToString, Nothing)
        save_entry("OcrDebugMode", ptr_config.OcrDebugMode.ToString, Nothing)
        save_entry("CountryGrammarStrict", ptr_config.CountryGrammarStrict.ToString, Nothing)
        ' The only OCR entry with two values: complexity first and find-plate depth second.
        save_entry("AnalyticsComplexity", ptr_config.OcrComplexity.ToString(), ptr_config.FindPlateDepth.ToString)
        ' Fixed text that already contains its colon and values, passed as param so it is written
        ' unchanged.
        save_entry("ThresholdMotionDetection:0,0", Nothing, Nothing)
        save_entry("AlprSynchroMode", ptr_config.OperatingMode.ToString, Nothing)
        save_entry("MPRecognitionPeriod", ptr_config.MPRecognitionPeriod.ToString, Nothing)
        save_entry("MinNumOccurrences", ptr_config.MinNumOccurrences.ToString, Nothing)
        save_entry("MaxNumOccurrences", ptr_config.MaxNumOccurrences.ToString, Nothing)
        save_entry("MultiPlateImageReport", ptr_config.MultiPlateImageReport.ToString, Nothing)
        save_entry("OcrCpuGreed", ptr_config.OcrCpuGreed.ToString, Nothing)
        save_entry("DifferentPlatesDistance", ptr_config.DifferentPlatesDistance.ToString, Nothing)
        ' Another fixed entry written literally, not taken from the configuration.
        save_entry("SingleVehicleMode:False", Nothing, Nothing)


        save_entry("", Nothing, Nothing)

        save_entry("BeginCountries", Nothing, Nothing)

        ' Each country code is written on its own line between the Begin and End markers; an empty
        ' list still writes both markers.
        For Each param In ptr_config.AlprCountries()
            save_entry(param, Nothing, Nothing)
        Next

        save_entry("EndCountries", Nothing, Nothing)
        save_entry("", Nothing, Nothing)

        save_entry("BeginStatesUSA", Nothing, Nothing)

        For Each param In ptr_config.AlprStates()
            save_entry(param, Nothing, Nothing)
        Next

        save_entry("EndStatesUSA", Nothing, Nothing)
        save_entry("", Nothing, Nothing)

        ' TypeROI is 0 when there are no regions and 3 when there is at least one, whatever the
        ' actual count.
        Dim number_of_rois As Integer = 0
        If ptr_config.RoiList.Count > 0 Then
            number_of_rois = 3
        End If

        save_entry("TypeROI", number_of_rois.ToString, Nothing)

        If ptr_config.RoiList.Count > 0 Then
            ' Only the first region's type is exported, as its integer enum value, and only when a
            ' region exists.
            save_entry("RoiKind", CInt(ptr_config.RoiList.First().RoiType).ToString(), Nothing)
        End If

        For Each r In ptr_config.RoiList
            save_entry("", Nothing, Nothing)
            ' Each region becomes a block named by its RoiID with one "X,Y" line per point; for
            ' example, RoiID 2 with points (10,20) and (30,40) gives "BeginROI2", "10,20",
            ' "30,40", "EndROI".
            save_entry(String.Format("BeginROI{0}", r.RoiID), Nothing, Nothing)

            For Each p In r.PointsList
                save_entry(p.X.ToString + "," + p.Y.ToString, Nothing, Nothing)
            Next

            save_entry("EndROI", Nothing, Nothing)
        Next


        Return True

    End Function

    ''' <summary>
    ''' Writes the analytics section: dangerous goods and speed settings, then three direction
    ''' filter flags taken from one stored value.
    ''' </summary>
    Private Function export_analytics(ByVal ptr_config As ConfigDoc) As Boolean

        save_entry("", Nothing, Nothing)
        save_entry("###### Analytics Section ##################################################################################", Nothing, Nothing)
        save_entry("", Nothing, Nothing)

        save_entry("EnableADR", ptr_config.VideoAnalytics.EnableDangerousGoods.ToString, Nothing)
        save_entry("", Nothing, Nothing)

        save_entry("EnableVehicleSpeedCalculation", ptr_config.VideoAnalytics.EnableVehicleSpeedCalculation.ToString, Nothing)
        ' Uses the Double() overload, so all calibration values go on one comma-separated line.
        save_entry("SpeedCalibrationValues", ptr_config.VideoAnalytics.SpeedCalibrationValues)
        ' The correction value is formatted with 4 passed to DoubleToString, unlike the 12 used
        ' for calibration values.
        save_entry("SpeedCorrectionValue", FuncsGlobal.DoubleToString(ptr_config.VideoAnalytics.SpeedCorrectionValue, 4), Nothing)

        ' Vehicle direction detection
        Dim show_movingaway As Boolean = False
        Dim show_approaching As Boolean = False
        Dim show_unknown As Boolean = False

        ' The three flags start False and are passed to DecodeVehicleDirection, which derives them
        ' from the single FilterByVehicleDirection value; each is then written as True or False.
        AnalyticsDoc.DecodeVehicleDirection(ptr_config.VideoAnalytics.FilterByVehicleDirection, show_movingaway, show_approaching, show_unknown)

        save_entry("", Nothing, Nothing)

        save_entry("FilterVehiclesDirectionMovingAway", show_movingaway.ToString, Nothing)
        save_entry("FilterVehiclesDirectionMovingApproaching", show_approaching.ToString, Nothing)
        save_entry("FilterVehiclesDirectionUnknown", show_unknown.ToString, Nothing)

        Return True

    End Function

    ''' <summary>
    ''' Writes the results section as plain key:value lines, including the HTTP XML and JSON
    ''' settings that save_db_xml and save_db_jason also store in the datastore.
    ''' </summary>
    Private Function export_results(ByVal ptr_config As ConfigDoc) As Boolean

        save_entry("", Nothing, Nothing)
        save_entry("###### Results Section ####################################################################################", Nothing, Nothing)
        save_entry("", Nothing, Nothing)

        save_entry("SavePlatesResults", ptr_config.ResultsPublish.EnableSaveResults.ToString, Nothing)
        save_entry("ResultsDirectoryPath", ptr_config.ResultsPublish.ResultsDirectory, Nothing)
        save_entry("", Nothing, Nothing)
        save_entry("BasePortNumber", ptr_config.ResultsPublish.VaxalprPortNumber.ToString, Nothing)
        save_entry("", Nothing, Nothing)
        save_entry("PublishToNetworkSocket", ptr_config.ResultsPublish.EnablePublishTcpIp.ToString, Nothing)
        save_entry("PublishComputerIpAddress", ptr_config.ResultsPublish.TcpIpAddress, Nothing)
        save_entry("PublishPortNumber", ptr_config.ResultsPublish.TcpIpPortNumber.ToString, Nothing)
        save_entry("", Nothing, Nothing)
        save_entry("EnablehHttpXML", ptr_config.ResultsPublish.EnablehHttpXML.ToString, Nothing)
        save_entry("CameraIdHttpXML", ptr_config.ResultsPublish.CameraIdHttpXML, Nothing)
        save_entry("UrlHttpXML", ptr_config.ResultsPublish.UrlHttpXML, Nothing)
        save_entry("", Nothing, Nothing)
        save_entry("EnablehHttpJSON", ptr_config.ResultsPublish.EnablehHttpJSON.ToString, Nothing)
        save_entry("CameraIdHttpJSON", ptr_config.ResultsPublish.CameraIdHttpJSON, Nothing)
        save_entry("UrlHttpJSON", ptr_config.ResultsPublish.UrlHttpJSON, Nothing)

        Return True

    End Function

    ''' <summary>
    ''' Writes one block inside the BeginUserParameters/EndUserParameters markers for each enabled
    ''' video source, in list order, and skips disabled sources entirely.
    ''' </summary>
    Private Function export_video(ByVal ptr_config As ConfigDoc) As Boolean
        save_entry("", Nothing, Nothing)
        save_entry("###### Video Section ######################################################################################", Nothing, Nothing)
        save_entry("", Nothing, Nothing)

        save_entry("BeginUserParameters", Nothing, Nothing)

        ' Only the first enabled source gets VideoALPR:True; every later enabled source gets
        ' False, even if disabled sources come before it.
        Dim first_time = True
        For Each row In ptr_config.VideoSources
            If row.VideoEnabled Then
                save_entry("", Nothing, Nothing)
                save_entry("VideoALPR", first_time.ToString, Nothing)
                ' The source type is turned into its description by searching the descriptor list.
                ' If no descriptor matches, FirstOrDefault gives Nothing, and save_entry then
                ' writes a bare "VideoSource" line with no colon.
                save_entry("VideoSource", VideoSourceData.VideoSourceDescriptors.Where(Function(x)
                                                                                            Return x.SourceType = row.VideoSource
                                                                                        End Function) _
                                                                               .Select(Function(x)
                                                                                           Return x.Description
                                                                                       End Function) _
                                                                               .FirstOrDefault, Nothing)
                save_entry("VideoFileName", row.VideoFileName, Nothing)
                save_entry("VideoCameraId", row.CameraID, Nothing)
                save_entry("CameraIP_Address", row.CameraIP, Nothing)
                save_entry("CameraIP_Fps", row.VideoFPS.ToString, Nothing)
                save_entry("CameraIP_Width", row.VideoResolutionX.ToString, Nothing)
                save_entry("CameraIP_Height", row.VideoResolutionY.ToString, Nothing)
                save_entry("CameraIP_PortNumber", row.CameraPortNumber.ToString, Nothing)
                save_entry("CameraIP_User", row.CameraUser, Nothing)
                save_entry("CameraIP_Password", row.CameraPassword, Nothing)
                ' Protocol descriptions are looked up the same way, and a protocol with no match
                ' likewise writes a bare key.
                save_entry("CameraIp_StreamProtocol", VideoSourceData.StreamProtocolDescriptors.
                    Where(Function(x)
                              Return x.StreamProtocol = row.VideoStreamProtocol
                          End Function).
                    Select(Function(x)
                               Return x.Description
                           End Function).
                    FirstOrDefault, Nothing)

                save_entry("CameraIp_CodecChannel", row.VideoCodecChannel.ToString, Nothing)
                first_time = False
            End If
        Next
        save_entry("", Nothing, Nothing)

        ' The closing marker is written even when no source is enabled, so the section always has
        ' both markers.
        save_entry("EndUserParameters", Nothing, Nothing)

        Return True

    End Function

End Class
