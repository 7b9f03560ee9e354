' Hosts the public lifecycle of the ALPR engine and the glue around it. ProcNewFrame is a one-slot
' mailbox: a producer stores the latest frame and a consumer takes it, clearing the slot.
' ModApiOld gates its calls on _bInited, which only InitializeOld sets, after configuration
' loading and process creation succeed. Each entry point catches and logs exceptions instead of
' propagating them, and a failed initialization falls through to ShutdownOld. VaxAlprMod owns the
' metrics manager and the OCR engine, which FindPlateOCR dispatches to by image format.
Option Strict On
Imports System.IO
Imports ZenviTec.AlprGlobal
Imports ZenviTec.AlprMmc
Imports SyriRen
Imports BeldeNix
Imports VaxMmcLib
Imports ZenviTec.AlprLcdPlugin
Imports VaxCgSdk.dotnet

Public Class ProcNewFrame

    ''' <summary>
    ''' Shared, so every ProcNewFrame instance serializes on the same lock even though each instance
    ''' has its own frame slot.
    ''' </summary>
    Private Shared _locker As New Object

    ''' <summary>
    ''' Holds at most one pending frame; a newer AddFrame replaces one that GetFrame has not yet
    ''' taken, so a slow consumer only ever sees the latest frame.
    ''' </summary>
    Private _videoFrameSource As VxImage = Nothing

    Public Function AddFrame(ByVal vx_org_image As VxImage, ByVal enable_motion_detection As Boolean) As Boolean

        Dim bRes As Boolean = True

        ' Motion metrics are updated only when a positive threshold is configured; with no OCR
        ' engine the percentage reads 0.0.
        If GetCfg.ThresholdMotionDetection > 0 Then
            GetMetricsMng.UpdateMotionRate(GetMotionDetectionPercentage())
        End If

        If bRes Then

            SyncLock _locker
                _videoFrameSource = vx_org_image
            End SyncLock

        End If

        Return bRes

    End Function

    Public Function GetFrame() As VxImage

        Dim video_frame As VxImage = Nothing

        SyncLock _locker

            If _videoFrameSource IsNot Nothing Then

                ' The caller receives a new VxImage built from the stored one, and clearing the
                ' slot under the same lock means each stored frame is handed out at most once;
                ' Nothing means no frame arrived since the last call.
                video_frame = New VxImage(_videoFrameSource)
                _videoFrameSource = Nothing

            End If

        End SyncLock

        Return video_frame

    End Function

End Class

