' Holds shared state for the whole process: fixed limits and names, the runner executable path,
' the client application name and a single logger. The logger is created only through
' CreateLogManager. Until that succeeds, AddLog and AddLogApp do nothing, and GetILogger returns
' Nothing. AddLog tags entries with the module's own application name, while AddLogApp lets the
' caller supply one.
Imports SyriRen

Friend Module GlobalVars
    Public Const MAX_RUNNERS As Integer = 64
    Public Const WAIT_TERMINATE_INSTANCE As Integer = 30000
    Public Const TIMEOUT_RUNNER_STATUS_CHECK As Integer = 120000
    Public Const WAIT_DATA_DISPATCHER_IDLE As Integer = 32
    Public Const GLOBAL_MUTEX_START_SYNCHRO As String = "B1E7934AF688217fFCB65C3HH3E9E27"
    Public Const VAXALPR_RUNNER As String = "TeltaTia.exe"

    Private _clientAppName As String = ""
    Private _logMng As ILogger = Nothing
    Private _appName As String = "VAXALPR_MANAGER"
    Private _logDirectory As String = ""
    Private _logNumDays As Integer = 0
    Private _runnerEXE As String = ""


    Public Sub CreateLogManager(log_directory As String,
                                log_ndays_history As Integer,
                                debug_mode As Boolean,
                                log_port_number As Integer)
        ' If the directory is Nothing or the day count is zero or less, nothing changes and any
        ' earlier logger stays. A later valid call replaces the logger and the stored settings.
        If Not log_directory Is Nothing And log_ndays_history > 0 Then
            _logDirectory = log_directory
            _logNumDays = log_ndays_history
            _logMng = Logger.GetILogger(log_directory, log_ndays_history, debug_mode, log_port_number)
        End If
    End Sub

    Property ClientAppName As String
        Get
            Return _clientAppName
        End Get

        Set(value As String)
            _clientAppName = value
        End Set
    End Property

    Property RunnerExeFile As String
        Get
            Return _runnerEXE
        End Get

        Set(value As String)
            _runnerEXE = value
        End Set
    End Property

    Public Function GetRunnerDir() As String
        Dim dir As String = ModSetDLLDir.GetDllDirectory()
        ' In Visual Basic a string compared with "= Nothing" is also true when it is empty, so
        ' both cases return "" and the result is never Nothing.
        If dir = Nothing Then
            Return ""
        Else
            Return dir
        End If
    End Function

    ReadOnly Property GetILogger As ILogger
        Get
            Return _logMng
        End Get
    End Property

    Public Sub AddLog(log_level As ZalvinorLogLevel, msg_log As String)
        If Not _logMng Is Nothing Then
            _logMng.Add(_appName, log_level, msg_log)
        End If
    End Sub

    Public Sub AddLogApp(app_name As String, log_level As ZalvinorLogLevel, msg_log As String)
        If Not _logMng Is Nothing Then
            _logMng.Add(app_name, log_level, msg_log)
        End If
    End Sub

    ReadOnly Property GetLogDirectory As String
        Get
            Return _logDirectory
        End Get
    End Property

    ReadOnly Property GetLogNumDaysKeepFiles As Integer
        Get
            Return _logNumDays
        End Get
    End Property

    Public Function GetTime() As Long
        ' DateTime ticks are 100-nanosecond units, so integer division by 10000 gives whole
        ' milliseconds of local time. For example, 10,000,000 ticks, one second, becomes 1000.
        Return DateTime.Now.Ticks \ 10000L
    End Function
End Module
