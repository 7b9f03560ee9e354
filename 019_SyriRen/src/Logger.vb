' Provides one process-wide ILogger on top of NLog and sends a copy of warnings and errors to a
' local listener over the message protocol. GetILogger must run first. It stores the directory,
' history length and port in shared fields and creates the single instance. If NLog has no
' configuration yet, it also builds one with file and console targets. Add maps each application
' level to an NLog level and writes "source <=> message". It passes warning, error and fatal
' entries to AddRemoteLog, which splits that text apart, wraps it in a MsgString and sends it to
' 127.0.0.1.
Imports System.Text.RegularExpressions
Imports NLog
Imports NLog.Config
Imports NLog.Targets
Imports NLog.Layouts




Public Class Logger : Implements ILogger
    Private Shared _thisInstance As ILogger
    Private _debug As Boolean = False
    ''' <summary>
    ''' Held while initializing and for each whole Add call, so entries and forwards from several
    ''' threads are handled one at a time.
    ''' </summary>
    Private Shared _locker As New Object
    Private Shared _logDir As String = Nothing
    Private Shared _daysHistory As Integer = 0
    ''' <summary>
    ''' Zero or below turns remote forwarding off.
    ''' </summary>
    Private Shared _logPortNumber As Integer = 0

    Private Shared _log As NLog.Logger = NLog.LogManager.GetCurrentClassLogger()

    ''' <summary>
    ''' Only the first successful call takes effect; later calls return that instance and ignore
    ''' their arguments. A days_history below 1 or a Nothing directory returns Nothing and stores no
    ''' instance, so a later call can still succeed.
    ''' </summary>
    Public Shared Function GetILogger(log_directory As String, days_history As Integer, ct_debug As Boolean, log_port_number As Integer) As ILogger
        SyncLock _locker
            If _thisInstance Is Nothing Then
                _logDir = log_directory
                _logPortNumber = log_port_number
                If (days_history < 1 Or _logDir Is Nothing) Then
                    Return Nothing
                End If
                _daysHistory = days_history
                _thisInstance = New Logger(ct_debug)
                _log = NLog.LogManager.GetCurrentClassLogger()
                ' A configuration that NLog has already loaded is kept, and none of the targets
                ' built below are added.
                If (NLog.LogManager.Configuration Is Nothing) Then
                    NLog.LogManager.Configuration = CreateLogConfiguration()
                End If

            End If
        End SyncLock
        Return _thisInstance
    End Function


    ''' <summary>
    ''' The codes are not in severity order, since 5 is warning. Any other value, e.g. 0 or 6, falls
    ''' back to debug.
    ''' </summary>
    Public Shared Function GetLogLevel(log_level As Integer) As ZalvinorLogLevel
        Select Case log_level
            Case 1 : Return ZalvinorLogLevel.LOG_DEBUG
            Case 2 : Return ZalvinorLogLevel.LOG_INFO
            Case 3 : Return ZalvinorLogLevel.LOG_ERROR
            Case 4 : Return ZalvinorLogLevel.LOG_FATAL
            Case 5 : Return ZalvinorLogLevel.LOG_WARNING
            Case Else
                Return ZalvinorLogLevel.LOG_DEBUG
        End Select
    End Function
    Private Sub New(ct_debug As Boolean)
        _debug = ct_debug
    End Sub

    Public Sub Add(app_source As String, level As ZalvinorLogLevel, log_msg As String) Implements ILogger.Add
        SyncLock _locker
            Dim log_level As LogLevel
            Select Case level
                Case ZalvinorLogLevel.LOG_DEBUG
                    log_level = LogLevel.Debug
                    ' Debug mode promotes debug entries to Info, the only level the built-in rules
                    ' write to the debug/info file; otherwise those entries match no built-in
                    ' rule.
                    If (_debug) Then
                        log_level = LogLevel.Info
                    End If
                Case ZalvinorLogLevel.LOG_INFO
                    log_level = LogLevel.Info
                Case ZalvinorLogLevel.LOG_ERROR
                    log_level = LogLevel.Error
                Case ZalvinorLogLevel.LOG_FATAL
                    log_level = LogLevel.Fatal
                Case ZalvinorLogLevel.LOG_WARNING
                    log_level = LogLevel.Warn
                ' Trace marks an unknown level; such entries are neither logged nor forwarded.
                Case Else
                    log_level = LogLevel.Trace
            End Select

            ' AddRemoteLog splits on this separator, so a log_msg that itself contains "<=>" is
            ' forwarded with source "unknown", camera "0" and empty text.
            Dim msg As String = Trim(app_source) & " <=> " & log_msg
            If (log_level <> LogLevel.Trace) Then
                _log.Log(log_level, msg)
            End If
            If ((log_level = LogLevel.Error Or log_level = LogLevel.Fatal Or log_level = LogLevel.Warn) And _logPortNumber > 0) Then
                AddRemoteLog(msg, log_level)
            End If
        End SyncLock
    End Sub

    Public Function IsDebug() As Boolean Implements ILogger.IsDebug
        Return _debug
    End Function

    ''' <summary>
    ''' Rebuilds a formatted entry as
    ''' timestamp&lt;=&gt;level&lt;=&gt;source&lt;=&gt;camera&lt;=&gt;text and sends it as a
    ''' MSGOUT_MESSAGE to the loopback port given at initialization.
    ''' </summary>
    Private Sub AddRemoteLog(msg_log As String, log_level As LogLevel)
        Dim apk_name As String = "unknown"
        Dim cam_id As String = "0"
        Dim log_msg As String = ""
        Dim curr_time As Date = Date.Now
        ' Local time as hour, minute, second, day and month with two digits each, then a
        ' four-digit year: 14 digits with no separators.
        Dim timeStamp As String = String.Format("{0:00}{1:00}{2:00}{3:00}{4:00}{5:0000}", curr_time.Hour, curr_time.Minute, curr_time.Second, curr_time.Day, curr_time.Month, curr_time.Year)
        Dim msg_level As String = "warning"
        If (log_level = LogLevel.Error Or log_level = LogLevel.Fatal) Then
            msg_level = "error"
        End If
        ' Example: "Cam_Front_3 <=> plate lost" gives source "Cam_Front", camera "3" and text
        ' "plate lost". A last part that is not numeric, as in "Gate", keeps the whole source and
        ' camera "0".
        Dim app_msg_values As String() = Regex.Split(msg_log, "\s*<=>\s*")
        If (app_msg_values.Length = 2) Then
            Dim apk_values As String() = Regex.Split(app_msg_values(0), "\s*_\s*")
            If (IsNumeric(apk_values(apk_values.Length - 1))) Then
                cam_id = apk_values(apk_values.Length - 1)
                apk_name = apk_values(0)
                For i As Integer = 1 To apk_values.Length - 2
                    apk_name += "_" & apk_values(i)
                Next

            Else
                apk_name = app_msg_values(0)
            End If
            log_msg = app_msg_values(1)
        End If
        Dim log_for_remote As String = String.Format("{0}<=>{1}<=>{2}<=>{3}<=>{4}", timeStamp, msg_level, apk_name, cam_id, log_msg)

        Dim start_runner_req As MsgString = New MsgString(TypeNetMessage.MSGOUT_MESSAGE, log_for_remote)
        Try
            Dim sync_comm As New AsyncComm()
            sync_comm.SendAsync("127.0.0.1", _logPortNumber, MsgBase.Encode(start_runner_req))
        Catch ex As Exception
            ' A failed send is logged directly through NLog, not through Add, so it cannot start
            ' another forward.
            _log.Log(LogLevel.Error, "AddRemoteLog() Error: " & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' This function sets the path of the log file accoring to the passed directory. If user did not provide a log file location,
    ''' the application will set a default path to save the logs.
    ''' </summary>
    ''' <param name="theTarget"></param>
    ''' <remarks></remarks>

    Private Shared Sub SetTargetFileProperties(ByRef theTarget As FileTarget)
        Dim dir_path As String = "${basedir}/logs/"
        If (_logDir IsNot Nothing) Then
            ' Normalizes to forward slashes with one trailing slash: "C:\logs\" becomes
            ' "C:/logs//" and then "C:/logs/".
            dir_path = (_logDir.Replace("\", "/") & "/").Replace("//", "/")
            ' Collapsing "//" also shortens a UNC-style prefix, so one slash is put back:
            ' "\\host\share" becomes "/host/share/" and then "//host/share/".
            If (_logDir.Replace("\", "/").StartsWith("//")) Then dir_path = "/" & dir_path
        End If
        ' All four file targets get this same file name; they differ only in layout.
        theTarget.FileName = dir_path & "vaxalpr.log"
        theTarget.ArchiveFileName = dir_path & "vaxalpr.{#}.log"
        ' The file is archived daily with rolling numbers, keeping at most _daysHistory archives,
        ' e.g. seven for a history of 7.
        theTarget.ArchiveEvery = FileArchivePeriod.Day
        theTarget.ArchiveNumbering = ArchiveNumberingMode.Rolling
        theTarget.MaxArchiveFiles = _daysHistory
        theTarget.ConcurrentWrites = True
    End Sub
    ''' <summary>
    ''' This function creates the configuration for NLog logger, therefore, this
    '''  function uses variables to instantiate the targets, layout properties and
    '''  rules for a log file.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CreateLogConfiguration() As LoggingConfiguration
        ' Each file rule enables exactly one level, so an entry reaches only the file target whose
        ' layout fits its level. The error and fatal layouts add the calling class and method, and
        ' the console takes Info and above.
        Dim configuration As New LoggingConfiguration
        ' Targets where to log to: File and Console
        Dim logfileDebugInfo As New FileTarget()
        configuration.AddTarget("logfile_DebugInfo", logfileDebugInfo)
        Dim logfileError As New FileTarget()
        configuration.AddTarget("logfile_Error", logfileError)
        Dim logfileFatal As New FileTarget()
        configuration.AddTarget("logfile_Fatal", logfileFatal)
        Dim logfileWarn As New FileTarget()
        configuration.AddTarget("logfile_Warn", logfileWarn)

        Dim logconsole As New ConsoleTarget()
        configuration.AddTarget("logconsole", logconsole)

        logfileDebugInfo.Layout = "${processid} ${level} ${time} ${message}"
        SetTargetFileProperties(logfileDebugInfo)

        logfileError.Layout = "${processid} ${level} ${time} ${callsite:className=true:methodName=true} ${message}"
        SetTargetFileProperties(logfileError)

        logfileFatal.Layout = "${processid} ${level} ${time} ${callsite:className=true:methodName=true} ${message}"
        SetTargetFileProperties(logfileFatal)

        logfileWarn.Layout = "${processid} ${level} ${time} ${message}"
        SetTargetFileProperties(logfileWarn)

        logconsole.Layout = "${processid} ${level} ${time} ${message}"

        ' Rules for mapping loggers to targets            

        Dim rule1 As New LoggingRule("*", logfileError)
        rule1.EnableLoggingForLevel(LogLevel.Error)
        configuration.LoggingRules.Add(rule1)

        Dim rule2 As New LoggingRule("*", logfileFatal)
        rule2.EnableLoggingForLevel(LogLevel.Fatal)
        configuration.LoggingRules.Add(rule2)

        Dim rule3 As New LoggingRule("*", logfileWarn)
        rule3.EnableLoggingForLevel(LogLevel.Warn)
        configuration.LoggingRules.Add(rule3)

        Dim rule4 As New LoggingRule("*", logfileDebugInfo)
        rule4.EnableLoggingForLevel(LogLevel.Info)
        configuration.LoggingRules.Add(rule4)

        Dim rule5 As New LoggingRule("*", LogLevel.Info, logconsole)
        configuration.LoggingRules.Add(rule5)
        Return configuration
    End Function


End Class