Friend Module ModApiOld

    ''' <summary>
    ''' Set only at the end of a successful InitializeOld and cleared by ShutdownOld; the other
    ''' entry points refuse to work while it is False.
    ''' </summary>
    Private _bInited As Boolean = False


    '--------------------------------------------------------------------------------------------------------
    ' Initialize VaxALPR library
    '--------------------------------------------------------------------------------------------------------
    Public Function InitializeOld(ByVal config_file As String,
                                  ByVal my_log As ILogger) As Integer

        Dim lastError As Integer = CInt(VaxAlprError.Err_UnexpectedError)

        Try

            ' A second initialization returns Err_InvalidState straight from the Try, so it skips
            ' the ShutdownOld call below and leaves the running instance untouched.
            If _bInited Then
                Return CInt(VaxAlprError.Err_InvalidState)
            End If

            _bInited = False

            ' Globals, including TraceLog, are set up from the supplied logger before the first
            ' log line is written.
            InitGlobals(my_log)

            TraceLog.AddLog(VaxLogLevel.Log_Info, "------------------------------------------------------------------------------------")
            TraceLog.AddLog(VaxLogLevel.Log_Info, "------------------------------------------------------------------------------------")
            TraceLog.AddLog(VaxLogLevel.Log_Info, "Initializing VaxALPR... ")
            TraceLog.AddLog(VaxLogLevel.Log_Info, "Configuration file: " & config_file)

            'Load configuration file
            TraceLog.AddLog(VaxLogLevel.Log_Info, String.Format("Loading configuration file: {0}", config_file))
            ' The path is made absolute, so a relative name is resolved against the process's
            ' current directory.
            LoadConfigFile(Path.GetFullPath(config_file))

            'Create VaxALPR processes
            CreateZalvinorALPRProc()

            _bInited = True

            'System is initialized. Everything OK
            Return CInt(VaxAlprError.Err_NoError)

        Catch vaxAlprEx As VaxAlprException

            ' Only VaxAlprException carries a specific code; every other exception leaves
            ' lastError at Err_UnexpectedError.
            lastError = vaxAlprEx.GetErrorCode

            TraceLog.AddLog(VaxLogLevel.Log_Warning, String.Format("Initialize[]: From VaxAlpr: Expected exception caught: {0}. Error code {1}", vaxAlprEx.Message, lastError))

        Catch vxImgEx As VxImageException

            TraceLog.AddLog(VaxLogLevel.LOG_FATAL, "Initialize[]: From BeldeNix: Expected exception caught: " & vxImgEx.Message)

        Catch ex As Exception

            TraceLog.AddLog(VaxLogLevel.LOG_FATAL, "Initialize[]: From VaxAlpr: Unexpected exception caught: " & ex.Message)
            TraceLog.AddLog(VaxLogLevel.LOG_FATAL, "TRAZA: " & ex.StackTrace)

        End Try

        ' Reached only after an exception, so a partial initialization is torn down and _bInited
        ' stays False.
        ShutdownOld()

        Return lastError

    End Function

    '--------------------------------------------------------------------------------------------------------
    ' Shutdown and release VaxALPR resources
    '--------------------------------------------------------------------------------------------------------
    Public Sub ShutdownOld()

        Try

            TraceLog.AddLog(VaxLogLevel.Log_Info, "Shutting down VaxALPR")

            ' ----------------------------------
            'Stop ASynchro processing thread
            ' ----------------------------------
            If _threadAlpr IsNot Nothing Then
                ' The thread is destroyed only if it is still alive; a thread that has already
                ' exited is left as is.
                If Not _threadAlpr.HasExited Then
                    TraceLog.AddLog(VaxLogLevel.Log_Info, "Stopping asynchronous ALPR thread...")
                    _threadAlpr.Destroy()
                End If
            End If

            TraceLog.AddLog(VaxLogLevel.Log_Info, "Stopping OCR...")

            ' Releasing the OCR engine sets it to Nothing, so FindPlateOCR and
            ' GetMotionDetectionPercentage fall back to Nothing and 0.0 until CreateOCRProc runs
            ' again.
            ShutdownOCRProc()

            ' Not reached if an earlier step throws, in which case _bInited keeps its previous
            ' value.
            _bInited = False

        Catch vsavaxEx As VaxAlprException

            If TraceLog IsNot Nothing Then
                TraceLog.AddLog(VaxLogLevel.Log_Warning, "Shutdown[]: From VaxAlpr: Expected exception caught: " & vsavaxEx.Message)
            End If

        Catch vxImgEx As VxImageException

            If TraceLog IsNot Nothing Then
                TraceLog.AddLog(VaxLogLevel.LOG_FATAL, "Shutdown[]: From BeldeNix: Expected exception caught: " & vxImgEx.Message)
            End If

        Catch ex As Exception

            If TraceLog IsNot Nothing Then
                TraceLog.AddLog(VaxLogLevel.LOG_FATAL, "Shutdown[]: From VaxAlpr: Unexpected exception caught: " & ex.Message)
            End If

        Finally

            ' TraceLog is disposed even when shutdown fails, so logging has to be set up again
            ' through InitializeOld; the Nothing checks in the handlers cover a call made before
            ' any initialization.
            If TraceLog IsNot Nothing Then
                TraceLog.Dispose()
            End If

        End Try

    End Sub

    ' ------------------------------------------------------------------------------------------------------
    '   Function: IsOn
    '   Description
    '
    ' ------------------------------------------------------------------------------------------------------
    Public Function IsOnOld() As Boolean

        Try

            If Not _bInited Then
                Return False
            End If

            ' Running means initialized and the asynchronous thread not exited; any exception
            ' here, including one from a missing thread, is logged and reported as False.
            Return Not _threadAlpr.HasExited

        Catch vavaxEx As VaxAlprException

            If TraceLog IsNot Nothing Then
                TraceLog.AddLog(VaxLogLevel.Log_Warning, "IsOn[]: From VaxAlpr IsOn(): Expected exception caught: " & vavaxEx.Message)
            End If

        Catch ex As Exception

            If TraceLog IsNot Nothing Then
                TraceLog.AddLog(VaxLogLevel.LOG_FATAL, "IsOn[]: From VaxAlpr IsOn(): Unexpected exception caught: " & ex.Message)
            End If

        End Try

        Return False

    End Function

    Public Sub SignaledOld()

        Try

            If Not _bInited Then
                ' The exception is caught just below and only logged, so the caller gets no
                ' indication that signalling did not happen.
                Throw New VaxAlprException(VaxAlprError.Err_InvalidState, "VaxALPR is not running")
            End If

            _alprProcess.Signaled = True

        Catch vaxAlprEx As VaxAlprException

            If TraceLog IsNot Nothing Then
                TraceLog.AddLog(VaxLogLevel.Log_Warning, "SignalEngine[]: Expected exception caught: " & vaxAlprEx.Message)
            End If

        Catch ex As Exception

            If TraceLog IsNot Nothing Then
                TraceLog.AddLog(VaxLogLevel.LOG_FATAL, "SignalEngine[]: Unexpected exception caught: " & ex.Message)
            End If

        End Try

    End Sub

    Public Function ProcessFrameAsynchroOld(ByVal vx_image As VxImage) As Boolean

        Dim b As Boolean = False

        Try

            If Not _bInited Then
                Throw New VaxAlprException(VaxAlprError.Err_InvalidState, "VaxALPR is not running")
            End If

            ' When no asynchronous thread exists the frame is not queued, yet True is returned; a
            ' stopped thread or a Nothing image returns False instead.
            If _threadAlpr IsNot Nothing Then

                If _threadAlpr.IsRunning And vx_image IsNot Nothing Then
                    _alprProcess.SetVideoFrameSource(vx_image)
                Else
                    TraceLog.AddLog(VaxLogLevel.Log_Info, "VaxALPR asynchronous thread is not running")
                    Return False
                End If

            End If

            b = True

        Catch vaxAlprEx As VaxAlprException

            If TraceLog IsNot Nothing Then
                TraceLog.AddLog(VaxLogLevel.Log_Warning, "ProcessFrameAsynchro[]: From VaxAlpr: Expected exception caught: " & vaxAlprEx.Message)
            End If

        Catch vxImgEx As VxImageException

            If TraceLog IsNot Nothing Then
                TraceLog.AddLog(VaxLogLevel.LOG_FATAL, "ProcessFrameAsynchro[]: From BeldeNix: Expected exception caught: " & vxImgEx.Message)
            End If

        Catch ex As Exception

            If TraceLog IsNot Nothing Then
                TraceLog.AddLog(VaxLogLevel.LOG_FATAL, "ProcessFrameAsynchro[]: From VaxAlpr: Unexpected exception caught: " & ex.Message)
                TraceLog.AddLog(VaxLogLevel.LOG_FATAL, "TRACE: " & ex.StackTrace)
            End If

        End Try

        Return b

    End Function

    ' ------------------------------------------------------------------------------------------------------
    '   Function: GetPlates
    '   Description
    '
    '
    ' ------------------------------------------------------------------------------------------------------
    Public Function GetPlatesOld() As List(Of AlprPlate)

        ' Results come only from the asynchronous thread; when not initialized (the exception is
        ' caught and logged) or without a thread, the function returns Nothing.
        Try

            If Not _bInited Then
                Throw New VaxAlprException(VaxAlprError.Err_InvalidState, "VaxALPR is not running")
            End If

            'Asynchronously
            If _threadAlpr IsNot Nothing Then
                Return _threadAlpr.GetPlatesResult()
            End If

        Catch ex As Exception

            If TraceLog IsNot Nothing Then
                TraceLog.AddLog(VaxLogLevel.LOG_FATAL, "GetPlates[]: Unexpected exception caught: " & ex.Message)
            End If

        End Try

        Return Nothing

    End Function
