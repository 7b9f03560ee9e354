Imports SyriRen

''' <summary>
''' This module holds general purpouse global variables
''' </summary>
''' <remarks></remarks>
Module RunnerGlobals
    ''' <summary>
    ''' Singleton instance of Log Manager
    ''' </summary>
    ''' <remarks></remarks>
    Private _logMng As ILogger = Nothing
    ''' <summary>
    ''' Name of this application
    ''' </summary>
    ''' <remarks></remarks>
    Private _appName As String = ""
    Private _alprConfig As New AlprConfigDoc

    ''' <summary>
    ''' Creates a log manager instance (singleton) which provides a log function
    ''' to all system
    ''' </summary>
    ''' <param name="enable_log"></param>
    ''' <param name="runner_id"></param>
    ''' <param name="log_directory"></param>
    ''' <param name="log_ndays_history"></param>
    ''' <param name="debug_mode"></param>
    ''' <param name="log_port_number"></param>
    ''' <remarks></remarks>
    Public Sub CreateLogManager(ByVal enable_log As Boolean, ByVal runner_id As Integer,
                                ByVal log_directory As String, ByVal log_ndays_history As Integer,
                                ByVal debug_mode As Boolean, ByVal log_port_number As Integer)
        _appName = String.Format("VAXALPR_RUNNER_{0}", runner_id)
        'Create a new log singleton instance only if logs_enabled is True.
        If enable_log And log_directory IsNot Nothing And log_ndays_history > 0 Then
            _logMng = Logger.GetILogger(log_directory, log_ndays_history, debug_mode, log_port_number)
        End If
    End Sub

    ''' <summary>
    ''' Gets the current log manager instance
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetILogger As ILogger
        Get
            Return _logMng
        End Get
    End Property

    ''' <summary>
    ''' Gets the current handler to this alpr configuration document
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetCfg As AlprConfigDoc
        Get
            Return _alprConfig
        End Get
    End Property

    ''' <summary>
    ''' If a log manager is initialized, adds the specified message to the log manager.
    ''' Otherwise writes the message to the console.
    ''' </summary>
    ''' <param name="log_level"></param>
    ''' <param name="msg_log"></param>
    ''' <remarks></remarks>
    Public Sub AddLog(ByVal log_level As ZalvinorLogLevel, ByVal msg_log As String)
        'Log managment is optional. However, runtime messages should always be displayed
        If _logMng IsNot Nothing Then
            _logMng.Add(_appName, log_level, msg_log)
        Else
            'Log manager engine is disabled. Display the message on the console instead
            Console.WriteLine(msg_log)
        End If
    End Sub


    Public Function GetTime() As Long
        Return DateTime.Now().Ticks \ 10000
    End Function

    Public Function LoadConfigFile(ByVal config_file As String, ByRef error_description As String) As Boolean
        Return _alprConfig.Load(config_file, error_description)
    End Function

End Module
