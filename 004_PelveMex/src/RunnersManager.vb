Option Explicit On
Imports SyriRen
''' <summary>
''' Class to manage the incoming runners, including threads
''' </summary>
''' <remarks></remarks>
Friend Class RunnersManager

#Region "Constants"

#End Region

#Region "Class Members"
    Private _procALPR As List(Of RunnerProcess)
    ''' <summary>
    ''' _mutex guards the Where, Any, Add and Remove calls on _procALPR.
    ''' </summary>
    Private _mutex As Object
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Initializes the lists of runners
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        _procALPR = New List(Of RunnerProcess)()
        _mutex = New Object()
    End Sub


    ''' <summary>
    ''' Get TCP port number for the commands channel to the new runner insatnce
    ''' </summary>
    ''' <param name="base_port_number">The parent/server port where the callback is expected</param>
    ''' <param name="engine_id">Identifier of the new instance</param>
    ''' <param name="console_port_number">The TCP port number for the callback of the console commands</param>
    ''' <returns>TRUE/FALSE on success/failure</returns>
    Public Function VerifyNetParameters(ByVal base_port_number As Integer, ByVal engine_id As Integer, ByRef console_port_number As Integer) As Boolean
        Dim str_message As String
        Dim bBusyPort As Boolean

		'Check if this instance ID is in use by another runner (It must be unique)
		If (GetRunner(engine_id) IsNot Nothing) Then
            GlobalVars.AddLog(ZalvinorLogLevel.LOG_ERROR, "Cannot launch ZalvinorALPR engine. The ID is in use")
			Return False
		End If

		'Check if using asychronous engine, but other/s instance/s is/are running with other ports working, then exit
		SyncLock _mutex
            ' Every tracked runner must share one base port. An empty list always passes.
            If _procALPR.Any(Function(x) x.GetPortNumberAsynchroServer <> base_port_number) Then
                GlobalVars.AddLog(ZalvinorLogLevel.LOG_ERROR, "All ZalvinorALPR engines running asynchronously must share the same Base Port Number")
                Return False
            End If
        End SyncLock

		'Find a free port number for the new asynchronous instance (console)
        bBusyPort = True
        ' The chosen port is not reserved here. It counts as busy only after StartProcess adds the
        ' runner.
        console_port_number = base_port_number + 1
        ' Count runners hold at most Count ports, so scanning Count+1 candidates from base+1 finds
        ' a free one. For example, with base 9000 and runners on 9001 and 9002, 9003 is chosen.
        For idx_port = console_port_number To console_port_number + _procALPR.Count
            'Check if a second port number is available for the new instance
            SyncLock _mutex
                bBusyPort = _procALPR.Any(Function(x) x.GetPortNumberCommandsConsole = idx_port)
            End SyncLock
            str_message = String.Format("Checking if port #{0} is busy....{1}", idx_port, bBusyPort)
            GlobalVars.AddLog(ZalvinorLogLevel.LOG_INFO, str_message)
            If (bBusyPort = False) Then
                console_port_number = idx_port
                Exit For
            End If
        Next

        If bBusyPort = True Then
            console_port_number = console_port_number + _procALPR.Count
            str_message = String.Format("Port #{0} assigned to this runner (commands)", console_port_number)
            GlobalVars.AddLog(ZalvinorLogLevel.LOG_INFO, str_message)
        End If
        Return True

    End Function


    ''' <summary>
    ''' Launch a new runner thread in non-blocking mode, and append the new instance reference to the tracker manager
    ''' </summary>
    ''' <param name="alpr_config_obj">The ALPR object initialized for this instance</param>
    ''' <param name="console_port_number">The listening port for incoming requests in the administration console</param>
    ''' <param name="mode">The visibility of the window after launching the new instance</param>
    ''' <param name="video_reconnect">If TRUE, connect inmediatelly to the video sources</param>
    ''' <returns>TRUE if the launch process was succesful, FALSE otherwise</returns>
    ''' <remarks></remarks>
    Public Function StartProcess(ByVal alpr_config_obj As AlprConfigDoc, ByVal console_port_number As Integer, ByVal log_port_number As Integer, ByVal runner_exe As String, ByVal mode As System.Diagnostics.ProcessWindowStyle, ByVal video_reconnect As Boolean) As Boolean

        Dim i_system_logged As Integer
        Dim str_log_directory As String
        Dim i_log_debug_level As Integer
        Dim i_reconnect_video As Integer
        Dim process_info As System.Diagnostics.ProcessStartInfo
        Dim str_arguments As String
        Dim runner_instance As RunnerProcess
        Dim proc As System.Diagnostics.Process

        'Set the console arguments in the launching command line
        i_system_logged = 0
        str_log_directory = ""
        i_log_debug_level = 0
        If Not (GlobalVars.GetILogger Is Nothing) Then
            str_log_directory = GlobalVars.GetLogDirectory
            i_system_logged = 1
            If (GlobalVars.GetILogger.IsDebug = True) Then
                i_log_debug_level = 1
            End If
        End If

        i_reconnect_video = 1
        If (video_reconnect = False) Then
            i_reconnect_video = 0
        End If
        ' New runners are refused only once more than 64 are tracked.
        If (_procALPR.Count > 64) Then
            GlobalVars.AddLog(ZalvinorLogLevel.LOG_ERROR, "Maximum number of Runner Instances reached, cannot add more")
            Return False
        End If

        'Launch the process
        'OK Path to exe and console args
        '<config_file> <system_logged> <log directory> <log_keep_num_days(>0?)> <log_debug_level >=1?> <console_port_number(>0?)> <log_port> <video_reconnect(auto)> <pid_manager_must_be_running)>
        process_info = New System.Diagnostics.ProcessStartInfo()
        process_info.FileName = runner_exe
        ' The argument order must match the runner's command line shown above. The config path and
        ' log directory are quoted so they may contain spaces. The last argument is this manager's
        ' process id.
        str_arguments = String.Format("""{0}"" {1} ""{2}"" {3} {4} {5} {6} {7} {8}", alpr_config_obj.GetAlprConfigFile, i_system_logged, str_log_directory, GlobalVars.GetLogNumDaysKeepFiles, i_log_debug_level, console_port_number, log_port_number, i_reconnect_video, System.Diagnostics.Process.GetCurrentProcess().Id)
        process_info.Arguments = str_arguments
        process_info.WindowStyle = mode
        proc = Process.Start(process_info)
        ' Only a process that has already exited by now is treated as a failed launch.
        If (proc.HasExited = True) Then
            proc.Dispose()
            Return False
        End If

        'Initialize the tracker object
        runner_instance = New RunnerProcess()
        runner_instance.Initialize(proc, alpr_config_obj, console_port_number, log_port_number)

        'Appended to the running instances
        SyncLock _mutex
            _procALPR.Add(runner_instance)
        End SyncLock

        Return True
    End Function

    ''' <summary>
    ''' Stop the ALPR engine instamce avoiding zombie processes in the clients
    ''' </summary>
    ''' <param name="vaxalpr_id">Identifier of the instance to terminate</param>
    ''' <returns>TRUE/FALSE on success/failure respectively</returns>
    ''' <remarks>If the target instance has different id (i.e. changed for the official release), or has already ended, this call will fail gracefully</remarks>
    Public Function StopProcess(ByVal vaxalpr_id As Integer) As Boolean
        Dim runner_aux As RunnerProcess = Nothing

        SyncLock _mutex
            ' SingleOrDefault throws if two runners share an ID. VerifyNetParameters rejects
            ' duplicate IDs before launch.
            runner_aux = _procALPR.Where(Function(x) x.ID = vaxalpr_id).SingleOrDefault()
        End SyncLock
        If (runner_aux Is Nothing) Then
            ' An unknown or already removed ID is not an error.
            Return True
        End If

        ' A runner leaves the list only after it has been terminated. On failure it stays tracked,
        ' and True is still returned.
        If (TerminateRunner(runner_aux) = True) Then
            SyncLock _mutex
                _procALPR.Remove(runner_aux)
            End SyncLock
        Else
            GlobalVars.AddLog(ZalvinorLogLevel.LOG_ERROR, "Error stopping ZalvinorALPR runner #id : " & vaxalpr_id.ToString())
        End If
        Return True
    End Function

    ''' <summary>
    ''' Terminate nicely all runners registered and still running
    ''' </summary>
    ''' <remarks>This gracefully kills any remaining ALPR instance running in the system. this is called before stopping the Manager</remarks>
    Public Sub Shutdown()
        GlobalVars.AddLog(ZalvinorLogLevel.LOG_INFO, "Shutting down runners...")
        ' Each tracked runner is stopped once. Only successful terminations shrink the list.
        Dim runners As List(Of RunnerProcess)
        SyncLock _mutex
            runners = _procALPR.ToList()
        End SyncLock
        For Each runner_item As RunnerProcess In runners
            Me.StopProcess(runner_item.ID)
        Next
        GlobalVars.AddLog(ZalvinorLogLevel.LOG_INFO, "All runners off...")
    End Sub

#End Region

#Region "Properties"
    Public Function GetNumRunners() As Integer
        Return _procALPR.Count
    End Function

    Public Function GetRunnerId(ByVal index_list As Integer) As Integer
        ' -1 is returned only for indexes past the end. A negative index reaches Item and throws.
        If (index_list < _procALPR.Count) Then
            Return _procALPR.Item(index_list).ID
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Return the runner registered and active under the unique identifier provided
    ''' </summary>
    ''' <param name="engine_id">The unique identifier of the instance required</param>
    ''' <returns>The runner instance if it is registered and active, NULL if it does not exist</returns>
    ''' <remarks></remarks>
    Public Function GetRunner(ByVal engine_id As Integer) As RunnerProcess
        Dim runner_aux As RunnerProcess
        SyncLock _mutex
            runner_aux = _procALPR.Where(Function(x) x.ID = engine_id).FirstOrDefault()
        End SyncLock
        Return runner_aux
    End Function

	''' <summary>
	''' Kill process externally
	''' </summary>
	''' <param name="alpr_id">Unique identifier of the process to terminate</param>
	''' <param name="proc">Process reference to kiill process</param>
	''' <returns>True if the process could be terminated, FALSE otherwise</returns>
	''' <remarks>If the process runs with R/W access and output data, such as text files, images, etc., 
	''' this termination will prevent data corruption</remarks>
	Private Function kill_process(ByVal alpr_id As Integer, ByVal proc As Process) As Boolean
		Try
            'Avoid zombie processes
            GlobalVars.AddLog(ZalvinorLogLevel.LOG_INFO, "Trying to terminate process...")
			' The process gets 30 s to exit after Kill. A timeout is raised as an exception so the
			' single catch logs it and returns False.
			proc.Kill()
			If proc.WaitForExit(30000) = True Then
                GlobalVars.AddLog(ZalvinorLogLevel.LOG_INFO, "Process for ZalvinorALPR ID " & alpr_id & " terminated with 'kill' OK!")
                Return True
            Else
                Throw New Exception("Could not terminate ZalvinorALPR ID " & alpr_id & ". Zombie process in the system!!")
            End If
        Catch ex_f As Exception
            GlobalVars.AddLog(ZalvinorLogLevel.LOG_ERROR, "Error terminating process. Exception handled killing process: " & ex_f.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Terminate remote process either in a nice way or forcing the termination
    ''' </summary>
    ''' <param name="runner">The runner object instance to be terminated</param>
    ''' <returns>True on succes, false on failure</returns>
    ''' <remarks></remarks>
    Private Function TerminateRunner(ByVal runner As RunnerProcess) As Boolean
        ' A runner that has already exited counts as terminated without contacting it.
        If (runner.Instance.HasExited = False) Then
            'Terminate the remote process
            GlobalVars.AddLog(ZalvinorLogLevel.LOG_INFO, "Shutting down runner " & runner.ID.ToString())
            Dim client As New SynchroClient()
            ' AndAlso waits up to 30 s only when the stop request succeeded. Otherwise, or if the
            ' wait times out, the process is killed.
            If (client.StopRunner(runner) = True) AndAlso (runner.Instance.WaitForExit(30000) = True) Then
                GlobalVars.AddLog(ZalvinorLogLevel.LOG_INFO, "Process for ZalvinorALPR ID " & runner.ID & " terminated under control OK!")
                Return True
            Else
                If (kill_process(runner.ID, runner.Instance) = False) Then
                    Return False
                End If
            End If

        End If
        Return True
    End Function

#End Region

End Class
