' Holds the process-wide ALPR state: the trace log, one shared configuration document and the
' asynchronous worker thread, plus helpers for ROI math, millisecond timing and polling waits.
' InitGlobals has to run first, because TraceLog stays Nothing until then and almost every routine
' here writes to it. LoadConfigFile fills the shared configuration and echoes each setting to the
' log. CreateZalvinorALPRProc then builds and initializes the worker and blocks on the worker's
' shared start event. It turns a timeout or a non-success exit code into a ZalvinorAlprException.
' GetRoiID reads the ROI list through GetCfg, so it follows whatever configuration was loaded
' last.
Imports System.Threading
Imports System.Drawing
Imports BeldeNix
Imports SyriRen
Imports System.Runtime.InteropServices

Module AlprGlobal
    ''' <summary>
    ''' Set by CreateZalvinorALPRProc and read by WaitAlprAsyncThreadToStart to tell a worker that
    ''' stopped from one that is still running but never signalled.
    ''' </summary>
    Public _threadAlpr As ThreadAlprAsynchro = Nothing
    ''' <summary>
    ''' Milliseconds, used as the WaitOne limit for the start signal, so startup can block the
    ''' caller for up to 30 seconds.
    ''' </summary>
    Public Const TIMEOUT_EXIT_THREAD As Integer = 30000
	Public _alprProcess As ProcPlateAsynchro

	''' <summary>
	''' The single configuration instance returned by GetCfg; LoadConfigFile loads into this same
	''' object rather than replacing it.
	''' </summary>
	Private _alprCfg As New AlprConfigDoc
    Private _log As AlprTraceLog = Nothing

    Public Sub InitGlobals(ByVal my_log As ILogger)
        _log = New AlprTraceLog(my_log)
    End Sub

    Public Sub LoadConfigFile(config_file As String)
		' Requires InitGlobals to have run, because LogConfigFileValues writes every value through
		' TraceLog.
		_alprCfg.Load(config_file)
		LogConfigFileValues()
	End Sub

    Public ReadOnly Property GetCfg() As AlprConfigDoc
		Get
			Return _alprCfg
		End Get
	End Property

    Public ReadOnly Property TraceLog() As AlprTraceLog
        Get
            Return _log
        End Get
    End Property

    ''' <summary>
    ''' Blocks until the worker signals it has started or the timeout passes, and throws
    ''' ZalvinorAlprException if startup timed out or failed.
    ''' </summary>
    Public Sub CreateZalvinorALPRProc()
        TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "Initializing ALPR asynchronous thread...")
        _threadAlpr = New ThreadAlprAsynchro
        ' Initialize has to come before the wait below, because the wait blocks on the shared
        ' start event and returns early only once that event is set.
        _threadAlpr.Initialize()

        WaitAlprAsyncThreadToStart()
        TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "ZalvinorALPR asynchro thread initialized OK")
    End Sub

    Public Sub LogConfigFileValues()
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "ZalvinorALPR configuration file loaded...")

		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "InstanceId                        : " & GetCfg.InstanceId())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "InstanceDescription               : " & GetCfg.InstanceDescription())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "RemoveFromDuplicateListTimeOut    : " & GetCfg.RemoveFromDuplicateListTimeOut)
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "AlprConfidence                    : " & GetCfg.NumericUpDownMinConf)
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "AlprMinCharConfidence             : " & GetCfg.AlprMinCharConfidence)

		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "TypeROI                           : " & GetCfg.TypeROI)
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "NLeft                             : " & GetCfg.NLeft)
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "Ntop                              : " & GetCfg.Ntop)
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "NWidth                            : " & GetCfg.NWidth)
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "NHeight                           : " & GetCfg.NHeight)

		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "Minimum Height                    : " & GetCfg.MinimumHeight)
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "Maximum Height                    : " & GetCfg.MaximumHeight)

		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "AlprSynchroMode                   : " & GetCfg.AlprSynchroMode)
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "MPRecognitionPeriod               : " & GetCfg.MPRecognitionPeriod)
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "MinNumOccurrences                 : " & GetCfg.MinNumOccurrences)
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "MaxNumOccurrences                 : " & GetCfg.MaxNumOccurrences)
        TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "ThresholdMotionDetection          : " & GetCfg.ThresholdMotionDetection)

        TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "SavePlatesResults                 : " & GetCfg.SavePlatesResults())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "ResultsDirectoryPath              : " & GetCfg.ResultsDirectoryPath())

		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "PublishToNetworkSocket            : " & GetCfg.PublishToNetworkSocket())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "PublishComputerIpAddress          : " & GetCfg.PublishComputerIpAddress())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "PublishPortNumber                 : " & GetCfg.PublishPortNumber())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "SingleVehicleMode                 : " & GetCfg.SingleVehicleMode())

		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "BasePortNumber                    : " & GetCfg.BasePortNumber())

		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "PublishToHttp                     : " & GetCfg.PublishToHttp())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "PublishURL                        : " & GetCfg.PublishURL())

		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "BackgroundMode                    : " & GetCfg.BackgroundMode())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "MinNumberCharacters               : " & GetCfg.MinNumberCharacters())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "MaxNumberCharacters               : " & GetCfg.MaxNumberCharacters())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "MaxSlopAngle                      : " & GetCfg.MaxSlopAngle())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "EnableReadDoubleLinePlate         : " & GetCfg.EnableReadDoubleLinePlate())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "MultiPlateImageReport             : " & GetCfg.MultiPlateImageReport())
        TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "CountryGrammarStrict              : " & GetCfg.CountryGrammarStrict())

        TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "DifferentPlatesDistance           : " & GetCfg.DifferentPlatesDistance())
        ' Two settings share one log line, joined by a slash as OCR complexity then find-plate
        ' depth.
        TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "AnalyticsComplexity               : " & GetCfg.OcrComplexity() & "/" & GetCfg.FindPlateDepth())
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "EnableVehicleSpeedCalculation     : " & GetCfg.EnableVehicleSpeedCalculation())

        ' Each value goes through Str, with commas turned into dots and a comma appended, so the
        ' line ends with a comma; for values 1.5 and 2 it reads " 1.5, 2," since Str puts a
        ' leading space before non-negative numbers.
        Dim vstrSpeedCal As String = ""
        For Each speed As Double In GetCfg.SpeedCalibrationValues
            vstrSpeedCal += Str(speed).Replace(",", ".") & ","
        Next
        TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "SpeedCalibrationValues            : " & vstrSpeedCal)

        ' Each ROI is logged as its own Begin/End block with one "x,y" line per point, in list
        ' order.
        For Each roi As PointsList In GetCfg.GetROICollection
            TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "Begin ROI")
			For Each p As Point In roi
				TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, String.Format("   {0},{1}", p.X, p.Y))
			Next
			TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "End ROI")
		Next

		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "Begin Countries")
		For Each alprCountry As Country In GetCfg.GetAlprCountries
			TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, String.Format("   {0}", alprCountry.Name))
		Next
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "End Countries")

		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "Begin USA States")
		For Each state As String In GetCfg.GetAlprStatesUSA
			TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, String.Format("   {0}", state))
		Next
		TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, "End USA States")
	End Sub

	''' <summary>
	''' Native routine declared without a charset modifier, so VB marshals both strings as ANSI; it
	''' returns the edit distance as an Integer.
	''' </summary>
	Public Declare Function vtLevenshteinDistance Lib "vxlprutils.dll" (ByVal source_string As String, ByVal target_string As String) As Integer

	''' <summary>
	''' Treats roi as left, top, width, height with 1-based left and top. Left and top are raised to
	''' at least 1 and then shifted to 0-based, and width and height are capped at the image size.
	''' For example, (0,0,2000,1000) on a 1920x1080 image gives Rectangle(0,0,1920,1000).
	''' </summary>
	Public Function NormalizeRoi(ByVal img_width As Integer, ByVal img_height As Integer, ByVal roi As Integer()) As Rectangle
		Dim l As Integer = Math.Max(1, roi(0))
		Dim t As Integer = Math.Max(1, roi(1))
		Dim w As Integer = Math.Min(roi(2), img_width)
		Dim h As Integer = Math.Min(roi(3), img_height)

		Dim nRoi As New Rectangle(l - 1, t - 1, w, h)
		Return nRoi
	End Function

	''' <summary>
	''' Tests the midpoint of elements 0 and 2 and of elements 1 and 3 against each configured ROI
	''' in order. For [100,50,300,150] that point is (200,100). Returns the 1-based index of the
	''' first ROI that contains it, or 0 when none does.
	''' </summary>
	Public Function GetRoiID(ByVal rect_plate As Integer()) As Integer
		With GetCfg.GetROICollection()
			For i As Integer = 0 To .Count - 1
				If (.Item(i).TestPointInside((rect_plate(0) + rect_plate(2)) \ 2, (rect_plate(1) + rect_plate(3)) \ 2)) Then
					Return i + 1
				End If
			Next
		End With

		Return 0
	End Function

	Public Function GetTime() As Long
		' Ticks count 100 ns units, so integer division by 10000 gives local-clock milliseconds.
		Return DateTime.Now.Ticks \ 10000
	End Function

	''' <summary>
	''' Polls the caller's flag every 500 ms until it turns True or the waited time passes timeout.
	''' Because the loop checks before sleeping, a timeout of 1000 sleeps three times (1500 ms)
	''' before giving up. Returns True only if the loop ended with cur_wait still within timeout.
	''' </summary>
	Public Function JoinEx(ByRef b_off As Boolean, timeout As Long) As Boolean
		Dim cur_wait As Integer = 0
		Dim interval As Integer = 500
		While ((b_off = False) And (cur_wait <= timeout))
			Thread.Sleep(interval)
			cur_wait += interval
		End While

		Return (cur_wait <= timeout)
	End Function

	''' <summary>
	''' Decides on a timeout from the result of WaitOne, not from the measured elapsed time.
	''' </summary>
	Private Sub WaitAlprAsyncThreadToStart()
		' Start time for the launch duration logged on success.
		Dim t0 As Long = GetTime()
		Dim bOk As Boolean = True

		' When the shared start event is Nothing, bOk stays True and there is no wait, so the
		' outcome rests on the exit code alone.
		If ThreadAlprAsynchro._eventStartCheck IsNot Nothing Then
			bOk = ThreadAlprAsynchro._eventStartCheck.WaitOne(TIMEOUT_EXIT_THREAD)
		End If

		' Returns the event to unsignaled so a later start has to signal afresh.
		ThreadAlprAsynchro._eventStartCheck.Reset()

		If (bOk = False) Then
			' On timeout, a worker that is no longer running is reported as an engine that never
			' initialized, and one still running as a thread startup timeout.
			If (_threadAlpr.IsRunning() = False) Then
				Throw New ZalvinorAlprException(ZalvinorAlprErrorCode.ALPR_ERROR_ENGINE_NOT_INITIALIZED, "Cannot initialize ZalvinorALPR OCR Engine")
			Else
				Throw New ZalvinorAlprException(ZalvinorAlprErrorCode.ALPR_ERROR_ENGINE_CANT_INIT_THREAD, "Cannot initialize ZalvinorALPR asynchro thread. Timout !!")
			End If
		Else
			TraceLog.AddLog(ZalvinorLogLevel.LOG_INFO, String.Format("Asynchronous ** Process launch time: {0} ms", (GetTime() - t0)))
			' A signalled start still fails if the worker's exit code is anything other than
			' ALPR_SUCCESS; that code is passed into the exception.
			Dim iErrorCode As Integer = _threadAlpr.GetThreadExitCode()
			If (_threadAlpr.GetThreadExitCode() <> ZalvinorAlprErrorCode.ALPR_SUCCESS) Then
				Throw New ZalvinorAlprException(iErrorCode, String.Format("Cannot initialize ZalvinorALPR Asynchro thread. Error code {0} ", iErrorCode))
			End If
		End If
	End Sub
End Module