End Module

Module VaxAlprMod
    ''' <summary>
    ''' Created when the module is first used and never replaced, so metrics accumulate for the life
    ''' of the process, across ShutdownOld and later initializations.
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
    ''' Returns False when CreateOCRProc has not been called or the engine was shut down; otherwise
    ''' the engine's own result.
    ''' </summary>
    Public Function InitializeOCRProc() As Boolean
        If _ocr IsNot Nothing Then
            Return _ocr.InitializeOCR()
        End If
        Return False
    End Function

    Public Sub ShutdownOCRProc()
        If _ocr IsNot Nothing Then
            _ocr.ShutdownOCR()
            _ocr = Nothing
        End If
    End Sub

    Public Function FindPlateOCR(ByVal vx_image As VxImage, ByRef ocr_time As Double) As List(Of AlprPlate)
        Dim alpr_plate_results As List(Of AlprPlate)

        If _ocr IsNot Nothing Then
            ' The image type picks the matching engine entry point; each receives the raw bytes
            ' with the frame size and fills ocr_time.
            Select Case vx_image.GetImageType
                Case VxImage.ImageType.VX_JPEG

                    alpr_plate_results = _ocr.FindPlateJPEG(vx_image.GetImageBytes,
                                                            vx_image.Width,
                                                            vx_image.Height,
                                                            ocr_time)
                    Return alpr_plate_results

                Case VxImage.ImageType.VX_RGB

                    alpr_plate_results = _ocr.FindPlateRGB(vx_image.GetImageBytes,
                                                           vx_image.Width,
                                                           vx_image.Height,
                                                           ocr_time)
                    Return alpr_plate_results

                Case VxImage.ImageType.VX_GRAY8

                    alpr_plate_results = _ocr.FindPlateGray8(vx_image.GetImageBytes,
                                                             vx_image.Width,
                                                             vx_image.Height,
                                                             ocr_time)
                    Return alpr_plate_results

            End Select
        End If

        ' Nothing is returned both when no engine exists and when the image type is none of JPEG,
        ' RGB or Gray8, so callers must check before iterating.
        Return Nothing
    End Function

    Public Function GetMotionDetectionPercentage() As Double
        Return If(_ocr IsNot Nothing, _ocr.GetMotionDetectionPercentage(), 0.0)
    End Function

End Module
