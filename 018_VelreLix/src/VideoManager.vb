Imports BeldeNix
Imports TorneRo
Imports SollaRix
Imports SollaRix.VideoData
Imports ZalvinorVcnGrabber
Imports NLog

''' <summary>
''' Video Manager to handle one camera.
''' It builds a NEW VideoSource feeding the queue, will be updated to the desired camera
''' everytime a new video command is received.
'''
''' It is in charge of running the unmanaged video subsytem and handling errors or reconnections.
''' </summary>
Public Class VideoManager
    ''' <summary>
    ''' Reconnection timer interval in ms: a tick every 5 s while the last open succeeded, every 30
    ''' s after a failed one, so a dead camera is retried less often.
    ''' </summary>
    Private Const TIME_CHECK_VIDEO_STATUS_ON As Integer = 5000
    Private Const TIME_CHECK_VIDEO_STATUS_OFF As Integer = 30000

    Private _video As IVideoSource = Nothing
    Private _tReconnect As Timers.Timer = Nothing
    Private ReadOnly _reconnectLock As New Object()

    ' it stores the video stream the video subsystem is linked to
    Private _videoData As VideoSourceData = Nothing
    Private ReadOnly _logger As Logger

    Public ReadOnly Property GetVideoSource As IVideoSource
        Get
            Return _video
        End Get
    End Property
    Public Sub New()
        _logger = LogManager.GetLogger(Me.GetType().Name)
    End Sub

    Public Function InitializeVideoSubSystem(video_stream As VideoSourceData,
                                             Optional reconnect_video As Boolean = True) As tVideoStatus
        Dim ret = tVideoStatus.VIDEO_ON
        _videoData = video_stream

        'creates the object and opens video
        Try
            ' If the factory throws for an unsupported type, this assignment does not happen and
            ' _video keeps its earlier value.
            Dim new_video As IVideoSource = VideoStreamFactory(video_stream)
            CloseVideoSubSystem()
            _video = new_video
            OpenVideoSubSystem(video_stream)
        Catch ex As ZalvinorVideoException
            ' Nothing here means the factory threw and no earlier source exists: report OFF and
            ' start no timer. Otherwise opening failed: report DISCONNECTED and let the timer
            ' retry.
            If _video Is Nothing Then
                Return tVideoStatus.VIDEO_OFF
            Else
                ret = tVideoStatus.VIDEO_DISCONNECTED
                _logger.Error("Error connecting video (" & _videoData.ID & "): " & ex.Message, ex)
            End If
        End Try

        'starts reconnection timer (if needed)
        If _tReconnect Is Nothing And reconnect_video Then
            ' On the first call the timer does not exist yet while OpenVideoSubSystem runs, so it
            ' starts at 5000 ms even if opening failed. The 30000 ms back-off applies only from
            ' later attempts.
            _tReconnect = New Timers.Timer(TIME_CHECK_VIDEO_STATUS_ON)
            AddHandler _tReconnect.Elapsed, AddressOf OnTimedEvent
            _tReconnect.Start()
        End If

        Return ret
    End Function

    Public Function ShutdownVideoSubSystem() As Boolean
        SyncLock _reconnectLock
            'stops reconnection timer
            If Not _tReconnect Is Nothing Then
                ' The timer is stopped and released before the stream is closed, so it schedules no
                ' further reconnection of the stream being shut down.
                RemoveHandler _tReconnect.Elapsed, AddressOf OnTimedEvent
                _tReconnect.Stop()
                _tReconnect.Dispose()
                _tReconnect = Nothing
            End If

            'closes video session
            CloseVideoSubSystem()

            'closes video source
            _video = Nothing
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Opens a video stream
    ''' </summary>
    Private Sub OpenVideoSubSystem(video_stream As VideoSourceData)
        'opens stream 
        Dim error_msg As String = "Cannot initialize video source"
        Dim video_init_ok As Boolean = False
        Try
            ' Run is attempted only when a source exists and is not already running. With no
            ' source the null-conditional comparison yields Nothing and the block is skipped. In
            ' both skipped cases video_init_ok stays False and the method throws.
            If _video?.IsRunning() = False Then
                _logger.Info("Starting video {}", video_stream.ID)
                video_init_ok = _video.Run(video_stream)
                _logger.Info("Video started {}", video_stream.ID)
            End If
        Catch ex As Exception
            _logger.Error(ex, "Error opening video subsytem (" & _videoData.ID & "): " & ex.Message)
            error_msg &= ex.Message
        End Try

        'program an automatic reconnection
        If Not _tReconnect Is Nothing Then
            ' Any failure, including an exception from Run, counts as a failed start and selects
            ' the 30 s interval.
            If video_init_ok Then
                'set short attempt
                _tReconnect.Interval = TIME_CHECK_VIDEO_STATUS_ON
            Else
                'set a longer attempt
                _tReconnect.Interval = TIME_CHECK_VIDEO_STATUS_OFF
            End If
        End If

        'exits with exception if error
        If Not video_init_ok Then
            ' Every failure leaves as ZalvinorVideoException, the only type
            ' InitializeVideoSubSystem catches.
            Throw New ZalvinorVideoException(error_msg)
        End If
    End Sub

    ''' <summary>
    ''' Close a video stream, if active
    ''' </summary>
    Private Sub CloseVideoSubSystem()

        'if it is running, proceed to close it
        If _video?.IsRunning() Then
            _video.Close()
        End If
    End Sub

    ''' <summary>
    ''' Timer that checks the state of the video session and restarts it
    ''' </summary>
    Private Sub OnTimedEvent(sender As Object, e As System.Timers.ElapsedEventArgs)
        SyncLock _reconnectLock
            If Not sender Is _tReconnect Then Return
            Try
                ' The timer is disabled while handling so a slow close and reopen cannot overlap the
                ' next tick. Re-enabling in Finally restarts the countdown with the interval
                ' OpenVideoSubSystem may have just changed.
                _tReconnect.Enabled = False

                'if there is a video source that is not receiving frames
                If Not _video Is Nothing AndAlso _video.GetLastFrameElapsedTime >= 30000 Then
                    'try to reconnect video source
                    Try
                        ' Reached only after 30 s or more without frames. A failed reopen is only
                        ' logged, and the next tick, 30 s later, tries again.
                        _logger.Info("Reconnection timeout on stream " & _videoData.ID)
                        CloseVideoSubSystem()
                        OpenVideoSubSystem(_videoData)
                    Catch ex As Exception
                        _logger.Error(ex, "Error trigering timeout (" & _videoData.ID & "): " & ex.Message)
                    End Try
                End If

            Catch ex As Exception
            Finally
                _tReconnect.Enabled = True
            End Try
        End SyncLock

    End Sub

    Public Function GetStatus() As tVideoStatus
        If _video Is Nothing Then
            Return tVideoStatus.VIDEO_OFF
        Else
            If Not _video.IsRunning Then
                Return tVideoStatus.VIDEO_OFF
            Else
                ' Here 5 s without frames already counts as disconnected, while the timer reopens
                ' only after 30 s. From 5 s to 30 s the status is DISCONNECTED with no
                ' reconnection yet.
                If _video.GetLastFrameElapsedTime > 5000 Then
                    Return tVideoStatus.VIDEO_DISCONNECTED
                Else
                    Return tVideoStatus.VIDEO_ON
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Enumeration with the status codes of the video controller
    ''' </summary>
    Public Enum tVideoStatus
        VIDEO_OFF = 0
        VIDEO_ON = 1
        VIDEO_DISCONNECTED = 2
    End Enum

    ''' <summary>
    ''' Creates a video stream structure. This data can be used to create a _video object
    ''' </summary>
    ''' <param name="videosource">Type of source: CAMERA, ISS</param>
    ''' <param name="videofilename">Filename of the file (in case of VIDEOSOURCE source)</param>
    ''' <param name="videocameraid">Camera ID, unique. It identifies the camera for the software</param>
    ''' <param name="cameraip_address">Ip address of the IP cam (in case of CAMERA source)</param>
    ''' <param name="cameraip_portnumber">Ip port of the IP cam</param>
    ''' <param name="cameraip_user">User to access a password protected Ip cam</param>
    ''' <param name="cameraip_password">Password to access a password protected Ip cam</param>
    ''' <returns>VideoStreamData object, it should be passed to the Video object to configure it</returns>
    Overloads Public Shared Function CreateVideoDataObject(videosource As EnumSourceType, videofilename As String,
                                                 videocameraid As String,
                                                 cameraip_address As String,
                                                 cameraip_fps As Integer,
                                                 cameraip_width As Integer, cameraip_height As Integer,
                                                 cameraip_portnumber As Integer, cameraip_user As String, cameraip_password As String,
                                                 cameraip_streamprotocol As EnumStreamProtocol,
                                                 cameraip_codecchannel As Integer,
                                                 videoalpr As Boolean) As VideoSourceData


        Dim video_builder As New VideoSourceBuilder()
        Return video_builder.create_video_data_from_params(videosource, videofilename, videocameraid, cameraip_address, cameraip_fps, cameraip_width, cameraip_height, cameraip_portnumber, cameraip_user, cameraip_password, cameraip_streamprotocol, cameraip_codecchannel, videoalpr)
    End Function

    ''' <summary>
    ''' Creates a video stream structure. This data can be used to create a _video object
    ''' </summary>
    ''' <param name="video_cfg">The content of the cfg file to parse (it can contain multiple sources)</param>
    ''' <returns>Array of VideoStreamData object, it should be passed to the Video object to configure it</returns>
    Overloads Public Shared Function CreateVideoDataObject(video_cfg As String, ByRef err_desc As String) As VideoSourceData()

        ' video_cfg is used as a file path: every tag lookup checks File.Exists and reads the
        ' file. A missing file makes both parsers return Nothing with an empty err_desc.
        Dim video_builder As New VideoSourceBuilder()
        ' try version 3.0 first
        Dim result As VideoSourceData() = video_builder.create_video_data_object30(video_cfg, err_desc)
        ' 3.0 requires the videoueyecameraid and videobasleracecameraid tags. A 3.5 file lacks
        ' them, fails here and is parsed as 3.5, whose err_desc replaces the 3.0 one. A file with
        ' both tag sets is read as 3.0.
        If result Is Nothing Then
            result = video_builder.create_video_data_object35(video_cfg, err_desc)
        End If
        Return result
    End Function

    Private Function VideoStreamFactory(video_data As VideoSourceData) As IVideoSource
        Select Case video_data.StreamType
            Case EnumSourceType.CAMERA_ACTI, EnumSourceType.CAMERA_ARECONT, EnumSourceType.CAMERA_AVIGILON,
                 EnumSourceType.CAMERA_AXIS, EnumSourceType.CAMERA_BIOSIS, EnumSourceType.CAMERA_BOSCH,
                 EnumSourceType.CAMERA_DAHUA, EnumSourceType.CAMERA_DIVIOTEC, EnumSourceType.CAMERA_RTSP,
                 EnumSourceType.CAMERA_HITACHI, EnumSourceType.CAMERA_HIKVISION, EnumSourceType.CAMERA_HONEYWELL,
                 EnumSourceType.CAMERA_INDIGOVISION, EnumSourceType.CAMERA_LIDERA, EnumSourceType.CAMERA_LUMENERA,
                 EnumSourceType.CAMERA_MAV_HD, EnumSourceType.CAMERA_MOBOTIX_DUAL, EnumSourceType.CAMERA_MOBOTIX_MONO,
                 EnumSourceType.CAMERA_MOBOTIX_LEFT, EnumSourceType.CAMERA_MOBOTIX_RIGHT, EnumSourceType.CAMERA_PANASONIC,
                 EnumSourceType.CAMERA_PELCO, EnumSourceType.CAMERA_SAMSUNG, EnumSourceType.CAMERA_SENTINEL,
                 EnumSourceType.CAMERA_SONY, EnumSourceType.CAMERA_VACRON, EnumSourceType.CAMERA_VIVOTEK
                ' The builders create CameraIPData for every type without a dedicated case, so
                ' these types reach this cast with that data type.
                Return New CameraIP(CType(video_data, CameraIPData).Clone())
            Case EnumSourceType.CAMERA_BASLER_ACE, EnumSourceType.VMS_VCN, EnumSourceType.VIDEO_FILE,
                 EnumSourceType.CAMERA_IDIS, EnumSourceType.CAMERA_UEYE
                Return New VideoSource(video_data.Clone())
            Case Else
                ' InitializeVideoSubSystem catches this exception type.
                Throw New ZalvinorVideoException("Video source not supported: " & video_data.StreamType)
        End Select
    End Function
End Class
