Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports SyriRen

''' <summary>
''' Listens on the base port for what the runners send, one framed message per connection read to
''' its end: a plate is published by its runner (results files, network) and handed to the host's
''' plate callback; a log line (MSGOUT_MESSAGE "time&lt;=&gt;warning|error&lt;=&gt;...") goes to the
''' host's system-message callback. One dispatcher thread hands the messages on in arrival order.
''' </summary>
Friend Class AsynchroServer
    Private _onNewPlate As ZalvinorAlprApi.OnNewPlateDelegate
    Private _onSystemMessage As ZalvinorAlprApi.OnNewSystemMessage
    Private _runners As RunnersManager
    Private _listener As TcpListener = Nothing
    Private _dispatcher As Thread = Nothing
    Private _dataDispatch As New Queue(Of MsgDispatchData)

    Public Sub New(ByVal on_new_plate As ZalvinorAlprApi.OnNewPlateDelegate, ByVal on_system_message As ZalvinorAlprApi.OnNewSystemMessage, ByVal runners As RunnersManager)
        _onNewPlate = on_new_plate
        _onSystemMessage = on_system_message
        _runners = runners
    End Sub

    Public ReadOnly Property IsOn As Boolean
        Get
            Return _listener IsNot Nothing
        End Get
    End Property

    Public Sub Start(ByVal port_number As Integer, ByVal instance_id As Integer)
        Dim listener As New TcpListener(IPAddress.Any, port_number)
        listener.Start()
        _listener = listener
        GlobalVars.AddLog(ZalvinorLogLevel.LOG_INFO, $"Asynchronous server started by runner ID {instance_id} at port {port_number}")
        _dispatcher = New Thread(AddressOf OnMessageDispatcher) With {.IsBackground = True}
        _dispatcher.Start()
        listener.BeginAcceptTcpClient(AddressOf OnClientConnect, listener)
    End Sub

    Public Sub Shutdown()
        Dim listener As TcpListener = _listener
        _listener = Nothing
        listener?.Stop()
        If _dispatcher IsNot Nothing Then
            _dispatcher.Interrupt()
            _dispatcher.Join(10000)
            _dispatcher = Nothing
        End If
    End Sub

    Private Sub OnClientConnect(ByVal asyn As IAsyncResult)
        Dim listener As TcpListener = CType(asyn.AsyncState, TcpListener)
        Dim client As TcpClient
        Try
            client = listener.EndAcceptTcpClient(asyn)
            listener.BeginAcceptTcpClient(AddressOf OnClientConnect, listener)
        Catch ex As Exception
            ' The listener was stopped
            Return
        End Try

        Try
            Using client
                Dim data As New MemoryStream()
                client.GetStream().ReadTimeout = 10000
                client.GetStream().CopyTo(data)
                SyncLock _dataDispatch
                    _dataDispatch.Enqueue(New MsgDispatchData(data.ToArray(), CInt(data.Length)))
                End SyncLock
            End Using
        Catch ex As Exception
            GlobalVars.AddLog(ZalvinorLogLevel.LOG_ERROR, "Asynchronous server error reading from runner: " & ex.Message)
        End Try
    End Sub

    Private Sub OnMessageDispatcher()
        Dim data As MsgDispatchData
        Try
            While IsOn
                data = Nothing
                SyncLock _dataDispatch
                    If _dataDispatch.Count > 0 Then data = _dataDispatch.Dequeue()
                End SyncLock
                If data Is Nothing Then
                    Thread.Sleep(WAIT_DATA_DISPATCHER_IDLE)
                Else
                    Dispatch(MsgBase.Decode(data.GetData, data.GetDataLength))
                End If
            End While
        Catch ex As ThreadInterruptedException
            ' Shutdown
        End Try
    End Sub

    Private Sub Dispatch(ByVal msg As MsgBase)
        Try
            Select Case msg.GetMessageType
                Case TypeNetMessage.MSGOUT_PLATE_RESULT
                    Dim plate As AlprPlate = CType(msg, MsgPlate).ToAlprPlate()
                    _runners.GetRunner(msg.AlprId)?.PublishResults(plate)
                    _onNewPlate(plate)
                Case TypeNetMessage.MSGOUT_MESSAGE
                    Dim text As String = CType(msg, MsgString).InfoMessage
                    Dim msg_type As tSystemMsg = If(text.Contains("<=>error<=>"), tSystemMsg.MSG_ERROR, tSystemMsg.MSG_WARNING)
                    _onSystemMessage?.Invoke(msg_type, text)
                Case TypeNetMessage.MSGOUT_ERROR
                    GlobalVars.AddLog(ZalvinorLogLevel.LOG_ERROR, "Asynchronous server: " & CType(msg, MsgString).InfoMessage)
            End Select
        Catch ex As Exception When Not TypeOf ex Is ThreadInterruptedException
            GlobalVars.AddLog(ZalvinorLogLevel.LOG_ERROR, "Asynchronous server error dispatching a runner message: " & ex.Message)
        End Try
    End Sub
End Class
