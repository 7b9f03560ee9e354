Imports System.IO
Imports System.Net.Sockets
Imports SyriRen
Imports BeldeNix

''' <summary>
''' Requests synchronous actions from a runner's commands server (016 SynchroServer): one framed
''' request per connection, the reply read to the end of the stream.
''' </summary>
Friend Class SynchroClient
    Private Const TIMEOUT_MILLIS As Integer = 10000

    ''' <summary>
    ''' True when the runner answers that it is exiting.
    ''' </summary>
    Public Function StopRunner(ByVal runner As RunnerProcess) As Boolean
        Dim reply As MsgBase = Request(runner, New MsgCode(TypeNetMessage.MSGIN_STOP_ENGINE))
        Return reply IsNot Nothing AndAlso reply.GetMessageType = TypeNetMessage.MSGOUT_EXITING_ENGINE
    End Function

    Public Sub PauseAlpr(ByVal runner As RunnerProcess)
        Request(runner, New MsgCode(TypeNetMessage.MSGIN_PAUSE_ENGINE))
    End Sub

    Public Sub ResumeAlpr(ByVal runner As RunnerProcess)
        Request(runner, New MsgCode(TypeNetMessage.MSGIN_RESUME_ENGINE))
    End Sub

    Public Sub SignalAlpr(ByVal runner As RunnerProcess)
        Request(runner, New MsgCode(TypeNetMessage.MSGIN_SIGNAL))
    End Sub

    ''' <summary>
    ''' The runner's video status "0".."3" (IZalvinorAlprApi.IsVideoRunning), Nothing without an answer.
    ''' </summary>
    Public Function PingRunnerStatus(ByVal runner As RunnerProcess) As String
        Dim reply As MsgBase = Request(runner, New MsgCode(TypeNetMessage.MSGIN_RUNNER_STATUS))
        If reply IsNot Nothing AndAlso reply.GetMessageType = TypeNetMessage.MSGOUT_MESSAGE Then
            Return CType(reply, MsgString).InfoMessage
        End If
        Return Nothing
    End Function

    Public Function GetVideoFPS(ByVal runner As RunnerProcess, ByVal alpr_video As Boolean) As Single
        Dim code As TypeNetMessage = If(alpr_video, TypeNetMessage.MSGIN_GET_VIDEO_ALPR_FPS, TypeNetMessage.MSGIN_GET_VIDEO_ENV_FPS)
        Dim reply As MsgBase = Request(runner, New MsgString(code, ""))
        If reply IsNot Nothing AndAlso reply.GetMessageType = code Then
            Return CSng(CType(reply, MsgString).InfoMessage)
        End If
        Return 0.0F
    End Function

    ''' <summary>
    ''' The queued frame nearest to time_stamp, or Nothing when the runner has none near it.
    ''' </summary>
    Public Function GetVideoFrame(ByVal runner As RunnerProcess, ByVal time_stamp As Long, ByVal alpr_camera As Boolean) As VxImage
        Dim reply As MsgBase = Request(runner, New MsgGetFrame(time_stamp, alpr_camera))
        If reply IsNot Nothing AndAlso reply.GetMessageType = TypeNetMessage.MSGOUT_REQ_FRAME Then
            Return CType(reply, MsgFrame).FrameImage
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Nothing when the runner closes the connection without a reply.
    ''' </summary>
    Private Function Request(ByVal runner As RunnerProcess, ByVal request_msg As MsgBase) As MsgBase
        Using client As New TcpClient()
            client.SendTimeout = TIMEOUT_MILLIS
            client.ReceiveTimeout = TIMEOUT_MILLIS
            client.Connect(runner.GetIPAddress, runner.GetPortNumberCommandsConsole)
            Dim stream As NetworkStream = client.GetStream()
            Dim data As Byte() = MsgBase.Encode(request_msg)
            stream.Write(data, 0, data.Length)
            Using reply As New MemoryStream()
                stream.CopyTo(reply)
                If reply.Length = 0 Then Return Nothing
                Return MsgBase.Decode(reply.ToArray(), CInt(reply.Length))
            End Using
        End Using
    End Function
End Class
