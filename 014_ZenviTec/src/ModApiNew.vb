' Offers a second entry point that drives VaxAlprOper directly. It uses its own configuration
' document and does not start the asynchronous thread. _bInited gates every call: InitializeNew
' loads the configuration and starts the OCR engine, ProcessFrameAsynchroNew and GetPlatesNew act
' only while it is True, and ShutdownNew clears it. A failed InitializeNew calls ShutdownNew
' itself, so the engine and trace log are torn down before the error code comes back.
Imports BeldeNix
Imports SyriRen

Module ModApiNew

    Private _bInited As Boolean = False
    ''' <summary>
    ''' Separate from AlprGlobal's configuration, so loading here leaves GetCfg and GetRoiID
    ''' unchanged.
    ''' </summary>
    Private _alprConfig As New AlprConfigDoc
    Private _alprEngine As New VaxAlprOper

    Public Function InitializeNew(config_file As String, ByVal my_log As ILogger) As Integer
        ' Only an ZalvinorAlprException replaces this code; any other failure is reported as
        ' ALPR_ERROR_GENERAL.
        Dim error_code As Integer = ZalvinorAlprErrorCode.ALPR_ERROR_GENERAL

        Try
            If _bInited = True Then
                ' Returns from inside Try, so a second call skips the ShutdownNew below and leaves
                ' the running engine untouched.
                Return ZalvinorAlprErrorCode.ALPR_ERROR_ALREADY_INITIALIZED
            End If

            _bInited = False
            ' Creates a fresh trace log on each attempt, which replaces the one ShutdownNew
            ' disposed after an earlier failure or shutdown.
            AlprGlobal.InitGlobals(my_log)
            AlprGlobal.TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "------------------------------------------------------------------------------------")
            AlprGlobal.TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "------------------------------------------------------------------------------------")
            AlprGlobal.TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "Initializing ZalvinorALPR... ")
            AlprGlobal.TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "Configuration file: " & config_file)

            AlprGlobal.TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, String.Format("Loading configuration file: {0}", config_file))
            _alprConfig.Load(config_file)

            ' ShutdownNew sets the engine to Nothing, so a re-initialization after shutdown builds
            ' a new one here.
            If _alprEngine Is Nothing Then
                _alprEngine = New VaxAlprOper
            End If
            _alprEngine.InitializeOCR(_alprConfig)

            _bInited = True
            Return ZalvinorAlprErrorCode.ALPR_SUCCESS
        Catch ex As ZalvinorAlprException
            error_code = ex.GetErrorCode()
            AlprGlobal.TraceLog.AddLog(ZalvinorLogLevel.LOG_ERROR, String.Format("Initialize[]: From ZalvinorAlpr: Expected exception caught: {0}. Error code {1}", ex.Message, error_code))
        Catch ex2 As VxImageException
            AlprGlobal.TraceLog.AddLog(ZalvinorLogLevel.LOG_FATAL, "Initialize[]: From BeldeNix: Expected exception caught: " & ex2.Message)
        Catch ex3 As Exception
            AlprGlobal.TraceLog.AddLog(ZalvinorLogLevel.LOG_FATAL, "Initialize[]: From ZalvinorAlpr: Unexpected exception caught: " & ex3.Message)
            AlprGlobal.TraceLog.AddLog(ZalvinorLogLevel.LOG_FATAL, "TRAZA: " & ex3.StackTrace)
        End Try

        ' Reached only after an exception. It releases whatever part of the engine started and
        ' disposes the trace log.
        ShutdownNew()
        Return error_code
    End Function

    Public Sub ShutdownNew()
        Try
            AlprGlobal.TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "Shutting down ZalvinorALPR")

            ' The engine is set to Nothing only if ShutdownOCR returns without throwing.
            If _alprEngine IsNot Nothing Then
                _alprEngine.ShutdownOCR()
                _alprEngine = Nothing
            End If

            _bInited = False
        Catch ex As Exception
            If AlprGlobal.TraceLog IsNot Nothing Then
                AlprGlobal.TraceLog.AddLog(ZalvinorLogLevel.LOG_FATAL, "Shutdown[]: From ZalvinorAlpr: Unexpected exception caught: " & ex.Message)
            End If
        Finally
            _bInited = False
            If AlprGlobal.TraceLog IsNot Nothing Then
                AlprGlobal.TraceLog.Dispose()
            End If
        End Try
    End Sub

    Public Function IsOnNew() As Boolean
        Return _bInited
    End Function

    Public Sub SignaledNew()
    End Sub

    Public Function ProcessFrameAsynchroNew(ByVal vx_image As VxImage) As Boolean
        If _bInited Then
            ' Always uses free-flow mode, whatever AlprSynchroMode the configuration holds; the
            ' return value only says whether the frame reached the engine.
            _alprEngine.FindPlateOCR(vx_image, AlprConfigDoc.EnumSynchroMode.SYNCHRO_FREE_FLOW)
        End If

        Return _bInited
    End Function

    Public Function GetPlatesNew() As List(Of AlprPlate)
        Dim plates As List(Of AlprPlate) = Nothing

        If _bInited Then
            plates = _alprEngine.get_plates()
        End If

        ' Nothing when not initialized; otherwise whatever list the engine's get_plates returns.
        Return plates
    End Function
End Module
