Imports System
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports SyriRen

''' <summary>
''' Holds the settings handed to Run as its single Object argument: Run reads only the commands port
''' and the synchronization event, while the central port and instance id are just carried along.
''' </summary>
Class ServerSynchroInfo
    Private _centralPortNumber As Integer
    Private _commandsPortNumber As Integer
    Private _alprId As Integer
    ''' <summary>
    ''' Run calls Set on this event once its accept loop has ended and the listener is closed, so a
    ''' thread blocked on it can go on.
    ''' </summary>
    Private _objSynchro As AutoResetEvent = Nothing

    Public Sub New(ByVal central_port As Integer, ByVal commands_port As Integer,
                   ByVal alpr_id As Integer, ByVal obj_synchro As AutoResetEvent)
        _centralPortNumber = central_port
        _commandsPortNumber = commands_port
        _alprId = alpr_id
        _objSynchro = obj_synchro
    End Sub

    Public ReadOnly Property GetCentralPortNumber As Integer
        Get
            Return _centralPortNumber
        End Get
    End Property

    Public ReadOnly Property GetCommandsPortNumber As Integer
        Get
            Return _commandsPortNumber
        End Get
    End Property

    Public ReadOnly Property GetInstanceId As Integer
        Get
            Return _alprId
        End Get
    End Property

    Public ReadOnly Property GetSynchronizationObject As AutoResetEvent
        Get
            Return _objSynchro
        End Get
    End Property
End Class

