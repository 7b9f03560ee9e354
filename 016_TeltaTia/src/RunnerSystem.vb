' Runs the capture side of a plate-recognition runner. Initialize reads up to two video sources
' from the configuration, puts the ALPR camera at index 0, and starts one capture thread per
' source, blocking on a per-source AutoResetEvent until that thread reports whether it
' initialized. Each capture thread polls frames, compresses RGB frames to JPEG and pushes them
' into a native timestamped queue: 1 for the ALPR camera and 2 for the environment camera. When
' OcrCpuGreed is 100, a separate OCR thread takes the latest ALPR frame through the locked
' VideoFrameOCR property; otherwise the ALPR capture thread feeds the engine itself. After each
' submission, recognised plates are matched to queued frames by timestamp and sent to the central
' port on the local host.
Imports BeldeNix
Imports VelreLix
Imports TorneRo
Imports System.IO
Imports SyriRen
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Threading.Tasks


''' <summary>
''' All fields are Shared, so every instance and every thread work on the same state, and
''' constructing a new instance resets what an earlier one set up.
''' </summary>
Friend Class RunnerSystem


    '' QUEUEING from VaxAlprUtils
    Private Declare Function vtInitQueue Lib "vxlprutils.dll" (q_size As Integer, q_id As Integer) As Integer

    ''' <summary>
    ''' Pushes one frame with its timestamp into native queue q_id; the byte array is marshalled to
    ''' the native side on each call.
    ''' </summary>
    Private Declare Sub vtEnqueue Lib "vxlprutils.dll" (time_stamp As Long, img_width As Integer, img_height As Integer, img_len As Integer, img_type As Integer, data() As Byte, q_id As Integer)

    ''' <summary>
    ''' Gives the largest image size the queues hold; callers size their receive buffers with it.
    ''' </summary>
    Private Declare Function vtGetMaxSizeImageQueue Lib "vxlprutils.dll" () As Integer

    ''' <summary>
    ''' Looks in queue q_id for an item whose timestamp lies within max_src_dst_delta of
    ''' src_time_stamp, fills the ByRef fields and copies the bytes into dst_data; callers treat a
    ''' result above 0 as found.
    ''' </summary>
    Private Declare Function vtFindQueueItem Lib "vxlprutils.dll" (src_time_stamp As Long, max_src_dst_delta As Long, ByRef dst_time_stamp As Long, ByRef dst_img_width As Integer, ByRef dst_img_height As Integer, ByRef dst_img_len As Integer, ByRef dst_img_type As Integer, ByVal dst_data As Byte(), q_id As Integer) As Integer

    ''' <summary>
    ''' With VAXALPR_OFF the runner loops keep capturing and queuing frames but stop handing them to
    ''' the engine.
    ''' </summary>
    Public Enum EnumEngineStatus
        VAXALPR_OFF = 0
        VAXALPR_ON = 1
    End Enum

    ''' <summary>
    ''' VB array bounds are inclusive, so arrays declared with this value hold indices 0 to 2, while
    ''' the loops here only use 0 and 1.
    ''' </summary>
    Private Const MAX_VIDEO_SOURCES As Integer = 2
    ''' <summary>
    ''' Capacity passed to vtInitQueue for each queue.
    ''' </summary>
    Private Const MAX_QUEUE_IMAGES As Integer = 50
    ''' <summary>
    ''' Tolerance, in the queue's timestamp units, for nearest-frame lookups; the ALPR image lookup
    ''' in SendPlateResultsToManager uses 0 instead and needs an exact match.
    ''' </summary>
    Private Const MAX_QUEUE_DELTA_TIME As Long = 1000


    Private Shared _ocr_thread As Thread
    Private Shared _status As EnumEngineStatus = EnumEngineStatus.VAXALPR_ON
    ''' <summary>
    ''' Also serves as the slot index a newly started runner claims, so it must only change after
    ''' that runner has signalled its event.
    ''' </summary>
    Private Shared _numVideoSources As Integer = 0
    Private Shared _video_thread(MAX_VIDEO_SOURCES) As Thread
    Private Shared _video_manager(MAX_VIDEO_SOURCES) As VideoManager
    Private Shared _video_reconnect As Boolean = True
    ''' <summary>
    ''' Written by each runner before it sets its event, and read by Initialize after WaitOne
    ''' returns, so the result is visible once the wait ends.
    ''' </summary>
    Private Shared _b_runner_thread_start(MAX_VIDEO_SOURCES) As Boolean
    Private Shared _b_ocr_thread_start As Boolean

    Private Shared _eventCheckVideoStatus(MAX_VIDEO_SOURCES) As AutoResetEvent
    Private Shared _eventCheckOcrStatus As AutoResetEvent

    ''' <summary>
    ''' True when OcrCpuGreed is 100; it selects VideoRunner plus OCRRunner instead of BladeRunner.
    ''' </summary>
    Private Shared _video_ocr_parallel As Boolean = False
    Private Shared _config_file As String = ""
    Private Shared _runner_id As Integer = 0
    Private Shared _central_port As Integer = 0
    ''' <summary>
    ''' Latest ALPR frame, shared between the ALPR capture thread and the OCR thread; only touched
    ''' under _locker.
    ''' </summary>
    Private Shared _ocr_frame As VxImage = Nothing
    Private Shared _videoFPS As Integer = 100
    ''' <summary>
    ''' Set by OCRRunner or by the ALPR BladeRunner, and reset to Nothing when engine initialization
    ''' fails.
    ''' </summary>
    Private Shared _alpr As AlprSystem = Nothing
    Private Shared _locker As New Object


    ''' <summary>
    ''' The events start non-signalled, so each WaitOne in Initialize blocks until the matching
    ''' thread calls Set.
    ''' </summary>
    Public Sub New(config_file As String, runner_id As Integer, central_port As Integer, video_reconnect As Boolean)
        '' Instantiate the app for a camera
        _numVideoSources = 0
        _config_file = config_file
        _runner_id = runner_id
        _central_port = central_port
        _video_reconnect = video_reconnect
        _ocr_thread = Nothing
        _eventCheckOcrStatus = New AutoResetEvent(False)

        For i As Integer = 0 To MAX_VIDEO_SOURCES - 1
            _video_thread(i) = Nothing
            _video_manager(i) = Nothing
            _eventCheckVideoStatus(i) = New AutoResetEvent(False)
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing until an engine thread has initialized the engine, and again after that
    ''' initialization failed.
    ''' </summary>
    Public Shared ReadOnly Property GetAlpr As AlprSystem
        Get
            Return _alpr
        End Get
    End Property

    ''' <summary>
    ''' Treat the VideoFrameOCR as a MUTEXed region
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Property VideoFrameOCR As VxImage
        Get
            ' The getter hands back a copy, so the OCR thread can work on it while the video
            ' thread replaces the stored frame. Reading does not clear the frame, so repeated
            ' reads return copies of the same frame until the next Set.
            SyncLock _locker
                If Not _ocr_frame Is Nothing Then
                    Return New VxImage(_ocr_frame)
                End If
            End SyncLock
            Return Nothing
        End Get
        Set(ByVal value As VxImage)
            SyncLock _locker
                ' The slot is cleared first, so setting Nothing leaves no frame behind; a non-null
                ' value is stored as a copy.
                _ocr_frame = Nothing
                If Not value Is Nothing Then
                    _ocr_frame = New VxImage(value)
                End If
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Replaces the manager in the slot and reports failure only for VIDEO_OFF. VIDEO_DISCONNECTED
    ''' counts as success, so the runner starts and polling can pick up the source later.
    ''' </summary>
    Private Shared Function InitVideoSystem(index_runner As Integer, video_data As VideoSourceData, video_reconnect As Boolean) As Boolean
        AddLog(VaxLogLevel.LOG_DEBUG, "Initializing Video Subsystem Thread...")
        _video_manager(index_runner) = Nothing
        _video_manager(index_runner) = New VideoManager()
        Select Case _video_manager(index_runner).InitializeVideoSubSystem(video_data, video_reconnect)
            Case VideoManager.tVideoStatus.VIDEO_OFF
                AddLog(VaxLogLevel.LOG_ERROR, "Video initialization failed: Cannot create the video source")
                Return False
            Case VideoManager.tVideoStatus.VIDEO_DISCONNECTED
                AddLog(VaxLogLevel.LOG_INFO, "Video initialization ok but the video connection could not be stablished ")
                '' Do not exit, try later in the loop
            Case VideoManager.tVideoStatus.VIDEO_ON
                AddLog(VaxLogLevel.LOG_DEBUG, "Video Initialized OK!")
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Thread entry used in parallel mode. It sets _eventCheckOcrStatus on both the failure path
    ''' and the success path, so Initialize's WaitOne always returns, and it reads
    ''' _b_ocr_thread_start afterwards.
    ''' </summary>
    Public Shared Sub OCRRunner(tData As Object)
        Dim vximg As VxImage = Nothing
        Dim delay_time As Integer = 0
        _b_ocr_thread_start = False

        AddLog(VaxLogLevel.LOG_DEBUG, "Initializing VaxALPR Subsystem Thread...")
        _alpr = New AlprSystem()
        ' A result above 0 from InitializeALPRSubSystem is treated as failure.
        If (_alpr.InitializeALPRSubSystem(_runner_id, _central_port) > 0) Then
            AddLog(VaxLogLevel.LOG_ERROR, "Error Initializing OCR thread subsystem")
            _alpr = Nothing
            _eventCheckOcrStatus.Set()
            Return
        End If
        '' Looks Everything went right. Start Processing...
        _b_ocr_thread_start = True
        _eventCheckOcrStatus.Set()

        AddLog(VaxLogLevel.LOG_DEBUG, "VaxALPR OCR Thread  running...")
        While True
            Try
                vximg = VideoFrameOCR
                ' The frame is a copy taken under the lock, so the engine never sees the buffer
                ' the video thread is replacing.
                If vximg IsNot Nothing AndAlso _status = EnumEngineStatus.VAXALPR_ON Then
                    _alpr.SendFrameAsynchro(vximg)
                    SendPlateResultsToManager()
                End If
                '' Wait : this IS an infinte running loop so, breath a little
                Task.Delay(delay_time).Wait()
            Catch ex As ThreadInterruptedException
                ' An Interrupt from ShutdownOcrThread surfaces here once the thread blocks in a
                ' wait; this is the only way out of the loop. Other exceptions are not caught
                ' here.
                Exit While
            End Try
        End While

        If _alpr IsNot Nothing Then
            AddLog(VaxLogLevel.LOG_DEBUG, "Shutting down OCR engine")
            _alpr.ShutdownALPRSubSystem()
        End If
    End Sub

    ''' <summary>
    ''' Capture thread for parallel mode; it queues frames and, for the ALPR camera, publishes them
    ''' for OCRRunner, but never calls the engine.
    ''' </summary>
    Public Shared Sub VideoRunner(tData As Object)
        ' The slot index is taken from _numVideoSources. This works because Initialize waits for
        ' this thread's event before it increments the counter.
        Dim current_runner_video_ix As Integer = _numVideoSources
        Dim video_reconnect_in As Boolean = _video_reconnect
        Dim vximg As VxImage = Nothing
        Dim copy_img As VxImage = Nothing
        ' Queue 2 is the environment queue; the ALPR camera switches to queue 1 below, matching
        ' the ids SendPlateResultsToManager and SearchFrame look in.
        Dim q_id As Integer = 2
        Dim vdata As VideoSourceData = DirectCast(tData, VideoSourceData)
        Dim delay_ms = 0

        _b_runner_thread_start(current_runner_video_ix) = False
        _b_runner_thread_start(current_runner_video_ix) = InitVideoSystem(current_runner_video_ix, vdata, video_reconnect_in)
        If _b_runner_thread_start(current_runner_video_ix) = False Then
            AddLog(VaxLogLevel.LOG_ERROR, "Error Initializing Video Subsystem")
            ' Signals even on failure, so the waiting Initialize wakes up and reads the False
            ' flag.
            _eventCheckVideoStatus(current_runner_video_ix).Set()
            Return
        End If
        If vdata.IsAlpr Then
            q_id = 1
        End If
        AddLog(VaxLogLevel.LOG_DEBUG, "Initializing VaxALPR Queues Images Modules...")
        ' The return value of vtInitQueue is ignored.
        Call vtInitQueue(MAX_QUEUE_IMAGES, q_id)

        '' Everything went right. start polling images...
        _eventCheckVideoStatus(current_runner_video_ix).Set()
        AddLog(VaxLogLevel.LOG_DEBUG, "VaxALPR Video Threading running...")
        While True
            Try
                vximg = Nothing
                ' The null-conditional yields Nothing while the manager has no source, so the loop
                ' simply polls again.
                vximg = _video_manager(current_runner_video_ix).GetVideoSource?.GetFrame()
                If vximg IsNot Nothing Then
                    If vdata.IsAlpr Then
                        ' The OCR thread gets the uncompressed frame; only the queued copy is
                        ' converted.
                        VideoFrameOCR = vximg
                    End If

                    '' Reduce Delta: Convert from RGB to JPEG
                    copy_img = vximg
                    ' Only RGB frames are compressed, at quality 90; frames of other types are
                    ' queued as they are.
                    If vximg.GetImageType() = VxImage.ImageType.VX_RGB Then
                        '' Reduce the image quality
                        copy_img = vximg.ConvertTo(VxImage.ImageType.VX_JPEG, 90)
                    End If
                    vtEnqueue(copy_img.GetTimeStamp, copy_img.Width, copy_img.Height, copy_img.GetImageLength, copy_img.GetImageType, copy_img.GetImageBytes, q_id)
                End If

                '' Wait : this is an infinte running loop so, breath a little
                Task.Delay(delay_ms).Wait()
            Catch ex As ThreadInterruptedException
                Exit While
            End Try
        End While

        AddLog(VaxLogLevel.LOG_DEBUG, "Terminating video thread...")
        Try
            ' Runs only after the loop ends through an interrupt; a failing shutdown is logged and
            ' the slot may stay set.
            _video_manager(current_runner_video_ix).ShutdownVideoSubSystem()
            _video_manager(current_runner_video_ix) = Nothing
        Catch ex As Exception
            AddLog(VaxLogLevel.LOG_ERROR, "Error shutting down video stream: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Capture thread for the non-parallel mode: the ALPR camera's thread also owns the engine and
    ''' submits each frame itself after queuing it.
    ''' </summary>
    Public Shared Sub BladeRunner(tData As Object)
        Dim current_runner_video_ix As Integer = _numVideoSources
        Dim video_reconnect_in As Boolean = _video_reconnect
        Dim vximg As VxImage = Nothing
        Dim q_id As Integer = 2
        Dim copy_img As VxImage = Nothing
        Dim real_buff_len As Integer = 0
        Dim vdata As VideoSourceData = DirectCast(tData, VideoSourceData)
        Dim is_alpr = vdata.IsAlpr
        ' The delay grows as OcrCpuGreed falls: greed 60 gives (100 - 60) * 2.5 = 100 ms, and
        ' greed 0 gives 250 ms. The Double result is converted with banker's rounding, so greed 99
        ' gives 2.5, which becomes 2 ms.
        Dim delay_ms As Integer = (100 - GetCfg.OcrCpuGreed) * 2.5
        _b_runner_thread_start(current_runner_video_ix) = False
        _b_runner_thread_start(current_runner_video_ix) = InitVideoSystem(current_runner_video_ix, vdata, video_reconnect_in)
        If _b_runner_thread_start(current_runner_video_ix) = False Then
            AddLog(VaxLogLevel.LOG_ERROR, "Error Initializing Video Subsystem")
            _eventCheckVideoStatus(current_runner_video_ix).Set()
            Return
        End If
        If is_alpr Then
            ' Only the ALPR camera's thread creates the engine, so in this mode _alpr belongs to
            ' that thread.
            _alpr = New AlprSystem()
            AddLog(VaxLogLevel.LOG_DEBUG, "Initializing VaxALPR Subsystem Thread...")
            If (_alpr.InitializeALPRSubSystem(_runner_id, _central_port) > 0) Then
                AddLog(VaxLogLevel.LOG_ERROR, "Error Initializing VaxALPR Subsystem")
                ' On engine failure the video side set up just before is torn down as well, and
                ' the slot is cleared before Initialize is signalled.
                _video_manager(current_runner_video_ix).ShutdownVideoSubSystem()
                _video_manager(current_runner_video_ix) = Nothing
                _alpr = Nothing
                _eventCheckVideoStatus(current_runner_video_ix).Set()
                Return
            End If
            q_id = 1
        End If
        AddLog(VaxLogLevel.LOG_DEBUG, "Initializing VaxALPR Queues Images Modules...")
        Call vtInitQueue(MAX_QUEUE_IMAGES, q_id)

        '' Everything went right. start polling images...
        _eventCheckVideoStatus(current_runner_video_ix).Set()
        GetTime()
        '' Looks Everything went right. Start Processing...
        AddLog(VaxLogLevel.LOG_DEBUG, "VaxALPR Runner Thread is running...")
        While True
            Try
                vximg = Nothing
                vximg = _video_manager(current_runner_video_ix).GetVideoSource?.GetFrame()
                If vximg IsNot Nothing Then
                    '' Reduce Delta: Convert from RGB to JPEG
                    copy_img = vximg
                    If vximg.GetImageType() = VxImage.ImageType.VX_RGB Then
                        ' Compressed at quality 75 here, compared with 90 in VideoRunner.
                        copy_img = vximg.ConvertTo(VxImage.ImageType.VX_JPEG, 75)
                    End If
                    real_buff_len = copy_img.GetImageLength
                    vtEnqueue(copy_img.GetTimeStamp, copy_img.Width, copy_img.Height, real_buff_len, copy_img.GetImageType, copy_img.GetImageBytes, q_id)

                    ' The engine receives the original frame vximg, not the JPEG copy that was
                    ' queued.
                    If is_alpr AndAlso _status = EnumEngineStatus.VAXALPR_ON Then
                        _alpr.SendFrameAsynchro(vximg)
                        ' Results are polled right after each submission, so the queue still holds
                        ' the frames they refer to, up to MAX_QUEUE_IMAGES entries.
                        Call SendPlateResultsToManager()
                    End If
                End If

                '' Wait : this is an infinte running loop so, breath a little
                Task.Delay(delay_ms).Wait()
            Catch ex As ThreadInterruptedException
                Exit While
            End Try
        End While

        ' The is_alpr check keeps an environment thread from shutting down the engine owned by the
        ' ALPR thread.
        If _alpr IsNot Nothing And is_alpr Then
            AddLog(VaxLogLevel.LOG_DEBUG, "Shutting down OCR engine")
            _alpr.ShutdownALPRSubSystem()
        End If


        AddLog(VaxLogLevel.LOG_DEBUG, "Terminating video thread...")
        Try
            _video_manager(current_runner_video_ix).ShutdownVideoSubSystem()
            _video_manager(current_runner_video_ix) = Nothing
        Catch ex As Exception
            AddLog(VaxLogLevel.LOG_ERROR, "Error shutting down video stream: " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Copies the first img_len bytes of the oversized lookup buffer into an exact-size array, then
    ''' builds an image according to the type code. Any other type leaves the result Nothing. An
    ''' img_len larger than the buffer makes Array.Copy throw.
    ''' </summary>
    Private Shared Function CreateJpgFromFixedBuffer(time_stamp As Long, width As Integer, height As Integer, img_len As Integer, img_type As Integer, quality As Integer, ByRef data_buffer() As Byte, Optional img_rotation As Integer = 0) As VxImage
        Dim img_data(img_len - 1) As Byte

        Array.Copy(data_buffer, img_data, img_len)
        Dim vximg As VxImage = Nothing
        Select Case img_type
            Case VxImage.ImageType.VX_JPEG
                vximg = VxImage.vxCreateFromJPEG(img_data, width, height, time_stamp)
            Case VxImage.ImageType.VX_RGB
                vximg = VxImage.vxCreateFromRGB(img_data, width, height, time_stamp, False, quality)
            Case VxImage.ImageType.VX_GRAY8
                vximg = VxImage.vxCreateFromGray8(img_data, width, height, time_stamp, False, quality)
        End Select
        If img_rotation <> 0 Then
            vximg = vximg.RotateImage(img_rotation)
        End If
        Return vximg
    End Function

    ''' <summary>
    ''' Runs on the thread that submitted the frame. For each plate it attaches the ALPR frame and a
    ''' nearby environment frame from the native queues, then sends the plate to the central port.
    ''' </summary>
    Private Shared Sub SendPlateResultsToManager()
        Dim RunnerMsg As MsgPlate = Nothing
        Dim async_comm As New AsyncComm()
        Dim img_ocr_time_stamp As Long = 0
        Dim img_width As Integer = 0
        Dim img_height As Integer = 0
        Dim img_len As Integer = 0
        Dim img_type As Integer = 0
        ' Sized from the largest queued image; because VB bounds are inclusive, it holds one byte
        ' more than that size.
        Dim dst_data(vtGetMaxSizeImageQueue()) As Byte

        '' At this point never send the raw image: it is wasting of resources. The raw image is just for OCR
        Try
            Dim plate_result As List(Of AlprPlate) = _alpr.GetPlates()
            If plate_result IsNot Nothing Then
                For i As Integer = 0 To plate_result.Count - 1
                    ' Queue 1 with delta 0 asks for the exact ALPR frame the plate was read from,
                    ' rotated by GetCfg.ImageRotation.
                    If vtFindQueueItem(plate_result(i).TimeStamp, 0, img_ocr_time_stamp, img_width, img_height, img_len, img_type, dst_data, 1) > 0 Then
                        plate_result(i).ImageOcr = CreateJpgFromFixedBuffer(img_ocr_time_stamp, img_width, img_height, img_len, img_type, 90, dst_data, GetCfg.ImageRotation)
                    End If
                    ' Queue 2 allows up to MAX_QUEUE_DELTA_TIME of difference, because the
                    ' environment camera's timestamps need not match. It reuses the buffer and
                    ' fields, which is fine since the ALPR image was already copied out.
                    If vtFindQueueItem(plate_result(i).TimeStamp, MAX_QUEUE_DELTA_TIME, img_ocr_time_stamp, img_width, img_height, img_len, img_type, dst_data, 2) > 0 Then
                        plate_result(i).ImageEnvironment = CreateJpgFromFixedBuffer(img_ocr_time_stamp, img_width, img_height, img_len, img_type, 90, dst_data, 0)
                    End If
                    ' When a lookup fails, the plate is sent without that image rather than
                    ' dropped.
                    RunnerMsg = New MsgPlate(_runner_id, plate_result(i))
                    async_comm.SendAsync("127.0.0.1", _central_port, MsgBase.Encode(RunnerMsg))
                Next
            End If
        Catch ex As Exception
            AddLog(VaxLogLevel.LOG_ERROR, "SendPlateResultsToManager() Error: " + ex.Message)
            AddLog(VaxLogLevel.LOG_ERROR, "SendPlateResultsToManager() StackTrace: " + ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Validates the source list, starts the runners one by one and waits for each to report, and
    ''' in parallel mode then starts the OCR thread. It returns False after stopping any threads
    ''' already started.
    ''' </summary>
    Public Function Initialize() As Boolean
        Dim vdata_dir(MAX_VIDEO_SOURCES) As VideoSourceData
        Dim num_sources As Integer = 0
        Dim host As String = ""
        Dim tVideoData() As VideoSourceData = VideoManager.CreateVideoDataObject(_config_file, host)

        '' VALIDATE the configuration file
        If tVideoData Is Nothing Then
            AddLog(VaxLogLevel.LOG_ERROR, "Cannot create video source object: " + host)
            Return False
        End If
        ' With one source, or more than MAX_VIDEO_SOURCES, only the first entry is used, and it
        ' must be an ALPR camera. An empty array matches neither branch and starts no video
        ' threads.
        If tVideoData.Length = 1 Or tVideoData.Length > MAX_VIDEO_SOURCES Then
            '' This is an error: Maybe only one video source but it is not ALPR
            If tVideoData(0).IsAlpr = False Then
                AddLog(VaxLogLevel.LOG_ERROR, "The camera must be ALPR video")
                Return False
            End If
            vdata_dir(0) = tVideoData(0)
            num_sources = 1
        End If
        ' With exactly two sources, exactly one must be ALPR. It is placed at index 0, so index 0
        ' is the ALPR camera for GetFPS and VerifyVideoStatus.
        If tVideoData.Length = MAX_VIDEO_SOURCES Then
            If tVideoData(0).IsAlpr = False And tVideoData(1).IsAlpr = False Then
                AddLog(VaxLogLevel.LOG_ERROR, "At least one camera must be ALPR video")
                Return False
            End If
            If tVideoData(0).IsAlpr = True And tVideoData(1).IsAlpr = True Then
                AddLog(VaxLogLevel.LOG_ERROR, "At least one camera must be ENVIRONMENT video")
                Return False
            End If
            If tVideoData(0).IsAlpr Then
                vdata_dir(0) = tVideoData(0)
                vdata_dir(1) = tVideoData(1)
            Else
                vdata_dir(0) = tVideoData(1)
                vdata_dir(1) = tVideoData(0)
            End If
            num_sources = 2
        End If

        '' From this point the CFG is ok: if a CPU is parallel to video
        _video_ocr_parallel = GetCfg.OcrCpuGreed.Equals(100)

        _numVideoSources = 0
        Try
            For runner_ix As Integer = 0 To num_sources - 1
                AddLog(VaxLogLevel.LOG_DEBUG, String.Format("Initializing runner thread index {0}/{1}...", runner_ix, num_sources))
                '' Call InitializeVideoSystem in separate thread    
                If _video_ocr_parallel Then
                    _video_thread(runner_ix) = New Thread(AddressOf VideoRunner)
                Else
                    _video_thread(runner_ix) = New Thread(AddressOf BladeRunner)
                End If
                ' The source data reaches the thread as the Start argument and is cast back with
                ' DirectCast in the runner.
                _video_thread(runner_ix).Start(vdata_dir(runner_ix))
                ' Blocking here before _numVideoSources += 1 is what gives each runner a distinct
                ' slot index.
                _eventCheckVideoStatus(runner_ix).WaitOne()
                If _b_runner_thread_start(runner_ix) = False Then
                    Throw New ZalvinorVideoException("Runner FAILED initializing video thread")
                End If
                _numVideoSources += 1
                AddLog(VaxLogLevel.LOG_DEBUG, "Video Runner thread initialized OK ")
            Next
        Catch ex As ZalvinorVideoException
            ' The video threads already running are stopped before returning False.
            Call ShutdownVideoThread()
            AddLog(VaxLogLevel.LOG_ERROR, "Runner thread initialization failed: " + ex.Message)
            AddLog(VaxLogLevel.LOG_ERROR, "STACK TRACE: " + ex.StackTrace)
            Return False
        End Try

        '' IN case the video ans OCR are parallel then run both threads: video and OCR
        If _video_ocr_parallel Then
            Try
                ' Started only after all video threads are up, so VideoFrameOCR is already being
                ' fed.
                _ocr_thread = New Thread(AddressOf OCRRunner)
                _ocr_thread.Start(Nothing)
                _eventCheckOcrStatus.WaitOne()
                If _b_ocr_thread_start = False Then
                    Throw New ZalvinorVideoException("Runner FAILED initializing OCR thread")
                End If
                AddLog(VaxLogLevel.LOG_DEBUG, "OCR Runner thread initialized OK ")
            Catch ex As Exception
                ' Any exception here, not only the runner's own, stops the video threads already
                ' running.
                Call ShutdownVideoThread()
                AddLog(VaxLogLevel.LOG_ERROR, "Runner thread initialization failed: " + ex.Message)
                AddLog(VaxLogLevel.LOG_ERROR, "STACK TRACE: " + ex.StackTrace)
                Return False
            End Try
        End If
        AddLog(VaxLogLevel.LOG_DEBUG, "Playing all video sources and processing VaxALPR OK...")
        Return True
    End Function

    Private Sub ShutdownVideoThread()
        For current_runner_video_ix As Integer = 0 To MAX_VIDEO_SOURCES - 1
            If _video_thread(current_runner_video_ix) IsNot Nothing Then
                AddLog(VaxLogLevel.LOG_DEBUG, String.Format("Shutting down video thread index {0}...", current_runner_video_ix))
                ' Interrupt lets the runner leave its loop and shut down its video manager. Abort
                ' is the fallback after 3 seconds; an aborted runner skips that shutdown, so it is
                ' done here (an open stream keeps the process from ending under Mono).
                _video_thread(current_runner_video_ix).Interrupt()
                If _video_thread(current_runner_video_ix).Join(3000) = False Then
                    AddLog(VaxLogLevel.LOG_WARNING, "Video Thread did not terminate normally, aborting")
                    _video_thread(current_runner_video_ix).Abort()
                    _video_manager(current_runner_video_ix)?.ShutdownVideoSubSystem()
                End If
                ' Clearing the slot makes a second call skip this thread.
                _video_thread(current_runner_video_ix) = Nothing
            End If
        Next
    End Sub

    Private Sub ShutdownOcrThread()
        If _ocr_thread IsNot Nothing Then
            AddLog(VaxLogLevel.LOG_DEBUG, String.Format("Shutting down OCR thread"))
            _ocr_thread.Interrupt()
            ' Waits 300 ms here, compared with 3000 ms for the video threads.
            If _ocr_thread.Join(300) = False Then
                AddLog(VaxLogLevel.LOG_WARNING, "OCR Thread did not terminate normally, aborting")
                _ocr_thread.Abort()
            End If
            _ocr_thread = Nothing
        End If
        AddLog(VaxLogLevel.LOG_DEBUG, "Runner OCR thread is OFF")
    End Sub

    ''' <summary>
    ''' In parallel mode the engine is shut down by the OCR thread; in BladeRunner mode the ALPR
    ''' video thread does it when interrupted.
    ''' </summary>
    Public Sub Shutdown()
        Call ShutdownOcrThread()
        Call ShutdownVideoThread()
    End Sub

    Public ReadOnly Property GetNumVideoSources As Integer
        Get
            Return _numVideoSources
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 when the slot has no manager or no source. An index above 2 is outside the array
    ''' and throws.
    ''' </summary>
    Default Public ReadOnly Property GetFPS(ByVal index_camera As Integer) As Single
        Get
            Dim ft As Single? = _video_manager(index_camera)?.GetVideoSource?.GetFPS
            If ft IsNot Nothing Then
                Return ft
            End If
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Returns "0" when both cameras are on, "1" when only camera 0 (ALPR) is on, "2" when only
    ''' camera 1 is on, and "3" otherwise. A missing manager counts as VIDEO_OFF, so a single-source
    ''' setup at best returns "1".
    ''' </summary>
    Public Function VerifyVideoStatus() As String
        Dim t1 As Integer? = _video_manager(0)?.GetStatus
        If t1 Is Nothing Then
            t1 = VideoManager.tVideoStatus.VIDEO_OFF
        End If
        Dim t2 As Integer? = _video_manager(1)?.GetStatus
        If t2 Is Nothing Then
            t2 = VideoManager.tVideoStatus.VIDEO_OFF
        End If

        If t1 = VideoManager.tVideoStatus.VIDEO_ON And t2 = VideoManager.tVideoStatus.VIDEO_ON Then
            Return "0"
        End If
        If t1 = VideoManager.tVideoStatus.VIDEO_ON And t2 <> VideoManager.tVideoStatus.VIDEO_ON Then
            Return "1"
        End If
        If t1 <> VideoManager.tVideoStatus.VIDEO_ON And t2 = VideoManager.tVideoStatus.VIDEO_ON Then
            Return "2"
        End If
        Return "3"
    End Function

    ''' <summary>
    ''' The runner loops read this every iteration without a lock. Setting OFF stops engine
    ''' submissions, while capture and queuing continue.
    ''' </summary>
    Public Shared Property EngineStatus As EnumEngineStatus
        Get
            Return _status
        End Get
        Set(value As EnumEngineStatus)
            _status = value
        End Set
    End Property


    ''' <summary>
    ''' Looks up the nearest queued frame within MAX_QUEUE_DELTA_TIME in queue 1 or queue 2 and
    ''' returns it without rotation, or Nothing if no frame is close enough.
    ''' </summary>
    Public Function SearchFrame(time_stamp As Long, is_alpr_camera As Boolean) As VxImage
        Dim img_ocr_time_stamp As Long = 0
        Dim img_width As Integer = 0
        Dim img_height As Integer = 0
        Dim img_len As Integer = 0
        Dim img_type As Integer = 0
        Dim q_id As Integer = 1
        If is_alpr_camera = False Then
            q_id = 2
        End If
        Dim dst_data(vtGetMaxSizeImageQueue()) As Byte
        If vtFindQueueItem(time_stamp, MAX_QUEUE_DELTA_TIME, img_ocr_time_stamp, img_width, img_height, img_len, img_type, dst_data, q_id) > 0 Then
            Return CreateJpgFromFixedBuffer(img_ocr_time_stamp, img_width, img_height, img_len, img_type, 90, dst_data, 0)
        End If
        Return Nothing
    End Function


End Class
