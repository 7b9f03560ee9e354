Option Explicit Off
''' <summary>
''' Class to track objects from ALPR engine runners in the server side
''' </summary>
''' <remarks></remarks>
Friend Class RunnerProcess

#Region "Class Members"
    'Underlying runner by tracker
    Private _process As System.Diagnostics.Process

    'Runner identifier, registered as: Engine instance ID, Result port, Command port
    Private _consoleCommandsPort As Integer = 0
    Private _logPortNumber As Integer = 0
    ''' <summary>
    ''' The runner address is fixed to the loopback interface.
    ''' </summary>
    Private _idAddress As String = "127.0.0.1"

    'Objects in the runner instance
    Private _config As AlprConfigDoc
    Private _results As ResultsOutput
    ''' <summary>
    ''' Upper bound 2 gives three slots. IsVideoRunning reads slot 0 for the live ALPR source and
    ''' slot 1 for history.
    ''' </summary>
    Private _videoRunning(2) As Boolean
#End Region

#Region "Public Methods"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Initialize the new instance with the physical process created and the object identifiers
    ''' </summary>
    ''' <param name="new_process">New instance launched</param>
    ''' <param name="obj_config">ALPR object initialized for this engine</param>
    ''' <param name="console_port_number">The listening port in the manager to process asynchronous commands</param>
    ''' <returns>TRUE on success, FALSE on failure</returns>
    ''' <remarks>This method stores the instance parameters and creates the output results from the ALPR engine</remarks>
    Public Function Initialize(ByVal new_process As System.Diagnostics.Process, ByVal obj_config As AlprConfigDoc, ByVal console_port_number As Integer, ByVal log_port_number As Integer) As Boolean
        Try
            _config = obj_config
            _consoleCommandsPort = console_port_number
            _logPortNumber = log_port_number
            _process = new_process
            _results = Nothing
            _results = New ResultsOutput()
            ' ResultsOutput.Initialize can throw when the results directory cannot be created.
            ' That is caught below and turned into False.
            _results.Initialize(_config)
            ' Slot 0 is set to the opposite of slot 1. With slot 1 still at its default False, the
            ' live source reports as running.
            _videoRunning(0) = Not _videoRunning(1)
            Return True
        Catch ex As Exception
            GlobalVars.AddLog(SyriRen.ZalvinorLogLevel.LOG_ERROR, "Error initializing results subsystem => Unexpected exception caught: " & ex.Message & " Stack-Trace: " & ex.StackTrace)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Return the status of the required video source for this instance
    ''' </summary>
    ''' <param name="video_alpr">If TRUE, return the status of the ALPR video live source, return the status of the ALPR history source otherwise</param>
    ''' <returns>TRUE if the video source is working, FALSE otherwise</returns>
    ''' <remarks>If the LIVE video is not available for the ENGINE MODE configured in this intance, the credential sent is i.e. "VIDEO-HISTORY" meaning that this streaming is for recording</remarks>
    Public Function IsVideoRunning(ByVal video_alpr As Boolean) As Boolean
        If video_alpr = True Then
            Return _videoRunning(0)
        Else
            Return _videoRunning(1)
        End If
    End Function

    Public Sub PublishResults(alpr_plate As SyriRen.AlprPlate)
        ' Save errors are logged inside SaveResults, so the plate is still sent afterwards.
        _results.SaveResults(alpr_plate)
        _results.SendResults(alpr_plate)
    End Sub

#End Region

#Region "Properties"
    Public ReadOnly Property Instance() As System.Diagnostics.Process
        Get
            Return _process
        End Get
    End Property

    Public ReadOnly Property GetConfigObj() As AlprConfigDoc
        Get
            Return _config
        End Get
    End Property

    Public ReadOnly Property ID() As Integer
        Get
            ' ID and the base port read _config, so they need Initialize to have run first.
            Return _config.InstanceId
        End Get
    End Property

    Public ReadOnly Property GetPortNumberAsynchroServer() As Integer
        Get
            Return _config.BasePortNumber
        End Get
    End Property

    Public ReadOnly Property GetPortNumberCommandsConsole() As Integer
        Get
            Return _consoleCommandsPort
        End Get
    End Property

    Public ReadOnly Property GetRemoteLogPortNumber() As Integer
        Get
            Return _logPortNumber
        End Get
    End Property

    Public ReadOnly Property GetIPAddress() As String
        Get
            Return _idAddress
        End Get
    End Property

    Public ReadOnly Property GetProcess() As System.Diagnostics.Process
        Get
            Return _process
        End Get
    End Property

#End Region

End Class