Class SynchroServer
    ''' <summary>
    ''' Starts True, so IsOn reports off until Run has created the listener and cleared it; it
    ''' becomes True again only when a processed request yields an exiting-engine reply.
    ''' </summary>
    Private Shared _bExit As Boolean = True
    ''' <summary>
    '''  listener socket
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _listener As Socket = Nothing
    ''' <summary>
    ''' This value indicates that to incomming buffer couldnt be greater than 3MB in size
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared MAX_INCOMING_BUFFER As Int32 = 3 * 1024 * 1024


    Public Sub New()
        'Create a new server instance
    End Sub

    ''' <summary>
    ''' True only while Run's accept loop is active.
    ''' </summary>
    Public Shared Function IsOn() As Boolean
        Return Not _bExit
    End Function



    ''' <summary>
    ''' Binds a TCP listener to the commands port on every IPv4 interface and stores it in the
    ''' shared _listener field that Run then accepts on; any socket or other exception is logged and
    ''' turns into a False result.
    ''' </summary>
    Private Shared Function CreateListener(ByVal tInfo As ServerSynchroInfo) As Boolean
        Dim SEND_TIMEOUT_MILLIS As Integer = 10000
        Dim RECEIVE_TIMEOUT_MILLIS As Integer = 10000

        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_DEBUG, "Creating synchro server in runner at port: " & tInfo.GetCommandsPortNumber())
        _listener = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

        Try
            ' Set socket options
            _listener.ReceiveTimeout = RECEIVE_TIMEOUT_MILLIS
            _listener.SendTimeout = SEND_TIMEOUT_MILLIS
            _listener.Bind(New IPEndPoint(IPAddress.Any, tInfo.GetCommandsPortNumber()))
            ' Up to 10 pending connections can queue while the single server thread is busy with
            ' the current client.
            _listener.Listen(10)
        Catch ex As SocketException
            RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_WARNING, "Cannot create SYNCHRO listener: " & ex.Message)
            Return False
        Catch ex As Exception
            RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_FATAL, "Unhandled exception caught creating SYNCHRO listener: " & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads from the connected socket in chunks and appends them to bytes until
    ''' MsgBase.EndsWithTailHeader sees the message tail, returning the total length; it returns 0
    ''' on overflow or when the peer closes first, and Run treats both cases the same.
    ''' </summary>
    Private Shared Function ExtractClientMessage(ByVal handler As Socket, ByRef bytes As Byte()) As Integer
        ' VB array bounds are inclusive, so this chunk holds 8193 bytes; for example, reads of
        ' 8193, 8193 and 100 bytes leave a 16,486-byte message in bytes.
        Dim buffer_read As Byte() = New Byte(8192) {}
        Dim num_byte As Integer = 0
        Dim read_bytes As Integer = 0

        Do
            num_byte = handler.Receive(buffer_read)
            ' The limit is checked before copying, so a message that would pass 3,145,728 bytes is
            ' dropped without writing past the caller's buffer.
            If read_bytes + num_byte > MAX_INCOMING_BUFFER Then
                RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_WARNING, String.Format("Synchro-Server. Data buffer overflow: {0:#,###} bytes", read_bytes + num_byte))
                Return 0
            End If
            Array.Copy(buffer_read, 0, bytes, read_bytes, num_byte)
            read_bytes += num_byte

            ' The whole accumulated prefix is tested after each chunk, so a tail split across two
            ' reads is still detected.
            If MsgBase.EndsWithTailHeader(bytes, read_bytes) Then
                'Yeah! End condition!
                Return read_bytes
            End If
        Loop While num_byte <> 0

        ' Receive returned 0, which means the client closed its side before sending a complete
        ' message.
        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_WARNING, String.Format("Synchro-Server. 0 bytes recieved before reaching TAIL condition"))
        Return 0
    End Function

    ' Run the server synchro instance, listening
    Public Shared Sub Run(ByVal tData As Object)
        ' Incoming data from the client.
        Dim data As Byte() = New Byte(MAX_INCOMING_BUFFER) {}
        ' Run handles one client per loop pass: accept, read a tail-terminated message, process
        ' it, send the encoded reply, then shut down and close the connection; the data buffer is
        ' reused for every connection.
        Dim handler As Socket = Nothing
        Dim message_to_send As MsgBase = Nothing
        ' Set once the reply phase is finished, so an exception raised after that point is logged
        ' at debug level as a closing error instead of a failure.
        Dim handle_onnected As Boolean = False
        Dim serr As String = ""

        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_DEBUG, "Enter Run() Synchro Server or Commands Console Server")
        'Get Synchro Server information
        Dim sync_inf As ServerSynchroInfo = CType(tData, ServerSynchroInfo)
        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_DEBUG, String.Format(">> Console port number: {0}", sync_inf.GetCommandsPortNumber()))
        'Validate commands console port is provided
        If sync_inf.GetCommandsPortNumber = -1 Then
            RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_WARNING, "Cannot start Synchro-Server. Port number not provided")
            Return
        End If
        'Create the listener
        If CreateListener(sync_inf) Then
            _bExit = False
            While Not _bExit
                ' Program is suspended while waiting for an incoming connection.
                Try
                    handle_onnected = False
                    RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_INFO, "Waiting for connection...")
                    ' Accept blocks, so clients are served strictly one after another.
                    handler = _listener.Accept()
                    RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_INFO, "Connection accepted. Processig message from client...")
                    Dim num_bytes As Integer = ExtractClientMessage(handler, data)

                    If num_bytes > 0 Then
                        ' Process can return Nothing (a frame request with no runner or no
                        ' matching frame); in that case no reply is sent and the connection is
                        ' just closed.
                        message_to_send = Process(sync_inf, data, num_bytes)
                        If message_to_send IsNot Nothing Then
                            ' Only an MSGOUT_EXITING_ENGINE reply, produced by MSGIN_STOP_ENGINE,
                            ' ends the loop, and that reply is still sent before the loop
                            ' condition is checked again.
                            _bExit = message_to_send.GetMessageType = TypeNetMessage.MSGOUT_EXITING_ENGINE
                        End If
                    Else
                        serr = "No data received from client application by runner synchro server"
                        ' A zero count covers both overflow and early close, and the client gets
                        ' an error string either way.
                        message_to_send = New MsgString(TypeNetMessage.MSGOUT_ERROR, serr)
                        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_WARNING, serr)
                    End If

                    If message_to_send IsNot Nothing Then
                        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_INFO, "Message processed. Returning response to client application")
                        handler.Send(MsgBase.Encode(message_to_send))
                    End If
                    handle_onnected = True
                    If handler IsNot Nothing Then
                        ' Shutting down both directions before Close lets the reply already queued
                        ' by Send reach the client.
                        handler.Shutdown(SocketShutdown.Both)
                        handler.Close()
                    End If
                Catch se As SocketException
                    If Not handle_onnected Then
                        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_WARNING, "Server synchro connection is off..." & se.Message)
                    Else
                        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_DEBUG, "Error closing socket handler: " & se.Message)
                    End If
                Catch e As Exception
                    If Not handle_onnected Then
                        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_FATAL, "Unhandled exception caught at synchro server: " & e.Message & " StackTrace: " & e.StackTrace)
                    Else
                        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_DEBUG, "Closing Sockets after crash detected...")
                    End If

                End Try
            End While
            'This server is about to shut down
            RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_DEBUG, ">> Shutting down ZalvinorALPR Runner Synchronous Server...")

            ' Runs only after an exit request has cleared the loop; closing the listener frees the
            ' port.
            Try
                If (_listener IsNot Nothing) Then
                    _listener.Close()
                End If
            Catch se As SocketException
                RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_WARNING, "Socket execption caught closing listener by synchro server: " & se.Message)
            Catch e As Exception
                RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_FATAL, "Unhandled exception caught closing listener by synchro server: " & e.Message)
            End Try
            'Notify default thread (AutoResetEvent) that TeltaTia Synchro server message is done
            RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_DEBUG, ">> Exiting ZalvinorALPR Runner Synchronous server, signaling main thread")
            ' Wakes the thread waiting on the shared AutoResetEvent, which lets it go on with
            ' shutdown.
            sync_inf.GetSynchronizationObject.Set()
        End If
    End Sub

    ''' <summary>
    ''' This is the main process function of this server
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="num_bytes"></param>
    ''' <remarks></remarks>
    Private Shared Function Process(ByVal tInfo As ServerSynchroInfo, ByVal data As Byte(), ByVal num_bytes As Integer) As MsgBase
        ' Decodes the first num_bytes of the reused buffer and maps each request type to a reply;
        ' engine-state changes go through RunnerSystem, and frame and video queries go through
        ' MainRunner._runner.
        Dim message_to_client As MsgBase = Nothing
        Dim this_alpr As AlprSystem = RunnerSystem.GetAlpr()
        Dim stmp As String = String.Format("Message received by Synchro-Server: {0} bytes", num_bytes)
        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_INFO, stmp)

        ' Passing num_bytes restricts decoding to the current message, since the buffer may still
        ' hold bytes from an earlier, longer one.
        Dim msg_received As MsgBase = MsgBase.Decode(data, num_bytes)
        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_INFO, "Decoding message..." + msg_received.GetMessageType.ToString())
        Select Case msg_received.GetMessageType
            Case TypeNetMessage.MSGIN_PAUSE_ENGINE
                '***********************************************************************************************
                ' Request soft OFF of the system. Could be restarted by ZalvinorTrafficServer
                '***********************************************************************************************
                RunnerSystem.EngineStatus = RunnerSystem.EnumEngineStatus.VAXALPR_OFF
                ' MSG_GENERIC is the plain acknowledgement used for pause, resume and signal.
                message_to_client = New MsgCode(TypeNetMessage.MSG_GENERIC)
            Case TypeNetMessage.MSGIN_RESUME_ENGINE
                ''' <summary>
                ''' This code is for safety. ZalvinorTrafficServer wakes up the system, if it was previously idle
                ''' </summary>
                ''' <remarks></remarks>
                RunnerSystem.EngineStatus = RunnerSystem.EnumEngineStatus.VAXALPR_ON
                message_to_client = New MsgCode(TypeNetMessage.MSG_GENERIC)
            Case TypeNetMessage.MSGIN_SIGNAL
                ''' <summary>
                ''' Force the waking-up of alpr system
                ''' </summary>
                ''' <remarks></remarks>
                this_alpr.SignalAlpr()
                message_to_client = New MsgCode(TypeNetMessage.MSG_GENERIC)
            Case TypeNetMessage.MSGIN_STOP_ENGINE
                '***********************************************************************************************
                '   Closing runner system
                '***********************************************************************************************
                RunnerSystem.EngineStatus = RunnerSystem.EnumEngineStatus.VAXALPR_OFF
                ' Stop sets the same OFF status as pause; the difference is this reply type, which
                ' makes Run leave its loop and shut down.
                message_to_client = New MsgCode(TypeNetMessage.MSGOUT_EXITING_ENGINE)
            Case TypeNetMessage.MSGIN_REQ_FRAME
                '***********************************************************************************************
                '   Searching for specific frame
                '***********************************************************************************************
                If MainRunner._runner IsNot Nothing Then
                    ' For this type code the decoded message is expected to be a MsgGetFrame
                    ' carrying the timestamp and camera flag used for the search.
                    Dim get_frame_msg As MsgGetFrame = DirectCast(msg_received, MsgGetFrame)
                    Dim frame = MainRunner._runner.SearchFrame(get_frame_msg.GetTimeStamp, get_frame_msg.IsAlprCamera)
                    If frame IsNot Nothing Then
                        ' When no frame matches the timestamp, message_to_client stays Nothing and
                        ' the client receives no reply.
                        message_to_client = New MsgFrame(TypeNetMessage.MSGOUT_REQ_FRAME, frame)
                    End If
                End If
            Case TypeNetMessage.MSGIN_RUNNER_STATUS
                ''' <summary>
                ''' Validating video status
                ''' </summary>
                ''' <remarks></remarks>
                message_to_client = New MsgString(TypeNetMessage.MSGOUT_MESSAGE, MainRunner._runner.VerifyVideoStatus)
            Case TypeNetMessage.MSGIN_GET_VIDEO_ALPR_FPS
                ''' <summary>
                ''' Get last xml document sent to central services
                ''' </summary>
                ''' <remarks></remarks>
                message_to_client = New MsgString(TypeNetMessage.MSGIN_GET_VIDEO_ALPR_FPS, String.Format("{0}", MainRunner._runner(0)))
            Case TypeNetMessage.MSGIN_GET_VIDEO_ENV_FPS
                ' Same as above, using index 1.
                message_to_client = New MsgString(TypeNetMessage.MSGIN_GET_VIDEO_ENV_FPS, String.Format("{0}", MainRunner._runner(1)))
            Case Else
                ' Unknown request types get an error reply and a warning log.
                message_to_client = ErrorLogAndMsg("Incomming message from client application not supported")
        End Select

        Return message_to_client
    End Function

    ''' <summary>
    ''' Logs the text as a warning and wraps the same text in an MSGOUT_ERROR reply for the client.
    ''' </summary>
    Private Shared Function ErrorLogAndMsg(ByVal msg As String) As MsgString
        RunnerGlobals.AddLog(ZalvinorLogLevel.LOG_WARNING, "ProcessClientMessage(): " & msg)
        Return New MsgString(TypeNetMessage.MSGOUT_ERROR, msg)
    End Function

End Class
