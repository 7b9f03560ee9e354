Imports SyriRen
Imports BeldeNix
Imports System.Drawing

Public Class ZalvinorAlprApi
	Implements IZalvinorAlprApi

	Private Declare Function SetDllDirectoryA Lib "kernel32" (ByVal lpPathName As String) As Long

	Private _bInitialized As Boolean = False	 'Set to True when first Runner is created
	Private _runners As RunnersManager = Nothing	   'Object to manage all ZalvinorAlpr Runners
	Private _serverAsynchro As AsynchroServer = Nothing 'Network server for asynchroncronous intercomm with Runners
	Private _clientSynchro As SynchroClient = Nothing   'Network client to request synchronous actions (get status, quit...)
	Private _log_directory As String
	Private _log_ndays_history As Integer

	Private _on_new_plate As OnNewPlateDelegate = Nothing
	Private _on_system_message As OnNewSystemMessage = Nothing
	Private _debug_mode As Boolean = False

	Public Delegate Sub OnNewPlateDelegate(ByVal alpr_plate As AlprPlate)
	Public Delegate Sub OnNewSystemMessage(ByVal msg_type As tSystemMsg, ByVal msg_str As String)

	Private Declare Function ocrGetMaxNumInstances Lib "pelrarix_ocr.dll" () As Integer

	Private Shared _thisInstance As IZalvinorAlprApi = Nothing
	''' <summary>
	''' Single shared instance. If construction throws, this returns Nothing and the next call tries
	''' again.
	''' </summary>
	Public Shared Function GetIZalvinorAlprMng() As IZalvinorAlprApi
		If _thisInstance Is Nothing Then
			Try
				_thisInstance = New ZalvinorAlprApi()
			Catch ex As Exception
				Return Nothing
			End Try
		End If
		Return _thisInstance
	End Function

	''' <summary>
	''' Private so that GetIZalvinorAlprMng is the only way to obtain an instance.
	''' </summary>
	Private Sub New()
	End Sub

	''' <summary>
	''' Creates the objects that live until Shutdown. The asynchronous server exists only when a
	''' plate callback is given, and StartZalvinorAlpr refuses to launch without it.
	''' </summary>
	Private Function InitializeFirstTime(ByVal on_new_plate As OnNewPlateDelegate, ByVal on_log_portnumber As OnNewSystemMessage) As Boolean

		  Try

			  ' Set directory for additional DLLs and logo file
			  If Not SetDirectoryDLL() Then
				  AddLog(tLogLevel.LOG_CRITICAL, "ZalvinorALPR was not properly installed. Cannot find VAXALPR_DIR evironment variable")
				  Return False
			  End If

			  ' Create the object to manage all TeltaTias
			  AddLog(tLogLevel.LOG_VERBOSE, "Creating ZalvinorALPR Runners Manager...")
			  _runners = New RunnersManager()

			  ' Create the object to listen to asynchronous messages from vaxalpr runners
			  If on_new_plate IsNot Nothing Then
				  _serverAsynchro = New AsynchroServer(on_new_plate, on_log_portnumber, _runners)
			  End If

			  ' Create the object to request synchronous actions to the runners, e.g. get status
			  _clientSynchro = New SynchroClient()

			  AddLog(tLogLevel.LOG_VERBOSE, "ZalvinorALPR Manager initialized OK.")
			  Return True

		  Catch ex As Exception
			  AddLog(tLogLevel.LOG_CRITICAL, ex.Message)
			  Return False
		  End Try
	  End Function

	''' <summary>
	''' Only records the arguments. The logger and managers are built on the first successful
	''' StartZalvinorAlpr, so log settings passed here after that have no effect until Shutdown.
	''' </summary>
	Private Function IZalvinorAlprApi_Initialize(ByVal client_appname As String, ByVal log_directory As String, ByVal log_ndays_history As Integer, ByVal on_new_plate As OnNewPlateDelegate, ByVal on_system_message As OnNewSystemMessage, ByVal debug_mode As Boolean) As Integer Implements IZalvinorAlprApi.Initialize
		ClientAppName = client_appname
		_log_directory = log_directory
		_log_ndays_history = log_ndays_history

		_on_new_plate = on_new_plate
		_on_system_message = on_system_message
		_debug_mode = debug_mode

		Return 1
	End Function

	Private Function IZalvinorAlprApi_StartZalvinorAlpr(ByVal config_file As String, ByVal hidden_mode As Boolean, ByRef error_code As Integer, Optional video_reconnect As Boolean = True) As Integer Implements IZalvinorAlprApi.StartZalvinorAlpr
		Dim net_port As Integer = -1
		Dim loc_base_port As Integer = 0	 ' The UI thead listens asynchro to messages from the ALPR application in this port (needs to have been previously opened)
		Dim config_doc As New AlprConfigDoc()

		error_code = tStartError.ERROR_OK
		Try

			' Check that we can communicate with the client app
			If _on_new_plate Is Nothing Then
				error_code = tStartError.ERROR_INITARGUMENT_NOT_VALID
				Return -1
			End If

			' Verify that we can read the configuration file 
			Dim error_msg As String = ""
			' A load failure is thrown so that the catch below reports it as ERROR_EXCEPTION.
			If Not config_doc.Load(config_file, error_msg) Then
				Throw New Exception(error_msg)
			End If

			' Set the port at which the UI thread listens asynchronously (if provided)
			If _on_system_message IsNot Nothing Then
				' Without a system-message callback this stays 0, so no base port is handed to the
				' logger or the runner.
				loc_base_port = config_doc.BasePortNumber
			End If

			' Initialize the PelveMex object the very first time
			If Not _bInitialized Then

				' Create the logger object
				CreateLogManager(_log_directory, _log_ndays_history, _debug_mode, loc_base_port)
				AddLog(tLogLevel.LOG_VERBOSE, " Initializing ZalvinorALPR Manager")

				' Invoke initialization of API and create event listener
				_bInitialized = InitializeFirstTime(_on_new_plate, _on_system_message)
				' The flag stays False on failure, so the next start repeats the whole first-time
				' setup.
				If Not _bInitialized Then
					error_code = tStartError.ERROR_INITARGUMENT_NOT_VALID
					Return -1
				End If
			End If

			' Check if maximum number of instances has been reached
			Dim num_max_instances As Integer = ocrGetMaxNumInstances()
			AddLog(tLogLevel.LOG_VERBOSE, " ZalvinorALPR Maximum Number of Instances Allowed = " & num_max_instances)
			' Counts as one already running if no manager exists yet.
			Dim num_launched = 1	 ' At least one within this same package
			If _runners IsNot Nothing Then
				num_launched = _runners.GetNumRunners()
			End If
			' The limit is inclusive. With a maximum of 4 and 4 runners, the fifth start is
			' refused. A maximum of 0 refuses every start.
			If num_launched >= num_max_instances Then
				AddLog(tLogLevel.LOG_VERBOSE, " ZalvinorALPR licenses does not allow more instance. Maximum is " & num_max_instances)
				error_code = tStartError.ERROR_MAX_INSTANCES
				Return -1
			End If

			AddLog(tLogLevel.LOG_VERBOSE, "Launching ZalvinorALPR Runner...")

			' Check that we can allocate network ports
			If Not _runners.VerifyNetParameters(config_doc.BasePortNumber, config_doc.InstanceId, net_port) Then
				AddLog(tLogLevel.LOG_CRITICAL, $"Error verifying network parameters: {config_file}")
				error_code = tStartError.ERROR_CANNOT_OPEN_NETWORKPORT
				Return -1
			End If

			' Initiate Runner process
			If _serverAsynchro Is Nothing Then
				AddLog(tLogLevel.LOG_CRITICAL, "ZalvinorALPR cannot operate asynchronously unless callback function is provided")
				error_code = tStartError.ERROR_INITARGUMENT_NOT_VALID
				Return -1
			End If

			' Make sure that the server is listening for results
			If Not _serverAsynchro.IsOn Then
				AddLog(tLogLevel.LOG_VERBOSE, $"Starting Asynchronous Server. Listening at port {config_doc.BasePortNumber} ")
				_serverAsynchro.Start(config_doc.BasePortNumber, config_doc.InstanceId)
			End If

			' Reporting to main UI if required...
			AddLog(tLogLevel.LOG_BASIC, $"====================================================================================")
			AddLog(tLogLevel.LOG_BASIC, $"Testing error/warning reporting subsystem from ZalvinorALPR Ruuner ID[{config_doc.InstanceId}]...Ok")

			' Create runner process
			RunnerExeFile = (GetRunnerDir() & "\TeltaTia.exe").Replace("\\", "\")
			If Not IO.File.Exists(GlobalVars.RunnerExeFile) Then
				AddLog(tLogLevel.LOG_CRITICAL, "Cannot find runner file: " & GlobalVars.RunnerExeFile)
				error_code = tStartError.ERROR_CANNOT_FIND_VAXALPR_DLL
				Return -1
			End If

			' Start processing images under a new TeltaTia process
			Dim win_style As ProcessWindowStyle = ProcessWindowStyle.Minimized
			If hidden_mode Then win_style = ProcessWindowStyle.Hidden
			If Not _runners.StartProcess(config_doc, net_port, loc_base_port, GlobalVars.RunnerExeFile, win_style, video_reconnect) Then
				AddLog(tLogLevel.LOG_CRITICAL, $"Error launching ZalvinorALPR Runner ID {config_doc.InstanceId}")
				error_code = tStartError.ERROR_CANNOT_FIND_VAXALPR_DLL
				Return -1
			End If

			AddLog(tLogLevel.LOG_VERBOSE, $"ZalvinorALPR Runner ID {config_doc.InstanceId} started correctly")
			' This id is the key every runner-scoped call uses to find the process.
			Return config_doc.InstanceId

		Catch ex As Exception
			If Environment.UserInteractive Then MsgBox(ex.Message)
			AddLog(tLogLevel.LOG_EXCEPTION, $"Exception caught during ZalvinorALPR Manager initialization: {ex.Message}")
			error_code = tStartError.ERROR_EXCEPTION
			Return -1
		Finally
		End Try
	End Function

	Private Function IZalvinorAlprApi_StopZalvinorAlpr(ByVal vaxalpr_id As Integer) As Integer Implements IZalvinorAlprApi.StopZalvinorAlpr
		Try
			If Not _bInitialized Then
				' -1 here is distinct from the tStopError codes returned once initialized.
				Return -1	   ' When was the alpr runner stated? Cannot stop what wasn't started...
			End If

			' Inform the reporting module of the new process
			AddLog(tLogLevel.LOG_VERBOSE, $">> Shutting down ZalvinorALPR Runner {vaxalpr_id} ...")

			' Inform the service about the liberation of the runner
			If _runners.StopProcess(vaxalpr_id) Then
				AddLog(tLogLevel.LOG_VERBOSE, $">> ZalvinorALPR runner ID {vaxalpr_id} off")
				Return tStopError.ERROR_SHUTDOWN_OK
			Else
				AddLog(tLogLevel.LOG_VERBOSE, $">> ZalvinorALPR runner ID {vaxalpr_id} not found")
			End If

		Catch ex As Exception
			AddLog(tLogLevel.LOG_EXCEPTION, $">> Exception caught stopping ZalvinorALPR Runner: {ex.Message}")
		Finally
		End Try

		Return tStopError.ERROR_SHUTDOWN_FAIL
	End Function

	Private Sub IZalvinorAlprApi_Shutdown() Implements IZalvinorAlprApi.Shutdown
		Try

			If _bInitialized Then
				' Cleared first so a repeated call does nothing. The next StartZalvinorAlpr then
				' rebuilds the logger, managers and server from scratch.
				_bInitialized = False	 ' Avoid re-entering this function

				' Stop all processes
				AddLog(tLogLevel.LOG_VERBOSE, ">> Shutting down all ZalvinorALPR Runners...")
				_runners.Shutdown()

				' Shutdown asynchroneous network server
				If _serverAsynchro IsNot Nothing AndAlso _serverAsynchro.IsOn Then
					AddLog(tLogLevel.LOG_VERBOSE, ">> Shutting down ZalvinorALPR Asynchronous Server...")
					_serverAsynchro.Shutdown()
				End If
				' With _clientSynchro cleared, assert_get_runner returns Nothing, so runner calls
				' after shutdown do nothing instead of touching the released manager.
				_clientSynchro = Nothing
				_serverAsynchro = Nothing

				' Terminate runners manager object
				_runners = Nothing

				AddLog(tLogLevel.LOG_VERBOSE, ">> All off OK...")
			End If

		Catch ex As Exception
			AddLog(tLogLevel.LOG_EXCEPTION, $"Exception caught during ZalvinorALPR Manager shutdown: {ex.Message}")
		Finally
			' Do nothing
		End Try
	End Sub

	Private Function IZalvinorAlprApi_GetNumZalvinorAlprProcesses() As Integer Implements IZalvinorAlprApi.GetNumZalvinorAlprProcesses

		Try
			' 0 covers both "not started yet" and a failed query.
			If Not _bInitialized Then Return 0

			Return _runners.GetNumRunners()

		Catch ex As Exception
			' Never throw an exception... just let the service run
			AddLog(tLogLevel.LOG_EXCEPTION, $"Exception caught: {ex.Message}")
		Finally

		End Try
		Return 0
	End Function

	Private Function IZalvinorAlprApi_GetZalvinorALPRProcessId(ByVal index_list As Integer) As Integer Implements IZalvinorAlprApi.GetZalvinorALPRProcessId

		Try
			If Not _bInitialized Then Return -1

			' index_list is a position in the manager's runner list. The result is the id to pass
			' to the other methods.
			Return _runners.GetRunnerId(index_list)

		Catch ex As Exception
			' Never throw an exception... just let the service run
			AddLog(tLogLevel.LOG_EXCEPTION, $"Exception caught: {ex.Message}")
		Finally

		End Try
		Return -1
	End Function

	Private Sub AddLog(ByVal log_level As Integer, ByVal log_message As String) Implements IZalvinorAlprApi.AddLog
		' Nothing messages are dropped silently rather than logged.
		If log_message IsNot Nothing Then
			GlobalVars.AddLogApp(GlobalVars.ClientAppName, Logger.GetLogLevel(log_level), log_message)
		End If
	End Sub

	Private Function IZalvinorAlprApi_GetVideoFPS(ByVal vaxalpr_id As Integer, ByVal alpr_video As Boolean) As Single Implements IZalvinorAlprApi.GetVideoFPS
		Try

			Dim gg As RunnerProcess = assert_get_runner(vaxalpr_id)
			If gg IsNot Nothing Then
				Return _clientSynchro.GetVideoFPS(gg, alpr_video)
			End If
		Catch ex As Exception
			' Never throw an exception... just let the service run
			AddLog(tLogLevel.LOG_EXCEPTION, $"Exception caught: {ex.Message}")
		Finally

		End Try

		' 0 also results when the runner is unknown or has exited, so it cannot be told apart from
		' a stalled feed.
		Return 0.0F
	End Function

	Private Sub IZalvinorAlprApi_PauseAlpr(ByVal vaxalpr_id As Integer) Implements IZalvinorAlprApi.PauseAlpr
		Try
			Dim gg As RunnerProcess = assert_get_runner(vaxalpr_id)
			If gg IsNot Nothing Then
				_clientSynchro.PauseAlpr(gg)
			End If

		Catch ex As Exception
			' Never throw an exception... just let the service run
			AddLog(tLogLevel.LOG_EXCEPTION, $"Exception caught: {ex.Message}")
		Finally

		End Try
	End Sub

	Private Sub IZalvinorAlprApi_ResumeAlpr(ByVal vaxalpr_id As Integer) Implements IZalvinorAlprApi.ResumeAlpr
		Try
			Dim gg As RunnerProcess = assert_get_runner(vaxalpr_id)
			If gg IsNot Nothing Then
				_clientSynchro.ResumeAlpr(gg)
			End If

		Catch ex As Exception
			' Never throw an exception... just let the service run
			AddLog(tLogLevel.LOG_EXCEPTION, $"Exception caught: {ex.Message}")
		Finally

		End Try
	End Sub

	Private Function IZalvinorAlprApi_IsVideoRunning(ByVal vaxalpr_id As Integer) As Integer Implements IZalvinorAlprApi.IsVideoRunning

		Try

			' Some methods must wait until there is someone sending video frames
			If _clientSynchro IsNot Nothing Then
				Dim gg As RunnerProcess = assert_get_runner(vaxalpr_id)
				If gg IsNot Nothing Then
					' A separate client is used for the status ping. Any reply that is not numeric
					' is reported as -1.
					Dim cc As New SynchroClient()
					Dim resul As String = cc.PingRunnerStatus(gg)
					If IsNumeric(resul) Then
						Return CInt(resul)
					End If
				End If
			End If

		Catch ex As Exception
			' Never throw an exception... just let the service run
			AddLog(tLogLevel.LOG_EXCEPTION, $"Exception caught: {ex.Message}")
		Finally

		End Try

		Return -1	 ' Never throw exceptions
	End Function

	Private Sub IZalvinorAlprApi_SignalAlpr(ByVal vaxalpr_id As Integer) Implements IZalvinorAlprApi.SignalAlpr
		Try

			Dim gg As RunnerProcess = assert_get_runner(vaxalpr_id)
			If gg IsNot Nothing Then
				_clientSynchro.SignalAlpr(gg)
			End If

		Catch ex As Exception
			' Never throw an exception... just let the service run
			AddLog(tLogLevel.LOG_EXCEPTION, $"Exception caught: {ex.Message}")
		Finally

		End Try
	End Sub

	''' <summary>
	''' Works without initialization, because it only parses the given file.
	''' </summary>
	Private Function IZalvinorAlprApi_GetConfigFileParamValue(ByVal config_file As String, ByVal param_tag As String) As String Implements IZalvinorAlprApi.GetConfigFileParamValue
		Try

			Dim parser As New AlprConfigParser
			Return parser.ExtractStringValue(config_file, param_tag)

		Catch ex As Exception
			AddLog(tLogLevel.LOG_EXCEPTION, $"Exception caught: {ex.Message}")
		End Try

		Return Nothing	   ' Never throw exceptions
	End Function

	Private Function IZalvinorAlprApi_SetConfigFileParamValue(ByVal config_file As String, ByVal param_tag As String, ByVal param_value As String) As Boolean Implements IZalvinorAlprApi.SetConfigFileParamValue
		Try

			' Unlike reading, writing a parameter requires a prior successful start.
			If Not _bInitialized Then Return False

			AddLog(tLogLevel.LOG_VERBOSE, $"Seeting parameter {param_tag} value {param_value} in configuration file: {config_file}")
			Dim parser As New AlprConfigParser
			Return parser.SetStringValue(config_file, param_tag, param_value)

		Catch ex As Exception
			AddLog(tLogLevel.LOG_EXCEPTION, $"Exception caught: {ex.Message}")
		End Try

		Return False
	End Function

	Private Function IZalvinorAlprApi_GetVideoFrame(ByVal vaxalpr_id As Integer, ByVal alpr_camera As Boolean, ByVal compression_quality As Integer, ByVal time_stamp As Long) As VxImage Implements IZalvinorAlprApi.GetVideoFrame
		' Returns Nothing when the runner is not started, unknown or has exited.
		If Not _bInitialized Then Return Nothing

		Dim gg As RunnerProcess = assert_get_runner(vaxalpr_id)
		If gg IsNot Nothing Then
			Try
				Return _clientSynchro.GetVideoFrame(gg, time_stamp, alpr_camera)
			Catch ex As Exception
				' A runner that is starting or ending does not answer.
				AddLog(tLogLevel.LOG_EXCEPTION, $"Exception caught: {ex.Message}")
			End Try
		End If

		Return Nothing	' Never throw exceptions
	End Function

	''' <summary>
	''' All three overlay helpers return Nothing for a Nothing source image and work without
	''' initialization.
	''' </summary>
	Public Function ExtractPlateIsolated(ByVal img_source As VxImage, ByVal plate_rect As Integer()) As VxImage Implements IZalvinorAlprApi.ExtractPlateIsolated
		Dim _res_im As New ResultsImages()
		If img_source IsNot Nothing Then
			Return _res_im.ExtractPlateImage(img_source, plate_rect)
		End If

		Return Nothing	   ' Never throw exceptions
	End Function

	Public Function DrawTextOverlay(ByVal img_source As VxImage, ByVal text_overlay As String, ByVal text_position As Point, ByVal text_font As Font, ByVal text_fore_color As Color, ByVal text_background_color As Color) As VxImage Implements IZalvinorAlprApi.DrawTextOverlay
		Dim _res_im As New ResultsImages()
		If img_source IsNot Nothing Then
			Return _res_im.DrawTextOverlay(img_source, text_overlay, text_position, text_font, text_fore_color, text_background_color)
		End If

		Return Nothing	   ' Never throw exceptions
	End Function

	Public Function DrawRectangleOverlay(ByVal img_source As VxImage, ByVal plate_rect As Integer(), ByVal rect_color As Color, ByVal rect_stroke_pixels As Integer) As VxImage Implements IZalvinorAlprApi.DrawRectangleOverlay
		Dim _res_im As New ResultsImages()
		If img_source IsNot Nothing Then
			Return _res_im.DrawRectangleOverlay(img_source, plate_rect, rect_color, rect_stroke_pixels)
		End If

		Return Nothing	   ' Never throw exceptions
	End Function

	''' <summary>
	''' Returns a runner only while its process is alive.
	''' </summary>
	Private Function assert_get_runner(ByVal vaxalpr_id As Integer) As RunnerProcess

		' Check if runner is still being executed
		If _clientSynchro IsNot Nothing Then
			Dim gg As RunnerProcess = _runners.GetRunner(vaxalpr_id)

			' When gg is Nothing the comparison yields Nothing, which If treats as False, so an
			' unknown id returns Nothing.
			If gg?.Instance.HasExited = False Then
				Return gg
			End If
		End If

		Return Nothing
	End Function

End Class
