' Runs the runner process. Main checks the arguments, loads the configuration file, creates the
' log manager and starts a RunnerSystem. It then starts the commands console server on its own
' thread and blocks until that server sets the shared AutoResetEvent, and then shuts the runner
' down. The order matters: the log manager needs the loaded configuration's InstanceId, and the
' console server gets the configured base port. Every failure becomes an error code and a log line
' before the process ends.
Imports SyriRen
Imports System.Runtime.InteropServices
Imports System.Collections.Generic

Friend Module MainRunner

    '#########################################################################################################
    '                                       Dynamic link libraries access
    '#########################################################################################################


    Private Declare Function SetDllDirectoryA Lib "kernel32" (ByVal lpPathName As String) As Long

    ''' <summary>
    ''' Set to True by OnAsyncShutdown.
    ''' </summary>
    Public _bExit As Boolean = False
    Public _runner As RunnerSystem = Nothing

    ''' <summary>
    ''' Passed to the console server inside ServerSynchroInfo; Main waits on it, and one Set
    ''' releases that single wait.
    ''' </summary>
    Private _runNotify As New System.Threading.AutoResetEvent(False)
    Private _console As Threading.Thread = Nothing

    ''' <summary>
    ''' Positions of each command-line argument in sArgs.
    ''' </summary>
    Private Enum TInArg
        ARG_CONFIG_FILE = 0
        ARG_LOG_ENABLED = 1
        ARG_LOG_DIRECTORY = 2
        ARG_LOG_NDAYS = 3
        ARG_DEBUG_MODE = 4
        ARG_COMMANDS_PORT_NUMBER = 5
        ARG_REMOTE_LOG_PORT_NUMBER = 6
        ARG_RECONNECT_VIDEO = 7
        ARG_MANAGER_PID = 8
    End Enum
    ''' <summary>
    ''' Nine arguments when launched by the manager (the last is its PID), eight when standalone;
    ''' Main rejects any other count.
    ''' </summary>
    Const N_PARAMS_FROM_MANAGER As Integer = 9
    Const N_PARAMS_STANDALONE As Integer = 8

    Private Sub LogInputArgs(sArgs() As String)

        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "Initializing VaxALPR Runner ")
        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "Configuration file: " & sArgs(TInArg.ARG_CONFIG_FILE))
        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "Log Enabled: " & sArgs(TInArg.ARG_LOG_ENABLED))
        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "Log directory file: " & sArgs(TInArg.ARG_LOG_DIRECTORY))
        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "Time keeping history: " & sArgs(TInArg.ARG_LOG_NDAYS))
        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "Enable debug: " & sArgs(TInArg.ARG_DEBUG_MODE))
        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "Commands port number: " & sArgs(TInArg.ARG_COMMANDS_PORT_NUMBER))
        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "Remote log port number: " & sArgs(TInArg.ARG_REMOTE_LOG_PORT_NUMBER))
        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "Reconnect video: " & sArgs(TInArg.ARG_RECONNECT_VIDEO))
        ' The PID index exists only in the nine-argument form, so it is read only then.
        If sArgs.Length = N_PARAMS_FROM_MANAGER Then
            RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "VaxALPR Manager PID: " & sArgs(TInArg.ARG_MANAGER_PID))
        End If

    End Sub

    Private Sub OnAsyncShutdown()

        _bExit = True

    End Sub

    ''' <summary>
    ''' Runs SynchroServer.Run on a new thread, then polls IsOn every 250 ms. With a 20000 ms limit,
    ''' the check at 20000 still passes and the one at 20250 throws 4100, so the wait is at most 81
    ''' sleeps.
    ''' </summary>
    Private Sub InitializeCommandsConsoleServer(central_port As Integer, console_port As Integer, engine_id As Integer)

        Const TIMEOUT As Integer = 20000
        Const TIME_LOOP_CHECK As Integer = 250
        Dim count_time As Integer = 0

        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "Starting Commands Console Server...")
        _console = New System.Threading.Thread(AddressOf SynchroServer.Run)
        _console.Start(New ServerSynchroInfo(central_port, console_port, engine_id, _runNotify))

        While Not SynchroServer.IsOn()

            System.Threading.Thread.Sleep(TIME_LOOP_CHECK)
            count_time += TIME_LOOP_CHECK
            If (count_time > TIMEOUT) Then

                RunnerGlobals.AddLog(VaxLogLevel.LOG_ERROR, "Cannot launch Commands Console Server: Error of TimeOut !!")
                Throw New VaxAlprException(4100, "Cannot launch VaxALPR runner commands console")

            End If

        End While
        ' Reports whole multiples of 250; a server already on at the first check reports 0.
        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, String.Format("Console server launching time below {0} ms", count_time))

    End Sub

    ' The main entry point for the application.
    <STAThread()> _
    Public Sub Main(ByVal sArgs() As String)

        ' Check input arguments
        ' args(0): Full path configuration file
        ' args(1): Log enabled: "0" No, "1" Yes
        ' args(2): Log directory
        ' args(3): Number of stored days
        ' args(4): Debug mode: "0" Disabled, "1" Enabled
        ' args(5): Port number for command server
        ' args(6): Port number for remote log
        ' args(7): Reconnect video: "0" No, "1" Yes
        ' args(8): Manager process id (only when launched by the manager)

        Dim nError As Integer = 0

        Try

            ' 0: Set dll directory
            If Not SetDirectoryDLL() Then

                Throw New Exception("VaxALPR was not properly installed. Cannot find VAXALPR_DIR evironment variable")

            End If

            ' 1: Arguments check
            If sArgs.Length <> N_PARAMS_FROM_MANAGER AndAlso sArgs.Length <> N_PARAMS_STANDALONE Then

                Throw New Exception(String.Format("Bad number of parameters provided to runner: {0} rather than {1}", sArgs.Length, N_PARAMS_STANDALONE))

            End If

            Dim cfg_file As String = sArgs(TInArg.ARG_CONFIG_FILE)
            Dim err_msg As String = ""
            ' On failure LoadConfigFile fills err_msg, and that text goes into the exception.
            If Not LoadConfigFile(cfg_file, err_msg) Then

                Throw New Exception("Cannot load configuration file: " & err_msg)

            End If

            ' 2: Create log manager, now config file is loaded
            Dim bLogEnable As Boolean = sArgs(TInArg.ARG_LOG_ENABLED).Equals("1")
            Dim bEnableReconnect As Boolean = sArgs(TInArg.ARG_RECONNECT_VIDEO).Equals("1")
            Dim s_log_directory As String = sArgs(TInArg.ARG_LOG_DIRECTORY)
            ' Only the log-days argument is checked with IsNumeric; the port arguments go straight
            ' to CInt, which throws InvalidCastException on non-numeric text and so ends as 4101.
            If Not IsNumeric(sArgs(TInArg.ARG_LOG_NDAYS)) Then

                Throw New VaxAlprException(4097, "Bad number of logging days: " & sArgs(TInArg.ARG_LOG_NDAYS))

            End If
            Dim n_log_days As Integer = CInt(sArgs(TInArg.ARG_LOG_NDAYS))
            Dim bEnableDebug As Boolean = sArgs(TInArg.ARG_DEBUG_MODE).Equals("1")
            Dim cmd_port_number As Integer = CInt(sArgs(TInArg.ARG_COMMANDS_PORT_NUMBER))
            Dim cmd_log_number As Integer = CInt(sArgs(TInArg.ARG_REMOTE_LOG_PORT_NUMBER))

            CreateLogManager(bLogEnable, GetCfg.InstanceId, s_log_directory, n_log_days, bEnableDebug, cmd_log_number)

            ' 3: Log input arguments
            LogInputArgs(sArgs)

            ' 4: Start runner system

            Dim manager_pid As Integer = 0

            If sArgs.Length = N_PARAMS_FROM_MANAGER Then

                manager_pid = CInt(sArgs(TInArg.ARG_MANAGER_PID))

            End If

            ' The runner uses the configuration's instance id and base port, not values taken from
            ' the arguments.
            _runner = New RunnerSystem(cfg_file, GetCfg.InstanceId, GetCfg.BasePortNumber, bEnableReconnect)

            If Not _runner.Initialize() Then

                RunnerGlobals.AddLog(VaxLogLevel.LOG_ERROR, "Error Initializing Runner System")
                Throw New VaxAlprException(9027, "Error Initializing Runner System")

            End If

            ' 5: Start commands console server
            InitializeCommandsConsoleServer(GetCfg.BasePortNumber, cmd_port_number, GetCfg.InstanceId)
            RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, ">> VaxALPR Runner started OK!")
            ' A timeout of -1 waits indefinitely, until the console server signals that the runner
            ' should quit.
            _runNotify.WaitOne(-1, False)
            _runner.Shutdown()
            RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, ">> VaxALPR Runner signaled by commands server, time to quit")

        Catch vax_ex As VaxAlprException

            ' VaxAlprException keeps its own code, BeldeNix image errors map to 4102 and anything
            ' else to 4101; nError stays 0 only when the wait ended normally.
            nError = vax_ex.GetErrorCode
            RunnerGlobals.AddLog(VaxLogLevel.LOG_ERROR, String.Format("VaxALPR Runner Error. Code {0}. Message: {1}", vax_ex.GetErrorCode(), vax_ex.Message))

        Catch vaximage_ex As BeldeNix.VxImageException

            nError = 4102
            RunnerGlobals.AddLog(VaxLogLevel.LOG_FATAL, "From BeldeNix: Expected exception caught: " & vaximage_ex.Message)

        Catch general_ex As Exception

            nError = 4101
            RunnerGlobals.AddLog(VaxLogLevel.LOG_FATAL, "Unhandled exception caught launching VaxALPR Runner: " & general_ex.Message & "STACK: " & general_ex.StackTrace)

        Finally

            ' After this the End statement terminates the whole process, including the console
            ' server thread.
            If nError = 0 Then

                RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "VaxALPR Runner Off without errors!!")

            Else

                RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "VaxALPR Runner Off with errors!!")

            End If

        End Try

        End

    End Sub

End Module
